' Builds a settings object holding the product's name, vendor details, support links, image and
' guide file paths and update and assist options, read from a read-only registry key under the
' local machine hive. Each value is looked up first in a culture-specific entry, then in a neutral
' one, then in a hard-coded default. If any lookup fails, every field is refilled with fixed
' values and an error box is shown. File names then become paths under the application folder, or
' are emptied when the file is absent.
Imports Microsoft.Win32

Public Class CustomInfo
    Public SoftwareName As String
    Public SoftwareTitle As String
    Public SoftwareURL As String
    Public FunctionalityLevel As FunctionalityLevelEnum
    Public CompanyName As String
    Public CompanyURL As String
    Public CompanyCity As String
    Public SupportEMail As String
    Public SupportURL As String
    Public LogoFilename As String
    Public ReportQRCodeFilename As String
    Public AboutQRCodeFilename As String
    Public GuideFilename As String
    Public EnableAutoupdate As Boolean
    Public UpdatesURL As String
    Public EnableAssist As Boolean
    Public AssistURL As String
    Public ManualAssistURL As String

    ''' <summary>
    ''' Once the key is opened it is cached here. When the key does not exist, OpenSubKey returns
    ''' Nothing, so nothing is cached and every access tries to open it again.
    ''' </summary>
    Private Shared pRegKey As RegistryKey
    Public Shared ReadOnly Property RegKey As RegistryKey
        Get
            If pRegKey Is Nothing Then
                pRegKey = Registry.LocalMachine.OpenSubKey("Software\PELLERIA-COM", False)
            End If
            Return pRegKey
        End Get
    End Property

    ''' <summary>
    ''' Looks up Name.xx first, where xx is the two-letter code of the current UI culture, then
    ''' Name, then falls back to DefaultValue. For example, with an Italian UI, "SoftwareName.it" is
    ''' tried before "SoftwareName".
    ''' </summary>
    Private Shared Function GetLocalizableValue(ByVal Name As String, ByVal DefaultValue As String) As String
        Dim languageTag As String = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
        Dim itemValue As String

        ' If the key is missing, RegKey is Nothing and GetValue throws. LoadFromRegistry's handler
        ' depends on this to switch to its fixed values.
        With RegKey
            itemValue = CStr(.GetValue(Name & "." & languageTag, Nothing))
            If itemValue Is Nothing Then
                itemValue = CStr(.GetValue(Name, Nothing))
            End If
            If itemValue Is Nothing Then
                itemValue = DefaultValue
            End If
        End With

        Return itemValue
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object and callers must convert the result.
    ''' </summary>
    Public Shared Function LoadFromRegistry()
        Dim Info As New CustomInfo
        Dim FileErr As Boolean = False

        Try
            ' A non-numeric registry value makes CInt throw. The handler then overwrites every
            ' field, including those already read.
            Info.FunctionalityLevel = CInt(GetLocalizableValue("FunctionalityLevel", CStr(0)))
            Info.SoftwareName = GetLocalizableValue("SoftwareName", "PELLERIA-COM")
            Info.SoftwareTitle = GetLocalizableValue("SoftwareTitle", "Interfaccia comunicazione terminali")
            Info.SoftwareURL = GetLocalizableValue("SoftwareURL", "http://www.ralrovel.example/pelleria-com")
            Info.CompanyName = GetLocalizableValue("CompanyName", "Ralrovel S.r.l.")
            Info.CompanyCity = GetLocalizableValue("CompanyCity", "Città Esempio XX")
            Info.CompanyURL = GetLocalizableValue("CompanyURL", "http://www.ralrovel.example")
            ' SoftwareName has to be read before this line and before the guide name, because both
            ' defaults embed it.
            Info.SupportEMail = GetLocalizableValue("SupportEMail", "assistenza@ralrovel.example?subject=Richiesta assistenza " & Info.SoftwareName)
            Info.SupportURL = GetLocalizableValue("SupportURL", "https://helpdesk.ralrovel.example/")
            Info.LogoFilename = GetLocalizableValue("LogoFilename", "LogoPW.png")
            Info.ReportQRCodeFilename = GetLocalizableValue("ReportQRCodeFilename", "PWZCOM-ReportQRCode.png")
            Info.AboutQRCodeFilename = GetLocalizableValue("AboutQRCodeFilename", "PWZCOM-AboutQRCode.png")
            ' With the default name this gives "PELLERIA-COM - Guida.pdf".
            Info.GuideFilename = GetLocalizableValue("GuideFilename", Info.SoftwareName & " - Guida.pdf")

            ' Enabled only when the stored text converts to exactly 1, so "0" and "2" both disable
            ' it. Without an entry, updates are on.
            Info.EnableAutoupdate = CInt(GetLocalizableValue("EnableAutoupdate", "1")) = 1
            Info.UpdatesURL = GetLocalizableValue("UpdatesURL", "")

            Info.EnableAssist = CInt(GetLocalizableValue("EnableAssist", "0")) = 1
            Info.AssistURL = GetLocalizableValue("AssistURL", "")
            Info.ManualAssistURL = GetLocalizableValue("ManualAssistURL", "")
        Catch ex As Exception
            Info.FunctionalityLevel = FunctionalityLevelEnum.PWZCOM
            Info.SoftwareName = "PELLERIA-COM"
            Info.SoftwareTitle = "Interfaccia comunicazione terminali"
            Info.SoftwareURL = "http://www.ralrovel.example/pelleria-com"
            Info.CompanyName = "Ralrovel S.r.l."
            Info.CompanyCity = "Città Esempio XX"
            Info.CompanyURL = "http://www.ralrovel.example"
            Info.SupportEMail = "assistenza@ralrovel.example?subject=Richiesta assistenza " & Info.SoftwareName
            Info.SupportURL = "https://helpdesk.ralrovel.example/"
            Info.LogoFilename = "LogoPW.png"
            Info.ReportQRCodeFilename = "PWZCOM-ReportQRCode.png"
            Info.AboutQRCodeFilename = "PWZCOM-AboutQRCode.png"
            Info.GuideFilename = Info.SoftwareName & " - Guida.pdf"
            Info.EnableAutoupdate = True
            Info.UpdatesURL = "http://www.ralrovel.example/easypre-updates/"
            Info.EnableAssist = False
            Info.AssistURL = ""
            Info.ManualAssistURL = ""
            MessageBox.Show("Non è stata trovata una chiave del registro di sistema. Ripetere l'installazione del software. Fino ad allora le funzionalità potrebbero essere ridotte", "Errore registro di sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' A non-empty name is combined with the Res folder. Path.Combine returns an already rooted
        ' registry value unchanged, so an absolute path is kept. An empty string means no file.
        Info.LogoFilename = If(Info.LogoFilename <> "", System.IO.Path.Combine(SHA.AppPath, "Res", Info.LogoFilename), "")
        Info.ReportQRCodeFilename = If(Info.ReportQRCodeFilename <> "", System.IO.Path.Combine(SHA.AppPath, "Res", Info.ReportQRCodeFilename), "")
        Info.AboutQRCodeFilename = If(Info.AboutQRCodeFilename <> "", System.IO.Path.Combine(SHA.AppPath, "Res", Info.AboutQRCodeFilename), "")
        Info.GuideFilename = If(Info.GuideFilename <> "", System.IO.Path.Combine(SHA.AppPath, "Help", Info.GuideFilename), "")
        ' A missing logo warns at once, the two QR images share a single warning through FileErr,
        ' and a missing guide is cleared without any message.
        If Info.LogoFilename <> "" AndAlso Not System.IO.File.Exists(Info.LogoFilename) Then
            Info.LogoFilename = ""
            MessageBox.Show("Un file non è presente nella cartella del programma. Ripetere l'installazione", "File non trovato", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        If Info.ReportQRCodeFilename <> "" AndAlso Not System.IO.File.Exists(Info.ReportQRCodeFilename) Then
            Info.ReportQRCodeFilename = ""
            FileErr = True
        End If
        If Info.AboutQRCodeFilename <> "" AndAlso Not System.IO.File.Exists(Info.AboutQRCodeFilename) Then
            Info.AboutQRCodeFilename = ""
            FileErr = True
        End If
        If Info.GuideFilename <> "" AndAlso Not System.IO.File.Exists(Info.GuideFilename) Then
            Info.GuideFilename = ""
        End If
        If FileErr Then
            MessageBox.Show("Un file non è presente nella cartella del programma. Ripetere l'installazione", "File non trovato", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        Return Info
    End Function

End Class

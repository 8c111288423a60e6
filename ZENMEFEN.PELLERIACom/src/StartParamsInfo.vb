' Turns the program's command-line switches into public fields that start from defaults, and keeps
' the raw arguments for display. The constructor reads each argument once, in order. It strips a
' leading slash or dash, splits at the first colon into an upper-cased name and a raw value, and
' sets fields by that name. An unrecognised or malformed switch stops parsing with an exception.
' Reset clears only some fields, and ToString rejoins the stored arguments.
Imports System.Text

''' <summary>
''' Classe per gestione parametri avvio PWZCOM
''' </summary>
Public Class StartParamsInfo
    Public Download As Boolean = False
    ''' <summary>
    ''' UseDefault means neither EXPORT nor NOEXPORT was given; when both appear, the later one wins
    ''' because each overwrites this field.
    ''' </summary>
    Public Export As TriState = TriState.UseDefault
    Public Help As Boolean = False
    Public ShowUI As Boolean = True
    Public SynchronizeAll As Boolean = False
    Public UsersUpdateAll As Boolean = False
    Public AutoClose As Boolean = False           'chiusura automatica programma a termine processo
    Public Debug As Boolean = False               'abilitazione debug

    Public TimeCardGenerate As Boolean = False
    Public TimeCardFormat As TimeCardFormatEnum = TimeCardFormatEnum.PDF
    Public TimeCardFileOption As TimeCardFileOptionEnum = TimeCardFileOptionEnum.OneFilePerUser
    Public TimeCardGroupCode As String = ""
    ''' <summary>
    ''' Evaluated when the object is built: the user's Personal folder combined with
    ''' Custom.SoftwareName, replaced only by a non-empty TCGENPATH value.
    ''' </summary>
    Public TimeCardPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Custom.SoftwareName)
    ''' <summary>
    ''' First day of the month before the current one, computed at construction; run in March it
    ''' gives 1 February, run in January it gives 1 December of the previous year.
    ''' </summary>
    Public TimeCardMonth As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-1)

    Public ForceUpdate As Boolean = False

    ''' <summary>
    ''' Collezione degli argomenti originali passati in linea di comando
    ''' </summary>
    Public Arguments As Collections.Specialized.StringCollection

    ''' <summary>
    ''' Only these three fields go back to their defaults; ShowUI, Debug, the synchronize flags and
    ''' every time-card setting keep their parsed values.
    ''' </summary>
    Public Sub Reset()
        Download = False
        Export = TriState.UseDefault
        AutoClose = False
    End Sub

    ''' <summary>
    ''' Lettura parametri in linea di comando
    ''' </summary>
    ''' <param name="Arguments"></param>
    Public Sub New(ByVal Arguments As String())

        Dim sParam As String
        Dim sValue As String
        Dim pos As Integer
        ' Set once SHOWUI or HIDEUI is seen, so a later AUTO does not hide a UI the user chose
        ' explicitly; a SHOWUI or HIDEUI after AUTO simply overwrites ShowUI.
        Dim paramForShowUI As Boolean = False

        Me.Arguments = New Collections.Specialized.StringCollection()
        Me.Arguments.AddRange(Arguments)

        For Each arg In Me.Arguments
            If arg.StartsWith("/") OrElse arg.StartsWith("-") Then
                ' Reassigning the loop variable changes only the local string, so Arguments and
                ' ToString still hold the original text with its prefix.
                arg = arg.Substring(1)
                ' Only the first colon splits, so path values keep their drive colon:
                ' "-tcgenpath:c:\temp" gives name TCGENPATH and value "c:\temp". The value keeps
                ' its case; only the name is upper-cased.
                pos = arg.IndexOf(":")
                If pos >= 0 Then
                    sParam = arg.Substring(0, pos).ToUpper
                    sValue = arg.Substring(pos + 1)
                Else
                    sParam = arg.ToUpper
                    sValue = ""
                End If
                Select Case sParam
                    Case "AUTO"
                        Me.Download = True
                        Me.AutoClose = True
                        If Not paramForShowUI Then
                            Me.ShowUI = False
                        End If
                    Case "SHOWUI"
                        Me.ShowUI = True
                        paramForShowUI = True
                    Case "HIDEUI"
                        Me.ShowUI = False
                        paramForShowUI = True
                    Case "DOWNLOAD"
                        Me.Download = True
                    Case "NOEXPORT"
                        Me.Export = TriState.False
                    Case "EXPORT"
                        Me.Export = TriState.True
                    Case "SYNCHRONIZEALL", "SYNCHROALL"
                        Me.SynchronizeAll = True
                    Case "USERSUPDATEALL"
                        Me.UsersUpdateAll = True

                    Case "AUTOCLOSE"
                        Me.AutoClose = True
                    Case "DEBUG", "DBG"
                        Me.Debug = True

                    Case "TCGEN"
                        ' Time-card switches need Custom.FunctionalityLevel of at least 1, and
                        ' this check raises ArgumentException rather than StartParamsException.
                        If Custom.FunctionalityLevel < 1 Then Throw New ArgumentException(String.Format(My.Resources.Lang.ArgumentNotAllowedInPWZCOM, arg))
                        Me.TimeCardGenerate = True
                        ' This TryParse overload is case-sensitive and needs a value, so
                        ' "-tcgen:PDF" passes while "-tcgen:pdf" or a bare "-tcgen" throws.
                        If Not System.Enum.TryParse(sValue, Me.TimeCardFormat) Then
                            Throw New StartParamsException(arg, $"Valore del parametro {arg} non valido. Previsti PDF, Excel, Word o Image")
                        End If
                    Case "TCGENPATH"
                        If Custom.FunctionalityLevel < 1 Then Throw New ArgumentException(String.Format(My.Resources.Lang.ArgumentNotAllowedInPWZCOM, arg))
                        If sValue.Length = 0 Then Throw New StartParamsException(arg, $"Valore del parametro {arg} non specificato correttamente. Esempio corretto: -tcgenpath:c:\temp oppure -tcgenpath:""c:\Percorso con spazio""")
                        Me.TimeCardPath = sValue
                    Case "TCGENOPT"
                        If Custom.FunctionalityLevel < 1 Then Throw New ArgumentException(String.Format(My.Resources.Lang.ArgumentNotAllowedInPWZCOM, arg))
                        ' Trimmed and upper-cased, so "Single " and "single" both select one file.
                        Select Case sValue.ToUpper().Trim()
                            Case "SINGLE"
                                Me.TimeCardFileOption = TimeCardFileOptionEnum.OneFileOnly
                            Case "MULTI"
                                Me.TimeCardFileOption = TimeCardFileOptionEnum.OneFilePerUser
                            Case Else
                                Throw New StartParamsException(arg, $"Valore del parametro {arg} non specificato. Esempio corretto: -tcgenopt:single o -tcgenopt:multi")
                        End Select
                    Case "TCGENGROUP"
                        If Custom.FunctionalityLevel < 1 Then Throw New ArgumentException(String.Format(My.Resources.Lang.ArgumentNotAllowedInPWZCOM, arg))
                        If sValue.Length = 0 Then Throw New StartParamsException(arg, $"Valore del parametro {arg} non specificato correttamente. Esempio corretto: -tcgengroup:001")
                        Me.TimeCardGroupCode = sValue
                    Case "TCGENMONTH"
                        If Custom.FunctionalityLevel < 1 Then Throw New ArgumentException(String.Format(My.Resources.Lang.ArgumentNotAllowedInPWZCOM, arg))
                        If sValue.Length = 0 Then Throw New StartParamsException(arg, $"Valore del parametro {arg} non specificato o non corretto. Esempio corretto: -tcgenmonth:2022-08 oppure -tcgenmonth:current o ancora -tcgenmonth:-3")
                        ' Accepts exactly seven characters with a dash at index 4, such as
                        ' "2022-08", which gives the first day of that month; anything else falls
                        ' through to the other forms.
                        If sValue.Length = 7 AndAlso sValue.Substring(4, 1) = "-" AndAlso Date.TryParseExact(sValue, "yyyy-MM", New Globalization.CultureInfo("it-IT"), Globalization.DateTimeStyles.AssumeLocal, Me.TimeCardMonth) Then
                            ' OK
                        ElseIf IsNumeric(sValue) Then
                            ' A number is an offset from the first of the current month: "-3" run
                            ' in May gives 1 February, and "0" matches "current".
                            Me.TimeCardMonth = New Date(Now.Year, Now.Month, 1).AddMonths(CInt(sValue))
                        ElseIf String.Compare(sValue, "current", True) = 0 Then
                            Me.TimeCardMonth = New Date(Now.Year, Now.Month, 1)
                        ElseIf String.Compare(sValue, "previous", True) = 0 Then
                            Me.TimeCardMonth = New Date(Now.Year, Now.Month, 1).AddMonths(-1)
                        Else
                            Throw New StartParamsException(arg, $"Valore del parametro {arg} non specificato o non corretto. Esempio corretto: -tcgenmonth:2022-08 oppure -tcgenmonth:current o ancora -tcgenmonth:-3")
                        End If

                    Case "FORCEUPDATE"
                        Me.ForceUpdate = True

                    Case "?", "HELP", "H"
                        Me.Help = True
                    Case Else
                        ' Any name not listed above, including an empty one from a lone "/" or
                        ' "-", ends parsing here.
                        Throw New StartParamsException(arg, "Parametro della riga di comando " & arg & " non riconosciuto. Avviare con /? per una lista dei parametri")
                End Select
            Else
                ' An argument without a leading slash or dash is rejected, so values must be
                ' attached with a colon rather than passed as separate words.
                Throw New StartParamsException(arg, "Parametro della riga di comando " & arg & " non riconosciuto. Avviare con /? per una lista dei parametri")
            End If
        Next
    End Sub


    Public Overrides Function ToString() As String
        Dim ret As New StringBuilder

        ' Rebuilds the command line from the stored original arguments, separated by single
        ' spaces, without adding quotes around values that contain spaces.
        For Each param In Arguments
            If ret.Length > 0 Then
                ret.Append(" ")
            End If
            ret.Append(param)
        Next

        Return ret.ToString
    End Function

End Class

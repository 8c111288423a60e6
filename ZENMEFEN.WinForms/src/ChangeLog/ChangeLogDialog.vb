Namespace ChangeLog
''' <summary>
''' Shows the visible entries of a change log, all of them or those after FromVersion, in the
''' text viewer. AutoShow and AutoShowForce read the program's (entry assembly's) log.
''' </summary>
Public Class ChangeLogDialog
    Inherits Dialogs.TextDialog

    ''' <param name="FromVersion">Nothing shows every entry; otherwise only later versions.</param>
    ''' <param name="Complete">True titles the dialog as the complete log.</param>
    Public Sub New(ByVal Info As ZENMEFEN.ChangeLog.ChangeLogInfo, ByVal FromVersion As ZENMEFEN.Version, ByVal Complete As Boolean)
        MyBase.New(If(Info Is Nothing, "", Info.FilterByVersion(FromVersion, Nothing).FilterByVisible.FormattedText()),
                   If(Complete OrElse FromVersion Is Nothing, "Elenco delle modifiche", "Novità dalla versione " & FromVersion.ToString))
    End Sub

    ''' <summary>After an upgrade of the program, shows the changes since the previous version.</summary>
    Public Shared Sub AutoShow()
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        If Asm Is Nothing OrElse Not App.GetVersionUpdate(Asm).IsUpgrade Then Return
        AutoShowForce()
    End Sub

    ''' <summary>
    ''' Shows the changes since the previous version; without an upgrade in this run, the entries
    ''' of the latest version listed below the current one onwards.
    ''' </summary>
    Public Shared Sub AutoShowForce()
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        If Asm Is Nothing Then Return
        Dim Log As ZENMEFEN.ChangeLog.ChangeLogInfo = App.GetChangeLog(Asm)
        If Log Is Nothing Then Return
        Dim Update As VersionUpdateInfo = App.GetVersionUpdate(Asm)
        Dim FromVersion As ZENMEFEN.Version = Update.PreviousVersion
        If Not Update.IsUpgrade Then
            FromVersion = Nothing
            For Each Item In Log
                If Item.Version < Update.CurrentVersion AndAlso (FromVersion Is Nothing OrElse Item.Version > FromVersion) Then FromVersion = Item.Version
            Next
        End If
        Using Dlg As New ChangeLogDialog(Log, FromVersion, False)
            Dlg.ShowDialog()
        End Using
    End Sub
End Class
End Namespace

' Modal dialog that lists the available software updates and returns the user's choice through
' DialogResult. On Load it registers button images, places the form on screen and fills the title.
' For each update it appends formatted blocks to ChangelogRichTextBox: a version header, optional
' bulleted change and fix lists, and blank spacing. The download button closes with OK, the
' warn-next-time button with Cancel, and the stop-warning button with Ignore.
Imports ZENMEFEN.PELLERIACom.PWService
Friend Class UpdatesAvailableDialog
    Public Sub New(ByVal SoftwareUpdateInfo As SoftwareUpdateResultInfo)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.SoftwareUpdateInfo = SoftwareUpdateInfo
    End Sub
    ''' <summary>
    ''' Set by the constructor and read only in the Load handler.
    ''' </summary>
    Private SoftwareUpdateInfo As SoftwareUpdateResultInfo
    Private Sub UpdatesAvailableDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            UI.RegisterControl(WarnNextTimeButton, My.Resources.Clock64)
            UI.RegisterControl(DownloadAndInstallButton, My.Resources.Spunta64)
            UI.RegisterControl(StopWarningButton, My.Resources.Cancel64)
            UI.RegisterControl(UpdateAvailablePictureBox, My.Resources.Software256)
            UI.SetFormInScreen(Me)
            UI.RegisterForm(Me)
            ' TitleLabel.Tag holds a format string whose {0} is replaced by the software name.
            TitleLabel.Text = String.Format(TitleLabel.Tag, MainModule.Custom.SoftwareName)

            For Each upd In SoftwareUpdateInfo.Updates
                AddVersion(String.Format("{0}.{1}.{2}.{3}", upd.Version.Major, upd.Version.Minor, upd.Version.Revision, upd.Version.Build), upd.ReleaseDate)
                ' A Nothing or empty changelog adds no section at all, so no heading appears with
                ' nothing under it.
                If If(upd.Changelog, "") <> "" Then AddChangelog(upd.Changelog)
                If If(upd.Bugfixes, "") <> "" Then AddBugFixes(upd.Bugfixes)
                AddSpaceAfterVersion()
            Next

        Catch ex As Exception
            ' A failure stops the loop, but the blocks already appended stay in the box.
            ElabEx(ex, "Errore caricamento informazioni aggiornamento")
        Finally
            ' The box is shown in Finally, so it becomes visible even when loading failed partway.
            ChangelogRichTextBox.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' The formatting set on the selection at the end of the text applies to what AppendText adds
    ''' next, so every property must be set before its AppendText. For example, a 10 pt base font
    ''' gives a 12 pt header.
    ''' </summary>
    Private Sub AddVersion(Version As String, ReleaseDate As Date)
        With ChangelogRichTextBox
            .SelectionColor = Color.Blue
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size * 1.2F, FontStyle.Bold)
            .SelectionBullet = False
            .SelectionIndent = 0
            .AppendText("Versione " & Version)
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size * 1.2F, FontStyle.Regular)
            .SelectionColor = Color.DarkBlue
            .AppendText(" - data rilascio: " & ReleaseDate.Date.ToShortDateString & vbNewLine)
        End With
    End Sub
    Private Sub AddChangelog(Changelog As String)
        With ChangelogRichTextBox
            .SelectionColor = Color.Green
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size, FontStyle.Bold)
            .SelectionBullet = False
            ' Headings sit at indent 20 and their items at 40, which nests the items visually
            ' under the heading.
            .SelectionIndent = 20
            .AppendText("Novità:" & vbNewLine)
            .SelectionColor = Color.Black
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size, FontStyle.Regular)
            .SelectionBullet = True
            .SelectionIndent = 40
            ' Only CRLF separates items, and every piece becomes a bullet, including empty pieces
            ' between consecutive CRLFs.
            For Each line In Changelog.Split({vbCrLf}, StringSplitOptions.None)
                .AppendText(line & vbNewLine)
            Next
            ' Bullets are switched off so that the text appended next is not bulleted.
            .SelectionBullet = False
        End With
    End Sub
    Private Sub AddBugFixes(BugFixes As String)
        With ChangelogRichTextBox
            .SelectionColor = Color.DarkRed
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size, FontStyle.Bold)
            .SelectionBullet = False
            .SelectionIndent = 20
            .AppendText("Problemi risolti:" & vbNewLine)
            .SelectionColor = Color.Black
            .SelectionFont = New Font(.Font.FontFamily.Name, .Font.Size, FontStyle.Regular)
            .SelectionBullet = True
            .SelectionIndent = 40
            For Each line In BugFixes.Split({vbCrLf}, StringSplitOptions.None)
                .AppendText(line & vbNewLine)
            Next
            .SelectionBullet = False
        End With
    End Sub
    Private Sub AddSpaceAfterVersion()
        With ChangelogRichTextBox
            .SelectionColor = Color.Blue
            ' Indent is not reset here; the next AddVersion sets it back to 0.
            .SelectionFont = New Font(.Font, FontStyle.Bold)
            .SelectionBullet = False
            .AppendText(vbNewLine & vbNewLine)
        End With
    End Sub

    Private Sub DownloadAndInstallButton_Click(sender As Object, e As EventArgs) Handles DownloadAndInstallButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub WarnNextTimeButton_Click(sender As Object, e As EventArgs) Handles WarnNextTimeButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub StopWarningButton1_Click(sender As Object, e As EventArgs) Handles StopWarningButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
    End Sub
End Class

' Stand-in for the Microsoft ReportViewer WinForms control (not available here): only the members 006
' calls. RefreshReport processes the LocalReport and shows its rows in a grid.
Imports System.Windows.Forms

Public Class ReportViewer
    Inherits UserControl

    Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                    .AllowUserToDeleteRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}

    Public ReadOnly Property LocalReport As New LocalReport
    Public ReadOnly Property ServerReport As New ServerReport
    Public Property ShowCredentialPrompts As Boolean = True
    Public Property ShowDocumentMapButton As Boolean = True
    Public Property ShowParameterPrompts As Boolean = True
    Public Property ShowPromptAreaButton As Boolean = True
    Public Property ShowRefreshButton As Boolean = True
    Public Property ZoomMode As ZoomMode = ZoomMode.Percent
    Public ReadOnly Property DisplayMode As DisplayMode = DisplayMode.Normal

    Public Sub New()
        Controls.Add(Grid)
    End Sub

    Public Sub RefreshReport()
        Grid.DataSource = LocalReport.Process()
    End Sub

    Public Sub SetDisplayMode(mode As DisplayMode)
        _DisplayMode = mode
    End Sub

End Class

Public Class ServerReport
    Public Property BearerToken As String
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OracleConnectorDialogEx
    Inherits WinForms.ConnectorDialogExBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
     Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OracleConnectorDialogEx))
     Me.OracleConnector = New ZENMEFEN.Data.WinForms.OracleConnector()
     Me.SuspendLayout()
     '
     'OracleConnector
     '
     Me.OracleConnector.Dock = System.Windows.Forms.DockStyle.Fill
     Me.OracleConnector.Location = New System.Drawing.Point(0, 0)
     Me.OracleConnector.Name = "OracleConnector"
     Me.OracleConnector.RegistryPath = "SOFTWARE\devenv\Oracle"
     Me.OracleConnector.Size = New System.Drawing.Size(475, 306)
     Me.OracleConnector.TabIndex = 4
     '
     'OracleConnectorDialogEx
     '
     Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
     Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
     Me.ClientSize = New System.Drawing.Size(475, 338)
     Me.Controls.Add(Me.OracleConnector)
     Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
     Me.MaximumSize = New System.Drawing.Size(1243, 376)
     Me.MinimumSize = New System.Drawing.Size(318, 376)
     Me.Name = "OracleConnectorDialogEx"
     Me.Text = "Connessione a Oracle"
     Me.Controls.SetChildIndex(Me.OracleConnector, 0)
     Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OracleConnector As ZENMEFEN.Data.WinForms.OracleConnector
End Class

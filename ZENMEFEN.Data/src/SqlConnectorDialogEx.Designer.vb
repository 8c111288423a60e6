<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SQLConnectorDialogEx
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
     Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SQLConnectorDialogEx))
     Me.SqlConnectorControl = New ZENMEFEN.Data.WinForms.SQLConnector()
     Me.SuspendLayout()
     '
     'SqlConnectorControl
     '
     Me.SqlConnectorControl.Dock = System.Windows.Forms.DockStyle.Fill
     Me.SqlConnectorControl.Location = New System.Drawing.Point(0, 0)
     Me.SqlConnectorControl.Name = "SqlConnectorControl"
     Me.SqlConnectorControl.RegistryPath = "SOFTWARE\devenv\SQLServer"
     Me.SqlConnectorControl.Size = New System.Drawing.Size(417, 220)
     Me.SqlConnectorControl.TabIndex = 0
     '
     'SQLConnectorDialogEx
     '
     Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
     Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
     Me.ClientSize = New System.Drawing.Size(417, 252)
     Me.Controls.Add(Me.SqlConnectorControl)
     Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
     Me.MaximumSize = New System.Drawing.Size(1298, 290)
     Me.MinimumSize = New System.Drawing.Size(316, 290)
     Me.Name = "SQLConnectorDialogEx"
     Me.Text = "Connessione a SQL Server"
     Me.Controls.SetChildIndex(Me.SqlConnectorControl, 0)
     Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SqlConnectorControl As ZENMEFEN.Data.WinForms.SQLConnector
End Class

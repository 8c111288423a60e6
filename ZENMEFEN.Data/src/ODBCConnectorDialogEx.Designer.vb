<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ODBCConnectorDialogEx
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
     Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ODBCConnectorDialogEx))
     Me.OdbcConnector1 = New ZENMEFEN.Data.WinForms.ODBCConnector()
     Me.SuspendLayout()
     '
     'OdbcConnector1
     '
     Me.OdbcConnector1.Dock = System.Windows.Forms.DockStyle.Fill
     Me.OdbcConnector1.Location = New System.Drawing.Point(0, 0)
     Me.OdbcConnector1.Name = "OdbcConnector1"
     Me.OdbcConnector1.RegistryPath = "SOFTWARE\devenv\ODBC"
     Me.OdbcConnector1.Size = New System.Drawing.Size(512, 341)
     Me.OdbcConnector1.TabIndex = 5
     '
     'ODBCConnectorDialogEx
     '
     Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
     Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
     Me.ClientSize = New System.Drawing.Size(512, 373)
     Me.Controls.Add(Me.OdbcConnector1)
     Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
     Me.MaximumSize = New System.Drawing.Size(1278, 809)
     Me.MinimumSize = New System.Drawing.Size(306, 272)
     Me.Name = "ODBCConnectorDialogEx"
     Me.Text = "Connessione ODBC"
     Me.Controls.SetChildIndex(Me.OdbcConnector1, 0)
     Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OdbcConnector1 As ZENMEFEN.Data.WinForms.ODBCConnector
End Class

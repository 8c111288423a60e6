<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SQLiteConnectorDialogEx
    Inherits ZENMEFEN.Data.WinForms.ConnectorDialogExBase

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SQLiteConnectorDialogEx))
        Me.SqLiteConnector1 = New ZENMEFEN.Data.WinForms.SQLiteConnector()
        Me.SuspendLayout()
        '
        'SqLiteConnector1
        '
        Me.SqLiteConnector1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SqLiteConnector1.Location = New System.Drawing.Point(0, 0)
        Me.SqLiteConnector1.Name = "SqLiteConnector1"
        Me.SqLiteConnector1.RegistryPath = "SOFTWARE\devenv\SQLite"
        Me.SqLiteConnector1.Size = New System.Drawing.Size(494, 139)
        Me.SqLiteConnector1.TabIndex = 5
        '
        'SQLiteConnectorDialogEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 171)
        Me.Controls.Add(Me.SqLiteConnector1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1278, 209)
        Me.MinimumSize = New System.Drawing.Size(306, 209)
        Me.Name = "SQLiteConnectorDialogEx"
        Me.Text = "Connessione a SQLite"
        Me.Controls.SetChildIndex(Me.SqLiteConnector1, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SqLiteConnector1 As ZENMEFEN.Data.WinForms.SQLiteConnector
End Class

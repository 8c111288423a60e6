''' <summary>
''' Members for a message-box dialog: buttons, default button, icon, text and title are set as
''' MessageBox-style properties, PrepareDialog adapts it to an owner, and ShowDialog returns a
''' DialogResult.
''' </summary>
Interface IMessageBox
  Property DlgButtons() As System.Windows.Forms.MessageBoxButtons
  Property DlgDefaultButton() As System.Windows.Forms.MessageBoxDefaultButton
  Property DlgIcon() As System.Windows.Forms.MessageBoxIcon
  Property DlgText() As String
  Property DlgTitle() As String
  Sub PrepareDialog(ByVal Owner As System.Windows.Forms.IWin32Window)
  Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
  Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
  Sub Dispose()
End Interface

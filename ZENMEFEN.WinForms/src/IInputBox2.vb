''' <summary>
''' Members for a text-input dialog: a caller sets the prompt, title, options and starting text,
''' prepares the dialog for an owner, shows it modally and reads the entered text from DlgResult.
''' </summary>
Interface IInputBox2
  Property DlgPrompt() As String
  Property DlgTitle() As String
  Property DlgOptions() As InputBox2Options
  Property DlgResult() As String
  Sub PrepareDialog(ByVal Owner As System.Windows.Forms.IWin32Window)
  Sub Dispose()
  Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
  Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
End Interface

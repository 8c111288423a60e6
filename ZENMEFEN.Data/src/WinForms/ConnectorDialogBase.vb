' Presents a connection form as a CommonDialog, so callers use ShowDialog and then read the plain
' and encrypted connection strings. RunDialog obtains the form from OnCreateDialogEx, which
' derived dialogs must override. It reads both strings from the form's connector control only on
' OK, clears them otherwise, and disposes the form in every case.
Imports System.Windows.Forms

Namespace WinForms
Public Class ConnectorDialogBase
    Inherits CommonDialog

    Private pConnectionString As String = ""
    Private pEncryptedConnectionString As String = ""

    Friend Overridable Function OnCreateDialogEx() As ConnectorDialogExBase
        Throw New ApplicationException("CreateDialogEx() not implemented!")
    End Function

    Public Overrides Sub Reset()
        pConnectionString = ""
        pEncryptedConnectionString = ""
    End Sub

    Protected Overrides Function RunDialog(ByVal hwndOwner As System.IntPtr) As Boolean
        ' Starts as Nothing so that the Finally block disposes only a form that was actually
        ' created.
        Dim Fr As ConnectorDialogExBase = Nothing

        Try
            Fr = OnCreateDialogEx()
            If Fr.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Both strings are read while the form is still alive, before Finally disposes it
                ' and its connector control.
                pConnectionString = Fr.ConnectorControl.ConnectionString(False)
                pEncryptedConnectionString = Fr.ConnectorControl.ConnectionString(True)
                Return True
            Else
                ' On cancel both strings are cleared, so values from an earlier successful run do
                ' not survive.
                pConnectionString = ""
                pEncryptedConnectionString = ""
                Return False
            End If
        Finally
            If Fr IsNot Nothing Then
                Fr.Dispose()
            End If
        End Try
    End Function

    Public Shared Function GetDecryptedConnectionString(ByVal EncryptedConnectionString As String) As String
        Return Crypt.DecryptAll(EncryptedConnectionString)
    End Function

    Public ReadOnly Property ConnectionString() As String
        Get
            Return pConnectionString
        End Get
    End Property

    Public ReadOnly Property EncryptedConnectionString() As String
        Get
            Return pEncryptedConnectionString
        End Get
    End Property

End Class

End Namespace

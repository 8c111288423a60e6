Namespace Localization
    ''' <summary>Exception used when a specified key is not found by XSlator</summary>
    ''' <remarks></remarks>
    Public Class XSlatorKeyNotFoundException
        Inherits Exception
        ''' <summary>Exception used when a specified key is not found by XSlator</summary>
        ''' <param name="CurrentUsedFilename">The filename of the language file</param>
        ''' <param name="Key">The desired key</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal CurrentUsedFilename As String, ByVal Key As String)
            ' If(Key, "<NULL>") keeps the message readable when the key is Nothing. The file name
            ' and key are also kept as fields for handlers.
            MyBase.New("Language resource with key """ & If(Key, "<NULL>") & """ not found in language file " & CurrentUsedFilename)
            Me.CurrentUsedFilename = CurrentUsedFilename
            Me.Key = Key
        End Sub
        ''' <summary>The filename of the language file</summary>
        ''' <remarks></remarks>
        Public ReadOnly CurrentUsedFilename As String
        ''' <summary>The desired key</summary>
        ''' <remarks></remarks>
        Public ReadOnly Key As String
    End Class
    ''' <summary>Generic XSlator exception</summary>
    ''' <remarks></remarks>
    Public Class XSlatorException
        Inherits Exception
        ''' <summary>Generic XSlator exception</summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal Message As String)
            ' XSlator throws this exception, for example when the base file does not exist.
            MyBase.New(Message)
        End Sub
        ''' <summary>Generic XSlator exception</summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
            MyBase.New(Message, InnerException)
        End Sub
    End Class

End Namespace

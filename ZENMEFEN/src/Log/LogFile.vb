' Writes log text to a file through a StreamWriter that appends in UTF-8, creating the stream
' lazily on the first write. The WriteMode setter controls the stream's lifetime: Performance
' opens it at once and leaves buffering to the writer until Flush or Close, while SecureWrite
' closes any open stream and flushes after every write. OnWrite, OnFlush and OnClose are the hooks
' LogBase calls from its Write, Flush, Close, Enabled and Dispose paths.
Namespace Log

    Public Class LogFile
        Inherits LogBase

        Public Enum WriteModeEnum
            SecureWrite = 1
            Performance = 0
        End Enum

#Region "Properties"
        Protected pFilename As String
        Public Property Filename() As String
            Get
                Return pFilename
            End Get
            Set(ByVal Value As String)
                pFilename = Value
            End Set
        End Property

        Protected pWriteMode As WriteModeEnum = WriteModeEnum.SecureWrite
        Public Property WriteMode() As WriteModeEnum
            Get
                Return pWriteMode
            End Get
            Set(ByVal Value As WriteModeEnum)
                pWriteMode = Value
                ' Switching to SecureWrite flushes and closes the open stream; the next OnWrite
                ' reopens the file in append mode.
                Select Case Value
                    Case WriteModeEnum.Performance
                        If pStream Is Nothing Then
                            SHA.EnsurePathExists(pFilename)
                            pStream = New System.IO.StreamWriter(pFilename, True, System.Text.Encoding.UTF8)
                        End If
                    Case Else
                        If pStream IsNot Nothing Then
                            pStream.Flush()
                            pStream.Close()
                            pStream = Nothing
                        End If
                End Select
            End Set
        End Property

        Protected pStream As System.IO.StreamWriter
#End Region

#Region "New"
        Public Sub New(ByVal Filename As String)
            MyClass.New(Filename, WriteModeEnum.SecureWrite)
        End Sub
        ''' <summary>
        ''' pFilename must be set before assigning WriteMode, because the Performance branch of the
        ''' setter opens the file right away.
        ''' </summary>
        Public Sub New(ByVal Filename As String, ByVal WriteMode As WriteModeEnum)
            MyBase.New()
            pFilename = Filename
            Me.WriteMode = WriteMode
        End Sub

        Public Sub New(ByVal Filename As String, ByVal WriteMode As WriteModeEnum, ByVal Options As LogItemOptionsStructure)
            MyClass.New(Filename, WriteMode)
            ' Replaces the options built by LogBase's constructor, so it has to come after the
            ' chained constructor call.
            pItemOptions = Options
        End Sub
#End Region

        Protected Overrides Sub OnWrite(ByVal Text As String)
            If pStream Is Nothing Then
                SHA.EnsurePathExists(pFilename)
                pStream = New System.IO.StreamWriter(pFilename, True, System.Text.Encoding.UTF8)
            End If
            pStream.Write(Text)
            ' In SecureWrite mode each entry is flushed to the file before OnWrite returns.
            If WriteMode = WriteModeEnum.SecureWrite Then OnFlush()
        End Sub
        Protected Overrides Sub OnFlush()
            If pStream IsNot Nothing Then
                pStream.Flush()
            End If
        End Sub
        Protected Overrides Sub OnClose()
            If pStream IsNot Nothing Then
                pStream.Flush()
                pStream.Close()
                pStream.Dispose()
                ' Clearing the field lets a later write reopen the file, for example after Enabled
                ' is set back to True.
                pStream = Nothing
            End If
        End Sub

    End Class

End Namespace

''' <summary>
''' Eccezione sollevata quando si rileva una chiamata cross-thread incontrollata
''' </summary>
Public Class DatamasterCrossThreadCallException : Inherits Exception
  Private ReadOnly Datamaster As DataMaster
  Private ReadOnly OwningThread As Threading.Thread
  Private ReadOnly UsedThread As Threading.Thread
  ''' <summary>
  ''' Uses "Thread #" plus the managed thread id when the thread name is Nothing or empty, so an
  ''' unnamed thread with id 7 shows as "Thread #7".
  ''' </summary>
  Private Shared Function GetThreadDescr(ByVal T As Threading.Thread) As String
    If T.Name Is Nothing OrElse T.Name = "" Then Return "Thread #" & T.ManagedThreadId Else Return T.Name
  End Function
  Friend Sub New(ByVal DM As DataMaster, ByVal OrigThread As Threading.Thread, ByVal UsedThread As Threading.Thread)
    ' Builds the message from the DataMaster's name in double quotes and both thread descriptions,
    ' then passes everything to the four-argument constructor.
    Me.New(DM, OrigThread, UsedThread, "Chiamata cross-thread rilevata in Datamaster " & Chr(34) & DM.Name & Chr(34) & _
      ". Thread di appartenenza: " & GetThreadDescr(OrigThread) & ", thread utilizzato: " & GetThreadDescr(UsedThread))
  End Sub
  Friend Sub New(ByVal DM As DataMaster, ByVal OwningThread As Threading.Thread, ByVal UsedThread As Threading.Thread, ByVal Message As String)
    MyBase.New(Message)
    Datamaster = DM
    Me.OwningThread = OwningThread
    Me.UsedThread = UsedThread
  End Sub
End Class

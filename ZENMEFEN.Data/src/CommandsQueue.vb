''' <summary>
''' Commands waiting for DataMaster.ExecuteCommandsQueue, run in the order they were queued.
''' </summary>
Public Class CommandsQueue
    Inherits Queue(Of IDbCommand)
    Implements ICloneable

    Public Sub New()
    End Sub

    Public Sub New(Commands As IEnumerable(Of IDbCommand))
        MyBase.New(Commands)
    End Sub

    ''' <summary>
    ''' A shallow copy: the same command objects in the same order.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New CommandsQueue(Me)
    End Function
End Class

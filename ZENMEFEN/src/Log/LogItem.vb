' Holds one in-memory log entry: its time, a category index into its owning MemoryLog's Categories
' list, and its text. ToString renders the entry with that MemoryLog's ItemOptions, so the owner's
' current settings apply whenever the entry is shown.
Namespace Log


#Region "MemoryLog (and supporting types)"

    Public Structure LogItem
        Public DateTime As DateTime
        Public Category As Integer
        Public Text As String

        Public ReadOnly MemoryLog As MemoryLog

        Public Sub New(ByVal MemoryLog As MemoryLog, ByVal Category As Integer, ByVal Text As String)
            ' The category must be a valid index into MemoryLog.Categories at creation, e.g. 0 to
            ' 2 for three categories; Now stamps the creation time.
            If Not (Category >= 0 And Category < MemoryLog.Categories.Count) Then
                Throw New ArgumentOutOfRangeException("Category", "Category must be between 0 and " & MemoryLog.Categories.Count - 1)
            End If
            Me.MemoryLog = MemoryLog
            Me.DateTime = Now
            Me.Category = Category
            Me.Text = Text
        End Sub

        Public Overrides Function ToString() As String
            If MemoryLog.ItemOptions.AddHeader Then
                Return String.Format("{0:" & MemoryLog.ItemOptions.DateFormat & "} ({1}) {2}", Me.DateTime, Me.CategoryText, Me.Text)
            Else
                Return String.Format("{0}: {1}", Me.CategoryText, Me.Text)
            End If
        End Function

        ''' <summary>
        ''' Category is a public field that can change after construction, so an out-of-range index
        ''' shows as "Unknown (n)" instead of failing.
        ''' </summary>
        Public ReadOnly Property CategoryText() As String
            Get
                If Category >= 0 AndAlso Category < MemoryLog.Categories.Count Then
                    Return MemoryLog.Categories.Item(Category)
                Else
                    Return "Unknown (" & Category & ")"
                End If
            End Get
        End Property
    End Structure

#End Region

End Namespace

Imports System.Collections.Concurrent

Namespace Log
    ''' <summary>
    ''' Implementa un semplice log in memoria, capace di conservare un certo numero di elementi, e opzionalmente
    ''' un numero massimo di elementi da conservare
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MemoryLog
        Inherits LogBase

#Region " Definizioni pubbliche "

        ''' <summary>
        ''' Argomenti che vengono passati all'evento "ItemWrited"
        ''' </summary>
        ''' <remarks></remarks>
        Public Class LogItemEventArgs
            Inherits EventArgs

            ' L'elemento scritto
            Public ReadOnly Item As LogItem

            Public Sub New(ByVal Item As LogItem)
                Me.Item = Item
            End Sub

        End Class

#End Region
        ' L'elenco degli elementi di log
        Protected pItems As List(Of LogItem) = New List(Of LogItem)
        ''' <summary>
        ''' Index 0 is "Generic", added by the constructor, and categories are addressed by their
        ''' index.
        ''' </summary>
        Protected pCategories As List(Of String) = New List(Of String)
        ' Il massimo numero di elementi che mantengo in memori
        Protected pMaxItems As Integer

#Region " Meccanismo di notifica per eventi interessanti "

        Public Event FirstItemRemoving(ByVal sender As Object, ByVal e As LogItemEventArgs)
        Public Event FirstItemRemoved(ByVal sender As Object, ByVal e As LogItemEventArgs)
        Public Event ItemWrited(ByVal sender As Object, ByVal e As LogItemEventArgs)

#End Region

        ''' <summary>
        ''' Keeps at most 100 items unless told otherwise.
        ''' </summary>
        Public Sub New()
            Me.New(100, True)
        End Sub

        Public Sub New(ByVal MaxItems As Integer)
            Me.New(MaxItems, True)
        End Sub

        Public Sub New(ByVal MaxItems As Integer, ByVal Enabled As Boolean)
            MyBase.New(Enabled)
            pMaxItems = MaxItems
            pCategories.Add("Generic")
        End Sub

#Region " Proprietà di accesso alla collezione degli elementi salvati "

        ''' <summary>
        ''' Lowering the limit trims the oldest items at once, raising both removal events for each
        ''' one.
        ''' </summary>
        Public Overridable Property MaxItems() As Integer
            Get
                Return pMaxItems
            End Get
            Set(ByVal value As Integer)
                pMaxItems = value
                ' Cancella tutti gli elementi in eccesso
                Do While pItems.Count > pMaxItems
                    Me.RemoveFirstItem()
                Loop
            End Set
        End Property

        Public Overridable ReadOnly Property Items() As List(Of LogItem)
            Get
                Return pItems
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return pItems.Count
            End Get
        End Property

        Public ReadOnly Property Categories() As List(Of String)
            Get
                Return pCategories
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Items keep the raw text, because time and category are stored on the LogItem itself.
        ''' </summary>
        Protected Overrides Function GetBufferToWrite(ByVal Level As LogEventLevel, ByVal Text As String) As String
            Return Text
        End Function

        Protected Overrides Function GetBufferToWrite(ByVal Level As LogEventLevel, ByVal Text As String, ByVal AddHeader As Boolean, ByVal AddCRLF As Boolean) As String
            Return Text
        End Function

        Protected Overridable Sub OnFirstItemRemoving(ByVal Item As LogItem)
            RaiseEvent FirstItemRemoving(Me, New LogItemEventArgs(Item))
        End Sub

        Protected Overridable Sub OnFirstItemRemoved(ByVal Item As LogItem)
            RaiseEvent FirstItemRemoved(Me, New LogItemEventArgs(Item))
        End Sub

        ''' <summary>
        ''' Removing sees the item still at index 0, and Removed sees it already gone. An empty list
        ''' raises nothing.
        ''' </summary>
        Protected Overridable Sub RemoveFirstItem()
            Dim CurrItem As LogItem

            If pItems.Count > 0 Then
                ' Prende l'item corrente
                CurrItem = pItems(0)
                Me.OnFirstItemRemoving(CurrItem)
                ' Rimuove il primo item
                pItems.RemoveAt(0)
                Me.OnFirstItemRemoved(CurrItem)
            End If
        End Sub

        Protected Overrides Sub OnWrite(ByVal Text As String)
            Me.OnWrite(New LogItem(Me, 0, Text))
        End Sub

        ''' <summary>
        ''' The item is added before trimming, so the oldest entries go first and Count is at
        ''' MaxItems or below on return. With MaxItems 0, each new item is added and removed at
        ''' once, raising both removal events for it.
        ''' </summary>
        Protected Overridable Overloads Sub OnWrite(ByVal Item As LogItem)
            pItems.Add(Item)
            Do While pItems.Count > pMaxItems
                Me.RemoveFirstItem()
            Loop
        End Sub

        ''' <summary>
        ''' Handlers of ItemWrited receive a new LogItem, not the instance stored in Items.
        ''' </summary>
        Protected Overridable Sub OnWriteInternal(ByVal Category As Integer, ByVal Text As String)
            ' Scrive un oggetto LogItem
            Dim Item As LogItem = New LogItem(Me, Category, Text)
            Me.OnWrite(Item)

            ' Scrive il testo in chiaro (non lo scrivo prima, vista la possibilità che la funzione sia sovrascritta
            ' e l'oggetto passato sia "censurato"
            Me.OnItemWritten(New LogItem(Me, Category, Text))
        End Sub

        Protected Overloads Overrides Sub OnItemWritten(ByVal Text As String)
            OnItemWritten(New LogItem(Me, 0, Text))
        End Sub

        Protected Overridable Overloads Sub OnItemWritten(ByVal Item As LogItem)
            ' Questo evento VIENE chiamato per ogni item effettivamente scritto su log e NON viene lanciato
            ' se l'item non è abilitato
            RaiseEvent ItemWrited(Me, New LogItemEventArgs(Item))
        End Sub

        ''' <summary>
        ''' Category is not checked against Categories here.
        ''' </summary>
        Public Overridable Overloads Sub Write(ByVal Category As Integer, ByVal Text As String)
            Me.OnWriteInternal(Category, Text)
        End Sub

        ''' <summary>
        ''' Restituisce tutti gli item appartenenti a una certa categoria
        ''' </summary>
        ''' <param name="Category">La categoria richiesta, -1 per tutte le categorie</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function GetItems(ByVal Category As Integer) As List(Of LogItem)
            Dim li As LogItem
            Dim Target As List(Of LogItem) = New List(Of LogItem)

            ' -1 selects every category. With only the default "Generic" category, the valid
            ' values are -1 and 0.
            If Category < -1 Or Category >= pCategories.Count Then
                Throw New ArgumentOutOfRangeException("Category", "Category must be between -1 and " & pCategories.Count - 1)
            End If

            For Each li In pItems
                If li.Category = Category OrElse Category = -1 Then
                    ' Sono nella stessa categoria o richiesta di tutte
                    Target.Add(li)
                End If
            Next

            Return Target
        End Function

        ''' <summary>
        ''' FileMode.Create replaces any existing file, and FileShare.None keeps others from opening
        ''' it until the streams are closed.
        ''' </summary>
        Public Overridable Sub Save(ByVal Filename As String)
            Dim fs As IO.FileStream = Nothing
            Dim ts As IO.StreamWriter = Nothing
            Dim li As LogItem

            Try

                ' Crea il file, e crea lo stream di scrittura
                fs = New IO.FileStream(Filename, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                ts = New IO.StreamWriter(fs)

                For Each li In pItems
                    ' In a custom format "/" becomes the culture's date separator, so saved dates
                    ' depend on the current culture.
                    ts.WriteLine(li.DateTime.ToString("dd/MM/yyyy HH.mm.ss") & ": " & li.CategoryText)
                    ts.WriteLine(li.Text)
                    ts.WriteLine("-------------------------------------------")
                Next

                ' Scrive tutto il buffer nello stream
                ts.Flush()
                ' Scrive tutto il buffer nel file
                fs.Flush()

            Finally
                If ts IsNot Nothing Then
                    ts.Close()
                    ts = Nothing
                End If
                If fs IsNot Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try

        End Sub

        Protected Overrides Sub OnFlush()
            ' Non faccio nulla, non ho punti di buffer intermedio
        End Sub

        Protected Overrides Sub OnClose()
            ' Non faccio nulla, non devo rilasciare alcuna risorsa
        End Sub

    End Class
End Namespace

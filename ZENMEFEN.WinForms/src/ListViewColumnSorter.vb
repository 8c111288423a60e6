Imports System.Collections
Imports System.Windows.Forms

''' <summary> 
''' Questa classe è destinata ad essere usata con un controllo ListView
''' per l'implementazione dell'ordinamento delle colonne.
''' </summary> 
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    ' Dichiarazione delle variabili
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    ''' <summary>
    ''' CaseInsensitiveComparer created with no arguments follows the current thread culture.
    ''' </summary>
    Private ObjectCompare As CaseInsensitiveComparer


    ''' <summary> 
    ''' Costruttore del ColumnSorter
    ''' </summary> 
    Public Sub New()
        ' Inizializzazione della colonna a '0' (prima colonna)
        ColumnToSort = 0

        ' Inizializzazione dell'ordine inizialmente a 'none' 
        OrderOfSort = SortOrder.None

        ' Inizializzazione dell'oggetto CaseInsensitiveComparer 
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ''' <summary> 
    ''' Restituisce i risultati della comparazione delle stringhe 
    ''' tra le colonne determinate (x,y) di tipo Object.
    ''' </summary> 
    ''' <returns>Il risultato della comparazione. "0" se sono uguali, "negativo" se x<y e "positivo" se x>y</returns> 
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Compares sub-item text only, so "10" sorts before "9". Both items need a sub-item at
        ' SortColumn.
        Dim compareResult As Integer
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        ' Conversione dei dati a ListViewItem
        listviewX = CType(x, ListViewItem)
        ' The cast fails on anything that is not a ListViewItem.
        listviewY = CType(y, ListViewItem)

        ' Comparazione del testo della sottovoce
        compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, _
                                              listviewY.SubItems(ColumnToSort).Text)

        ' Calcolo del valore restituito basato sulla comparazione tra
        ' le voci (ascendente o discendente)
        If (OrderOfSort = SortOrder.Ascending) Then
            ' Comparazione ascendente
            ' Io ho già calcolato la comparazione tra X e Y, 
            ' ovvero il valore restituito
            Return compareResult
        ElseIf (OrderOfSort = SortOrder.Descending) Then
            ' Comparazione discendente
            ' Io ho già calcolato la comparazione tra X e Y, 
            ' ma devo restituire il valore opposto
            Return (-compareResult)
        Else
            ' Return '0' per indicare che sono uguali
            Return 0
        End If
    End Function

    ''' <summary> 
    ''' Ottiene o imposta il numero della colonna che sarà/è ordinata.
    ''' </summary> 
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ' Only the value is stored. Rows are reordered only when the ListView sorts again.
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ''' <summary> 
    ''' Ottiene o imposta l'ordine di ordinamento.
    ''' </summary> 
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            ' With SortOrder.None, Compare returns 0 for every pair, so no order is imposed.
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

End Class

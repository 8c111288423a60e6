' Shows a grid of Rows by Columns bordered labels that the user toggles on and off by clicking.
' The on/off state of every cell lives in one Boolean array in row-major order, so the cell at
' column c and row r is at index r * Columns + c. Each label stores that index in its Tag, and
' every lookup, repaint and resize finds its cell through the Tag. Changing Rows or Columns, and
' the Load event, rebuild the grid through CreateMatrix, which discards all labels and clears
' every selection. A click flips a cell, repaints it and raises EtkSelectedChanged; the indexers
' and AllSelected change cells without raising it.
Imports System.ComponentModel
Imports ZENMEFEN.Data
Imports ZENMEFEN.Drawing2
Imports System.Windows.Forms

Public Class EtkSelector
    ''' <summary>
    ''' Carries the cell a click changed: its zero-based row and column, derived from the label
    ''' index, and its state after the toggle. The constructor takes the row first, while the
    ''' two-argument IsEtkSelected indexer takes the column first.
    ''' </summary>
    Public Class EtkSelectedChangedEventArgs
        Inherits EventArgs

        Private ReadOnly Row As Integer
        Private ReadOnly Column As Integer
        Private ReadOnly IsSelected As Boolean

        Public Sub New(ByVal Row As Integer, ByVal Column As Integer, ByVal IsSelected As Boolean)
            Me.Row = Row
            Me.Column = Column
            Me.IsSelected = IsSelected
        End Sub
        Public ReadOnly Property EtkRow() As Integer
            Get
                Return Row
            End Get
        End Property
        Public ReadOnly Property EtkColumn() As Integer
            Get
                Return Column
            End Get
        End Property
        Public ReadOnly Property EtkIsSelected() As Boolean
            Get
                Return IsSelected
            End Get
        End Property
    End Class
    Public Delegate Sub EtkSelectedChangedEventHandler(ByVal sender As Object, ByVal e As EtkSelectedChangedEventArgs)
    ''' <summary>
    ''' Raised only from OnEtkClick, after the flag has been flipped and the label repainted, so
    ''' handlers that read IsEtkSelected see the new value.
    ''' </summary>
    Public Event EtkSelectedChanged As EtkSelectedChangedEventHandler

    ''' <summary>
    ''' GetEtkColor also returns this color in design mode, before the grid exists and for indices
    ''' outside the state array.
    ''' </summary>
    Private pEtkColor As Color = Color.FromArgb(128, 128, 50)
    ''' <summary>
    ''' Ottiene o imposta il colore di sfondo delle etichette non selezionate
    ''' </summary>
    <Browsable(True), Description("Colore di sfondo delle etichette non selezionate"), Category("Etichette"), DefaultValue(GetType(Color), "{128,128,50}")> Public Property EtkColor() As Color
        Get
            Return pEtkColor
        End Get
        Set(ByVal Value As Color)
            Dim k As Integer = 0
            pEtkColor = Value
            ' Each child control is cast to Label, so the control must hold only the generated
            ' labels. Each label's color is recomputed from its Tag, so selected cells keep the
            ' selected color.
            For Each lbl As Label In Me.Controls
                k = CInt(lbl.Tag)
                lbl.BackColor = GetEtkColor(k)
                k += 1
            Next
        End Set
    End Property
    Private pEtkSelectedColor As Color = Color.FromArgb(255, 255, 200)
    ''' <summary>
    ''' Ottiene o imposta il colore di sfondo delle etichette selezionate
    ''' </summary>
    <Browsable(True), Description("Colore di sfondo delle etichette selezionate"), Category("Etichette"), DefaultValue(GetType(Color), "{255,255,200}")> Public Property EtkSelectedColor() As Color
        Get
            Return pEtkSelectedColor
        End Get
        Set(ByVal Value As Color)
            Dim k As Integer = 0
            pEtkSelectedColor = Value
            ' Same repaint as EtkColor: every label is recolored from its own selection state
            ' rather than set to the new color.
            For Each lbl As Label In Me.Controls
                k = CInt(lbl.Tag)
                lbl.BackColor = GetEtkColor(k)
                k += 1
            Next
        End Set
    End Property

    Private pColumns As Integer = 2
    ''' <summary>
    ''' Ottiene o imposta il numero di colonne di etichette
    ''' </summary>
    <Browsable(True), Description("Numero di colonne di etichette"), Category("Etichette"), DefaultValue(2)> Public Property Columns() As Integer
        Get
            Return pColumns
        End Get
        Set(ByVal value As Integer)
            ' Any new count rebuilds the grid immediately, and all selections are lost because
            ' CreateMatrix reallocates the state array.
            pColumns = value
            CreateMatrix()
        End Set
    End Property
    Private pRows As Integer = 6
    ''' <summary>
    ''' Ottiene o imposta il numero di righe di etichette
    ''' </summary>
    <Browsable(True), Description("Numero di righe di etichette"), Category("Etichette"), DefaultValue(6)> Public Property Rows() As Integer
        Get
            Return pRows
        End Get
        Set(ByVal value As Integer)
            ' As with Columns, the grid is rebuilt and every selection is reset.
            pRows = value
            CreateMatrix()
        End Set
    End Property

    ''' <summary>
    ''' Size of one cell in pixels, kept fractional so the cells share the control's size. Only the
    ''' Resize handler sets these values, and CreateMatrix calls it first.
    ''' </summary>
    Private pEtkW, pEtkH As Single

    ''' <summary>
    ''' Nothing until the first CreateMatrix; after that it holds exactly Columns * Rows flags, all
    ''' False after each rebuild.
    ''' </summary>
    Private pSelectedEtk() As Boolean

    ''' <summary>
    ''' Maps (Column, Row) to index Row * Columns + Column, so with 2 columns the cell at column 1,
    ''' row 3 is index 7. The getter reports True when the grid is not built or the index is past
    ''' its end. The setter writes the array directly.
    ''' </summary>
    Default Property IsEtkSelected(ByVal Column As Integer, ByVal Row As Integer) As Boolean
        Get
            If pSelectedEtk Is Nothing OrElse pSelectedEtk.Length < Row * pColumns + Column + 1 Then
                Return True
            Else
                Return pSelectedEtk(Row * pColumns + Column)
            End If
        End Get
        Set(ByVal value As Boolean)
            pSelectedEtk(Row * pColumns + Column) = value
            ' The label is found by its Tag; if none matches, only the flag changes. The repaint
            ' uses the resting color, not the hover color.
            Dim lbl As Label = GetEtkLabel(Column, Row)
            If lbl IsNot Nothing Then
                lbl.BackColor = GetEtkColor(CInt(lbl.Tag))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reached through Me(u) in AllSelected. Unlike the column/row getter, this getter has no
    ''' fallback and relies on the array's own bounds.
    ''' </summary>
    Default Property IsEtkSelected(ByVal Index As Integer) As Boolean
        Get
            Return pSelectedEtk(Index)
        End Get
        Set(ByVal value As Boolean)
            pSelectedEtk(Index) = value
            Dim lbl As Label = GetEtkLabel(Index)
            If lbl IsNot Nothing Then
                lbl.BackColor = GetEtkColor(CInt(lbl.Tag))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Linear search for the label whose Tag equals the row-major index. It returns Nothing when no
    ''' label matches, so callers check the result.
    ''' </summary>
    Private Function GetEtkLabel(ByVal Column As Integer, ByVal Row As Integer) As Label
        Dim k As Integer = Column + Row * pColumns
        For Each lbl As Label In Me.Controls
            If lbl.Tag = k Then
                Return lbl
            End If
        Next
        Return Nothing
    End Function
    Private Function GetEtkLabel(ByVal Index As Integer) As Label
        For Each lbl As Label In Me.Controls
            If lbl.Tag = Index Then
                Return lbl
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Picks a cell's resting color. In design mode, before the grid exists, or for an index
    ''' outside the array, it returns the unselected color. Otherwise it chooses by the cell's flag.
    ''' </summary>
    Private Function GetEtkColor(ByVal Index As Integer) As Color
        If Me.DesignMode OrElse pSelectedEtk Is Nothing Then
            Return pEtkColor
        ElseIf Index < 0 Or Index >= pSelectedEtk.Length Then
            Return pEtkColor
        End If
        Return IIf(pSelectedEtk(Index), pEtkSelectedColor, pEtkColor)
    End Function

    Private Sub CreateMatrix()
        Dim lbl As Label
        Dim c, r, p As Integer
        p = 0
        ' Recomputes the cell size for the current counts before any label is placed, because
        ' PosEtk reads pEtkW and pEtkH.
        EtkSelector_Resize(Me, New System.EventArgs)
        For Each lbl In Me.Controls
            RemoveHandler lbl.MouseEnter, AddressOf OnEtkMouseEnter
            RemoveHandler lbl.MouseLeave, AddressOf OnEtkMouseLeave
            RemoveHandler lbl.Click, AddressOf OnEtkClick
        Next
        ' Clear only detaches the labels, so they are first copied out and then disposed one by
        ' one.
        Dim oldEtks(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(oldEtks, 0)
        Me.Controls.Clear()
        For Each oldEtk As Control In oldEtks
            oldEtk.Dispose()
        Next
        ' Reallocation leaves every flag False. With 3 columns and 4 rows the indices run from 0
        ' to 11.
        ReDim pSelectedEtk(pColumns * pRows - 1)
        For r = 0 To pRows - 1
            For c = 0 To pColumns - 1
                lbl = New Label
                lbl.BorderStyle = BorderStyle.FixedSingle
                PosEtk(lbl, c, r)
                lbl.TextAlign = ContentAlignment.MiddleCenter
                ' Captions are 1-based, while Tag keeps the 0-based index used by every lookup.
                lbl.Text = p + 1
                lbl.ForeColor = Me.ForeColor
                lbl.BackColor = pEtkColor
                lbl.Tag = p
                lbl.Font = Me.Font
                AddHandler lbl.MouseEnter, AddressOf OnEtkMouseEnter
                AddHandler lbl.MouseLeave, AddressOf OnEtkMouseLeave
                AddHandler lbl.Click, AddressOf OnEtkClick
                Me.Controls.Add(lbl)
                p += 1
            Next
        Next
    End Sub
    Private Sub EtkSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateMatrix()
    End Sub

    ''' <summary>
    ''' Reaches labels already in the grid; labels created later copy Me.Font in CreateMatrix.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
            For Each lbl As Label In Controls
                lbl.Font = value
            Next
        End Set
    End Property
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value
            For Each lbl As Label In Controls
                lbl.ForeColor = value
            Next
        End Set
    End Property

    Private Sub OnEtkMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbl As Label = sender
        ' Hover look: the resting color for the cell's current state is passed with factor 1.5 to
        ' Drawing2.Colors.ChangeBrightness.
        lbl.BackColor = Drawing2.Colors.ChangeBrightness(GetEtkColor(CInt(lbl.Tag)), 1.5F)
    End Sub
    Private Sub OnEtkMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbl As Label = sender
        lbl.BackColor = GetEtkColor(CInt(lbl.Tag))
    End Sub
    Private Sub OnEtkClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim k As Integer = DirectCast(sender, Label).Tag
        pSelectedEtk(k) = Not pSelectedEtk(k)
        ' Repaints with the hover color for the new state, because the pointer is still over the
        ' label after the click.
        OnEtkMouseEnter(sender, e)
        ' Row and column come back from the index: with 2 columns, index 5 gives row 5 \ 2 = 2 and
        ' column 5 Mod 2 = 1.
        RaiseEvent EtkSelectedChanged(Me, New EtkSelectedChangedEventArgs(k \ pColumns, k Mod pColumns, pSelectedEtk(k)))
    End Sub

    Private Sub EtkSelector_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Floating-point division, so cells may be fractional in size and are rounded only when a
        ' label is placed.
        pEtkW = Me.Width / pColumns
        pEtkH = Me.Height / pRows

        Dim lbl As Label
        Dim k As Integer
        For Each lbl In Me.Controls
            ' Existing labels are moved according to their Tag index, so a resize repositions
            ' cells without rebuilding them.
            k = lbl.Tag
            PosEtk(lbl, k)
        Next
    End Sub

    Private Sub PosEtk(ByVal LBL As Label, ByVal Index As Integer)
        ' Inverse of Row * Columns + Column.
        PosEtk(LBL, Index Mod pColumns, Index \ pColumns)
    End Sub
    Private Sub PosEtk(ByVal LBL As Label, ByVal Column As Integer, ByVal Row As Integer)
        Dim x(1), y(1) As Single
        x(0) = Column * pEtkW : y(0) = Row * pEtkH
        x(1) = (Column + 1) * pEtkW : y(1) = (Row + 1) * pEtkH
        ' Cells not in the last column or row are widened by one pixel into their neighbour, and
        ' the result is rounded when the Point and Size are built. With width 100 and 3 columns
        ' (cell width 33.33), column 0 is at 0 with width 34, column 1 at 33 with width 34, and
        ' column 2 at 67 with width 33, ending at the edge.
        If Column < pColumns - 1 Then x(1) += 1
        If Row < pRows - 1 Then y(1) += 1
        LBL.Location = New Point(x(0), y(0))
        LBL.Size = New Size(x(1) - x(0), y(1) - y(0))
    End Sub

    ''' <summary>
    ''' Reads the array directly, so the grid must already exist. A grid with no cells gives False.
    ''' </summary>
    Public ReadOnly Property AtLeastOneSelected() As Boolean
        Get
            Dim u As Integer
            For u = 0 To pSelectedEtk.Length - 1
                If pSelectedEtk(u) Then Return True
            Next
            Return False
        End Get
    End Property
    Public Property AllSelected() As Boolean
        Get
            ' Returns False before the grid exists. A grid with zero cells gives True, since no
            ' flag is False.
            If pSelectedEtk Is Nothing Then Return False
            Dim u As Integer
            For u = 0 To pSelectedEtk.Length - 1
                If Not pSelectedEtk(u) Then Return False
            Next
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Sets every cell; before the grid exists there is nothing to set.
            If pSelectedEtk Is Nothing Then Return
            For u As Integer = 0 To pSelectedEtk.Length - 1
                ' Uses the index indexer so that each label is repainted. EtkSelectedChanged is
                ' not raised.
                Me(u) = value
            Next
        End Set
    End Property
End Class

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Dialogs
Public Class EtkPrintDialog
    Private pNumEtkToPrint As Integer = 0
    Private DocumentName As String = "Etk"
    Private PrintSessionTag As Object = Nothing

    Private EtkNumber As Integer = 0
    Private PageNumber As Integer = 0
    Private IsPreview As Boolean
    Private EtkCopyIndex As Integer = 0

    Private pEtkArea As RectangleF
    Private pPaperKind As Drawing.Printing.PaperKind
    Private pCustomPaperSize As SizeF
    Private pLandscape As Boolean = False

    Public Class EtkPrintEventArgs : Inherits EventArgs
        Public G As Drawing.Graphics
        Public EtkIndex As Integer
        Public CopyIndex As Integer
        Public Row As Integer
        Public Column As Integer
        Public EtkRect As RectangleF
        Public PageSettings As PageSettings
        Public IsPreview As Boolean
        Public PrintSessionTag As Object

        Public Sub New(ByVal G As Drawing.Graphics, ByVal EtkIndex As Integer, ByVal CopyIndex As Integer, ByVal Row As Integer, ByVal Column As Integer, ByVal EtkRect As Drawing.RectangleF, ByVal PageSettings As Drawing.Printing.PageSettings, ByVal IsPreview As Boolean)
            Me.G = G
            Me.EtkIndex = EtkIndex
            Me.CopyIndex = CopyIndex
            Me.Row = Row
            Me.Column = Column
            Me.EtkRect = EtkRect
            Me.PageSettings = PageSettings
            Me.IsPreview = IsPreview
        End Sub
    End Class

    Public Delegate Sub EtkPrintEventHandler(ByVal sender As Object, ByVal e As EtkPrintEventArgs)

    ''' <summary>
    ''' Raised for each label printed or previewed, rather than for each page.
    ''' </summary>
    ''' <remarks>
    ''' Handle this event and paint the content of the label (EtkIndex/Row/Column) 
    ''' in the rectangle defined by EtkRect.
    ''' </remarks>
    Public Event EtkPrint As EtkPrintEventHandler


    ''' <summary>
    ''' Create a <see cref="EtkPrintDialog"/> using its default parameters (1 copy per label and A4/portrait paper). 
    ''' </summary>
    ''' <param name="NumEtkToPrint">Number of labels to print.</param>
    ''' <param name="PrintableRect">Area of the page on which the labels are printed.</param>
    ''' <param name="EtkColumns">Number of columns on each page.</param>
    ''' <param name="EtkRows">Number of rows on each page.</param>
    Public Sub New(ByVal NumEtkToPrint As Integer, _
                   ByVal PrintableRect As RectangleF, _
                   ByVal EtkColumns As Integer, _
                   ByVal EtkRows As Integer)
        Me.New(NumEtkToPrint, _
               PrintableRect, EtkColumns, EtkRows, _
               False, Drawing.Printing.PaperKind.A4, New System.Drawing.SizeF(0, 0), "Etk", 1, True)
    End Sub

    ''' <summary>
    ''' Create a <see cref="EtkPrintDialog"/>.
    ''' </summary>
    ''' <param name="NumEtkToPrint">Number of labels to print.</param>
    ''' <param name="PrintableRect">Area of the page on which the labels are printed.</param>
    ''' <param name="EtkColumns">Number of columns on each page.</param>
    ''' <param name="EtkRows">Number of rows on each page.</param>
    ''' <param name="Landscape">Landscape (True) or portrait (False).</param>
    ''' <param name="PaperKind">Kind of paper.</param>
    ''' <param name="CustomPaperSize">Dimension of CustomPaper (Ignored in other cases)</param>
    ''' <param name="DocumentName">Name of the document to be sent to the printer (default=Etk)</param>
    ''' <param name="CopiesPerEtk">Copies per label (default=1)</param>
    ''' <param name="AllowChangeCopiesPerEtk">Allow or deny changing the number of copies per label.</param>
    Public Sub New(ByVal NumEtkToPrint As Integer, _
          ByVal PrintableRect As RectangleF, _
          ByVal EtkColumns As Integer, _
          ByVal EtkRows As Integer, _
          ByVal Landscape As Boolean, _
          ByVal PaperKind As Drawing.Printing.PaperKind, _
          ByVal CustomPaperSize As SizeF, _
          Optional ByVal DocumentName As String = "Etk", _
          Optional ByVal CopiesPerEtk As Integer = 1, _
          Optional ByVal AllowChangeCopiesPerEtk As Boolean = True)

        InitializeComponent()
        pNumEtkToPrint = NumEtkToPrint
        pEtkArea = PrintableRect
        EtkSel.Columns = EtkColumns
        EtkSel.Rows = EtkRows
        pLandscape = Landscape
        If Landscape Then Me.Width = 559
        pPaperKind = PaperKind
        pCustomPaperSize = CustomPaperSize
        Me.DocumentName = DocumentName
        ' The up-down control starts at 0, and zero copies would print nothing. Values above its
        ' Maximum of 10000 are not clamped, and the control rejects them.
        If CopiesPerEtk < 1 Then CopiesPerEtk = 1
        Me.CopiesNumericUpDown.Value = CopiesPerEtk
        Me.CopiesNumericUpDown.Enabled = AllowChangeCopiesPerEtk
        ' Refreshes the sheet count explicitly, because ValueChanged does not fire when the value
        ' is already 1.
        Me.CopiesNumericUpDown_ValueChanged(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Number of labels to print
    ''' </summary>
    Public Property NumEtkToPrint() As Integer
        Get
            Return pNumEtkToPrint
        End Get
        Set(ByVal value As Integer)
            pNumEtkToPrint = value
            ' Refreshes the sheet count shown to the user.
            CopiesNumericUpDown_ValueChanged(Me, New EventArgs())
        End Set
    End Property

    ''' <summary>
    ''' Get or set the number of copies per Etk
    ''' </summary>
    ''' <value>The number of copies per Etk</value>
    ''' <returns>The number of copies per Etk</returns>
    ''' <remarks>The increment is set to 1.</remarks>
    Public Property CopiesPerEtk() As Integer
        Get
            Return CopiesNumericUpDown.Value
        End Get
        Set(ByVal value As Integer)
            CopiesNumericUpDown.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Area of the page on which the labels are printed.
    ''' </summary>
    Public Property EtkArea() As RectangleF
        Get
            Return pEtkArea
        End Get
        Set(ByVal value As RectangleF)
            pEtkArea = value
        End Set
    End Property
    ''' <summary>
    ''' Number of columns on each page.
    ''' </summary>
    Public Property EtkColumns() As Integer
        Get
            Return EtkSel.Columns
        End Get
        Set(ByVal value As Integer)
            EtkSel.Columns = value
        End Set
    End Property
    ''' <summary>
    ''' Number of rows on each page.
    ''' </summary>
    Public Property EtkRows() As Integer
        Get
            Return EtkSel.Rows
        End Get
        Set(ByVal value As Integer)
            EtkSel.Rows = value
        End Set
    End Property
    ''' <summary>
    ''' Kind of paper.
    ''' </summary>
    Public Property PaperKind() As Drawing.Printing.PaperKind
        Get
            Return pPaperKind
        End Get
        Set(ByVal value As Drawing.Printing.PaperKind)
            pPaperKind = value
        End Set
    End Property
    ''' <summary>
    ''' Size of the paper (valid just with PaperKind = Custom).
    ''' </summary>
    Public Property CustomPaperSize() As SizeF
        Get
            Return pCustomPaperSize
        End Get
        Set(ByVal value As SizeF)
            pCustomPaperSize = value
        End Set
    End Property
    ''' <summary>
    ''' Landscape (True) or portrait (False)
    ''' </summary>
    Public Property Landscape() As Boolean
        Get
            Return pLandscape
        End Get
        Set(ByVal value As Boolean)
            pLandscape = value
        End Set
    End Property
    ''' <summary>
    ''' Total number of labels to be printed.
    ''' </summary>
    ''' <value>The total Etk number to be printed</value>
    Public ReadOnly Property TotalEtkToBePrinted() As Long
        Get
            ' Every label is printed CopiesPerEtk times.
            Return NumEtkToPrint * CopiesNumericUpDown.Value
        End Get
    End Property

    ''' <summary>
    ''' Return the number of free labels on the first page of labels.
    ''' </summary>
    ''' <remarks>This value depends on EtkColumns, EtkRows and the selected labels in the 
    ''' EtkSelector control.</remarks>
    Public ReadOnly Property FreeEtkFirstPage() As Integer
        Get
            ' Counts the cells selected in EtkSel, which are indexed column first.
            Dim n As Integer = 0
            For r As Integer = 0 To EtkSel.Rows - 1
                For c As Integer = 0 To EtkSel.Columns - 1
                    If EtkSel(c, r) Then
                        n += 1
                    End If
                Next
            Next
            Return n
        End Get
    End Property

    ''' <summary>
    ''' All cells count on sheets after the first.
    ''' </summary>
    Public ReadOnly Property FreeEtkOtherPages() As Integer
        Get
            Return EtkSel.Rows * EtkSel.Columns
        End Get
    End Property

    ''' <summary>
    ''' Total number of pages needed to print all labels.
    ''' </summary>
    ''' <value>Number of pages</value>
    ''' <returns>Number of pages</returns>
    Public ReadOnly Property TotalPagesNeeded() As Long
        Get
            Dim TotEtk As Integer = TotalEtkToBePrinted
            Dim pg As Integer = 0
            ' No labels means no sheets, even if the first sheet has free cells.
            If TotEtk = 0 Then
                Return 0
            Else
                TotEtk -= FreeEtkFirstPage
                pg += 1
                ' FreeEtkOtherPages must be positive (Rows and Columns above zero), or this loop
                ' never ends.
                While TotEtk > 0
                    TotEtk -= FreeEtkOtherPages
                    pg += 1
                End While
                Return pg
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is the ceiling of the labels left after the first sheet divided by a full sheet's
    ''' cells, so a partly used last sheet counts too. It is 0 when the first sheet holds
    ''' everything.
    ''' </summary>
    Public ReadOnly Property TotalCompletePagesAfterFirstNeeded() As Long
        Get
            Dim TotEtk As Integer = TotalEtkToBePrinted
            Dim pg As Integer = 0
            TotEtk -= FreeEtkFirstPage
            While TotEtk > 0
                TotEtk -= FreeEtkOtherPages
                pg += 1
            End While
            Return pg
        End Get
    End Property


    ''' <summary>
    ''' Area of the pages that can be printed by the selected printer.
    ''' </summary>
    ''' <value>Area of the page in millimeters.</value>
    Public ReadOnly Property PrintableArea() As Drawing.RectangleF
        Get
            ' PrintableArea is in hundredths of an inch, and x / 10 * 2.54 gives millimeters.
            ' Example: 25 gives 6.35 mm.
            Return New System.Drawing.RectangleF( _
                PrintDocument.DefaultPageSettings.PrintableArea.Left / 10 * 2.54, _
                PrintDocument.DefaultPageSettings.PrintableArea.Top / 10 * 2.54, _
                PrintDocument.DefaultPageSettings.PrintableArea.Width / 10 * 2.54, _
                PrintDocument.DefaultPageSettings.PrintableArea.Height / 10 * 2.54)
        End Get
    End Property

    ''' <summary>
    '''  Set document properties (name, format and margins) before printing or previewing.
    ''' </summary>
    ''' <remarks>Set the margins to printable area only for previewing, otherwise set them to zero.</remarks>
    Private Sub SetDocument()
        PrintDocument.DocumentName = DocumentName
        PrintDocument.DefaultPageSettings.PaperSize.RawKind = pPaperKind
        If pPaperKind = Drawing.Printing.PaperKind.Custom Then
            Dim PapSize As System.Drawing.Printing.PaperSize = PrintDocument.DefaultPageSettings.PaperSize
            PapSize.Width = pCustomPaperSize.Width * 10 / 2.54
            PapSize.Height = pCustomPaperSize.Height * 10 / 2.54
        End If
        PrintDocument.DefaultPageSettings.Landscape = pLandscape
        ' In preview the margins are made equal to the printable area with OriginAtMargins True.
        ' This puts the preview origin where the printer's origin is and keeps GetPrintRect valid.
        If IsPreview Then
            Dim r = PrintDocument.DefaultPageSettings.PrintableArea
            ' Margins takes left, right, top, bottom. Right and bottom are what remains of the
            ' paper beyond the printable area.
            PrintDocument.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins( _
                r.Left, _
                PrintDocument.DefaultPageSettings.Bounds.Width - r.Left - r.Width, _
                r.Top, _
                PrintDocument.DefaultPageSettings.Bounds.Height - r.Top - r.Height)
            PrintDocument.OriginAtMargins = True
        Else
            PrintDocument.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
            PrintDocument.OriginAtMargins = False
        End If


    End Sub

    Private Sub DlgCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DlgCancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Handle the OK button. First check if at least one etk is selected, then show the print dialog.
    ''' Finally, print the content of the labels.
    ''' </summary>
    Private Sub DlgOkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DlgOkButton.Click
        If Not EtkSel.AtLeastOneSelected Then
            MessageBox.Show("Selezionare almeno una etichetta libera da stampare sulla prima pagina di etichette.", "Nessuna etichetta selezionata", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If PrintDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            IsPreview = False
            SetDocument()
            Dim r = Me.PrintableArea
            ' Both rectangles are in millimeters. A label area outside the printer's printable
            ' area may be cut off, so the user is asked before printing.
            If pEtkArea.Left < r.Left OrElse pEtkArea.Top < r.Top OrElse pEtkArea.Right > r.Right OrElse pEtkArea.Bottom > r.Bottom Then
                If MessageBox.Show( _
                String.Format("L'area stampabile dalla stampante ({0:N1} mm - {1:N1} mm) - ({2:N1} mm - {3:N1} mm) selezionata non è sufficiente per stampare il contenuto delle etichette (x={4:N1} mm - y={5:N1} mm) - ({6:N1} mm - {7:N1} mm). Provare ugualmente la stampa?", _
                    r.Left, r.Top, r.Right, r.Bottom, pEtkArea.Left, pEtkArea.Top, pEtkArea.Right, pEtkArea.Bottom), _
                     "Area stampabile insufficiente. Provare comunque?", _
                     MessageBoxButtons.YesNo, _
                     MessageBoxIcon.Exclamation, _
                     MessageBoxDefaultButton.Button1 _
                     ) = Windows.Forms.DialogResult.No Then Return
            End If
            ' OnBeforePrint must run before each session, or a second print or preview would
            ' continue from the previous counters.
            OnBeforePrint()
            IsPreview = False
            SetDocument()
            PrintDocument.Print()
            ' Setting DialogResult closes the modal dialog.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Handle the Preview button. First check if at least one etk is selected, then show the print preview dialog.
    ''' </summary>
    Private Sub PrintPreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewButton.Click
        If Not EtkSel.AtLeastOneSelected Then
            MessageBox.Show("Selezionare almeno una etichetta libera da stampare sulla prima pagina di etichette.", "Nessuna etichetta selezionata", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        OnBeforePrint()
        ' SetDocument reads IsPreview, so it must be set first.
        IsPreview = True
        SetDocument()
        PrintPreviewDialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' On begin print/preview, reset PrintSessionTag, EtkNumber, PageNumber and EtkCopyIndex.
    ''' </summary>
    Private Sub OnBeforePrint()
        PrintSessionTag = Nothing
        EtkNumber = 0
        PageNumber = 0
        EtkCopyIndex = 0
    End Sub

    ''' <summary>
    ''' Area of the labels relative to the printable area of the printer.
    ''' </summary>
    Private Function GetPrintRect() As RectangleF
        ' EtkArea is measured from the paper edge, but the drawing origin sits at the printer's
        ' printable corner. Subtracting that corner (hundredths of an inch to mm) keeps labels in
        ' place on paper. SetDocument moves the preview origin to the same corner, so one
        ' rectangle serves both.
        Return New RectangleF( _
                pEtkArea.Left - PrintDocument.DefaultPageSettings.PrintableArea.Left / 10 * 2.54, _
                pEtkArea.Top - PrintDocument.DefaultPageSettings.PrintableArea.Top / 10 * 2.54, _
                pEtkArea.Width, pEtkArea.Height)
    End Function

    ''' <summary>
    ''' Called once per sheet. EtkNumber, EtkCopyIndex and PageNumber live in fields, so one sheet
    ''' resumes where the previous one stopped. OnBeforePrint must reset them before each print or
    ''' preview.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        Dim PrintRect As RectangleF = GetPrintRect()
        Dim EtkWidth As Single
        Dim EtkHeight As Single
        Dim Etklbl As RectangleF
        Dim MorePages As Boolean = False

        ' All rectangles here are in millimeters, like EtkArea.
        e.Graphics.PageUnit = GraphicsUnit.Millimeter
        ' Cells split the area evenly. Example: 200 mm across 3 columns gives 66.67 mm per cell.
        EtkWidth = PrintRect.Width / EtkSel.Columns
        EtkHeight = PrintRect.Height / EtkSel.Rows

        For r As Integer = 0 To EtkSel.Rows - 1
            For c As Integer = 0 To EtkSel.Columns - 1
                ' On the first sheet only the cells marked free in EtkSel are used. Every later
                ' sheet uses all cells.
                If PageNumber > 0 OrElse EtkSel(c, r) Then
                    ' On cancel the method returns without touching HasMorePages or PageNumber.
                    If e.Cancel Then Return
                    Etklbl = _
                      New RectangleF(PrintRect.Left + EtkWidth * c, PrintRect.Top + EtkHeight * r, EtkWidth, EtkHeight)

                    ' Drawing is clipped to the cell, so content cannot spill into neighbouring
                    ' labels.
                    Using EtkClip As New System.Drawing.Region(Etklbl)
                        e.Graphics.Clip = EtkClip
                    End Using
                    Dim eArg As New EtkPrintEventArgs(e.Graphics, EtkNumber, EtkCopyIndex, r, c, Etklbl, e.PageSettings, Me.IsPreview)
                    ' PrintSessionTag goes out and comes back with each label. A handler can keep
                    ' state across labels and sheets, and OnBeforePrint clears it.
                    eArg.PrintSessionTag = PrintSessionTag
                    RaiseEvent EtkPrint(Me, eArg)
                    PrintSessionTag = eArg.PrintSessionTag
                    ' Each label fills CopiesPerEtk consecutive cells before EtkNumber advances.
                    ' Example: 3 labels, 2 copies and 5 free cells on sheet 1 give 0/0, 0/1, 1/0,
                    ' 1/1 and 2/0 on sheet 1, then 2/1 on sheet 2.
                    If EtkCopyIndex >= CopiesNumericUpDown.Value - 1 Then
                        EtkCopyIndex = 0
                        EtkNumber += 1
                        If EtkNumber >= NumEtkToPrint Then
                            ' MorePages becomes True when the last copy of the last label has been
                            ' drawn, so it means "finished".
                            MorePages = True
                            ' This leaves only the column loop. The check after the loop leaves
                            ' the row loop.
                            Exit For
                        End If
                    Else
                        EtkCopyIndex += 1
                    End If
                End If

            Next
            If MorePages Then Exit For
        Next

        ' Requests another sheet until the last label is done.
        e.HasMorePages = Not MorePages
        ' After the first sheet, the selector's free cells are no longer consulted.
        PageNumber += 1

    End Sub


    Private Sub PrinterSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrinterSettingsButton.Click
        PrintDialog.ShowDialog(Me)
    End Sub

    Private Sub EtkPrintDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All cells start free, and the count is recomputed for that selection.
        EtkSel.AllSelected = True
        CopiesNumericUpDown_ValueChanged(sender, e)
    End Sub

    Private Sub CopiesNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopiesNumericUpDown.ValueChanged
        ' The Tag holds the format string with a {0} placeholder for the sheet count.
        If NFogliCompletiLabel.Tag IsNot Nothing Then
            NFogliCompletiLabel.Text = _
            String.Format(NFogliCompletiLabel.Tag, Me.TotalCompletePagesAfterFirstNeeded)
        End If
    End Sub

    Private Sub EtkSel_EtkSelectedChanged(ByVal sender As Object, ByVal e As ZENMEFEN.WinForms.EtkSelector.EtkSelectedChangedEventArgs) Handles EtkSel.EtkSelectedChanged
        CopiesNumericUpDown_ValueChanged(sender, e)
    End Sub
End Class
End Namespace

''' <summary>
''' Shows a set of terminals as owner-drawn icon tiles, with a progress bar, a status label and an
''' optional cancel button, for a caller that drives a long operation. On Load, one bitmap per model
''' is built into Images, and one ListViewItem per terminal is added, with the terminal kept in its
''' Tag. The caller then sets CurrentTerm, SetTermError, Status and the progress members. Those
''' setters find items by reference through Tag, recolour them and repaint at once. DrawItem reads
''' CurrentLVI and the item colours to paint each tile, and it looks up each icon in Images by
''' ImageKey.
''' </summary>
Public Class DevicesProgressDialog

#Region " Construction "
    Public Sub New(ByVal TermList As ZENMEFEN.ZLib.ZTermList, _
                   ByVal Title As String, _
                   Optional ByVal AllowCancel As Boolean = True, _
                   Optional ByVal CancelConfirmRequest As Boolean = True)
        ' questa chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.TermList = TermList
        ' With the button hidden, nothing in this class sets pCancelled, so Cancelled stays False.
        If AllowCancel = False Then Me.CancelBtn.Visible = False
        Me.CancelConfirmRequest = CancelConfirmRequest
    End Sub
#End Region

#Region " Private "
    Private CancelConfirmRequest As Boolean = True
    Private pCancelled As Boolean = False

    Public Event CancelRequested(ByVal sender As Object, ByVal e As System.EventArgs)

    Private TermList As ZENMEFEN.ZLib.ZTermList
    ''' <summary>
    ''' DrawItem indexes this dictionary by ImageKey, so an item whose key was not added in Load
    ''' throws KeyNotFoundException when it is drawn.
    ''' </summary>
    Private Images As New Dictionary(Of String, Bitmap)

    Private Function SetLVI(ByVal Term As ZENMEFEN.ZLib.ZTerm) As ListViewItem
        ' ImageKey is upper-cased to match the Images keys, and a term with no requested model
        ' uses "UNKNOWN". Tag keeps the term itself so later lookups can compare by reference.
        Dim LVI As New ListViewItem(Term.StandardName) With _
        {
            .ImageKey = If(Term.DeviceModelRequested, Term.DeviceModel, "UNKNOWN").ToUpper, _
            .BackColor = TermsListView.BackColor, .ForeColor = TermsListView.ForeColor, _
            .Tag = Term
        }
        Return LVI
    End Function

    Private Sub DevicesProgressDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each Model As String In ZENMEFEN.ZLib.ZTerm.Models
            Images.Add(Model.ToUpper, Utils.GetDeviceImage(Model, TermsImageList.ImageSize.Width, System.Drawing.Imaging.PixelFormat.Format32bppArgb))
        Next

        For Each Term In TermList
            TermsListView.Items.Add(SetLVI(Term))
        Next
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As System.EventArgs) Handles CancelBtn.Click
        ' The dialog defaults to No, so pressing Enter keeps the operation running.
        If CancelConfirmRequest Then
            If MessageBox.Show("Sei certo di voler terminare l'operazione in corso?", "Annullare?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then Return
        End If

        ' Disabling the button prevents a second CancelRequested. Cancelling only sets the flag
        ' and raises the event, so the running work must check Cancelled or handle the event
        ' itself.
        CancelBtn.Enabled = False
        CancelBtn.Text = "attendere..."
        pCancelled = True
        RaiseEvent CancelRequested(Me, New EventArgs)
    End Sub
#End Region

#Region " Classi utility "
    ' pCancelled
    Public ReadOnly Property Cancelled As Boolean
        Get
            Return Me.pCancelled
        End Get
    End Property
#End Region

#Region " Stato dello scorrimento "
    Private CurrentLVI As ListViewItem = Nothing

    ' CurrentTerm
    Public Property CurrentTerm As ZENMEFEN.ZLib.ZTerm
        Get
            If Me.CurrentLVI Is Nothing Then Return Nothing
            Return CType(Me.CurrentLVI.Tag, ZENMEFEN.ZLib.ZTerm)
        End Get
        Set(value As ZENMEFEN.ZLib.ZTerm)
            ' Items are matched by reference, not by value. If no item matches, CurrentLVI is
            ' unchanged. An item that was current before keeps its LightGreen BackColor, so
            ' earlier terms stay green.
            For Each LVI As ListViewItem In Me.TermsListView.Items
                If LVI.Tag Is value Then
                    Me.CurrentLVI = LVI
                    LVI.BackColor = Color.LightGreen
                    LVI.EnsureVisible()
                    ' Refresh repaints immediately instead of waiting for a queued paint message.
                    Me.TermsListView.Refresh()
                    Exit For
                End If
            Next
        End Set
    End Property

    ' SetTermError
    Public Sub SetTermError(ByVal Term As ZENMEFEN.ZLib.ZTerm)
        ' There is no Exit For, so every item holding this term is marked.
        For Each LVI As ListViewItem In Me.TermsListView.Items
            If LVI.Tag Is Term Then
                LVI.BackColor = Color.Red
                LVI.ForeColor = Color.White
                Me.TermsListView.Refresh()
            End If
        Next
    End Sub
#End Region

#Region " Gestione delle stringhe "
    ' Status
    Public Property Status As String
        Get
            Return Me.StatusLabel.Text
        End Get
        Set(value As String)
            Me.StatusLabel.Text = value
            Me.StatusLabel.Refresh()
        End Set
    End Property

    ' Title
    Public Property Title As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
            Me.Refresh()
        End Set
    End Property
#End Region

#Region " Gestione del progresso "
    ' ProgressMax
    Public Property ProgressMax As Integer
        Get
            Return Me.ProgressBar.Maximum
        End Get
        Set(value As Integer)
            ' This keeps Value within the new maximum. For example, with Value 8 and a new maximum
            ' of 5, Value becomes 5 first.
            If Me.ProgressBar.Value > value Then Me.ProgressBar.Value = value
            Me.ProgressBar.Maximum = value
            Me.ProgressBar.Refresh()
        End Set
    End Property

    ' ProgressValue
    Public Property ProgressValue As Integer
        Get
            Return Me.ProgressBar.Value
        End Get
        Set(value As Integer)
            ' This clamps the value to the bar's range. With a range of 0 to 10, setting 12 gives
            ' 10, so calling ProgressIncrease after the end has no effect.
            If value < Me.ProgressBar.Minimum Then value = Me.ProgressBar.Minimum
            If value > Me.ProgressBar.Maximum Then value = Me.ProgressBar.Maximum
            Me.ProgressBar.Value = value
            Me.ProgressBar.Refresh()
        End Set
    End Property

    ' ProgressIncrease
    Public Sub ProgressIncrease()
        Me.ProgressValue += 1
    End Sub

    ' ProgressEnd
    Public Sub ProgressEnd()
        Me.ProgressValue = Me.ProgressMax
    End Sub
#End Region

#Region " DrawItem "
    Private Sub TermsListView_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles TermsListView.DrawItem
        ' These Static locals are created on the first draw and reused on every later call.
        Static d As StringFormat
        Static f As Brush
        Dim LVI As ListViewItem = e.Item
        Dim Term As ZENMEFEN.ZLib.ZTerm = CType(e.Item.Tag, ZENMEFEN.ZLib.ZTerm)
        Dim Light As Boolean = False

        ' Definisce stringa e oggetti grafici
        If d Is Nothing Then
            ' Stringhe
            d = New StringFormat
            With d
                .Alignment = StringAlignment.Center
                .Trimming = StringTrimming.EllipsisCharacter
            End With

            ' Pennelli
            f = New SolidBrush(SystemColors.HighlightText)
        End If

        ' Crea pennelli colorati secondo il caso
        Dim b As New SolidBrush(LVI.ForeColor)

        ' Disegna
        e.DrawBackground()
        e.DrawFocusRectangle()

        With e.Graphics
            ' Clear fills the whole clip region, so clipping limits it to this tile.
            .SetClip(e.Bounds)

            ' The current item gets the system highlight, a border in a brightness-changed
            ' highlight colour, and HighlightText text. Other items use their own BackColor and
            ' ForeColor, so the red and green marks show.
            If LVI Is CurrentLVI Then
                .Clear(SystemColors.Highlight)
                Using p As New Pen(ZENMEFEN.Drawing2.Colors.ChangeBrightness(SystemColors.Highlight, 0.5F), 1)
                    .DrawRectangle(p, New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1))
                End Using
                Light = True
            Else
                .Clear(LVI.BackColor)
            End If
            ' The icon is centred horizontally, 2 pixels from the top. For bounds Left 10 and
            ' Width 80 with a 32-pixel image, x = (80-32)\2+10 = 34.
            .DrawImage(Me.Images(LVI.ImageKey), New Point((e.Bounds.Width - Me.TermsImageList.ImageSize.Width) \ 2 + e.Bounds.Left, e.Bounds.Top + 2))
            ' The text box starts at the image width plus 4 below the top, and its height loses
            ' the image height plus 6. The text is centred and trimmed with an ellipsis.
            .DrawString(LVI.Text, Me.TermsListView.Font, If(Light, f, b), _
                        New RectangleF(e.Bounds.Left, e.Bounds.Top + Me.TermsImageList.ImageSize.Width + 4, e.Bounds.Width, e.Bounds.Height - Me.TermsImageList.ImageSize.Height - 6), d)
        End With

        ' Dispose
        b.Dispose()
    End Sub
#End Region

End Class

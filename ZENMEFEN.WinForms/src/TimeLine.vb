Imports System.Drawing.Drawing2D

''' <summary>
''' Controllo che rappresenta una lista generica di periodi di tempo rappresentati per mezzo di barre 
''' colorate. E' possibile specificare nello specifico un testo all'interno della barra, e uno stile
''' di colore visualizzabile al passaggio del muose sulla barra, o al click (Selectedstyle)
''' </summary>
''' <remarks>Viene eseguita una override di OnTextChanged: il titolo è scritto al centro della barra
''' e non in alto a sinistra</remarks>
Partial Public Class TimeLine
    Inherits Control


    ''' <summary>
    ''' While True, setters and collection events skip repaints and bar invalidation. Painting
    ''' itself still runs when Windows asks for it.
    ''' </summary>
    Private pLoading As Boolean = False 'Se vero, stiamo caricando o modificando le proprietà e non vogliamo fare refresh ogni volta
    Private pDebugMsg As String 'Stringa di debug da visualizzare
    Private BarRect As Rectangle 'Rectangle che rappresenta la barra
    Private pMinHoursToShow As Short = 24 'Numero di ore minime da visualizzare nella timeline
    Private pDayImage As Image 'Immagine di sfondo da utilizzare se pDayStyle=Image
    ''' <summary>
    ''' Left at its default this is SoftShaded, the member with value 0, which matches the
    ''' DefaultValue attribute on DayStyle.
    ''' </summary>
    Private pDayStyle As DayStyleEnum 'Stile con cui visualizzare lo sfondo
    Private WithEvents pBars As New ZENMEFEN.Generics.EventCollection(Of Bar) 'Collezione delle barre
    Private pHourFontHeight As Integer = 15 'Altezza in pixel del font dell'ora visualizzata sotto alla barra
    Private pDayFontHeight As Integer = 15 'Altezza in pixel del font del giorno visualizzato sotto alla barra
    Private pTimeScale As TimeScaleEnum = TimeScaleEnum.ContentDays 'Scala temporale visualizzata sulla barra
    Private pStartDate As Date 'Data di inizio tempo visualizzata (se TimeScale = Manual)
    Private pEndDate As Date 'Data di fine tempo visualizzata (se TimeScale = Manual)
    Private BarStringFormat As StringFormat 'Stringformat per la visualizzazione delle barre (al centro della barra, e stare sempre dentro alla barra)
    Private HourStringFormat As StringFormat 'Stringformat per la visualizzazione delle ore (al centro con tre punti in automatico)
    Private DayStringformat As StringFormat 'Stringformat per la visualizzazione della data (al centro con tre punti in automatico)
    Private pDayFormatLong As String = "dddd" 'Formato della descrizione dei giorni se sufficente spazio
    Private pDayFormatShort As String = "ddd" 'Formato della descrizione dei giorni se spazio insufficiente
    Private pShowDays As Boolean = True 'Se true, visualizza la barra dei giorni sotto
    Private pShowHours As Boolean = True 'Se true, visualizza la barra delle ore sotto
    Private pHourLinesWidth As Single = 1 'Spessore della linea dell'ora (in pixel)
    Private pDayLinesWidth As Single = 2 'Spessore della linea del giorno (in pixel)
    Private pShowDayLines As Boolean = True 'Visualizza o meno la linea divisoria tra i giorni (ore 00:00)
    Private pDayColor As Color = Color.FromArgb(0, 205, 255) 'Colore della fascia diurna
    Private pNightColor As Color = Color.FromArgb(0, 0, 170) 'Colore della fascia notturna
    ''' <summary>
    ''' The default style sets every value, so layers combined on top of it never leave alpha or
    ''' border width at -1.
    ''' </summary>
    Private WithEvents pDefaultStyle As BarStyle = New BarStyle(150, SystemColors.ActiveCaption, SystemColors.Window, Bar.FillStyleEnum.VerticalGradient, SystemColors.ActiveCaptionText, SystemColors.ActiveCaptionText, 1) 'Stile di default delle barre temporali. Verrà utilizzato se non specificato uno stile specifico
    ''' <summary>
    ''' Inherits keeps the fill style of the layers underneath, so hovering changes only alpha,
    ''' colours and border.
    ''' </summary>
    Private WithEvents pHoverStyle As BarStyle = New BarStyle(255, SystemColors.ActiveCaption, SystemColors.Window, Bar.FillStyleEnum.Inherits, SystemColors.ActiveCaptionText, SystemColors.ControlDarkDark, 1) 'Stile della barra temporale quando l'utente sposta il cursore del mouse sopra di essa
    Private WithEvents pSelectedStyle As BarStyle = New BarStyle(150, SystemColors.Highlight, SystemColors.Highlight, Bar.FillStyleEnum.Solid, SystemColors.HighlightText, SystemColors.ControlText, 2) 'Stile da applicare alla barra se è selezionata
    Private WithEvents pSelectedHoverStyle As BarStyle = New BarStyle(255, SystemColors.Highlight, SystemColors.Highlight, Bar.FillStyleEnum.Solid, SystemColors.HighlightText, SystemColors.ControlText, 2) 'Stile da applicare alla barra se è selezionata e hoverstyle
    Private pHourFont As Drawing.Font = New Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point) '  Font  per le ore e, ove possibile, i giorni sotto la fascia
    Private pDayFont As Drawing.Font = New Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point) '  Font  per i giorni sotto la fascia
    Private pTitleFont As Drawing.Font = New Drawing.Font("Microsoft Sans Serif", 24, FontStyle.Bold, GraphicsUnit.Point) '  Font  per il titolo dello sfondo della fascia 
    Private pTitleColor As Color = Color.White 'Colore della scritta del titolo nel background della fascia oraria
    ''' <summary>
    ''' Nothing when the cursor is over empty space or over a disabled bar.
    ''' </summary>
    Private pHoverBar As Bar = Nothing 'Barra su cui si trova il mouse
    Private pSelectedBar As Bar = Nothing 'Barra correntemente selezionata


    Public Event BarClick(sender As Object, e As BarClickEventArgs)
    Public Event BarSelectionChanged(sender As Object, e As EventArgs)
    Public Event BarAfterSelect(sender As Object, e As BarEventArgs)
    Public Event BarAfterUnselect(sender As Object, e As BarEventArgs)

#Region " Proprietà "

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Styles")> _
    <System.ComponentModel.Description("Stile di default delle barre temporali. Verrà utilizzato se non specificato uno stile specifico.")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property DefaultStyle() As BarStyle
        Get
            Return pDefaultStyle
        End Get
        Set(value As BarStyle)
            ' Must not be Nothing, because RecalculateBarDrawData calls Combine on it. The
            ' other three styles may be Nothing, since Combine(Nothing) returns the style it
            ' was called on. This setter marks bars stale but does not request a repaint.
            pDefaultStyle = value
            InvalidateBarsDrawData()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Styles")> _
    <System.ComponentModel.Description("Stile della barra temporale quando l'utente sposta il cursore del mouse sopra di essa")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property HoverStyle() As BarStyle
        Get
            Return pHoverStyle
        End Get
        Set(value As BarStyle)
            ' Nothing is allowed here: Combine then keeps the style underneath.
            pHoverStyle = value
            InvalidateBarsDrawData()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Styles")> _
    <System.ComponentModel.Description("Stile della barra temporale correntemente selezionata")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property SelectedStyle() As BarStyle
        Get
            Return pSelectedStyle
        End Get
        Set(value As BarStyle)
            pSelectedStyle = value
            InvalidateBarsDrawData()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Styles")> _
    <System.ComponentModel.Description("Stile della barra temporale correntemente selezionata quando l'utente sposta il cursore del mouse sopra di essa")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property SelectedHoverStyle() As BarStyle
        Get
            Return pSelectedHoverStyle
        End Get
        Set(value As BarStyle)
            pSelectedHoverStyle = value
            InvalidateBarsDrawData()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il colore della scritta del titolo nel background della fascia oraria")> _
    <System.ComponentModel.DefaultValue("255; 255; 255}")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property TitleColor() As Color
        Get
            Return pTitleColor
        End Get
        Set(ByVal Value As Color)
            pTitleColor = Value
            If pLoading = False Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il font delle ore sotto la barra")> _
    <System.ComponentModel.DefaultValue("Microsoft Sans Serif; 8pt")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property HourFont() As Drawing.Font
        Get
            Return pHourFont
        End Get
        Set(ByVal Value As Drawing.Font)
            ' Font changes go through OnResize because the row heights and BarRect depend on
            ' the fonts.
            pHourFont = Value
            If pLoading = False Then
                OnResize(New System.EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il font dei giorni indicati sotto la barra")> _
    <System.ComponentModel.DefaultValue("Microsoft Sans Serif; 8pt")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayFont() As Drawing.Font
        Get
            Return pDayFont
        End Get
        Set(ByVal Value As Drawing.Font)
            pDayFont = Value
            If pLoading = False Then
                OnResize(New System.EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il font del titolo mostrato sullo sfondo della barra")> _
    <System.ComponentModel.DefaultValue("Microsoft Sans Serif; 24pt; style=Bold")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property TitleFont() As Drawing.Font
        Get
            Return pTitleFont
        End Get
        Set(ByVal Value As Drawing.Font)
            pTitleFont = Value
            If pLoading = False Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il colore della fascia oraria diurna")> _
    <System.ComponentModel.DefaultValue("0; 205; 255}")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayColor() As Color
        Get
            Return pDayColor
        End Get
        Set(ByVal Value As Color)
            pDayColor = Value
            If pLoading = False Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il colore della fascia oraria notturna")> _
    <System.ComponentModel.DefaultValue("0; 0; 170")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property NightColor() As Color
        Get
            Return pNightColor
        End Get
        Set(ByVal Value As Color)
            pNightColor = Value
            If pLoading = False Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica se visualizzare i giorni sotto alla barra del tempo ed eventualmente le ore")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ShowDays() As Boolean
        Get
            Return pShowDays
        End Get
        Set(value As Boolean)
            Dim NewCall As Boolean
            ' NewCall is worked out before the assignment so the old and new values can be
            ' compared. OnResize is needed because this row changes the height of BarRect.
            NewCall = (pLoading = False AndAlso (pShowDays <> value))
            pShowDays = value
            If NewCall Then OnResize(New System.EventArgs)
        End Set
    End Property

    <System.ComponentModel.Description("Specifica se visualizzare le ore sotto alla barra del tempo")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ShowHours() As Boolean
        Get
            Return pShowHours
        End Get
        Set(value As Boolean)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso (pShowHours <> value))
            pShowHours = value
            If NewCall Then OnResize(New System.EventArgs)
        End Set
    End Property

    <System.ComponentModel.Description("Specifica lo spessore in pixel delle linee orarie nella barra del tempo. Impostare 0 per non disegnarle.")> _
    <System.ComponentModel.DefaultValue(1)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property HourLinesWidth() As Single
        Get
            Return pHourLinesWidth
        End Get
        Set(value As Single)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso (pHourLinesWidth <> value))
            ' A width of 0 turns the lines off, since no pen is created for it.
            If value < 0 Then Throw New ArgumentOutOfRangeException("value", "Valori negativi non ammessi")
            pHourLinesWidth = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica lo spessore in pixel delle linee di separazione del giorno (ore 00:00) nella barra del tempo. Impostare 0 per non disegnarle.")> _
    <System.ComponentModel.DefaultValue(2)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayLinesWidth() As Single
        Get
            Return pDayLinesWidth
        End Get
        Set(value As Single)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso (pDayLinesWidth <> value))
            If value < 0 Then Throw New ArgumentOutOfRangeException("value", "Valori negativi non ammessi")
            pDayLinesWidth = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il formato lungo con cui scrivere il giorno, sotto alla barra, se sufficente lo spazio")> _
    <System.ComponentModel.DefaultValue("dddd")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayFormatLong() As String
        Get
            Return pDayFormatLong
        End Get
        Set(value As String)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso (pDayFormatLong <> value))
            pDayFormatLong = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica il formato corto con cui scrivere il giorno, sotto alla barra, se lo spazio non è sufficente per il formato lungo")> _
    <System.ComponentModel.DefaultValue("ddd")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayFormatShort() As String
        Get
            Return pDayFormatShort
        End Get
        Set(value As String)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso (pDayFormatShort <> value))
            pDayFormatShort = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica che intervallo di data/ora utilizzare nella scala della barra")> _
    <System.ComponentModel.DefaultValue(GetType(TimeScaleEnum), "ContentDays")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property TimeScale() As TimeScaleEnum
        Get
            Return pTimeScale
        End Get
        Set(value As TimeScaleEnum)
            Dim NewCall As Boolean
            ' Switching scale moves every bar, so all bar data is marked stale.
            NewCall = (pLoading = False AndAlso (value <> pTimeScale))
            pTimeScale = value
            If NewCall Then
                InvalidateBarsDrawData()
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Specifica che data/ora utilizzare come inizio della scala manuale")> _
    <System.ComponentModel.Category("Layout")> _
    Public Property StartDate() As Date
        Get
            Return pStartDate
        End Get
        Set(value As Date)
            Dim NewCall As Boolean
            ' Outside Manual the dates are only stored. Switching TimeScale to Manual then
            ' triggers the redraw itself.
            NewCall = (pLoading = False AndAlso pTimeScale = TimeScaleEnum.Manual AndAlso value <> pStartDate)
            pStartDate = value
            If NewCall Then
                InvalidateBarsDrawData()
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Specifica che data/ora utilizzare come fine della scala manuale")> _
    <System.ComponentModel.Category("Layout")> _
    Public Property EndDate() As Date
        Get
            Return pEndDate
        End Get
        Set(value As Date)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso pTimeScale = TimeScaleEnum.Manual AndAlso value <> pEndDate)
            pEndDate = value
            If NewCall Then
                InvalidateBarsDrawData()
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Periodo totale delle barre contenute nel grafico")> _
    <System.ComponentModel.Category("Layout")> _
    Public ReadOnly Property TotalPeriod() As Period
        Get
            ' Built again on every read; nothing is cached. Draw, GetX, GetHourWidth and the
            ' hour scale all read it and depend on getting the same result each time.
            Dim T1, T2 As Date
            If pTimeScale <> TimeScaleEnum.Manual Then
                'Calcola prima data inizio e fine
                If pBars.Count > 0 Then
                    'Calcola min e max delle date
                    T1 = pBars(0).Period.StartDate
                    T2 = pBars(0).Period.EndDate
                    For i As Integer = 1 To pBars.Count - 1
                        If pBars(i).Period.StartDate < T1 Then T1 = pBars(i).Period.StartDate
                        If pBars(i).Period.EndDate > T2 Then T2 = pBars(i).Period.EndDate
                    Next
                Else
                    'Nessuna barra, la barra copre la giornata corrente
                    T1 = Now.Date
                    ' With no bars the scale covers the current local day, from midnight to
                    ' the next midnight.
                    T2 = T1.AddDays(1)
                End If

                'Aggiusta la data fine t2: portala ad inizio della giornata successiva
                If pTimeScale = TimeScaleEnum.ContentDays Then
                    T1 = New Date(T1.Year, T1.Month, T1.Day, 0, 0, 0)
                    ' An end exactly at midnight stays where it is. Any other time moves to
                    ' the next midnight. Example: bars from 08:00 to 18:30 give 00:00 of that
                    ' day to 00:00 of the next, which is 24 hours.
                    If T2.Hour > 0 OrElse T2.Minute > 0 OrElse T2.Second > 0 Then
                        T2 = New Date(T2.Year, T2.Month, T2.Day).AddDays(1)
                    Else
                        T2 = New Date(T2.Year, T2.Month, T2.Day)
                    End If
                Else
                    'Aggiunge mezz'ora prima dell'orario di inizio e mezz'ora dopo dell'orario di fine per garantire
                    ' che periodi che cominciano o finiscono all'inizio o alla fine della barra nera siano visibili
                    ' (anche un solo secondo)
                    T1 = T1.AddHours(-0.5)
                    ' In Content mode, bars from 08:00 to 18:00 become 07:30 to 18:30. That is
                    ' 11 hours, so with MinHoursToShow at 24 the end moves to 07:30 of the
                    ' next day.
                    T2 = T2.AddHours(0.5)
                End If

                'Applica pMinHoursToShow se impostato
                If pMinHoursToShow > 0 Then
                    ' Only the end is pushed out, so the start of the content always stays at
                    ' the left edge.
                    If T2.Subtract(T1).TotalHours < pMinHoursToShow Then T2 = T1.AddHours(pMinHoursToShow)
                End If
            Else
                'Scala Manuale
                T1 = pStartDate
                ' A Manual range is used exactly as given, with no rounding and no minimum
                ' length. GetX divides by its length, so EndDate has to be later than
                ' StartDate.
                T2 = pEndDate
            End If

            Return New Period(T1, T2)
        End Get
    End Property

    <System.ComponentModel.Description("Barre temporali contenute nel grafico")> _
    <System.ComponentModel.Category("Data")> _
    Public ReadOnly Property Bars() As ZENMEFEN.Generics.EventCollection(Of Bar)
        Get
            Return pBars
        End Get
    End Property

    <System.ComponentModel.Description("Specifica lo stile di visualizzazione dello sfondo delle giornate.")> _
    <System.ComponentModel.DefaultValue(GetType(TimeLine.DayStyleEnum), "SoftShaded")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayStyle() As DayStyleEnum
        Get
            Return pDayStyle
        End Get
        Set(value As DayStyleEnum)
            Dim NewCall As Boolean
            NewCall = (pLoading = False AndAlso value <> pDayStyle)
            pDayStyle = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica l'immagine di sfondo di una giornata se DayStyle = Image")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property DayImage() As Image
        Get
            Return pDayImage
        End Get
        Set(value As Image)
            Dim NewCall As Boolean
            ' The image only matters in Image style, so no repaint is asked for in any other
            ' style.
            NewCall = (pLoading = False AndAlso pDayStyle = DayStyleEnum.Image AndAlso value IsNot pDayImage)
            pDayImage = value
            If NewCall Then Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Specifica quante ore visualizzare al minimo. Se 0 saranno visualizzate solo le ore dei periodi contenuti")> _
    <System.ComponentModel.DefaultValue(24)> _
    <System.ComponentModel.Category("Layout")> _
    Public Property MinHoursToShow() As Short
        Get
            Return pMinHoursToShow
        End Get
        Set(value As Short)
            ' 0 turns the minimum off. The minimum is not applied in Manual scale.
            If value < 0 Then Throw New ArgumentOutOfRangeException("value", "Valori minori di 0 non ammessi")
            pMinHoursToShow = value
            If pLoading = False Then
                InvalidateBarsDrawData()
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Restituisce o imposta la barra correntemente selezionata")> _
    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedBar() As Bar
        Get
            Return pSelectedBar
        End Get
        Set(value As Bar)
            ' The old bar is unselected and restyled before the new one is selected.
            ' BarSelectionChanged is then raised once, after both. Setting the bar that is
            ' already selected raises nothing.
            Dim OldSelectedBar As Bar = pSelectedBar, SelectionChangedEventRaised As Boolean = False
            pSelectedBar = value
            If OldSelectedBar IsNot Nothing AndAlso pSelectedBar IsNot OldSelectedBar Then
                SelectionChangedEventRaised = True
                'Questa barra è stata deselezionata
                RecalculateBarDrawData(OldSelectedBar, True)
                ' The bar is restyled before the event is raised, so handlers already see its
                ' new CurrentStyle.
                RaiseEvent BarAfterUnselect(Me, New BarEventArgs(OldSelectedBar))
            End If
            If pSelectedBar IsNot Nothing AndAlso pSelectedBar IsNot OldSelectedBar Then
                SelectionChangedEventRaised = True
                'Questa barra è stata selezionata
                RecalculateBarDrawData(pSelectedBar, True)
                RaiseEvent BarAfterSelect(Me, New BarEventArgs(pSelectedBar))
            End If
            If SelectionChangedEventRaised Then RaiseEvent BarSelectionChanged(Me, New EventArgs)
        End Set
    End Property

#End Region

#Region " costruttore "

    Public Sub New()
        MyBase.New()
        InitializeComponent() 'Inizializza componenti (solo tooltip)

        'Rimuove lo sfarfallio. Non basta il doublebuffer: lo sfondo non cancellato sfarfalla
        Me.SetStyle(ControlStyles.UserPaint, True)
        ' AllPaintingInWmPaint skips WM_ERASEBKGND, so the background is never erased
        ' separately. Draw clears with BackColor itself.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        'Impostazioni stringFormat
        BarStringFormat = New StringFormat
        BarStringFormat.Alignment = StringAlignment.Center
        BarStringFormat.LineAlignment = StringAlignment.Center
        BarStringFormat.Trimming = StringTrimming.EllipsisCharacter
        HourStringFormat = New StringFormat
        HourStringFormat.Alignment = StringAlignment.Center
        HourStringFormat.LineAlignment = StringAlignment.Center
        HourStringFormat.Trimming = StringTrimming.EllipsisCharacter
        DayStringformat = New StringFormat
        DayStringformat.Alignment = StringAlignment.Center
        DayStringformat.LineAlignment = StringAlignment.Center
        DayStringformat.Trimming = StringTrimming.EllipsisCharacter

        'Impostazioni di default del tooltip
        With ToolTip
            ' Setting AutomaticDelay also sets InitialDelay to 500, ReshowDelay to 100 and
            ' AutoPopDelay to 5000. AutoPopDelay must therefore be set after it, or the 20000
            ' below would be lost.
            .AutomaticDelay = 500
            .AutoPopDelay = 20000
            .IsBalloon = True
            .ShowAlways = True
            .StripAmpersands = False
            .ToolTipIcon = ToolTipIcon.Info
            .ToolTipTitle = "Informazioni intervallo temporale"
        End With

        pLoading = False
    End Sub

#End Region

    ''' <summary>
    ''' Disegna il fondo della fascia del tempo per il giorno specificato.
    ''' </summary>
    ''' <param name="G">Oggetto grafico da utilizzare per il disegno del background</param>
    ''' <param name="DayRect">Rettangolo delle grandezze dell'area da disegnare per il giorno (24 ore). Può estendersi oltre l'area visualizzata</param>
    Private Sub DrawOneDayBackground(G As Graphics, DayRect As RectangleF)
        Dim NightBrush As New SolidBrush(pNightColor), DayBrush As New SolidBrush(pDayColor)
        Dim GradientStartBrush, GradientEndbrush As LinearGradientBrush
        ' Hour marks inside one day. Example: a day 240 px wide has 10 px per hour, so the 6
        ' o'clock mark is 60 px from DayRect.X.
        Dim points(5) As Single

        'Disegna la giornata con lo stile scelto. 
        'Se HardShaded: notte fino alle 6, giorno dalle 6 alle 20, poi notte
        'Se SoftShaded: notte fino alle 5, sfumatura verso il diurno fino alle 7, giorno fino alle 19,
        ' sfumatura verso il notturno fino alle 21, poi notte
        'Se Solid: tutta la giornata con il colore diurno


        'The Points
        '0=x5  (scuro)
        '1=x6
        '2=x7  (chiaro)
        '3=x19 (chiaro)
        '4=x20
        '5=x21 (scuro)

        points(0) = DayRect.X + DayRect.Width / 24 * 5
        points(1) = DayRect.X + DayRect.Width / 24 * 6
        points(2) = DayRect.X + DayRect.Width / 24 * 7
        points(3) = DayRect.X + DayRect.Width / 24 * 19
        points(4) = DayRect.X + DayRect.Width / 24 * 20
        points(5) = DayRect.X + DayRect.Width / 24 * 21

        Select Case Me.pDayStyle
            Case DayStyleEnum.HardShaded
                G.FillRectangle(NightBrush, New RectangleF(DayRect.X, DayRect.Y, points(1) - DayRect.X, DayRect.Height))
                G.FillRectangle(DayBrush, New RectangleF(points(1), DayRect.Y, points(4) - points(1), DayRect.Height))
                G.FillRectangle(NightBrush, New RectangleF(points(4), DayRect.Y, DayRect.Right - points(4), DayRect.Height))


            Case DayStyleEnum.SoftShaded
                ' The gradient end points are half a pixel outside the filled strip. A
                ' LinearGradientBrush tiles beyond its end points, and the extra width keeps
                ' the strip's edge pixels from taking the opposite colour.
                GradientStartBrush = New LinearGradientBrush(New PointF(points(0) - 0.5, DayRect.Y), New PointF(points(2) + 0.5, DayRect.Y), pNightColor, pDayColor)
                GradientEndbrush = New LinearGradientBrush(New PointF(points(3) - 0.5, DayRect.Y), New PointF(points(5) + 0.5, DayRect.Y), pDayColor, pNightColor)
                G.FillRectangle(NightBrush, New RectangleF(DayRect.X, DayRect.Y, points(0) - DayRect.X, DayRect.Height))
                G.FillRectangle(GradientStartBrush, New RectangleF(points(0), DayRect.Y, points(2) - points(0), DayRect.Height))
                G.FillRectangle(DayBrush, New RectangleF(points(2), DayRect.Y, points(3) - points(2), DayRect.Height))
                G.FillRectangle(GradientEndbrush, New RectangleF(points(3), DayRect.Y, points(5) - points(3), DayRect.Height))
                G.FillRectangle(NightBrush, New RectangleF(points(5), DayRect.Y, DayRect.Right - points(5), DayRect.Height))


            Case DayStyleEnum.Solid
                G.FillRectangle(DayBrush, DayRect)

            Case DayStyleEnum.Image
                ' With no image assigned, the Image style falls through to Custom and draws no
                ' background.
                If pDayImage Is Nothing Then GoTo CASECUSTOM 'If image not assigned, fallback to custom behaviour
                G.DrawImage(pDayImage, DayRect)

            Case DayStyleEnum.Custom
CASECUSTOM:
                'Nessun disegno dello sfondo
            Case Else
                ' Reached only by DayStyle values outside the enumeration. The exception is
                ' thrown while painting.
                Throw New ArgumentOutOfRangeException("DayStyle")
        End Select

        NightBrush.Dispose()
        DayBrush.Dispose()
        If GradientStartBrush IsNot Nothing Then GradientStartBrush.Dispose()
        If GradientEndbrush IsNot Nothing Then GradientEndbrush.Dispose()
    End Sub


    Private Sub DrawDayBackground(G As Graphics, Rect As Rectangle, StartDate As Date, EndDate As Date)
        Dim i As Integer, T As Date, x(1) As Single, DayRect As RectangleF

        'Arrotondo startDate alla data minore
        StartDate = StartDate.Date

        'Arrotondo endDate alla data successiva se c'è un orario
        If EndDate.Hour > 0 OrElse EndDate.Minute > 0 OrElse EndDate.Second > 0 Then EndDate = EndDate.Add(TimeSpan.FromDays(1))
        ' Both ends are moved to midnight, so whole days are drawn. Example: Mon 07:30 to Tue
        ' 08:00 becomes Mon 00:00 to Wed 00:00, which is two days.
        EndDate = EndDate.Date

        'Limita il disegno al rettangolo impostando il clip
        Dim OldRegion As Region = G.Clip
        ' Days reach past the visible period on both sides, so the clip keeps them inside
        ' Rect. The previous clip is put back at the end.
        Using ClipRegion As New Region(Rect)
            G.Clip = ClipRegion
        End Using

        'Disegna ogni giornata
        For i = 0 To CInt(EndDate.Subtract(StartDate).TotalDays - 1)
            T = StartDate.Add(TimeSpan.FromDays(i))
            ' This overload uses the stored BarRect, not Rect. The clip above uses Rect.
            x(0) = GetX(T)
            x(1) = GetX(T.AddDays(1))
            DayRect = New RectangleF(x(0), Rect.Y, x(1) - x(0), Rect.Height)
            DrawOneDayBackground(G, DayRect)
        Next

        'Rimette OldRegion
        G.Clip = OldRegion
        OldRegion.Dispose()
    End Sub


    ''' <summary>
    ''' Restituisce il rettangolo della barra temporale, escluse le righe delle ore e dei giorni
    ''' </summary>
    Public Function GetBarRect(G As Graphics, DrawRect As Rectangle) As Rectangle
        'Calcola l'altezza dei font delle ore e dei giorni
        Dim i As Integer = 0
        ' This call also stores both row heights in fields that DrawHoursScale and
        ' DrawSelectedBarExtra read later. "gW" measures a line containing both a descender
        ' and a capital. The hour row is trimmed to 90% plus 1 px.
        pHourFontHeight = CInt(G.MeasureString("gW", pHourFont, Me.Width).Height * 0.9 + 1)
        pDayFontHeight = CInt(G.MeasureString("gW", pDayFont, Me.Width).Height)

        If pShowHours Then i += pHourFontHeight
        If pShowDays Then i += pDayFontHeight


        ' The bar rectangle is the area left after removing the visible label rows from the
        ' bottom. Example: 100 px with two 15 px rows leaves 70 px.
        Return New Rectangle(DrawRect.Left, DrawRect.Top, DrawRect.Width, DrawRect.Height - i)
    End Function

    Private Sub CreateDemoBars()
        Dim BS(1) As BarStyle
        BS(0) = New BarStyle(200, Color.Yellow, Color.Brown, Bar.FillStyleEnum.VerticalGradient, Color.Blue, Color.Black, 1)
        BS(1) = New BarStyle(200, Color.LightBlue, Color.Blue, Bar.FillStyleEnum.VerticalGradient, Color.White, Color.Black, 1)
        pBars.Add(New Bar(Now.Date.AddHours(8), Now.Date.AddHours(12), 70, 25, "Presenza", Nothing, True, BS(0)))
        pBars.Add(New Bar(Now.Date.AddHours(14), Now.Date.AddHours(18), 70, 25, "Presenza", Nothing, True, BS(0)))
        pBars.Add(New Bar(Now.Date.AddHours(8.5), Now.Date.AddHours(11.5), 5, 60, "Produzione", Nothing, True, BS(1)))
        pBars.Add(New Bar(Now.Date.AddHours(14.5), Now.Date.AddHours(16), 5, 60, "Produzione", Nothing, True, BS(1)))
        pBars.Add(New Bar(Now.Date.AddHours(16.5), Now.Date.AddHours(17.5), 5, 60, "Produzione", Nothing, True, BS(1)))
    End Sub

    ''' <summary>
    ''' Invalida soltanto se pLoading = False; invalida anche le posizioni delle barre se richiesto
    ''' Evita al chiamante di dover controllare se pLoading = True o meno prima di chiamare.
    ''' </summary>
    ''' <param name="InvalidateBarsPositions">Se True, invalida anche le posizioni delle barre se richiesto</param>
    Friend Sub InternalInvalidate(InvalidateBarsPositions As Boolean)
        ' Lets Bar ask for a repaint without checking pLoading itself.
        If pLoading = False Then
            If InvalidateBarsPositions Then
                InvalidateBarsDrawData()
            End If
            Me.Invalidate()
        End If
    End Sub


    Private Sub DrawHoursScale(G As Graphics, Rect As Rectangle, StartDate As Date, EndDate As Date)
        Dim CurrentTime As Date, currentTimePos As Single, StringPos As Single, MyPen As Pen = Nothing, MyPen2 As Pen = Nothing, CurPen As Pen
        Dim currentDayPos As Single, currentDayString As String, DayRect As RectangleF, TextBrush As Brush
        Dim _hoursSkipMod As Integer = 0, _HoursSkipCounter As Integer = 0
        If pHourLinesWidth > 0 Then MyPen = New Pen(Color.FromArgb(60, ForeColor), pHourLinesWidth)
        If pDayLinesWidth > 0 Then MyPen2 = New Pen(Color.FromArgb(255, ForeColor), pDayLinesWidth)

        ' Arrotonda start_date per eccesso (se ha minuti o secondi), altrimenti la lascia all'ora esatta
        If StartDate.Minute > 0 OrElse StartDate.Second > 0 Then
            ' The start is rounded up to a whole hour and the end down. Example: 07:30 to
            ' 12:30 draws lines from 08:00 to 12:00, while 08:00 stays 08:00.
            StartDate = New Date(StartDate.Year, StartDate.Month, StartDate.Day, StartDate.Hour, 0, 0).AddHours(1)
        Else
            StartDate = New Date(StartDate.Year, StartDate.Month, StartDate.Day, StartDate.Hour, 0, 0)
        End If
        'Arrotonda end_date per difetto
        EndDate = New Date(EndDate.Year, EndDate.Month, EndDate.Day, EndDate.Hour, 0, 0)

        'Larghezza di un'ora e della stringa del numero di ore
        Dim stringSize1 As Single = GetHourWidth()
        ' "20" stands in for the widest hour label, whose width decides how many hours are
        ' skipped between labels.
        Dim stringSize3 As Single = G.MeasureString("20", pHourFont, Rect.Width).Width
        Dim stringSize2 As Single = stringSize1

        'Se lo spazio di un'ora è troppo corto (con stringSize3 la più grande) le stringhe si accavallano, quindi disegna solo 
        'alcune stringhe (una ogni x ore, ovvero una quando _HoursSkipCounter = _hoursSkipMod)
        Do While stringSize1 > 0 AndAlso stringSize2 < stringSize3
            stringSize2 += stringSize1
            _hoursSkipMod += 1
        Loop


        TextBrush = New SolidBrush(ForeColor)


        'Disegna le linee orarie
        CurrentTime = StartDate
        StringPos = GetX(Rect, CurrentTime)
        Do While CurrentTime <= EndDate
            currentTimePos = GetX(Rect, CurrentTime)
            ' Midnight uses the day pen and every other hour the faint hour pen. A width of 0
            ' leaves the pen Nothing and the line is not drawn.
            If CurrentTime.Hour = 0 Then CurPen = MyPen2 Else CurPen = MyPen

            If CurPen IsNot Nothing Then G.DrawLine(CurPen, currentTimePos, Rect.Top, currentTimePos, Rect.Bottom)

            If pShowHours Or pShowDays Then
                ' A label is drawn when the counter reaches _hoursSkipMod. The counter then
                ' cycles from 0 to _hoursSkipMod.
                If pShowHours AndAlso _HoursSkipCounter = _hoursSkipMod Then

                    'Disegno del testo dell'ora
                    currentDayString = CStr(CurrentTime.Hour)

                    DayRect = RectangleF.FromLTRB(currentTimePos - stringSize2 / 2, Rect.Bottom, currentTimePos + stringSize2 / 2, Rect.Bottom + pHourFontHeight)
                    ' Labels that would stick out more than 1 px past the bar are skipped, so
                    ' a label centred on an edge line is usually dropped.
                    If DayRect.Left >= BarRect.Left - 1 And DayRect.Right <= BarRect.Right + 1 Then
                        G.DrawString(currentDayString, pHourFont, TextBrush, DayRect, HourStringFormat)
                    End If
                End If

                ' At each midnight except the first line, the name of the day that just ended
                ' is centred between the previous midnight and this one. AddHours(-1) gives a
                ' time that still falls in that day.
                If pShowDays AndAlso CurrentTime.Hour = 0 And CurrentTime <> StartDate Then
                    'Disegna la data
                    currentDayPos = currentTimePos
                    Dim Macro As String = pDayFormatLong
                    ' The screen width is used as the layout width so the measured text is not
                    ' wrapped. If the long format does not fit between the two lines, the
                    ' short one is used.
                    If CInt(G.MeasureString(CurrentTime.AddHours(-1).ToString(Macro), pDayFont, My.Computer.Screen.WorkingArea.Width).Width) > currentDayPos - StringPos Then
                        'Lunghezza maggiore dell'area a disposizione. Usa il formato corto
                        Macro = pDayFormatShort
                    End If

                    ' When hours are shown the day row sits below the hour row. Otherwise it
                    ' sits right under the bar.
                    DayRect = RectangleF.FromLTRB(StringPos, Rect.Bottom + CInt(IIf(pShowHours, pHourFontHeight, 0)), currentDayPos, Rect.Bottom + CInt(IIf(pShowHours, pHourFontHeight, 0)) + pDayFontHeight)
                    G.DrawString(CurrentTime.AddHours(-1).ToString(Macro), pDayFont, TextBrush, DayRect, DayStringformat)
                    StringPos = currentTimePos
                End If

                ' The counter only moves while at least one label row is shown.
                _HoursSkipCounter += 1
                If _HoursSkipCounter > _hoursSkipMod Then _HoursSkipCounter = 0
            End If

            CurrentTime = CurrentTime.AddHours(1)
        Loop


        'Disegna l'ultima stringa di data se necessario
        If pShowDays Then
            ' The loop leaves CurrentTime one hour past the last line drawn, so it is stepped
            ' back. currentTimePos still holds that line's position.
            CurrentTime = CurrentTime.AddHours(-1)
            ' The last day gets its label only when the scale ends somewhere other than
            ' midnight. A scale ending at midnight was already labelled inside the loop.
            If CurrentTime.Hour > 0 And CurrentTime <> EndDate.Date Then
                currentDayPos = currentTimePos
                Dim Macro As String = pDayFormatLong
                If CInt(G.MeasureString(CurrentTime.AddHours(-1).ToString(Macro), pDayFont, My.Computer.Screen.WorkingArea.Width).Width) > currentDayPos - StringPos Then
                    'Lunghezza maggiore dell'area a disposizione. Usa il formato corto
                    Macro = pDayFormatShort
                End If

                DayRect = RectangleF.FromLTRB(StringPos, Rect.Bottom + CInt(IIf(pShowHours, pHourFontHeight, 0)), currentDayPos, Rect.Bottom + CInt(IIf(pShowHours, pHourFontHeight, 0)) + pDayFontHeight)
                G.DrawString(CurrentTime.AddHours(-1).ToString(Macro), pDayFont, TextBrush, DayRect, DayStringformat)
            End If
        End If

        TextBrush.Dispose()
        If MyPen IsNot Nothing Then MyPen.Dispose()
        If MyPen2 IsNot Nothing Then MyPen2.Dispose()
    End Sub


    Private Sub DrawBars(G As Graphics, StartDate As Date, EndDate As Date)
        Dim tb As Bar

        ' Bars are painted in collection order, each one over the ones before it. The hover
        ' extras come after the loop so they sit above every bar.
        For Each tb In pBars
            If tb.RectBrush IsNot Nothing Then G.FillRectangle(tb.RectBrush, tb.Rect)
            If tb.RectBorderPen IsNot Nothing Then G.DrawRectangle(tb.RectBorderPen, tb.Rect.X, tb.Rect.Y, tb.Rect.Width, tb.Rect.Height)

            ' Bar text uses the control's Font, not HourFont.
            If tb.Text IsNot Nothing AndAlso tb.Text <> "" Then
                Using BarTextBrush As New SolidBrush(tb.CurrentStyle.TextColor)
                    G.DrawString(tb.Text, Me.Font, BarTextBrush, tb.RectText, BarStringFormat)
                End Using
            End If

        Next
        'Disegna extras sulla barra evidenziata dal mouse
        If pHoverBar IsNot Nothing Then DrawSelectedBarExtra(G, pHoverBar)

    End Sub

    ''' <summary>
    ''' Draws the edge lines and the start and end times of the hovered bar over the hour row,
    ''' using a bold copy of HourFont.
    ''' </summary>
    Private Sub DrawSelectedBarExtra(G As Graphics, TB As Bar)
        Dim Fill1Pen As New Pen(ForeColor), FillBrush As New SolidBrush(TB.CurrentStyle.GetFill1Color), TextBrush2 As New SolidBrush(TB.CurrentStyle.TextColor), TextSize As Integer, Rect As Rectangle, Rect2 As Rectangle, TimeFont2 As New Drawing.Font(pHourFont, FontStyle.Bold)

        'Linee a fondo barra
        G.DrawLine(Fill1Pen, TB.Rect.Left, TB.Rect.Bottom, TB.Rect.Left, BarRect.Bottom)
        G.DrawLine(Fill1Pen, TB.Rect.Right, TB.Rect.Bottom, TB.Rect.Right, BarRect.Bottom)

        'Data inizio
        TextSize = CInt(G.MeasureString(" 44:44 ", TimeFont2).Width)
        ' " 44:44 " measured in the bold font gives the width of a time label. Each label is
        ' centred on one edge of the bar.
        Rect = New Rectangle(CInt(TB.Rect.Left - TextSize / 2), BarRect.Bottom, TextSize, pHourFontHeight)
        ' The fill starts 1 px lower so the frame line along BarRect.Bottom stays visible.
        Rect2 = New Rectangle(Rect.X, Rect.Y + 1, Rect.Width, Rect.Height - 1)
        G.FillRectangle(FillBrush, Rect2)
        ' "HH.mm" gives 24-hour time with a dot, for example "08.30".
        G.DrawString(TB.Period.StartDate.ToString("HH.mm"), TimeFont2, TextBrush2, Rect, HourStringFormat)


        'Data fine
        Rect = New Rectangle(CInt(TB.Rect.Right - TextSize / 2), BarRect.Bottom, TextSize, pHourFontHeight)
        Rect2 = New Rectangle(Rect.X, Rect.Y + 1, Rect.Width, Rect.Height - 1)
        G.FillRectangle(FillBrush, Rect2)
        G.DrawString(TB.Period.EndDate.ToString("HH.mm"), TimeFont2, TextBrush2, Rect, HourStringFormat)

        Fill1Pen.Dispose()
        FillBrush.Dispose()
        TextBrush2.Dispose()
        TimeFont2.Dispose()
    End Sub

    ''' <summary>
    ''' Invalida le posizioni di tutte le barre e imposta TB.RectOK=False
    ''' </summary>
    Private Sub InvalidateBarsDrawData()
        Dim TB As Bar
        For Each TB In pBars
            TB.RectOK = False
        Next
    End Sub

    ''' <summary>
    ''' Ricalcola le informazioni necessarie a disegnare una barra temporale
    ''' </summary>
    ''' <param name="TB">Barra da ricalcolare</param>
    ''' <param name="Force">Se True, forza il ricalcolo anche se la barra sembra valida (TB.Rect.Ok=True)</param>
    Private Sub RecalculateBarDrawData(TB As Bar, Optional Force As Boolean = False)
        RecalculateBarDrawData(BarRect, TB, Force)
    End Sub

    ''' <summary>
    ''' Ricalcola le informazioni necessarie a disegnare una barra temporale
    ''' </summary>
    ''' <param name="Rect">Rettangolo delle barre</param>
    ''' <param name="TB">Barra da ricalcolare</param>
    ''' <param name="Force">Se True, forza il ricalcolo anche se la barra sembra valida (TB.Rect.Ok=True)</param>
    Private Sub RecalculateBarDrawData(Rect As Rectangle, TB As Bar, Optional Force As Boolean = False)
        Dim ux(1) As Single

        ' Results are cached per bar through RectOK. Hover and selection changes pass Force
        ' because a bar still marked valid would otherwise keep its old style.
        If TB.RectOK = False OrElse Force Then
            'Calcola le posizioni orizzontali e il RectText
            ux(0) = GetX(Rect, TB.Period.StartDate)
            ux(1) = GetX(Rect, TB.Period.EndDate)
            ' Horizontal positions come from Rect, but vertical ones always come from the
            ' stored BarRect field. Top and Height are percentages of it. Example: a BarRect
            ' with top 0 and height 100, Top 70 and Height 25 give y = 70 and height 25.
            TB.Rect = New RectangleF(ux(0), ((TB.Top / 100) * BarRect.Height) + BarRect.Top, ux(1) - ux(0), (TB.Height / 100) * BarRect.Height)
            ' The text area is the bar shrunk by 2 px on every side. A bar narrower than 4 px
            ' ends up with an empty text area.
            TB.RectText = RectangleF.Inflate(TB.Rect, -2, -2)

            'Calcola lo stile della barra
            TB.CurrentStyle = pDefaultStyle.Combine(TB.Style)
            ' The style is built in layers: default style, then the bar's own style, then
            ' exactly one state style. A bar that is both selected and hovered gets only
            ' SelectedHoverStyle, not SelectedStyle as well.
            If TB Is pSelectedBar AndAlso TB IsNot pHoverBar Then
                TB.CurrentStyle = TB.CurrentStyle.Combine(pSelectedStyle)
            ElseIf TB Is pHoverBar AndAlso TB IsNot pSelectedBar Then
                TB.CurrentStyle = TB.CurrentStyle.Combine(pHoverStyle)
            ElseIf TB Is pHoverBar AndAlso TB Is pSelectedBar Then
                TB.CurrentStyle = TB.CurrentStyle.Combine(pSelectedHoverStyle)
                'Else TB non è selezionata e nemmeno l'utente l'ha hoverata
            End If
            If TB.RectBorderPen IsNot Nothing Then TB.RectBorderPen.Dispose()
            If TB.RectBrush IsNot Nothing Then TB.RectBrush.Dispose()
            With TB.CurrentStyle
                ' A border is drawn only when its width is above zero and its colour is not
                ' Color.Empty. A width of 0 or an unset colour gives no pen.
                If .BorderWidth > 0 AndAlso .BorderColor <> Color.Empty Then
                    TB.RectBorderPen = New Pen(.BorderColor, .BorderWidth)
                Else
                    TB.RectBorderPen = Nothing
                End If
                Select Case .FillStyle
                    Case Bar.FillStyleEnum.Solid
                        TB.RectBrush = New SolidBrush(.GetFill1Color)
                    Case Bar.FillStyleEnum.HorizontalGradient
                        TB.RectBrush = New LinearGradientBrush(New PointF(TB.Rect.Left, TB.Rect.Top), New PointF(TB.Rect.Right, TB.Rect.Top), .GetFill1Color, .GetFill2Color)
                    Case Bar.FillStyleEnum.VerticalGradient
                        TB.RectBrush = New LinearGradientBrush(New PointF(TB.Rect.Left, TB.Rect.Top), New PointF(TB.Rect.Left, TB.Rect.Bottom), .GetFill1Color, .GetFill2Color)
                    ' Inherits can still be left after every layer has been combined. It is
                    ' then drawn as no fill, the same as NoFill.
                    Case Bar.FillStyleEnum.NoFill, Bar.FillStyleEnum.Inherits
                        'Nessun colore di riempimento
                        TB.RectBrush = Nothing
                    Case Else
                        ' Fill styles outside the enumeration are painted solid red, not
                        ' thrown, so painting carries on.
                        TB.RectBrush = New SolidBrush(Color.Red) 'Stile di riempimento non previsto
                End Select
            End With

            'Segna questa barra come valida
            TB.RectOK = True
        End If

    End Sub

    Private Sub RecalculateBarsDrawData()
        RecalculateBarsDrawData(BarRect)
    End Sub

    Private Sub RecalculateBarsDrawData(Rect As Rectangle)
        Dim TB As Bar
        For Each TB In pBars
            RecalculateBarDrawData(Rect, TB, False)
        Next
    End Sub

    ''' <summary>
    ''' Order matters: background, hour lines, frame and title are drawn first, then bar data is
    ''' recalculated and the bars are painted. The title is always drawn under the bars.
    ''' </summary>
    Public Sub Draw(G As Graphics, R As Rectangle)
        ' A Static local is kept per control and created on the first paint.
        Static stFmtTitle As StringFormat
        Dim T1, T2 As Date, P As Period, DrawRect As Rectangle, MyPen As New Pen(ForeColor)

        'Lazily initialize StringFormats
        If stFmtTitle Is Nothing Then
            stFmtTitle = New StringFormat
            stFmtTitle.Alignment = StringAlignment.Center
            stFmtTitle.LineAlignment = StringAlignment.Center
        End If

        ' The same GetBarRect call as in OnResize, so DrawRect and the stored BarRect agree
        ' while the size, padding and fonts stay the same.
        DrawRect = GetBarRect(G, New Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical))

        'Calcola il periodo totale da visualizzare
        P = TotalPeriod

        'Azzera il controllo
        G.Clear(BackColor)

        'Calcola prima data inizio e fine
        T1 = New Date(P.StartDate.Year, P.StartDate.Month, P.StartDate.Day, P.StartDate.Hour, 0, 0)
        ' The range is widened to whole hours for the background and scale. Example: a period
        ' ending at 12:30 is drawn up to 13:00.
        T2 = New Date(P.EndDate.Year, P.EndDate.Month, P.EndDate.Day, P.EndDate.Hour, 0, 0)
        If P.EndDate.Minute > 0 OrElse P.EndDate.Second > 0 Then T2 = T2.Add(TimeSpan.FromHours(1))


        'Disegna lo sfondo
        'Rettangolo complessivo dell'area della barra
        DrawDayBackground(G, DrawRect, T1, T2)


        'Disegna le linee delle ore
        DrawHoursScale(G, DrawRect, T1, T2)


        'Disegna il rettangolo
        G.DrawRectangle(MyPen, DrawRect)
        MyPen.Dispose()

        If Text IsNot Nothing AndAlso Text <> "" AndAlso pTitleFont IsNot Nothing Then
            'Disegna il testo della fascia temporale (titolo)
            Using TitleBrush As New SolidBrush(pTitleColor)
                G.DrawString(Text, pTitleFont, TitleBrush, DrawRect, stFmtTitle)
            End Using
        End If


        'Calcola la posizione orizzontale della barra nel grafico
        RecalculateBarsDrawData(DrawRect)


        'Disegna le Barre
        DrawBars(G, T1, T2)
    End Sub


#Region " Funzioni "


    ''' <summary>
    ''' Restituisce la posizione orizzontale sulla barra corrispondente alla data specificata
    ''' </summary>
    Public Overloads Function GetX(D As Date) As Single
        Dim P As Period = TotalPeriod
        ' Maps a date linearly onto the stored BarRect. TotalPeriod is rebuilt on every call,
        ' and in the automatic scales that scans every bar. Example: BarRect.X 10, width 240,
        ' a 24-hour period, and D six hours after its start give 10 + 240 * 6 / 24 = 70. The
        ' period length is the divisor, so it must be longer than zero.
        Return BarRect.X + BarRect.Width * D.Subtract(P.StartDate).TotalHours / P.EndDate.Subtract(P.StartDate).TotalHours
    End Function

    ''' <summary>
    ''' Restituisce la posizione orizzontale sulla barra corrispondente alla data specificata
    ''' </summary>
    Public Overloads Function GetX(BarRect As Rectangle, D As Date) As Single
        ' The BarRect parameter hides the field of the same name, so this overload maps onto
        ' the rectangle passed in and not the stored one.
        Dim P As Period = TotalPeriod
        Return BarRect.X + BarRect.Width * D.Subtract(P.StartDate).TotalHours / P.EndDate.Subtract(P.StartDate).TotalHours
    End Function

    ''' <summary>
    ''' Restituisce la barra (l'ultima inserita prima in alto) che è sotto alla posizione relativa del controllo specificata
    ''' </summary>
    Public Function GetBarAtPosition(PT As Drawing.Point) As Bar
        ' The search runs from the end because DrawBars paints in collection order, so the
        ' last bar added is the one on top.
        For i As Integer = pBars.Count - 1 To 0 Step -1
            Dim TB As Bar = pBars(i)
            If TB.Rect.Contains(PT) Then Return TB
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Restituisce la barra (l'ultima inserita prima in alto) che è sotto alla posizione relativa del controllo specificata
    ''' </summary>
    Public Function GetBarAtPosition(PT As PointF) As Bar
        For i As Integer = pBars.Count - 1 To 0 Step -1
            Dim TB As Bar = pBars(i)
            If TB.Rect.Contains(PT) Then Return TB
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Restituisce la barra (l'ultima inserita prima in alto) che è sotto alla posizione relativa del controllo specificata
    ''' </summary>
    ''' <param name="X">Posizione X rispetto al controllo</param>
    ''' <param name="Y">Posizione Y rispetto al controllo</param>
    Public Function GetBarAtPosition(X As Integer, Y As Integer) As Bar
        Return GetBarAtPosition(New Drawing.Point(X, Y))
    End Function

    Public Function GetHourWidth() As Single
        'Ritorna la larghezza in pixels di un'ora sulla barra
        Dim P As Period = TotalPeriod
        ' Width of the last hour of the period on the stored BarRect. Example: 240 px over 24
        ' hours gives 10. On a linear scale every hour has the same width.
        Return GetX(P.EndDate) - GetX(P.EndDate.AddHours(-1))
    End Function


    ''' <summary>
    ''' Suspends repaints until ResumeRefresh is called. Nothing is counted, so one
    ''' ResumeRefresh ends any number of SuspendRefresh calls.
    ''' </summary>
    Public Sub SuspendRefresh()
        pLoading = True
    End Sub
    ''' <summary>
    ''' Always marks every bar stale and repaints. Data is recalculated on the next paint.
    ''' </summary>
    Public Sub ResumeRefresh(Optional ForceRefresh As Boolean = True)
        pLoading = False
        InvalidateBarsDrawData() 'Recalculates on draw
        Me.Invalidate()
    End Sub
#End Region

#Region " ovrides "

    Protected Overrides Sub OnTextChanged(e As System.EventArgs)
        MyBase.OnTextChanged(e)
        'Cambia il titolo sullo sfondo della barra
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e) 'Don't forget!
        'Font variati: ricalcola le dimensioni
        Me.OnResize(e)
    End Sub


    Protected Overrides Sub OnPaddingChanged(e As System.EventArgs)
        MyBase.OnPaddingChanged(e)
        ' Padding changes the layout rectangle, so it is worked out again the same way as
        ' after a resize.
        Me.OnResize(e)
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        Static FirstTime As Boolean = True

        MyBase.OnPaint(e)

        ' In the designer, demo bars are added once per control, on its first paint.
        If Me.DesignMode AndAlso FirstTime Then
            'Crea alcune barre a scopo di Demo
            Me.CreateDemoBars()
            FirstTime = False
        End If

        ' The R argument is not used inside Draw, which always lays out from the control's
        ' size and Padding.
        Draw(e.Graphics, New Rectangle(0, 0, Width, Height))
    End Sub

    ''' <summary>
    ''' Reading Me.Handle below creates the window handle if it does not exist yet. The result
    ''' is the only place outside Draw where BarRect and the label row heights are worked out.
    ''' </summary>
    Protected Overrides Sub OnResize(e As System.EventArgs)
        MyBase.OnResize(e)

        'Calcola l'area occupata dalla barra
        Dim MyGraphics As Graphics = Graphics.FromHwnd(Me.Handle)
        ' The Graphics from FromHwnd is disposed in Finally so it is released even if
        ' measuring throws.
        Try
            'Calcola il rettangolo della barra
            Me.BarRect = Me.GetBarRect(MyGraphics, New Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical))
        Finally
            'Rimozione oggetto grafico esterno in modo controllato
            MyGraphics.Dispose()
            MyGraphics = Nothing
        End Try

        'Invalidate resource of every bar
        InvalidateBarsDrawData()

        'Ridisegna il controllo
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        If Me.pHoverBar IsNot Nothing Then
            Dim TB As Bar = pHoverBar
            ' The hover bar is cleared before the restyle, because RecalculateBarDrawData
            ' reads pHoverBar to choose the style.
            pHoverBar = Nothing
            RecalculateBarDrawData(TB, True)
            Me.Invalidate()
            ToolTip.RemoveAll()
            ToolTip.Hide(Me) 'Hide
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        Dim TB As Bar

        MyBase.OnMouseMove(e)

        ' A Static local in an instance method keeps one value per control. It holds the bar
        ' under the cursor even when that bar is disabled, while pHoverBar holds only enabled
        ' bars.
        Static MyLastbar As Bar = Nothing

        ' Hit-testing uses each bar's Rect from the last paint. A bar that has never been
        ' drawn has an empty Rect and is never found.
        TB = GetBarAtPosition(e.Location)

        ' Work is done only when the bar under the cursor changes, or when an enabled bar under
        ' the cursor is not the hover bar, so tooltips and restyling are not repeated on every
        ' move inside one bar.
        If TB IsNot MyLastbar OrElse (TB IsNot Nothing AndAlso TB.Enabled AndAlso TB IsNot pHoverBar) Then
            Dim OldSelectedBar As Bar = pHoverBar
            ' Disabled bars never become the hover bar, so they get no hover style and cannot
            ' be clicked.
            If TB Is Nothing OrElse TB.Enabled = False Then pHoverBar = Nothing Else pHoverBar = TB
            If OldSelectedBar IsNot Nothing Then RecalculateBarDrawData(OldSelectedBar, True)
            If pHoverBar IsNot Nothing Then RecalculateBarDrawData(pHoverBar, True)
            Me.Invalidate()

            ' Any tooltip from the previous bar is removed before the new one is set.
            ToolTip.RemoveAll()
            ToolTip.Hide(Me) 'Hide

            ' The tooltip is set for a disabled bar too, because it checks TB and not
            ' pHoverBar.
            If TB IsNot Nothing Then
                If TB.ToolTip IsNot Nothing AndAlso TB.ToolTip <> "" Then
                    ToolTip.SetToolTip(Me, TB.ToolTip)
                End If
            End If

            MyLastbar = TB
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e) 'Altrimenti non scatta l'evento al controllo

        'Svuota lo stile assegnato a SelectedBar
        Dim OldbarToInvalidateStyle As Bar = pSelectedBar
        ' The old selection is marked stale because its style depends on pSelectedBar, which
        ' changes below.
        If OldbarToInvalidateStyle IsNot Nothing Then OldbarToInvalidateStyle.RectOK = False

        ' pHoverBar is Nothing over empty space and over disabled bars, so clicking either
        ' clears the selection and raises no BarClick.
        If pHoverBar IsNot Nothing Then
            'Questa barra è selezionata. Seleziona questa barra
            SelectedBar = pHoverBar
            pSelectedBar.RectOK = False
            ' BarClick comes after BarAfterUnselect, BarAfterSelect and BarSelectionChanged.
            ' Clicking the bar that is already selected raises only BarClick.
            RaiseEvent BarClick(Me, New BarClickEventArgs(e, Me.pHoverBar))
        Else
            'Deselect bars
            SelectedBar = Nothing
        End If

        Me.Invalidate()
    End Sub

#End Region

#Region " Gestione eventi di pBars "

    Private Sub pBars_Cleared(sender As Object, e As EventArgs) Handles pBars.Cleared
        'Elenco svuotato: invalida e ridisegna
        If pLoading = False Then
            InvalidateBarsDrawData()
            Me.Invalidate()
        End If
    End Sub

    Private Sub pBars_Inserted(sender As Object, e As ZENMEFEN.Generics.ItemIndexEventArgs(Of Bar)) Handles pBars.Inserted
        ' Bars need their parent so their own property changes can ask this control to
        ' repaint.
        e.Item.SetParentTimeline(Me)
        If pLoading = False Then
            InvalidateBarsDrawData()
            Me.Invalidate()
        End If
    End Sub

    Private Sub pBars_ItemChanged(sender As Object, e As ZENMEFEN.Generics.ItemIndexSubstituteEventArgs(Of Bar)) Handles pBars.ItemChanged
        ' The replaced bar is detached so later changes to it no longer repaint this control.
        e.OldItem.SetParentTimeline(Nothing)
        e.NewItem.SetParentTimeline(Me)

        If pLoading = False Then
            InvalidateBarsDrawData()
            Me.Invalidate()
        End If
    End Sub

    Private Sub pBars_Removed(sender As Object, e As ZENMEFEN.Generics.ItemIndexEventArgs(Of Bar)) Handles pBars.Removed
        e.Item.SetParentTimeline(Nothing)

        If pLoading = False Then
            InvalidateBarsDrawData()
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' One handler covers all four control-level styles. Any change marks all bars stale.
    ''' </summary>
    Private Sub Styles_Changed(sender As Object, e As EventArgs) Handles pDefaultStyle.Changed, pHoverStyle.Changed, pSelectedStyle.Changed, pSelectedHoverStyle.Changed
        InternalInvalidate(True)
    End Sub

#End Region

#Region " Classe BarStyle "

    <System.ComponentModel.TypeConverter(GetType(BarStyleTypeConverter))> _
    Public Class BarStyle
        Implements ICloneable

        Private pAlpha As Short 'Opacità della barra: 0-255 dove 0 è trasparente e 255 opaca. -1 indica di usare il valore predefinito
        Private pFillColor1 As Color 'Colore di riempimento usato per il riempimento solido oppure primo colore per la sfumatura
        Private pFillColor2 As Color 'Colore di riempimento usato per il colore della sfumatura se lo stile è Gradient (sfumatura da FillColor1 a FillColor2)
        Private pFillStyle As Bar.FillStyleEnum 'Stile del riempimento
        Private pTextColor As Color 'Colore del testo contenuto al centro della barra temporale
        Private pBorderColor As Color 'Colore del bordo della barra temporale
        Private pBorderWidth As Single 'Spessore del bordo in pixels della barra temporale

        Public Event Changed(Sender As Object, e As EventArgs)

        ''' <summary>
        ''' -1, Color.Empty and Inherits mean "unset". Combine replaces them with the values of
        ''' the style underneath.
        ''' </summary>
        Public Sub New()
            pAlpha = -1
            pFillColor1 = Color.Empty
            pFillColor2 = Color.Empty
            pFillStyle = Bar.FillStyleEnum.Inherits
            pTextColor = Color.Empty
            pBorderColor = Color.Empty
            pBorderWidth = -1
        End Sub

        Public Sub New(ByVal Alpha As Short, ByVal FillColor1 As Color, ByVal FillColor2 As Color, ByVal FillStyle As Bar.FillStyleEnum, ByVal TextColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Single)
            pAlpha = Alpha
            pFillColor1 = FillColor1
            pFillColor2 = FillColor2
            pFillStyle = FillStyle
            pTextColor = TextColor
            pBorderColor = BorderColor
            pBorderWidth = BorderWidth
        End Sub


        ''' <summary>
        ''' Opacità della barra: 0-255 dove 0 è trasparente e 255 opaca. -1 indica di usare il valore predefinito
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Opacità della barra: 0-255 dove 0 è trasparente e 255 opaca. -1 indica di usare il valore predefinito")> _
        <System.ComponentModel.DefaultValue(255)> _
        Property Alpha As Short
            Get
                Return pAlpha
            End Get
            Set(ByVal value As Short)
                ' -1 is allowed as the "unset" marker. Every other value must be a real alpha
                ' from 0 to 255.
                If value < -1 OrElse value > 255 Then Throw New ArgumentOutOfRangeException("Alpha", "Alpha must be between 0 and 255 or -1")
                pAlpha = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property


        ''' <summary>
        ''' Colore di riempimento/primo colore della sfumatura (se Style=Gradient) per lo sfondo della barra temporale. 
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Primo colore di riempimento usato per il riempimento solido oppure primo colore per la sfumatura")> _
        <System.ComponentModel.DefaultValue(GetType(Color), "ActiveCaption")> _
        Property Fill1Color As Color
            Get
                Return pFillColor1
            End Get
            Set(ByVal value As Color)
                pFillColor1 = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Colore di riempimento/secondo colore della sfumatura (se Style=Gradient) per lo sfondo della barra temporale.
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Secondo colore di riempimento usato per il colore della sfumatura se lo stile è Gradient (sfumatura da FillColor1 a FillColor2)")> _
        <System.ComponentModel.DefaultValue(GetType(Color), "Window")> _
        Property Fill2Color As Color
            Get
                Return pFillColor2
            End Get
            Set(ByVal value As Color)
                pFillColor2 = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property


        Public Function GetFill1Color() As Color
            ' Color.FromArgb accepts alpha only in the range 0 to 255, so the -1 marker has to
            ' be replaced by Combine first. The default style supplies 150 for this.
            Return Color.FromArgb(pAlpha, pFillColor1)
        End Function

        Public Function GetFill2Color() As Color
            Return Color.FromArgb(pAlpha, pFillColor2)
        End Function


        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Stile del riempimento della barra temporale. Impostare Inherits per specificare l'utilizzo dello stile predefinito")> _
        <System.ComponentModel.DefaultValue(GetType(Bar.FillStyleEnum), "VerticalGradient")> _
        Property FillStyle As Bar.FillStyleEnum
            Get
                Return pFillStyle
            End Get
            Set(ByVal value As Bar.FillStyleEnum)
                pFillStyle = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Colore del bordo della barra temporale
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Colore del bordo della barra temporale")> _
        <System.ComponentModel.DefaultValue(GetType(Color), "ActiveCaptionText")> _
        Property BorderColor As Color
            Get
                Return pBorderColor
            End Get
            Set(ByVal value As Color)
                pBorderColor = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Spessore del bordo in pixels della barra temporale. Specificare -1 per indicare l'uso del valore predefinito
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Spessore del bordo della barra temporale. Specificare -1 per indicare l'uso del valore predefinito")> _
        Property BorderWidth As Single
            Get
                Return pBorderWidth
            End Get
            Set(ByVal value As Single)
                Dim IntValue As Long = CLng(value)
                ' The rule is -1, 0 or a positive width.
                If value < -1 OrElse (IntValue > -1 AndAlso IntValue < 0) Then Throw New ArgumentOutOfRangeException("BorderWidth", "BorderWidth must be -1, 0 or positive value")
                pBorderWidth = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Colore del testo contenuto al centro della barra temporale
        ''' </summary>
        <System.ComponentModel.NotifyParentProperty(True)> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.Description("Colore del testo contenuto al centro della barra temporale")> _
        <System.ComponentModel.DefaultValue(GetType(Color), "ActiveCaptionText")> _
        Property TextColor As Color
            Get
                Return pTextColor
            End Get
            Set(ByVal value As Color)
                pTextColor = value
                RaiseEvent Changed(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Any property of PriorityBarStyle that holds its "unset" marker (-1, Color.Empty or
        ''' Inherits) falls back to this style. Example: default alpha 150 combined with a bar
        ''' style alpha of -1 gives 150, and combining that with a hover alpha of 255 gives 255.
        ''' </summary>
        Public Overloads Function Combine(PriorityBarStyle As BarStyle) As BarStyle
            If PriorityBarStyle Is Nothing Then
                ' When there is nothing to combine, this instance itself is returned and not a
                ' copy, so the caller shares it.
                Return Me
            Else
                With PriorityBarStyle
                    Return New BarStyle( _
                        If(.pAlpha > -1, .pAlpha, pAlpha), _
                        If(.pFillColor1 <> Color.Empty, .pFillColor1, pFillColor1), _
                        If(.pFillColor2 <> Color.Empty, .pFillColor2, pFillColor2), _
                        If(.pFillStyle <> Bar.FillStyleEnum.Inherits, .pFillStyle, pFillStyle), _
                        If(.pTextColor <> Color.Empty, .pTextColor, pTextColor), _
                        If(.pBorderColor <> Color.Empty, .pBorderColor, pBorderColor), _
                        If(.pBorderWidth > -1, .pBorderWidth, pBorderWidth))
                End With
            End If
        End Function


        Public Overloads Overrides Function ToString() As String
            Return ToString(System.Threading.Thread.CurrentThread.CurrentCulture)
        End Function

        ''' <summary>
        ''' Writes Key=Value pairs separated by ";". ConvertFrom reads them back and needs all
        ''' seven keys present.
        ''' </summary>
        Public Overloads Function ToString(culture As Globalization.CultureInfo) As String
            Dim SB As New System.Text.StringBuilder

            ' Colours are written through Color.ToString, for example "Color [Window]", which
            ' ColorFromString takes apart again.
            SB.Append("Alpha=" & pAlpha.ToString(culture))
            SB.Append(";")
            SB.Append("Fill1Color=" & pFillColor1.ToString)
            SB.Append(";")
            SB.Append("Fill2Color=" & pFillColor2.ToString)
            SB.Append(";")
            SB.Append("FillStyle=" & pFillStyle.ToString)
            SB.Append(";")
            SB.Append("TextColor=" & pTextColor.ToString)
            SB.Append(";")
            SB.Append("BorderColor=" & pBorderColor.ToString)
            SB.Append(";")
            SB.Append("BorderWidth=" & pBorderWidth.ToString(culture))

            Return SB.ToString
        End Function

        ''' <summary>
        ''' Crea una copia perfetta di questo bar style
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Colours and the enumeration are value types, so the copy shares no state with
            ' this style.
            Return New BarStyle(pAlpha, pFillColor1, pFillColor2, pFillStyle, pTextColor, pBorderColor, pBorderWidth)
        End Function

    End Class

    'ExpandableObjectConverter gestirà automaticamente le proprietà non browsable
    Friend Class BarStyleTypeConverter
        Inherits System.ComponentModel.ExpandableObjectConverter

        'Override CanConvertFrom in order to return true when the source type is a string.
        Public Overloads Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function

        'Override CanConvertTo in order to return true when the destination type is a string or a BarStyle.
        Public Overloads Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse destinationType Is GetType(BarStyle)
        End Function

        'Overrides IsValid in order to return true if the value can be serialized to string.
        Public Overloads Overrides Function IsValid(context As System.ComponentModel.ITypeDescriptorContext, value As Object) As Boolean
            If value Is Nothing OrElse CStr(value).ToUpper = "NOTHING" Then
                Return True
            Else
                Try
                    Return (ValidateAndSplit(CStr(value)) IsNot Nothing)
                Catch ex As ArgumentException
                    Return False
                End Try
            End If
        End Function
        Private Shared Function CheckColorValue(Value As String) As Boolean
            ' "NOTHING" is accepted as a colour value alongside anything ColorConverter
            ' considers valid.
            If Value.ToUpper = "NOTHING" Then
                Return True
            End If
            If Value.StartsWith("Color [") AndAlso Value.EndsWith("]") Then Return True
            Dim MyConverter As New Drawing.ColorConverter()
            Return (MyConverter.CanConvertFrom(GetType(System.String)) AndAlso MyConverter.IsValid(Value))
        End Function

        ''' <summary>
        ''' Accepts a defined numeric value, a member name compared without case, or "NOTHING".
        ''' An empty string is rejected.
        ''' </summary>
        Private Shared Function CheckEnum(Value As String, EnumType As Type) As Boolean
            Dim Names As String() = System.Enum.GetNames(EnumType)
            Dim SingleValue As String
            If Value = "" Then Return False
            'Se è un numero, controlla se contenuto tra i possibili valori
            If IsNumeric(Value) Then
                Dim LongValue As Long = CLng(Value)
                ' Each enumeration value is converted to Long so it can be compared with the
                ' parsed number.
                For Each MyValue As Long In System.Enum.GetValues(EnumType)
                    If LongValue = MyValue Then Return True
                Next
                Return False
            Else
                'Se è nothing, torna true
                If Value.ToUpper = "NOTHING" Then Return True

                'Altrimenti verifica se nella string corrisponde ad uno dei valori
                For Each SingleValue In System.Enum.GetNames(EnumType)
                    If String.Compare(SingleValue, Value, True) = 0 Then Return True
                Next
                Return False
            End If
        End Function
        ''' <summary>
        ''' Never returns Nothing: malformed input always throws. Keys are upper-cased but not
        ''' trimmed, while values are trimmed.
        ''' </summary>
        Private Function ValidateAndSplit(Str As String) As Specialized.StringDictionary
            Dim D As New Specialized.StringDictionary, index As Integer
            Dim parametro As String, value As String
            If Str Is Nothing Then Throw New ArgumentException("Parameters nothing!")
            Str = Str.Trim
            If Str = "" Then Throw New ArgumentException("Parameters not present")

            ' A trailing ";" leaves an empty piece with no "=", which throws.
            For Each SingleParam As String In Str.Split(";"c)
                index = SingleParam.IndexOf("=")
                ' An index of 0 means the key is empty, and -1 means there is no "=".
                If index <= 0 Then Throw New ArgumentException("Each parameter must be in the form Key=Value")
                If index = SingleParam.Length - 1 Then Throw New ArgumentException("The value part of Key=Value not found")
                parametro = SingleParam.Substring(0, index).ToUpper
                value = SingleParam.Substring(index + 1).Trim

                ' A key that appears twice makes StringDictionary.Add throw.
                Select Case parametro
                    Case "ALPHA"
                        If Not IsNumeric(value) OrElse CInt(value) < -1 OrElse CInt(value) > 255 Then Throw New ArgumentOutOfRangeException("Alpha must be between 0 and 255 or -1")
                    Case "FILL1COLOR", "FILL2COLOR", "TEXTCOLOR", "BORDERCOLOR"
                        'Sul colore accetta formati come "Window"
                        If Not CheckColorValue(value) Then Throw New ArgumentOutOfRangeException("Color format of " & parametro & " not correct")
                    Case "FILLSTYLE"
                        If Not CheckEnum(value, GetType(TimeLine.Bar.FillStyleEnum)) Then Throw New ArgumentOutOfRangeException("FillStyle not correct")
                    Case "BORDERWIDTH"
                        If Not IsNumeric(value) OrElse CInt(value) < -1 Then Throw New ArgumentOutOfRangeException("BorderWidth must be -1, 0 or positive numeric value")
                    Case Else
                        Throw New ArgumentException(parametro & " is a not known parameter")
                End Select

                'Se siamo qua i parametri sono validi
                D.Add(parametro, value)
            Next

            Return D
        End Function

        Public Shared Function ColorFromString(Str As String) As Color
            If Str.StartsWith("Color [") AndAlso Str.EndsWith("]") Then
                Dim ValueStr As String = Str.Substring(7, Str.Length - 8)
                ' "Color [" is 7 characters long, so 8 characters come off in total. Example:
                ' "Color [Red]" has length 11, and Substring(7, 3) gives "Red".
                Return Color.FromName(Str.Substring(7, Str.Length - 8))
            Else
                ' Any other text goes to ColorConverter, which accepts names such as "Window".
                Return DirectCast(New ColorConverter().ConvertFromString(Str), Drawing.Color)
            End If
        End Function


        'Overrides ConvertFrom to convert from a string to a BarStyle object.
        Public Overloads Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            ' The text "Nothing", in any case, stands for a null style, and ConvertTo writes a
            ' null style as "Nothing".
            If value Is Nothing OrElse CStr(value).ToUpper = "NOTHING" Then
                Return Nothing
            Else
                Dim D As Specialized.StringDictionary = ValidateAndSplit(CStr(value))
                If D Is Nothing Then Throw New ArgumentException("BarStyle format error")
                ' A key missing from the text reads as Nothing from the StringDictionary, so
                ' the matching Parse or conversion fails.
                Return New BarStyle( _
                    Short.Parse(D("ALPHA"), culture), _
                    ColorFromString(D("FILL1COLOR")), _
                    ColorFromString(D("FILL2COLOR")), _
                    [Enum].Parse(GetType(Bar.FillStyleEnum), D("FILLSTYLE")), _
                    ColorFromString(D("TEXTCOLOR")), _
                    ColorFromString(D("BORDERCOLOR")), _
                    Single.Parse(D("BORDERWIDTH"), culture))
            End If
        End Function

        'Overrides ConvertTo to convert from a BarStyle to a string.
        Public Overloads Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If value Is Nothing Then
                Return "Nothing"
            Else
                Return DirectCast(value, BarStyle).ToString(culture)
            End If
        End Function

    End Class

#End Region

#Region " Classe Bar "

    ''' <summary>
    ''' Barra temporale disegnata su TimeLine
    ''' </summary>
    Public Class Bar

        ''' <summary>
        ''' Inherits is the "unset" marker used by Combine. NoFill actively turns the fill off.
        ''' </summary>
        Public Enum FillStyleEnum
            Solid
            HorizontalGradient
            VerticalGradient
            NoFill
            [Inherits]
        End Enum

        Private WithEvents pPeriod As Period  'Periodo temporale della barra
        Private pEnabled As Boolean = True 'Specifica se questa barra è/può essre selezionata cliccando con il mouse
        ''' <summary>
        ''' A percentage of BarRect's height: 0 is the top edge and 100 the bottom edge.
        ''' </summary>
        Private pTop As Single 'Posizione in percentuale rispetto all'area totale utile della timeline: 0=alto, 100=basso
        Private pHeight As Single  'Altezza in percentuale rispetto all'area totale utile della barra
        Private pParentTimeLine As TimeLine 'TimeLine a cui appartiene la barra o Nothing se non inserita o se è stata rimossa
        Private WithEvents pStyle As BarStyle 'Stile specifico di questa barra temporale
        Private pText As String  'Testo contenuto al centro della barra temporale
        Private pToolTip As String  'Tooltip mostrato lasciando il mouse sopra alla barra
        Private pTag As Object  'Tag memorizzato con la barra

        ''' <summary>
        ''' RectOK False means Rect, RectText, CurrentStyle, RectBrush and RectBorderPen must be
        ''' rebuilt before the bar is drawn.
        ''' </summary>
        Friend RectOK As Boolean = False  'Se true, Rect, CurrentStyle sono validi e non vanno ricalcolati
        Friend CurrentStyle As BarStyle 'Stile correntemente utilizzato per disegnare la barra; al momento del disegno ricalcolato tra pdefaultstyle(TimeLine e pStyle (TimeLIne.Bar)
        Friend Rect As RectangleF    'Area su cui disegnare la barra temporale
        Friend RectText As RectangleF 'Area su cui disegnare il testo della barra temporale
        Friend RectBrush As Brush 'Brush di riempimento del rectangle
        Friend RectBorderPen As Pen 'Pen di disegno del bordo del rectangle

        Public Delegate Sub AfterSelectedEventHandler(sender As Object, e As BarEventArgs)
        Public Delegate Sub AfterUnSelectedEventHandler(sender As Object, e As BarEventArgs)
        Public Delegate Sub AfterHoverEventHandler(sender As Object, e As BarEventArgs)
        Public Delegate Sub AfterUnHoverEventHandler(sender As Object, e As BarEventArgs)

        Public Event AfterSelected As AfterSelectedEventHandler
        Public Event AfterUnSelected As AfterUnSelectedEventHandler
        Public Event AfterHover As AfterHoverEventHandler
        Public Event AfterUnHover As AfterUnHoverEventHandler

        ''' <summary>
        ''' Crea una nuova barra temporale
        ''' </summary>
        ''' <param name="StartDate">Data di inizio della barra temporale</param>
        ''' <param name="EndDate">Data di termine della barra temporale</param>
        Public Sub New(StartDate As Date, EndDate As Date)
            Me.New(StartDate, EndDate, 10, 80, "", Nothing, True, Nothing)
        End Sub

        ''' <summary>
        ''' Crea una nuova barra temporale
        ''' </summary>
        ''' <param name="StartDate">Data di inizio della barra temporale</param>
        ''' <param name="EndDate">Data di termine della barra temporale</param>
        ''' <param name="Top">Posizione in percentuale del lato superiore della barra rispetto all'area totale utile della TimeLine: 0=alto, 100=basso</param>
        ''' <param name="Height">Altezza in percentuale della barra rispetto all'area totale utile della barra</param>
        ''' <param name="Text">Etichetta mostrata al centro della barra</param>
        ''' <param name="ToolTip">Tooltip mostrato lasciando il mouse sopra alla barra</param>
        ''' <param name="Enabled">Se True (Default), questa barra è/può essre selezionata cliccando con il mouse e reagisce al passaggio del mouse</param>
        ''' <param name="Style">Stile specifico di questa barra temporale</param>
        ''' <param name="Tag">Tag memorizzato con la barra</param>
        Public Sub New(StartDate As Date, EndDate As Date, Top As Single, Height As Single, Text As String, Optional ToolTip As String = Nothing, Optional Enabled As Boolean = True, Optional Style As BarStyle = Nothing, Optional Tag As Object = Nothing)
            Me.pPeriod = New Period(StartDate, EndDate)
            ' The constructor stores Top and Height without the 0 to 100 check that the
            ' properties apply.
            pTop = Top
            pHeight = Height
            pText = Text
            pEnabled = Enabled
            If ToolTip IsNot Nothing Then Me.ToolTip = ToolTip
            If Tag IsNot Nothing Then Me.Tag = Tag
            pStyle = Style
        End Sub


        ''' <summary>
        ''' Richiama l'invalidate del controllo, se è non nothing
        ''' </summary>
        ''' <param name="InvalidateBarsDrawData">Indica se invalidare anche i dati di posizionamento delle barre (vedi pTimeline.InvalidateBarsDrawData)</param>
        ''' <param name="InvalidateOnlyThisBar">Se True, invalida solo questa barra e non i dati di posizionamento delle altre barre</param>
        Private Sub ParentInvalidate(InvalidateBarsDrawData As Boolean, Optional InvalidateOnlyThisBar As Boolean = False)
            'Invalidate bar
            If InvalidateOnlyThisBar Then RectOK = False 'Questa barra ha bisogno di essere ricalcolata

            ' With InvalidateOnlyThisBar, only this bar is marked stale and the parent is
            ' asked to repaint without marking the other bars. Example: changing Top
            ' recalculates one bar. A bar with no parent is only marked.
            If pParentTimeLine IsNot Nothing Then
                pParentTimeLine.InternalInvalidate(InvalidateBarsDrawData And Not InvalidateOnlyThisBar)
            End If
        End Sub


        ''' <summary>
        ''' Assegna questa barra ad una timeline
        ''' </summary>
        ''' <param name="ParentTimeline">Timeline a cui assegnare questa barra o Nothing per rimuoverla</param>
        Friend Sub SetParentTimeline(ParentTimeline As TimeLine)
            ' A bar keeps track of one parent only. Adding it to a second timeline points it
            ' at the second one.
            Me.pParentTimeLine = ParentTimeline
        End Sub

        Public Sub [Select]()
            Me.Selected = True
        End Sub

        Public Sub Unselect()
            Me.Selected = False
        End Sub

        ''' <summary>
        ''' Stile esplicito della barra temporale
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Appearance")> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        <System.ComponentModel.Description("Stile esplicito della barra temporale")> _
        Public Property Style As BarStyle
            Get
                Return pStyle
            End Get
            Set(value As BarStyle)
                ' Assigning to the WithEvents field moves the Changed handler to the new
                ' style. The bar is then marked stale and a repaint is requested.
                pStyle = value
                ParentInvalidate(False, True)
            End Set
        End Property

        ''' <summary>
        ''' Periodo della barra temporale
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Data")> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        <System.ComponentModel.Description("Periodo della barra temporale")> _
        Public ReadOnly Property Period As Period
            Get
                Return pPeriod
            End Get
        End Property

        ''' <summary>
        ''' Testo centrato nel centro della barra temporale
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Data")> _
        <System.ComponentModel.Description("Testo posizionato al centro della barra temporale")> _
        Public Property Text As String
            Get
                Return pText
            End Get
            Set(value As String)
                ' Text is read from RectText at paint time, so only a repaint is needed and no
                ' recalculation.
                pText = value

                'Barra disegnata a text variato
                Me.ParentInvalidate(False)
            End Set
        End Property

        ''' <summary>
        ''' Posizione da 0 a 100 del lato superiore della barra temporale rispetto all'area utile della TimeLine. 0 = bordo superiore, 100 = bordo inferiore.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Layout")> _
        <System.ComponentModel.Description("Posizione da 0 a 100 del lato superiore della barra temporale rispetto all'area utile della TimeLine. 0 = bordo superiore, 100 = bordo inferiore.")> _
        Public Property Top As Single
            Get
                Return pTop
            End Get
            Set(value As Single)
                If value < 0 Or value > 100 Then Throw New ArgumentOutOfRangeException("Top è espresso in percentuale: valori possibili 0-100")
                pTop = value

                ParentInvalidate(False, True) 'Rimisura la posizione di questa barra
            End Set
        End Property

        ''' <summary>
        ''' Altezza da 0 a 100 della barra temporale. 100 = altezza complessiva area utile TimeLine.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Layout")> _
        <System.ComponentModel.Description("Altezza da 0 a 100 della barra temporale. 100 = altezza complessiva area utile TimeLine.")> _
        Public Property Height As Single
            Get
                Return pHeight
            End Get
            Set(value As Single)
                If value < 0 Or value > 100 Then Throw New ArgumentOutOfRangeException("Height è espresso in percentuale: valori possibili 0-100")
                pHeight = value
                ParentInvalidate(False, True) 'Rimisura la posizione di questa barra
            End Set
        End Property

        ''' <summary>
        ''' Specifica se la barra è cliccabile e reagisce al passaggio del mouse.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Behavior")> _
        <System.ComponentModel.Description("Specifica se la barra è cliccabile e reagisce al passaggio del mouse.")> _
        Public Property Enabled As Boolean
            Get
                Return pEnabled
            End Get
            Set(value As Boolean)

                pEnabled = value

                'Se la barra è quella evidenziata, ridisegna il controllo
                If pParentTimeLine IsNot Nothing AndAlso pParentTimeLine.pHoverBar Is Me Then
                    If Not value Then
                        pParentTimeLine.pHoverBar = Nothing
                        pParentTimeLine.RecalculateBarDrawData(Me, True)
                    End If
                    pParentTimeLine.InternalInvalidate(False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Specifica se la barra corrente è quella selezionata del controllo
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Behavior")> _
        <System.ComponentModel.Description("Specifica se la barra corrente è quella selezionata del controllo")> _
        Public Property Selected As Boolean
            Get
                If pParentTimeLine Is Nothing Then Return False

                Return pParentTimeLine.pSelectedBar Is Me
            End Get
            Set(value As Boolean)
                ' A bar not inside a timeline cannot be selected or hovered. The setter
                ' returns without doing anything.
                If pParentTimeLine Is Nothing Then Exit Property

                'Recupera il riferimento alla barra correntemente selezionata, senza generare eventi
                Dim TB As Bar = pParentTimeLine.pSelectedBar

                ' Goes through SelectedBar, so the selection events are raised. Unselecting a
                ' bar that is not the selected one changes nothing.
                If value Then
                    'Questa barra è selezionata. Seleziona questa barra
                    pParentTimeLine.SelectedBar = Me
                ElseIf pParentTimeLine.pSelectedBar Is Me Then
                    'Deselect bars
                    pParentTimeLine.SelectedBar = Nothing
                End If

                'Rimisura questa barra
                ParentInvalidate(False, True)
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Behavior")> _
        <System.ComponentModel.Description("Specifica se la barra corrente è evidenziata come quando il cursore del mouse vi passa sopra")> _
        Public Property IsHover As Boolean
            Get
                If pParentTimeLine Is Nothing Then Return False
                Return pParentTimeLine.pHoverBar Is Me
            End Get
            Set(value As Boolean)
                If pParentTimeLine Is Nothing Then Exit Property

                ' Sets the hover state directly, with no mouse and no events. Both the old and
                ' the new hover bar are restyled with Force, because their cached style
                ' depends on pHoverBar.
                Dim PreviousHoverbar As Bar = pParentTimeLine.pHoverBar

                'Imposta la property
                If value Then
                    Me.pParentTimeLine.pHoverBar = Me
                ElseIf pParentTimeLine.pHoverBar Is Me Then
                    Me.pParentTimeLine.pHoverBar = Nothing
                End If


                'Ricalcola lo stile utilizzato, considerando lo stile della stessa
                'Forzo sempre il ricalcolo. Vedi metodo con il ricalcolo e la condizione su force (V 1.2.0)
                If PreviousHoverbar IsNot Nothing AndAlso PreviousHoverbar IsNot Me.pParentTimeLine.pHoverBar Then Me.pParentTimeLine.RecalculateBarDrawData(PreviousHoverbar, True)
                If Me.pParentTimeLine.pHoverBar IsNot Nothing Then Me.pParentTimeLine.RecalculateBarDrawData(Me.pParentTimeLine.pHoverBar, True)

                'Rimisura questa barra
                ParentInvalidate(False, True)
            End Set
        End Property

        ''' <summary>
        ''' Testo contenuto nel ToolTip mostrato lasciando il cursore del mouse su questa barra temporale. Può contenere CRLF
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.Category("Data")> _
        <System.ComponentModel.Description("Testo contenuto nel ToolTip mostrato lasciando il cursore del mouse su questa barra temporale. Può contenere CRLF")> _
        Public Property ToolTip As String
            Get
                Return pToolTip
            End Get
            Set(value As String)
                pToolTip = value
            End Set
        End Property

        ''' <summary>
        ''' Tag memorizzato con la barra
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property Tag As Object
            Get
                Return pTag
            End Get
            Set(value As Object)
                pTag = value
            End Set
        End Property


        Public Overloads Overrides Function ToString() As String
            If pText Is Nothing OrElse pText = "" Then
                If pParentTimeLine IsNot Nothing Then
                    ' Bars without text are named by their 1-based position, for example
                    ' "Bar3" for the third one.
                    Return "Bar" & (pParentTimeLine.Bars.IndexOf(Me) + 1).ToString
                Else
                    Return "Bar"
                End If
            Else
                Return pText
            End If
        End Function

        ''' <summary>
        ''' A period change can move the whole scale, so every bar is marked stale.
        ''' </summary>
        Private Sub pPeriod_Changed(sender As Object, e As EventArgs) Handles pPeriod.Changed
            'Barra modificata alla sua data/ora
            'Richiede dunque il ricalcolo del posizionamento delle barre
            ParentInvalidate(True)
        End Sub

        ''' <summary>
        ''' Only this bar is marked stale, since True And Not True passes False to the parent.
        ''' </summary>
        Private Sub pStyle_Changed(sender As Object, e As EventArgs) Handles pStyle.Changed
            'Variazione sullo stile della barra. Invalida la barra
            ParentInvalidate(True, True)
        End Sub
    End Class

#End Region

#Region " Classi di EventArgs "

    Public Class BarEventArgs
        Inherits EventArgs

        Public ReadOnly Bar As Bar

        Public Sub New(Bar As Bar)
            MyBase.New()
            Me.Bar = Bar
        End Sub
    End Class

    Public Class BarClickEventArgs
        Inherits System.Windows.Forms.MouseEventArgs

        Public ReadOnly SelectedBar As Bar

        Friend Sub New(e As System.Windows.Forms.MouseEventArgs, SelectedBar As Bar)
            ' The mouse data is copied so BarClick handlers get the button, click count and
            ' position along with the bar.
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.SelectedBar = SelectedBar
        End Sub
    End Class

#End Region

#Region " Enumerazioni "

    ''' <summary>
    ''' Tipo di scala temporale da utilizzare sulla barra
    ''' </summary>
    Public Enum TimeScaleEnum

        ''' <summary>
        ''' Visualizza l'intero periodo temporale coperto dalle barre, con mezz'ora di margine prima e dopo
        ''' </summary>
        Content

        ''' <summary>
        ''' Visualizza per intero i giorni coperti dalle barre
        ''' </summary>
        ContentDays

        ''' <summary>
        ''' Permette di scegliere l'intervallo temporale da visualizzare (StartDate, EndDate)
        ''' </summary>
        Manual
    End Enum

    ''' <summary>
    ''' Stile di disegno del fondo della giornata in una timeline
    ''' </summary>
    Public Enum DayStyleEnum
        'Ombreggiato soft: notte fino alle 5, sfumatura verso il colore diurno fino alle 7, giorno fino alle 19,
        'sfumatura verso il notturno fino alle 21, poi notte
        SoftShaded

        'Ombreggiato forte: notte fino alle 6, giorno dalle 6 alle 20, poi notte
        HardShaded

        'Tutto l'intera giornata con lo stesso colore di fondo DayColor
        Solid

        'Disegna l'immagine DayImage ridimensionata alle dimensioni del giorno
        Image

        'Non disegnare il background
        Custom
    End Enum

#End Region

End Class

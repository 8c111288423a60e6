Imports ZENMEFEN.Base
Imports ZENMEFEN.Foundation
Imports ZENMEFEN.Foundation.SystemBase

Namespace Config
''' <summary>
''' Descrive le informazioni relative di ogni singola voce di configurazione
''' </summary>
''' <remarks></remarks>
Public Class ItemInfo

    ''' <summary>
    ''' </summary>
    ''' <param name="ValueType">Tipo di valore atteso dalla voce di configurazione</param>
    ''' <remarks></remarks>
    Public Enum ValueTypeEnum
        ''' <summary>
        ''' ValueType is only recorded; which property is used (Int32Value, DateValue, ...) decides
        ''' the conversion.
        ''' </summary>
        [String]
        [Integer]
        UnsignedInteger
        [Decimal]
        [Boolean]
        [Date]
        [DateTime]
    End Enum

    ''' <summary>
    ''' Puntatore all'oggetto che contiene questa voce
    ''' </summary>
    ''' <remarks></remarks>
    Public Parent As PermanentMemoryBase

    ''' <summary>
    ''' Chiave che identifica il valore da gestire
    ''' </summary>
    ''' <remarks></remarks>
    Public Key As String

    ''' <summary>
    ''' Tipo di dato del valore
    ''' </summary>
    ''' <remarks></remarks>
    Public ValueType As ValueTypeEnum

    ''' <summary>
    ''' Valore di default
    ''' </summary>
    ''' <remarks></remarks>
    Public DefaultValue As String

    ''' <summary>
    ''' Predispone tutte le informazioni relative alla voce di configurazione
    ''' </summary>
    ''' <param name="Parent">Oggetto che contiene il valore di questa voce di configurazione</param>
    ''' <param name="Key">Chiave da utilizzare per la gestione della voce di configurazione</param>
    ''' <param name="ValueType">Indica il tipo di dato del valore di questa voce di configurazione</param>
    ''' <param name="DefaultValue">Indica il valore di default della voce di configurazione</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As String)
        Me.Parent = Parent
        Me.Key = Key
        Me.ValueType = ValueType
        Me.DefaultValue = DefaultValue
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Boolean)
        ' The Boolean default is turned into text by the same SHA.ConvertToString call that
        ' SetValue(Boolean) uses, so stored text and default share one form.
        Me.New(Parent, Key, ValueType, SHA.ConvertToString(DefaultValue))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Byte)
        ' Numeric and date defaults are kept as it-IT text, the same form SetValue writes, so the
        ' setters can compare by text.
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Int16)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Int32)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Int64)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    <CLSCompliant(False)>
    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As UInt16)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    <CLSCompliant(False)>
    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As UInt32)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    <CLSCompliant(False)>
    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As UInt64)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As DateTime)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Single)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Double)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    Public Sub New(ByVal Parent As PermanentMemoryBase, ByVal Key As String, ByVal ValueType As ValueTypeEnum, ByVal DefaultValue As Decimal)
        Me.New(Parent, Key, ValueType, DefaultValue.ToString(PermanentMemoryBase.itITCulture))
    End Sub

    ''' <summary>
    ''' Rappresenta il valore della voce di configurazione trattandolo come stringa (anche se presenta un tipo diverso)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Ignora l'impostazione ValueType!!</remarks>
    Public Property Value() As String
        Get
            ' Value goes through StringValue, so it follows the same rule of deleting the key when
            ' the default is set.
            Return StringValue
        End Get
        Set(ByVal value As String)
            StringValue = value
        End Set
    End Property

    Public Property BooleanValue() As Boolean
        Get
            Return Parent.GetBoolean(Key, DefaultValue)
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the numeric setters, this compares after converting the default, so the
            ' default's spelling does not matter here.
            If value <> SHA.ConvertToBoolean(DefaultValue, False) Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property ByteValue() As Byte
        Get
            ' DefaultValue is parsed again on every read and before the key lookup, so a default
            ' that it-IT cannot parse throws here even when the key is present.
            Return Parent.GetByte(Key, Byte.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Byte)
            ' The comparison is on it-IT text, so DefaultValue must read exactly as
            ' ToString(itITCulture) would write it; otherwise a value equal to the default is
            ' still stored. For Byte this is plain digits, e.g. 200 -> "200".
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property Int16Value() As Int16
        Get
            Return Parent.GetInt16(Key, Int16.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Int16)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property Int32Value() As Int32
        Get
            Return Parent.GetInt32(Key, Int32.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Int32)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property Int64Value() As Int64
        Get
            Return Parent.GetInt64(Key, Int64.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Int64)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    <CLSCompliant(False)>
    Public Property UInt16Value() As UInt16
        Get
            Return Parent.GetUInt16(Key, UInt16.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As UInt16)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    <CLSCompliant(False)>
    Public Property UInt32Value() As UInt32
        Get
            Return Parent.GetUInt32(Key, UInteger.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As UInt32)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    <CLSCompliant(False)>
    Public Property UInt64Value() As UInt64
        Get
            Return Parent.GetUInt64(Key, UInt64.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As UInt64)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property SingleValue() As Single
        Get
            Return Parent.GetSingle(Key, Single.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Single)
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property DoubleValue() As Double
        Get
            Return Parent.GetDouble(Key, Double.Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Double)
            ' General format keeps 15 significant digits for Double (7 for Single in SingleValue),
            ' so a value needing more is stored and read back rounded, and the default match is
            ' made on the rounded text.
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property DecimalValue() As Decimal
        Get
            Return Parent.GetDecimal(Key, [Decimal].Parse(DefaultValue, Globalization.NumberStyles.Any, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Decimal)
            ' Decimal keeps its scale in text: 1.5 is written "1,5", while 1.50 is written "1,50".
            ' The second does not match a default of "1,5" and is stored.
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property StringValue() As String
        Get
            Return Parent.GetString(Key, DefaultValue)
        End Get
        Set(ByVal value As String)
            ' A value equal to the default is removed rather than stored, so a key exists only
            ' while its value differs from the default. VB compares a Nothing string as equal to
            ' "", so with a Nothing default, setting "" deletes the key.
            If value <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

    Public Property DateValue() As Date
        Get
            Return Parent.GetDate(Key, DateTime.Parse(DefaultValue, PermanentMemoryBase.itITCulture))
        End Get
        Set(ByVal value As Date)
            ' The it-IT general date format has no milliseconds, so a value differing from the
            ' default only in milliseconds counts as the default and deletes the key. Stored dates
            ' lose their milliseconds too.
            If value.ToString(PermanentMemoryBase.itITCulture) <> DefaultValue Then
                Parent.SetValue(Key, value)
            Else
                Parent.OnDeleteValue(Key)
            End If
        End Set
    End Property

End Class

''' <summary>
''' Base per la memoria permanente
''' </summary>
''' <remarks>La memoria permanente è condivisa da tutti i processi</remarks>
Public MustInherit Class PermanentMemoryBase
    Implements IDisposable

    Public ReadOnly Items As New Dictionary(Of String, ItemInfo)

    ' PRIORITA': Specifica se deve essere privilegiata la velocità o la stabilità
    ' Se la priorità è Stabilità, ogni volta che un valore è memorizzato o cancellato,
    ' viene immediatamente scritta su disco la versione del file; in caso di crash
    ' di sistema (tipo spegnimento improvviso) l'impostazione va persa.
    ' Se la priorità è Velocità, il file viene riscritto solo al momento del Dispose
    '
    ' I parametri permanenti relativi all'avvio dell'azienda o che concernono la
    ' sicurezza devono prevedere la scrittura su disco immediata per evitare di dover
    ' rieseguire il setup in caso di crash.
    '
    ' Vice versa i parametri personali e di funzionalità è opportuno tenerli in memoria
    ' ed aggiornarli al dispose in modo da avere accesso veloce.

    ''' <summary>
    ''' La priorità viene specificata nel costruttore
    ''' </summary>
    ''' <remarks></remarks>
    Protected pPriority As PermanentMemoryPriority

    ''' <summary>
    ''' Read by Dispose to decide whether a final save is needed; OnSave and OnLoad set it back to
    ''' False.
    ''' </summary>
    Protected pChanged As Boolean = False

    Protected MustOverride Sub OnCreate()

    Protected Friend MustOverride Function OnCheckItemAvailability(ByVal Key As String) As Boolean
    Protected Friend MustOverride Function OnGetValue(ByVal Key As String) As String
    Protected Friend MustOverride Sub OnSetValue(ByVal Key As String, ByVal Value As String)
    Protected Friend MustOverride Sub OnDeleteValue(ByVal Key As String)
    Protected MustOverride Sub OnSave()
    Protected MustOverride Sub OnLoad()
    Protected MustOverride Sub OnConfigItemsInit()
    Protected MustOverride Sub OnDispose()

    ''' <summary>
    ''' Formato delle variabili persistenti
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared itITCulture As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("it-IT")

    ''' <summary>
    ''' Inizializza un oggetto PermanentMemoryBase
    ''' </summary>
    ''' <param name="Priority">Indica la priorità di gestione della classe (PermanentMemoryPriority.Security o PermanentMemoryPriority.Performance)</param>
    ''' <param name="DoOnLoad">Indica se effettuare la lettura dei valori dalla memoria permanente. In caso si specifichi DoOnLoad = False, i valori impostati nel metodo OnConfigItemsInit verranno trattati come se fossero "Default Values", ovvero non verranno salvati in memoria permanente finchè non assumono valore diverso dal default value.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Priority As PermanentMemoryPriority, ByVal DoOnLoad As Boolean)
        ' OnCreate runs first because the thread-safe subclasses create their lock there, and
        ' later steps may call overrides that take it. This runs inside the base constructor,
        ' before any derived constructor body, so derived fields such as INI or RegKey are still
        ' Nothing here.
        OnCreate()
        pPriority = Priority
        ' OnConfigItemsInit runs before a derived class has opened its file or key, so it may only
        ' register items with AddItem, not read or write values.
        OnConfigItemsInit()
        If DoOnLoad Then OnLoad()
    End Sub

    ''' <summary>
    ''' Indica o specifica la priorità nella gestione dei parametri persistenti
    ''' </summary>
    ''' <value>PermanentMemoryPriority.Security, allorchè ogni singola modifica ai parametri persistenti viene riportata immediatamente su memoria permamenti; PermanentMemoryPriority.Performance, allorchè la gestione dei parametri permanenti avviene in memoria e viene effettuato un salvataggio su memoria permanenente solo su Save.</param>
    ''' <remarks></remarks>
    Public Property Priority() As PermanentMemoryPriority
        Get
            Return pPriority
        End Get
        Set(ByVal value As PermanentMemoryPriority)
            pPriority = value ' Non è necessaria nessuna OnLoad od OnSave
        End Set
    End Property

    Public Sub Save()
        OnSave()
    End Sub

    ''' <summary>
    ''' Ricarica tutte le variabili persistenti dalla memoria permanente (in caso di modifiche da parte di altri processi)
    ''' </summary>
    ''' <remarks>Ciò viene fatto implicitamente al momento della creazione dell'oggetto tramite il parametro DoOnLoad del costruttore</remarks>
    Public Sub Reload()
        OnLoad()
    End Sub

    ''' <summary>
    ''' Rileva se l'oggetto è cambiato rispetto alla memoria su disco
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Changed() As Boolean
        Get
            Return pChanged
        End Get
    End Property

    ''' <summary>
    ''' Aggiunge una voce di configurazione alla gestione dei valori
    ''' </summary>
    ''' <param name="Key">Chiave utilizzata per l'identificazione della voce di configurazione</param>
    ''' <param name="ValueType">Tipo di dato associato alala voce di configurazione</param>
    ''' <param name="DefaultValue">Valore di default della voce di configurazione</param>
    ''' <remarks>In genere gli indici sono quelli in Enum, poi vi si aggiunge il "Name" di base, solitamente un requisito.</remarks>
    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As String)
        ' Items.Add throws ArgumentException on a duplicate key, so each key may be registered
        ' only once. The key goes unchanged to the store, so in INI stores it also carries the
        ' section (see GetSectionAndKey).
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Boolean)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Byte)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Int16)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Int32)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Int64)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    <CLSCompliant(False)>
    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As UInt16)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    <CLSCompliant(False)>
    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As UInt32)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    <CLSCompliant(False)>
    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As UInt64)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Single)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Double)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As Decimal)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Sub AddItem(ByVal Key As String, ByVal ValueType As ItemInfo.ValueTypeEnum, ByVal DefaultValue As DateTime)
        Items.Add(Key, New ItemInfo(Me, Key, ValueType, DefaultValue))
    End Sub

    Protected Friend Function GetBoolean(ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        ' Boolean is the only getter that also hands its default to the conversion of the stored
        ' text.
        Return SHA.ConvertToBoolean(OnGetValue(Key), DefaultValue)
    End Function

    Protected Friend Function GetByte(ByVal Key As String, ByVal DefaultValue As Byte) As Byte
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        ' NumberStyles.Any with it-IT takes "." as group separator and "," as decimal separator,
        ' e.g. "1.234" reads as 1234. A key that is present but malformed or out of range throws
        ' FormatException or OverflowException. The default is used only when the key is missing.
        Return Byte.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetInt16(ByVal Key As String, ByVal DefaultValue As Int16) As Int16
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return Int16.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetInt32(ByVal Key As String, ByVal DefaultValue As Int32) As Int32
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return Int32.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetInt64(ByVal Key As String, ByVal DefaultValue As Int64) As Int64
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return Int64.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    <CLSCompliant(False)>
    Protected Friend Function GetUInt16(ByVal Key As String, ByVal DefaultValue As UInt16) As UInt16
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return UInt16.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    <CLSCompliant(False)>
    Protected Friend Function GetUInt32(ByVal Key As String, ByVal DefaultValue As UInt32) As UInt32
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return UInt32.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    <CLSCompliant(False)>
    Protected Friend Function GetUInt64(ByVal Key As String, ByVal DefaultValue As UInt64) As UInt64
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return UInt64.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetSingle(ByVal Key As String, ByVal DefaultValue As Single) As Single
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return Single.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetDouble(ByVal Key As String, ByVal DefaultValue As Double) As Double
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return Double.Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetDecimal(ByVal Key As String, ByVal DefaultValue As Decimal) As Decimal
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return [Decimal].Parse(OnGetValue(Key), Globalization.NumberStyles.Any, itITCulture)
    End Function

    Protected Friend Function GetString(ByVal Key As String, ByVal DefaultValue As String) As String
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        Return OnGetValue(Key)
    End Function

    Protected Friend Function GetDate(ByVal Key As String, ByVal DefaultValue As DateTime) As DateTime
        If Not OnCheckItemAvailability(Key) Then Return DefaultValue
        ' it-IT reads day before month, matching the text SetValue(DateTime) writes.
        Return DateTime.Parse(OnGetValue(Key), PermanentMemoryBase.itITCulture)
    End Function

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Boolean)
        OnSetValue(Key, SHA.ConvertToString(Value))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Byte)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Int16)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Int32)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Int64)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    <CLSCompliant(False)>
    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As UInt16)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    <CLSCompliant(False)>
    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As UInt32)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    <CLSCompliant(False)>
    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As UInt64)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Single)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Double)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As Decimal)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As String)
        OnSetValue(Key, Value)
    End Sub

    Protected Friend Sub SetValue(ByVal Key As String, ByVal Value As DateTime)
        OnSetValue(Key, Value.ToString(itITCulture))
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes a second Dispose do nothing, so the save and OnDispose run only
        ' once.
        If Not Me.disposedValue Then
            ' The save must come before OnDispose, which in subclasses closes the registry key or
            ' disposes the lock that OnSave uses. It runs only when pChanged is True; OnSave and
            ' OnLoad reset it.
            If pChanged Then OnSave()

            OnDispose()
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Dispose dell'oggetto: in caso di modifiche alla configurazione, il contenuto verrà scritto all'interno del file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class

''' <summary>
''' INI File permanent memory manager
''' </summary>
''' <remarks></remarks>
Public MustInherit Class INIFilePermanentMemory
    Inherits PermanentMemoryBase

    Public ReadOnly INI As INIFile
    Protected Const INIGenericSectionName As String = "Generic"

    ''' <summary>
    ''' Estrae la sezione e la voce della sezione dalla variabile Key. I formati ammessi sono: 'entry' -> (sezione='Generic; voce='entry'), 'section.entry' -> (sezione='section; voce='entry'). Se non viene indicata la sezione, essa viene sostituita con 'Generic'.
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSectionAndKey(ByVal Key As String) As String()
        Dim result(0 To 1) As String

        Const SectionSep As String = "."

        Dim DotPosition As Int32 = Key.IndexOf(SectionSep)
        ' Only a dot after the first character splits: "Net.Port" -> section "Net", entry "Port";
        ' "a.b.c" -> "a", "b.c". ".x" has its dot at index 0 and goes whole into Generic as ".x";
        ' "x." throws below.
        If DotPosition > 0 Then
            If DotPosition >= Key.Length - 1 Then
                Throw New ApplicationException("La chiave dell'oggetto INIFilePermanentMemoryBase non può terminare con un punto!")
            End If
            result(0) = Key.Substring(0, DotPosition) ' << X - 1 come conteggio
            result(1) = Key.Substring(DotPosition + 1)
        Else
            result(0) = INIGenericSectionName
            result(1) = Key
        End If

        Return result
    End Function

    ''' <summary>
    ''' Initializes an INIFilePermanentMemoryHandler
    ''' </summary>
    ''' <param name="INIFilename">Nome del file INI (formato .ini)</param>
    ''' <param name="Priority">Priority</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal INIFilename As String, ByVal Priority As PermanentMemoryPriority)
        ' DoOnLoad must be False because INI is assigned only after the base constructor returns;
        ' a load started there would find INI unset. The load below runs once INI exists.
        MyBase.New(Priority, False) ' Non carica ancora nulla
        INI = New INIFile(INIFilename, True)
        OnLoad()
        pChanged = False
    End Sub

    Protected Overrides Sub OnCreate()
        ' Non fa nulla
    End Sub

    Protected Friend Overrides Function OnCheckItemAvailability(ByVal Key As String) As Boolean
        Dim SectionAndKey() As String = GetSectionAndKey(Key)
        Return INI.IsKeyPresent(SectionAndKey(0), SectionAndKey(1))
    End Function

    Protected Friend Overrides Sub OnDeleteValue(ByVal Key As String)
        Dim SectionAndKey() As String = GetSectionAndKey(Key)
        INI.RemoveKey(SectionAndKey(0), SectionAndKey(1)) ' Il file viene segnato come modificato
        pChanged = True
        If pPriority = PermanentMemoryPriority.Security Then OnSave() ' Se la priorità è di sicurezza, scrive mediamente il file modificato su HD
    End Sub

    Protected Friend Overrides Function OnGetValue(ByVal Key As String) As String
        Dim SectionAndKey() As String = GetSectionAndKey(Key)
        Return INI(SectionAndKey(0), SectionAndKey(1))
    End Function

    Protected Friend Overrides Sub OnSetValue(ByVal Key As String, ByVal Value As String)
        Dim SectionAndKey() As String = GetSectionAndKey(Key)
        INI.SetKey(SectionAndKey(0), SectionAndKey(1), Value) ' Il file viene segnato come modificato
        pChanged = True
        If pPriority = PermanentMemoryPriority.Security Then OnSave() ' Se la priorità è di sicurezza, scrive mediamente il file modificato su HD
    End Sub

    Protected Overrides Sub OnSave()
        INI.Save()
        pChanged = False
    End Sub

    Protected Overrides Sub OnLoad()
        INI.Load(INI.FileName, True)
        pChanged = False
    End Sub

    Protected Overrides Sub OnDispose()
        ' Tutto gestito da INI
    End Sub

End Class

''' <summary>
''' Permanent Memory: Registry
''' </summary>
''' <remarks></remarks>
Public MustInherit Class RegistryPermanentMemory
    Inherits PermanentMemoryBase

    ''' <summary>
    ''' Registry Key relativo a questa istanza (sia \prg\ che \prg\key\)
    ''' </summary>
    ''' <remarks></remarks>
    Protected RegKey As Microsoft.Win32.RegistryKey

    ''' <summary>
    ''' Apre il Registry Key specificato
    ''' </summary>
    ''' <param name="RegistryBase"></param>
    ''' <param name="Key"></param>
    ''' <param name="Priority"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal RegistryBase As RegistryBaseEnum, ByVal Key As String, ByVal Priority As PermanentMemoryPriority)
        ' DoOnLoad must be False for the same reason as in the INI store: RegKey is assigned only
        ' further down in this constructor.
        MyBase.New(Priority, False) ' Non carica ancora nulla

        ' Apre la chiave se eiste altrimenti la crea
        Dim BaseKey As Microsoft.Win32.RegistryKey
        Select Case RegistryBase
            Case RegistryBaseEnum.ClassesRoot
                BaseKey = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryBaseEnum.CurrentUser
                BaseKey = Microsoft.Win32.Registry.CurrentUser
            Case RegistryBaseEnum.LocalMachine
                BaseKey = Microsoft.Win32.Registry.LocalMachine
            Case RegistryBaseEnum.Users
                BaseKey = Microsoft.Win32.Registry.Users
            Case Else
                Throw New ApplicationException("RegistryBase non ammesso (" & RegistryBase & ")")
        End Select

        ' Only one leading and one trailing backslash are trimmed, and this happens before "/" is
        ' replaced, so "\Soft\App\" becomes "Soft\App".
        If Key.StartsWith("\") Then Key = Key.Substring(1)
        If Key.EndsWith("\") Then Key = Key.Substring(0, Key.Length - 1)
        If Key.IndexOf("/") >= 0 Then
            Key = Key.Replace("/", "\")
        End If

        ' CreateSubKey opens the key if it exists and creates it otherwise. The handle stays open
        ' until OnDispose.
        RegKey = BaseKey.CreateSubKey(Key)

        ' This does nothing for the registry itself, but the thread-safe override takes its lock
        ' here, which is why OnCreate must already have created it.
        OnLoad()
    End Sub

    Protected Overrides Sub OnCreate()
        ' Non fa nulla
    End Sub

    Protected Friend Overrides Function OnCheckItemAvailability(ByVal Key As String) As Boolean
        Dim TempValueNames() As String = RegKey.GetValueNames
        Return Array.IndexOf(TempValueNames, Key, 0, TempValueNames.Length) >= 0
    End Function

    Protected Friend Overrides Sub OnDeleteValue(ByVal Key As String)
        ' With False, deleting a value that is not there is not an error, so resetting an item to
        ' its default is harmless when it was never stored.
        RegKey.DeleteValue(Key, False)
        If pPriority = PermanentMemoryPriority.Security Then OnSave()
    End Sub

    Protected Overrides Sub OnDispose()
        RegKey.Close()
        RegKey = Nothing
    End Sub

    Protected Friend Overrides Function OnGetValue(ByVal Key As String) As String
        Return RegKey.GetValue(Key)
    End Function

    Protected Friend Overrides Sub OnSetValue(ByVal Key As String, ByVal Value As String)
        RegKey.SetValue(Key, Value)
        If pPriority = PermanentMemoryPriority.Security Then OnSave()
    End Sub

    Protected Overrides Sub OnLoad()
        ' Non fa nulla: le chiavi di registro vengono aggiornate automaticamente
    End Sub

    Protected Overrides Sub OnSave()
        ' Forza il refresh delle chiavi di registro
        RegKey.Flush()
    End Sub

End Class

Public MustInherit Class INIFilePermanentMemoryThreadSafe
    Inherits INIFilePermanentMemory

    Public Sub New(ByVal INIFilename As String, ByVal Priority As PermanentMemoryPriority)
        MyBase.New(INIFilename, Priority)
    End Sub

    '** La Reader/Writer lock risponde a due modalità in lock:
    '**   ReaderWriterLockSlim' sugli oggetti che non possono accedere contemporaneamente e che hano
    '**   necessità di una gestione proprietaria cioè non preemptive al di fuori dell'oggetto Lock. Per
    '**   esempio, sugli oggetti, dove è possibile concedere simultanei accessi in lettura all'interno del
    '**   medesimo oggetto che, e` il caso della memoria permanente,  sfruttare utilmente
    '**   `ReaderWriterLockSlim` per ridurre i tempi di attesa e rendere più scorrevole il processo.
    Protected RWLock As System.Threading.ReaderWriterLockSlim
    Protected Overrides Sub OnCreate()
        RWLock = New System.Threading.ReaderWriterLockSlim
    End Sub
    Protected Friend Overrides Function OnCheckItemAvailability(ByVal Key As String) As Boolean
        RWLock.EnterReadLock()
        Try
            ' Read locks let several threads check or read at once, while set, delete and load are
            ' exclusive.
            Return MyBase.OnCheckItemAvailability(Key)
        Finally
            RWLock.ExitReadLock()
        End Try
    End Function
    Protected Friend Overrides Sub OnDeleteValue(ByVal Key As String)
        RWLock.EnterWriteLock()
        Try
            MyBase.OnDeleteValue(Key)
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Friend Overrides Function OnGetValue(ByVal Key As String) As String
        RWLock.EnterReadLock()
        Try
            Return MyBase.OnGetValue(Key)
        Finally
            RWLock.ExitReadLock()
        End Try
    End Function
    Protected Friend Overrides Sub OnSetValue(ByVal Key As String, ByVal Value As String)
        RWLock.EnterWriteLock()
        Try
            MyBase.OnSetValue(Key, Value)
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Overrides Sub OnLoad()
        ' Reload takes the write lock because it replaces the loaded content that readers use.
        RWLock.EnterWriteLock()
        Try
            MyBase.OnLoad()
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Overrides Sub OnSave()
        ' ReaderWriterLockSlim is created here without recursion support, so taking a read lock
        ' while this thread already holds the write lock would throw. OnSave is reached with the
        ' write lock held when OnSetValue or OnDeleteValue save under Security priority, and then
        ' the held write lock already covers the save.
        If Not RWLock.IsWriteLockHeld Then RWLock.EnterReadLock()
        Try
            MyBase.OnSave()
        Finally
            If Not RWLock.IsWriteLockHeld Then RWLock.ExitReadLock()
        End Try
    End Sub
    Protected Overrides Sub OnDispose()
        MyBase.OnDispose()
        If RWLock IsNot Nothing Then RWLock.Dispose()
    End Sub

End Class

Public MustInherit Class RegistryPermanentMemoryThreadSafe
    Inherits RegistryPermanentMemory

    Public Sub New(ByVal RegistryBase As RegistryBaseEnum, ByVal Key As String, ByVal Priority As PermanentMemoryPriority)
        MyBase.New(RegistryBase, Key, Priority)
    End Sub

    '** La Reader/Writer lock risponde a due modalità in lock:
    '**   ReaderWriterLockSlim' sugli oggetti che non possono accedere contemporaneamente e che hano
    '**   necessità di una gestione proprietaria cioè non preemptive al di fuori dell'oggetto Lock. Per
    '**   esempio, sugli oggetti, dove è possibile concedere simultanei accessi in lettura all'interno del
    '**   medesimo oggetto che, e` il caso della memoria permanente,  sfruttare utilmente
    '**   `ReaderWriterLockSlim` per ridurre i tempi di attesa e rendere più scorrevole il processo.
    Protected RWLock As System.Threading.ReaderWriterLockSlim
    Protected Overrides Sub OnCreate()
        RWLock = New System.Threading.ReaderWriterLockSlim
    End Sub
    Protected Friend Overrides Function OnCheckItemAvailability(ByVal Key As String) As Boolean
        RWLock.EnterReadLock()
        Try
            Return MyBase.OnCheckItemAvailability(Key)
        Finally
            RWLock.ExitReadLock()
        End Try
    End Function
    Protected Friend Overrides Sub OnDeleteValue(ByVal Key As String)
        RWLock.EnterWriteLock()
        Try
            MyBase.OnDeleteValue(Key)
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Friend Overrides Function OnGetValue(ByVal Key As String) As String
        RWLock.EnterReadLock()
        Try
            Return MyBase.OnGetValue(Key)
        Finally
            RWLock.ExitReadLock()
        End Try
    End Function
    Protected Friend Overrides Sub OnSetValue(ByVal Key As String, ByVal Value As String)
        RWLock.EnterWriteLock()
        Try
            MyBase.OnSetValue(Key, Value)
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Overrides Sub OnDispose()
        ' The write lock waits for running readers and writers to finish before the key is closed.
        RWLock.EnterWriteLock()
        Try
            MyBase.OnDispose()
        Finally
            RWLock.ExitWriteLock()
        End Try
        ' The lock is disposed only after it has been released, outside the try.
        RWLock.Dispose()
    End Sub
    Protected Overrides Sub OnLoad()
        RWLock.EnterWriteLock()
        Try
            MyBase.OnLoad()
        Finally
            RWLock.ExitWriteLock()
        End Try
    End Sub
    Protected Overrides Sub OnSave()
        ' The write-lock check works as in the INI variant: under Security priority OnSave runs
        ' inside OnSetValue or OnDeleteValue, and a read lock entered there would throw on
        ' recursion.
        If Not RWLock.IsWriteLockHeld Then RWLock.EnterReadLock()
        Try
            MyBase.OnSave()
        Finally
            If Not RWLock.IsWriteLockHeld Then RWLock.ExitReadLock()
        End Try
    End Sub

End Class

End Namespace

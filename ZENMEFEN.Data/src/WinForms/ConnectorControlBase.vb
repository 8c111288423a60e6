' Base for WinForms controls that edit one database connection, paired with a DBConnectionsList of
' saved connections created for the provider name that OnGetProviderName returns. Derived controls
' fill in the overridable hooks. When the control loads, the list is loaded and OnParamsLoaded
' runs. TestConnection reports OnTestConnection's message, where an empty text means success. Save
' calls OnParamsBeforeSave before the list is saved. The indexed ConnectionString property only
' forwards to OnGetConnectionString and OnSetConnectionString.
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace WinForms
Public Class ConnectorControlBase

    Protected DBMRU As DBConnectionsList

    ''' <summary>
    ''' OnGetProviderName is called from this constructor, so an override runs before the derived
    ''' class's own field initializers and constructor body. It must not depend on them.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        DBMRU = New DBConnectionsList(OnGetProviderName)

    End Sub

    Protected Overridable Function OnGetProviderName() As String
        Return "Default"
    End Function


    Protected Overridable Function OnGetConnectionString(ByVal EncryptPassword As Boolean) As String
        Return ""
    End Function

    Protected Overridable Sub OnSetConnectionString(ByVal ConnectionString As String)
        ' With this default, assigning ConnectionString throws unless a derived control overrides
        ' it.
        Throw New NotImplementedException("OnSetConnectionString() not implemented!")
    End Sub

    ''' <summary>
    ''' Eventi successivi al caricamento dei parametri
    ''' </summary>
    Protected Overridable Sub OnParamsLoaded()

    End Sub


    Protected Overridable Sub OnParamsBeforeSave()
        ' With this default, Save throws before anything is written unless a derived control
        ' overrides it.
        Throw New NotImplementedException("OnParamsBeforeSave() not implemented!")
    End Sub


    Protected Overridable Function OnTestConnection() As String
        Return "OnTestConnection() non implementata!"
    End Function

    ''' <summary>
    ''' Test della connessione
    ''' </summary>
    Public Function TestConnection(ByRef ErrorMsg As String) As Boolean
        ErrorMsg = OnTestConnection()
        ' The base OnTestConnection returns a non-empty text, so without an override every test
        ' reports failure.
        Return ErrorMsg = ""
    End Function

    <Description("Path del registro in cui salvare le informazioni di connessione")> _
    Public Property RegistryPath() As String
        Get
            Return DBMRU.RegistryPath
        End Get
        Set(ByVal value As String)
            DBMRU.RegistryPath = value
        End Set
    End Property

    <Browsable(False), [ReadOnly](True)> _
    Default Public Property ConnectionString(ByVal EncryptPassword As Boolean) As String
        Get
            Return OnGetConnectionString(EncryptPassword)
        End Get
        Set(ByVal value As String)
            OnSetConnectionString(value)
        End Set
    End Property


    Public Sub ParamsLoad()
        ' When no list exists, loading is skipped and OnParamsLoaded does not run either.
        If Not DBMRU Is Nothing Then
            DBMRU.Load()
            OnParamsLoaded()
        End If
    End Sub

    Public Sub Save()
        OnParamsBeforeSave()
        DBMRU.Save()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Parameters are loaded when the control loads, after the base load handling, not in the
        ' constructor.
        ParamsLoad()
    End Sub

End Class

End Namespace

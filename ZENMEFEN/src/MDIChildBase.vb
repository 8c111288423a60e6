Imports System.ComponentModel
Imports System.IO.Path

''' <summary>
''' Base form for MDI documents. Subclasses override OnDataNew, OnDataOpen and OnDataSave; this
''' class handles naming, dialogs, the title marker and the unsaved-changes prompt.
''' </summary>
Public Class MDIChildBase

    Private pFileExtension As String = "txt"
    Protected pNewFileName As String = "Nuovo documento.txt"
    Protected pAppPath As String = ""
    Protected pFilePath As String = "" 'Path completo
    Protected pSaved As Boolean = False
    Protected pHasFilename As Boolean

    'Costruttore
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'I documenti appena creati non hanno ancora un nome associato.
        pHasFilename = False
        'Il documento appena creato non è ancora stato salvato.
        pSaved = False

        ' Design mode skips the entry assembly lookup and NewDocument, so the designer can
        ' build the form. pAppPath must be set before NewDocument, which throws when it is
        ' empty.
        If Not IsDesignMode() Then
            'Reperisce il path dell'applicazione
            pAppPath = IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetEntryAssembly.Location)
            'Crea un nuovo documento
            Me.NewDocument()
        End If

    End Sub

    Sub New(ByVal OpenDocument As Boolean)
        ' Me.New has already run NewDocument once, so the Else branch runs it a second time
        ' and takes the next counter number.
        Me.New()

        If Not IsDesignMode() Then
            If OpenDocument Then
                If Not Me.Open() Then
                    ' Open returns False both when the dialog is cancelled and when OnDataOpen
                    ' fails. In either case the constructor throws, so the caller never
                    ' receives the form.
                    Throw New OperationCanceledException("Apertura annullata dall'utente")
                End If
            Else
                Me.NewDocument()
            End If
        End If

    End Sub

    Sub New(ByVal Filepath As String, Optional ByVal MDIParent As System.Windows.Forms.Form = Nothing)
        Me.New()

        If Not IsDesignMode() Then
            Me.MdiParent = MDIParent
            ' The parent is set before opening. A failed Open throws, so the caller never
            ' receives the form.
            If Not Me.Open(Filepath) Then
                Throw New ApplicationException("Apertura del file " & Filepath & " fallita.")
            End If
        End If

    End Sub

    'Restituisce e imposta il percorso completo usato dalla classe
    <Browsable(False)> _
    Public Property FilePath() As String
        Get
            FilePath = pFilePath
        End Get
        Set(ByVal Value As String)
            pFilePath = Value
            RedrawTitle()
        End Set
    End Property

    'Restituisce il nome del file senza il percorso
    <Browsable(False)> _
    Public ReadOnly Property FileName() As String
        Get
            Return GetFileNameWithoutExtension(pFilePath)
        End Get
    End Property

    'Estensione del file gestito
    <Description("Estensione del tipo file gestito"), _
    Category("Finestra MDI"), _
    DefaultValue("txt"), _
    Browsable(True)> _
    Property FileExtension() As String
        Get
            Return pFileExtension
        End Get
        Set(ByVal Value As String)
            ' Both dialogs share one filter built from the value: "txt" gives "File txt
            ' (*.txt)|*.txt".
            pFileExtension = Value
            'Modifica le caratteristiche delle finestre di salvataggio
            OpenFileDialog.DefaultExt = Value
            OpenFileDialog.Filter = "File " & Value & " (*." & Value & ")|*." & Value
            SaveFileDialog.DefaultExt = Value
            SaveFileDialog.Filter = "File " & Value & " (*." & Value & ")|*." & Value
        End Set
    End Property

    'Nome di un nuovo documento
    <Description("Nome di un nuovo documento"), _
    Category("Finestra MDI"), _
    DefaultValue("Nuovo documento.txt"), _
    Browsable(True)> _
    Property NewDocumentFileName() As String
        Get
            Return pNewFileName
        End Get
        Set(ByVal Value As String)
            pNewFileName = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Saved() As Boolean
        Get
            Saved = pSaved
        End Get
        Set(ByVal Value As Boolean)
            pSaved = Value
            RedrawTitle()
        End Set
    End Property

    ''' <summary>
    ''' Write-only twin of Saved for subclasses. Both set pSaved and redraw the title.
    ''' </summary>
    Protected WriteOnly Property IsSaved() As Boolean
        Set(ByVal Value As Boolean)
            pSaved = Value
            RedrawTitle()
        End Set
    End Property

    'Se True il documento attualmente aperto ha un nome
    <Browsable(False)> _
    Public ReadOnly Property HasFilename() As Boolean
        Get
            HasFilename = pHasFilename
        End Get
    End Property

    'Crea un nuovo documento con un nome predefinito nella directory dell'EXE
    Protected Function NewDocument() As Boolean
        'Se possibile, imposta il nome del file da gestire
        'di un nome generico
        Static i As Integer = 1
        ' A Static local in an instance method is kept per form instance, so each new window
        ' starts its own numbering at 1.
        If pAppPath Is Nothing OrElse pAppPath = "" Then
            Throw New Exception("AppPath non presente!")
        End If
        ' With the defaults the first name is "<exe folder>\Nuovo documento.txt (1).txt",
        ' because the new-document name already holds an extension and FileExtension is
        ' appended after the counter.
        Me.FilePath = pAppPath & "\" & pNewFileName & " (" & i & ")." & FileExtension
        i += 1 'Prepara il prossimo nome

        Try
            ' Exceptions from OnDataNew are shown and turned into False. The document still
            ' has no name, so the first Save asks for one.
            Return OnDataNew()
        Catch ex As Exception
            FriendlyException.Show(ex, "Non è stato possibile creare la finestra del nuovo file '" & FilePath & "'(OnDataNew())")
            Return False
        End Try

    End Function

    'Apre un documento
    Public Function Open(ByVal FilePath As String) As Boolean

        Try
            ' Path, HasFilename and saved state change only after OnDataOpen returns True. On
            ' False or an exception the previous path is kept.
            If OnDataOpen(FilePath) Then
                Me.FilePath = FilePath
                pHasFilename = True
                ' IsSaved is set after FilePath, so the last title redraw sees both the new
                ' name and the saved state.
                IsSaved = True
                Open = True
            Else
                Open = False
            End If
        Catch ex As Exception
            FriendlyException.Show(ex, "Non è stato possibile aprire il file '" & FilePath & "'")
            Open = False
        End Try

    End Function

    Public Function Open() As Boolean
        If Me.OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return Open(Me.OpenFileDialog.FileName)
        Else
            Return False
        End If
    End Function

    Public Function Save() As Boolean
        ' A document with no name yet goes through the save dialog instead of writing to its
        ' generated default path.
        If pHasFilename Then
            'Se il file ha un nome, lo salva.
            Try
                If OnDataSave(Me.FilePath) Then
                    FileExtension = IO.Path.GetExtension(FilePath).TrimStart("."c)
                    IsSaved = True 'Imposta che il file è salvato.
                    Save = True
                Else
                    Save = False
                End If
            Catch ex As Exception
                FriendlyException.Show(ex, "Non è stato possibile salvare il file '" & FilePath & "'")
                Save = False
            End Try
        Else
            'Se il file non ha un nome, chiama Save As...
            If SaveFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Return SaveAs(SaveFileDialog.FileName)
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveAs() As Boolean
        With Me.SaveFileDialog
            'Visualizza una finestra di dialogo di salvataggio.
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'Ottiene il nome del file dalla finestra e salva.
                Return SaveAs(.FileName)
            Else
                Return False
            End If
        End With

    End Function

    Public Function SaveAs(ByVal FilePath As String) As Boolean

        Try
            If OnDataSave(FilePath) Then
                ' IsSaved is set first here, so the redraw done by the FilePath setter already
                ' shows the title without " (*)".
                IsSaved = True
                pHasFilename = True
                Me.FilePath = FilePath
                SaveAs = True
            Else
                SaveAs = False
            End If
        Catch ex As Exception
            FriendlyException.Show(ex, "Non è stato possibile salvare il file '" & FilePath & "'")
            SaveAs = False
        End Try

    End Function

#Region "Abstract daughter functions"
    ''' <summary>Crea un nuovo documento (OnDataNew)</summary>
    ''' <remarks>Ridefinire con la funzione di creazione vera e propria, se possibile:
    ''' <example><code>
    ''' Protected Overrides Function OnDataNew() As Boolean
    ''' '...
    ''' Return True
    ''' End Function
    ''' </code></example>
    ''' </remarks>
    Protected Overridable Function OnDataNew() As Boolean
        ' The base versions return False, so a subclass that does not override them cannot
        ' create, open or save documents.
        Return False 'True if the new document was created correctly
    End Function

    ''' <summary>Salva il file con il nome Filename</summary>
    ''' <remarks>Ridefinire questa funzione con la stessa procedura ma con il proprio parametro
    ''' <example><code>
    ''' Protected Overrides Function OnDataSave(ByVal Filename As String) As Boolean
    '''  '...
    '''  Return True 'True if the document was saved correctly
    '''  End Function
    ''' </code></example>
    ''' </remarks>
    Protected Overridable Function OnDataSave(ByVal Filename As String) As Boolean
        Return False 'True if the document was saved correctly
    End Function

    ''' <summary>Apre il file con il nome Filename</summary>
    ''' <remarks>Ridefinire questa funzione con la stessa procedura ma con il proprio parametro
    ''' <example><code>
    ''' Protected Overrides Function OnDataOpen(ByVal Filename As String) As Boolean
    '''  '...
    '''  Return True 'True if the document was opened correctly
    '''  End Function
    ''' </code></example>
    ''' </remarks>
    Protected Overridable Function OnDataOpen(ByVal Filename As String) As Boolean
        Return False ' True if the document was opened correctly
    End Function

    'Restituisce True se il documento non è stato modificato dopo l'ultimo salvataggio.
    Protected Overridable Function IsDocumentSaved() As Boolean
        ' Used by RedrawTitle and by the closing prompt. Override it to report modifications
        ' tracked outside pSaved.
        Return pSaved
    End Function
#End Region

#Region "Common utilities"

    'Restituisce True se la progettazione è in Design Mode
    Protected Function IsDesignMode() As Boolean
        ' LicenseManager.UsageMode is used because the DesignMode property is still False
        ' while the constructor runs.
        Return LicenseManager.UsageMode = LicenseUsageMode.Designtime
    End Function

    'Ridisegna il titolo della finestra in modo da mostrare lo stato di aggiornamento
    'Questa procedura non dovrebbe essere usata dalle sottoclassi, ma solo da questa classe stessa
    Public Sub RedrawTitle()
        ' A saved "Report.txt" shows "Report"; unsaved, it shows "Report (*)".
        Text = FileName
        If Not IsDocumentSaved() Then Text &= " (*)"
    End Sub

#End Region

#Region "Events"

    'Qui si controlla se il documento è stato modificato e non ancora salvato
    Private Sub MDIChildBase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Yes saves, and cancels the close if Save fails or its dialog is cancelled. No closes
        ' and discards changes. Cancel keeps the form open.
        If Not IsDocumentSaved() Then
            Select Case MessageBox.Show("Il file " & FileName & " non è stato salvato. Salvare prima di uscire?", "Salvare file?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Case Windows.Forms.DialogResult.Yes
                    If Not Save() Then
                        'Se si verificano errori durante il salvataggio, annullare la procedura
                        e.Cancel = True
                    End If
                Case Windows.Forms.DialogResult.Cancel
                    'Cancella la procedura di chiusura
                    e.Cancel = True
            End Select
        End If
    End Sub

#End Region

End Class

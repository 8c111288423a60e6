''' <summary>
''' Procedura guidata di importazione da file.
''' </summary>
''' <remarks>Gestisce un profilo di importazione e l'importazione vera e propria.</remarks>
Public Class ImportDialog

#Region "Members"

  ''' <summary>Cartella dove vengono memorizzati i profili</summary>
  Private ProfilesFolder As String
  ''' <summary>Pannelli attualmente selezionabili</summary>
  Private Panels() As Panel
  ''' <summary>Indica se il file selezionato esiste (true = esiste).</summary>
  Private FilenameExists As Boolean = False
  ''' <summary>Definizione dell'importazione</summary>
  Private Definition As ZENMEFEN.Data.Import.ImportDefinition
  ''' <summary>File da importare</summary>
  Private File As ZENMEFEN.Data.Import.SpreadsheetFileBase
  ''' <summary>Processo di importazione</summary>
  Private Process As Data.Import.ImportProcess
  ''' <summary>Indica se sta caricando per evitare di reintrare nel gestore degli eventi mentre modifica i valori dei campi</summary>
  Private Loading As Boolean = False

#End Region

#Region "Costruttori"

  ''' <summary>Crea un form istanziando un importatore da file.</summary>
  ''' <param name="ProfilesFolder">Cartella specifica per memorizzare i profili di importazione.</param>
  ''' <param name="Title">Titolo della procedura</param>
  ''' <param name="Description">Descrizione della procedura</param>
  Public Sub New(ByVal ProfilesFolder As String, ByVal Title As String, ByVal Description As String)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ReDim Me.Panels(4)
    ' The order of this array sets the step order: the index of each panel is the step number that
    ' CurrentStep shows, so Panel1 is step 0 and Panel5 is the last step.
    Me.Panels(0) = Me.Panel1
    Me.Panels(1) = Me.Panel2
    Me.Panels(2) = Me.Panel3
    Me.Panels(3) = Me.Panel4
    Me.Panels(4) = Me.Panel5

    ' The folder is stored before anything else because ReloadProfiles and every profile rename,
    ' delete and load build their paths from it.
    Me.ProfilesFolder = ProfilesFolder
    Me.Title = Title
    Me.Description = Description

    ' Going through the property rather than the backing field runs the setter, which hides every
    ' panel except Panel1 when the form opens.
    Me.CurrentStep = 0

    ' The folder must exist before ReloadProfiles runs, because DirectoryInfo.GetFiles throws on a
    ' missing directory. A creation failure is rethrown as an ApplicationException to whoever
    ' constructs the dialog, with the original error kept as the inner exception.
    If Not IO.Directory.Exists(ProfilesFolder) Then
      Try
        IO.Directory.CreateDirectory(ProfilesFolder)
      Catch ex As Exception
        Throw New ApplicationException("La cartella profili specificata non esiste e la creazione ha dato errore: " & ProfilesFolder, ex)
      End Try
    End If

    ReloadProfiles()

  End Sub

  ''' <summary>Rileva i profili di importazione presenti nella apposita cartella catalogo.</summary>
  Private Sub ReloadProfiles()
    ' The list is rebuilt from disk each time, so it always matches the files in the folder after
    ' a rename or delete.
    ProfileListBox.Items.Clear()

    Dim di As New IO.DirectoryInfo(Me.ProfilesFolder)
    Dim fi As IO.FileInfo

    For Each fi In di.GetFiles("*.ImportProfile")
      ' Only the bare name is shown. Load, rename and delete rebuild the full path by appending
      ' ".ImportProfile" to the selected item.
      ProfileListBox.Items.Add(IO.Path.GetFileNameWithoutExtension(fi.Name))
    Next

    ' The placeholder is always added last. Other handlers rely on index Count - 1 meaning "new
    ' profile" and any lower index meaning a saved profile file. Selecting it makes a new profile
    ' the default choice.
    ProfileListBox.Items.Add("[nuovo profilo]")
    ProfileListBox.SelectedIndex = ProfileListBox.Items.Count - 1
  End Sub

#End Region

#Region "Interfaccia di base"

  ''' <summary>Ottiene o imposta il titolo del Form</summary>
  Private Property Title() As String
    Get
      Return Me.Text
    End Get
    Set(ByVal value As String)
      Me.Text = value
    End Set
  End Property

  ''' <summary>Ottiene o imposta la descrizione della procedura</summary>
  Private Property Description() As String
    Get
      Return Me.Panel1DescriptionLabel.Text
    End Get
    Set(ByVal value As String)
      ' The description is shown on the first panel's label, so it is visible only on step 0.
      Me.Panel1DescriptionLabel.Text = value
    End Set
  End Property

#End Region

#Region "Form"

  Private Sub ImportDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
  End Sub

#End Region

#Region "Passi"

  ''' <summary>Ottiene o imposta lo step attualmente selezionato</summary>
  Private Property CurrentStep() As Integer
    Get
      Return pCurrentStep
    End Get
    Set(ByVal value As Integer)

      ' Out-of-range values are clamped rather than rejected. For example, with 5 panels, -1
      ' becomes 0 and 5 becomes 4. This lets the button handlers add or subtract 1 without bounds
      ' checks.
      If value < 0 Then value = 0
      If value >= Me.StepsCount Then value = Me.StepsCount - 1

      Dim i As Integer
      For i = 0 To Panels.Length - 1
        ' Exactly one panel is visible after this loop. Showing the preview panel this way also
        ' fires FilePreviewDataGridView_VisibleChanged.
        Panels(i).Visible = (i = value)
      Next

      pCurrentStep = value

    End Set
  End Property
  Private pCurrentStep As Integer = 0


  ''' <summary>Ottiene il numero totale di steps</summary>
  Private ReadOnly Property StepsCount() As Integer
    Get
      ' The step count is the panel count, 5 here, so valid steps are 0 to 4.
      Return Me.Panels.Length
    End Get
  End Property

#End Region

#Region "Pulsante Avanti"

  Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
    ' Each case validates and finishes the step being left. If one throws, the increment below is
    ' skipped and the user stays on the same step.
    Try

      '----------------------------------------------------------------------------------------------------
      ' Esegue operazioni specifiche per completare lo step attuale
      '----------------------------------------------------------------------------------------------------

      Select Case Me.CurrentStep

        Case 1 ' Scelta profilo

          If Me.ProfileListBox.SelectedIndex < 0 Then
            Throw New ApplicationException("Non hai selezionato un profilo")
          End If

          ' Any index below the placeholder is a saved profile, loaded from its file. Assigning
          ' FilenameTextBox.Text fires TextChanged, which refreshes FilenameExists before step 2
          ' checks it.
          If Me.ProfileListBox.SelectedIndex < Me.ProfileListBox.Items.Count - 1 Then
            ' Carica profilo
            Me.Definition = New Data.Import.ImportDefinition(IO.Path.Combine(Me.ProfilesFolder, Me.ProfileListBox.SelectedItem & ".ImportProfile"))
            Me.FilenameTextBox.Text = Me.Definition.Filename
          Else
            ' Nuovo profilo
            Me.Definition = New Data.Import.ImportDefinition
            Me.FilenameTextBox.Text = ""
          End If

        ' FilenameExists is kept up to date by FilenameTextBox_TextChanged, so it reflects the
        ' text as it is now.
        Case 2 ' Selezione file

          ' Carica file in importazione
          If Me.FilenameTextBox.Text.Trim = "" Then
            Throw New ApplicationException("Non è stato specificato il file")
          ElseIf Me.FilenameExists = False Then
            Throw New ApplicationException("Il file specificato non è stato trovato")
          Else
            ' Me.File must be set before SheetComboBox.SelectedIndex changes below, because the
            ' combo's SelectedIndexChanged handler builds the preview from it.
            Me.File = Data.Import.GetSpreadsheetFile(Me.FilenameTextBox.Text.Trim, ";", True)

            Dim sn As String
            Me.SheetComboBox.Items.Clear()
            For Each sn In Me.File.SheetNames
              Me.SheetComboBox.Items.Add(sn)
            Next

            Me.SheetComboBox.Enabled = Me.File.SupportsSheets
            ' Setting index 0 fires SheetComboBox_SelectedIndexChanged and loads the first sheet's
            ' preview. If SheetNames were empty, this assignment would throw, and the general
            ' Exception handler would report it.
            Me.SheetComboBox.SelectedIndex = 0

            ' HeaderRowIndex is zero-based and a negative value means no header. Loading is not
            ' set, so the checkbox and up-down handlers run and reset SkipRows to its minimum. For
            ' that reason SkipRows is written last. For example, HeaderRowIndex 2 gives header row
            ' 3 and a SkipRows minimum of 3. A saved SkipRows below that minimum makes
            ' NumericUpDown throw.
            Me.HeaderPresentCheckBox.Checked = (Me.Definition.HeaderRowIndex >= 0)
            If Me.Definition.HeaderRowIndex >= 0 Then
              Me.HeaderRowNumericUpDown.Value = Me.Definition.HeaderRowIndex + 1
            Else
              Me.HeaderRowNumericUpDown.Value = 1
            End If
            Me.SkipRowsNumericUpDown.Value = Me.Definition.SkipRows
            Me.IgnoreRowsErrorsCheckBox.Checked = Me.Definition.IgnoreRowsWithErrors

          End If

        Case 3 ' Selezione parametri


        ' This is the last step (index 4). Select Case checks the cases in order, so step 0
        ' matches nothing and simply advances.
        Case Me.StepsCount - 1

          MessageBox.Show("Elaborazione")

      End Select

      '----------------------------------------------------------------------------------------------------
      ' Prepara per lo step successivo
      '----------------------------------------------------------------------------------------------------
      If Me.CurrentStep = 0 Then
        ' Leaving step 0 turns the Cancel button into a Back button. PreviousButton_Click restores
        ' it on the way back.
        Me.PreviousButton.Text = "Indietro"
        Me.PreviousButton.Image = My.Resources.ArrowLeft24
      End If

      ' On the last step the setter clamps the increment, so "Completa" leaves the wizard on that
      ' step.
      Me.CurrentStep += 1

      If Me.CurrentStep = Me.StepsCount - 1 Then
        Me.NextButton.Text = "Completa"
        Me.NextButton.Image = My.Resources.Spunta16
      End If

    Catch ex As ApplicationException
      ' ApplicationException carries validation messages meant for the user and is shown as a
      ' plain warning. Any other exception goes to FriendlyException.
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Errore avanzamento",
                                           System.Windows.Forms.MessageBoxButtons.OK,
                                           System.Windows.Forms.MessageBoxIcon.Warning)

    Catch ex As Exception
      FriendlyException.Show(ex, "Errore avanzamento procedura guidata importazione")
    End Try
  End Sub

#End Region

#Region "Pulsante indietro"

  Private Sub PreviousButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
    ' Leaving the last step restores the normal Next caption and image that NextButton_Click
    ' replaced.
    If Me.CurrentStep = Me.StepsCount - 1 Then
      Me.NextButton.Text = "Avanti"
      Me.NextButton.Image = My.Resources.ArrowRight24
    End If

    ' On step 0 this button acts as Cancel. Setting DialogResult on a modally shown form closes
    ' it. The decrement that follows clamps -1 back to 0.
    If Me.CurrentStep = 0 Then
      ' Primo step: chiede conferma dell'uscita e imposta la risposta ad annulla
      If MessageBox.Show(Me, "Uscire dall'importazione guidata?", "Uscire dall'importazione?",
                         MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK Then
        ' Esci dal comando
        Exit Sub
      End If
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End If

    Me.CurrentStep -= 1

    ' Returning to step 0 restores the Cancel look that NextButton_Click replaced.
    If Me.CurrentStep = 0 Then
      Me.PreviousButton.Text = "Annulla"
      Me.PreviousButton.Image = My.Resources.Cancel16
    End If

  End Sub

#End Region

#Region "Profili"

  Private Sub ProfileListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileListBox.SelectedIndexChanged
    ' Rename and delete apply only to saved profiles, not to the "[nuovo profilo]" placeholder or
    ' to no selection. The button and menu items stay in step because the menu items click the
    ' buttons.
    Dim enableOperations As Boolean = (Me.ProfileListBox.SelectedIndex >= 0 AndAlso Me.ProfileListBox.SelectedIndex < Me.ProfileListBox.Items.Count - 1)

    Me.ProfileRenameButton.Enabled = enableOperations
    Me.ProfileDeleteButton.Enabled = enableOperations
    Me.RinominaToolStripMenuItem.Enabled = enableOperations
    Me.EliminaToolStripMenuItem.Enabled = enableOperations
  End Sub

  ''' <summary>
  ''' Controlla che il nome specificato sia un nome file valido
  ''' </summary>
  ''' <param name="Str">Nome da controllare</param>
  ''' <returns>True se il nome file è valido. False in caso contrario.</returns>
  Private Shared Function CheckFilename(ByVal Str As String) As Boolean
    ' The name is lowercased before it is passed with the allowed-character list, so the list
    ' needs only lowercase letters.
    Return SHA.CheckStringChars(Str.ToLower, "abcdefghijklmnopqrstuvwxyz0123456789.-_'^!£$&()=èé+[]{}òç@à°#ù§,")
  End Function

#Region "Rinomina profilo"

  Private Sub ProfileRenameButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileRenameButton.Click
    ' SelectedItem holds the display name without extension. If nothing is selected it is Nothing,
    ' which is why the error message below falls back to "NULL".
    Dim ProfileName As String = Me.ProfileListBox.SelectedItem
    Try
      ' InputBox returns an empty string when the user cancels, which is treated as "do nothing".
      Dim newName As String = InputBox("Inserire il nuovo nome per il profilo selezionato:", "Rinomina profilo", ProfileName)
      If newName Is Nothing OrElse newName = "" Then
        Exit Sub
      End If

      If Not CheckFilename(newName) Then
        ' Nome file non valido
        Throw New ApplicationException("Utilizzati caratteri non ammessi per un nome file: " & newName)
      ElseIf newName = ProfileName Then
        Exit Sub
      End If

      ' Ricava i percorsi in modo valido
      ProfileName = IO.Path.Combine(Me.ProfilesFolder, ProfileName & ".ImportProfile")
      ' Both names become full paths in the profiles folder, so the existence checks and the move
      ' work on the actual files.
      newName = IO.Path.Combine(Me.ProfilesFolder, newName & ".ImportProfile")

      Dim fi As New IO.FileInfo(ProfileName)
      If Not fi.Exists Then
        Throw New ApplicationException("Il file del profilo selezionato non esiste: " & fi.FullName)
      ElseIf IO.File.Exists(newName) Then
        Throw New ApplicationException("Il nome specificato corrisponde ad un profilo già esistente. Impossibile rinominare.")
      Else
        ' Effettua la ridenominazione
        fi.MoveTo(newName)
        fi = New IO.FileInfo(newName)
        ' Reloading resets the selection to the placeholder, so the renamed profile is selected
        ' again afterwards.
        Me.ReloadProfiles()

        Me.ProfileListBox.SelectedItem = IO.Path.GetFileNameWithoutExtension(newName)
      End If

    Catch ex As ApplicationException
      MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Catch ex As Exception
      FriendlyException.Show(ex, "Errore rinominando il profilo " & If(ProfileName, "NULL"))
    End Try
  End Sub

  Private Sub RinominaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RinominaToolStripMenuItem.Click
    Me.ProfileRenameButton.PerformClick()
  End Sub

#End Region

#Region "Elimina profilo"

  Private Sub ProfileDeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileDeleteButton.Click
    Dim ProfileName As String = Me.ProfileListBox.SelectedItem

    Try
      ' Button2 (Cancel) is the default, so pressing Enter does not delete.
      If MessageBox.Show(Me, "Sei sicuro di voler eliminare il profilo selezionato " & ProfileName & "?", "Elimina profilo?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
        Exit Sub
      End If

      ' Ricava il nome valido del file
      ProfileName = IO.Path.Combine(Me.ProfilesFolder, ProfileName & ".ImportProfile")

      If Not IO.File.Exists(ProfileName) Then
        Throw New ApplicationException("Il file del profilo selezionato non esiste: " & ProfileName)
      End If

      ' Effettua la cancellazione
      IO.File.Delete(ProfileName)

      ' Ricarica la lista
      Me.ProfileListBox.Items.RemoveAt(Me.ProfileListBox.SelectedIndex)
      ' After the item is removed, the placeholder is selected. This fires SelectedIndexChanged,
      ' which disables rename and delete.
      Me.ProfileListBox.SelectedIndex = Me.ProfileListBox.Items.Count - 1

    Catch ex As ApplicationException
      MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Catch ex As Exception
      FriendlyException.Show(ex, "Errore eliminando il profilo " & If(ProfileName, "NULL"))
    End Try
  End Sub

  Private Sub EliminaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
    Me.ProfileDeleteButton.PerformClick()
  End Sub

#End Region

#End Region

#Region "Selezione file"

  Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
    If Me.OpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
      ' Setting the text fires FilenameTextBox_TextChanged, which validates the chosen path.
      Me.FilenameTextBox.Text = Me.OpenFileDialog.FileName
    End If
  End Sub

  Private Sub FilenameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilenameTextBox.TextChanged
    Try
      ' File.Exists returns False for a missing or malformed path. The red text and FilenameExists
      ' are what step 2 checks before it loads the file.
      If IO.File.Exists(Me.FilenameTextBox.Text) Then
        Me.FilenameTextBox.ForeColor = SystemColors.WindowText
        Me.FilenameExists = True
      Else
        Me.FilenameTextBox.ForeColor = Color.Red
        Me.FilenameExists = False
      End If
    Catch ex As Exception
      FriendlyException.Show(ex, "Errore lettura file " & Me.FilenameTextBox.Text)
    End Try
  End Sub

#End Region

#Region "Passo 4: impostazioni e anteprima file"

  ''' <summary>Eventuale scheda del file da importare</summary>
  Private Sub SheetComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectedIndexChanged
    ' Me.File stays Nothing until step 2 has completed, and in that case the preview is cleared.
    If Not Me.File Is Nothing Then
      Try
        ' The preview holds at most 50 rows of the selected sheet, so the styling below covers
        ' only those rows.
        Me.FilePreviewDataGridView.DataSource = Me.File.GetPreviewDataTable(Me.SheetComboBox.SelectedIndex, 50)
        Me.ProcessPreviewDataGrid()
      Catch ex As Exception
        FriendlyException.Show(ex, "Errore generazione anteprima file " & Me.FilenameTextBox.Text)
      End Try
    Else
      Me.FilePreviewDataGridView.DataSource = Nothing
    End If
  End Sub

  Private Sub ProcessPreviewDataGrid()
    Dim Row As DataGridViewRow

    ' Rows are styled in one of three ways. For example, with header row 1 and SkipRows 3, row 0
    ' is bold blue, rows 1 and 2 are grey, and the rest are normal.
    If Not Me.FilePreviewDataGridView.DataSource Is Nothing AndAlso Me.FilePreviewDataGridView.Rows.Count <> 0 Then
      Dim i As Integer
      For i = 0 To Me.FilePreviewDataGridView.Rows.Count - 1
        Row = Me.FilePreviewDataGridView.Rows(i)

        ' The header number is one-based and i is zero-based, so header 3 is row index 2. The
        ' header check comes first, so the header row is highlighted even though it falls inside
        ' the skipped range.
        If Me.HeaderPresentCheckBox.Checked AndAlso Me.HeaderRowNumericUpDown.Value - 1 = i Then
          ' Evidenzia il nome dei campi
          Row.DefaultCellStyle.Font = New Font(Me.FilePreviewDataGridView.Font, FontStyle.Bold)
          Row.DefaultCellStyle.BackColor = Color.LightBlue
          Row.DefaultCellStyle.ForeColor = Color.Black
        ElseIf i < Me.SkipRowsNumericUpDown.Value Then
          ' Evidenzia come non verrà importato
          Row.DefaultCellStyle.Font = Me.FilePreviewDataGridView.Font
          Row.DefaultCellStyle.BackColor = Color.LightGray
          Row.DefaultCellStyle.ForeColor = Color.DarkGray
        Else
          ' Stile normale
          Row.DefaultCellStyle.Font = Me.FilePreviewDataGridView.Font
          Row.DefaultCellStyle.BackColor = Color.White
          Row.DefaultCellStyle.ForeColor = Color.Black
        End If

      Next
    End If
  End Sub

  Private Sub HeaderRowNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeaderRowNumericUpDown.ValueChanged
    If Not Loading Then
      Try
        Loading = True
        ' Loading stops SkipRowsNumericUpDown_ValueChanged from redrawing the preview a second
        ' time. The minimum equals the header row number, so rows up to and including the header
        ' are always skipped. For example, header 2 gives a minimum of 2.
        Me.SkipRowsNumericUpDown.Minimum = If(Me.HeaderPresentCheckBox.Checked, Me.HeaderRowNumericUpDown.Value, 0)
        ' Any header change resets SkipRows to its new minimum and discards the value entered
        ' earlier.
        Me.SkipRowsNumericUpDown.Value = Me.SkipRowsNumericUpDown.Minimum
        Me.ProcessPreviewDataGrid()
      Finally
        Loading = False
      End Try
    End If
  End Sub

  Private Sub HeaderPresentCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeaderPresentCheckBox.CheckedChanged
    If Not Loading Then
      ' The header row number can be edited only when a header is declared. When it is unchecked,
      ' the SkipRows minimum drops to 0.
      Me.HeaderRowNumericUpDown.Enabled = Me.HeaderPresentCheckBox.Checked
      Try
        Loading = True
        Me.SkipRowsNumericUpDown.Minimum = If(Me.HeaderPresentCheckBox.Checked, Me.HeaderRowNumericUpDown.Value, 0)
        Me.SkipRowsNumericUpDown.Value = Me.SkipRowsNumericUpDown.Minimum
        Me.ProcessPreviewDataGrid()
      Finally
        Loading = False
      End Try
    End If
  End Sub

  Private Sub SkipRowsNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SkipRowsNumericUpDown.ValueChanged
    If Not Loading Then
      ' Changes made while Loading is set are ignored here, because the handler that made them
      ' redraws the preview itself.
      Me.ProcessPreviewDataGrid()
    End If
  End Sub

  Private Sub FilePreviewDataGridView_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePreviewDataGridView.VisibleChanged
    ' The styling is applied again each time the grid becomes visible, for example when
    ' CurrentStep shows its panel.
    If Me.FilePreviewDataGridView.Visible Then
      Me.ProcessPreviewDataGrid()
    End If
  End Sub

#End Region

End Class

Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text


''' <summary>Classe con estensioni a DataRow e DataTable</summary>
Public Module Extensions

  ''' <summary>Ottiene in modo "Type Safe" il contenuto di un campo di questa DataRow</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo</typeparam>
  ''' <param name="DR">Indica il record da cui recuperare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <param name="DefaultValue">Valore da utilizzare nel caso in cui il campo sia NULL (predefinito pari a FieldType.Default)</param>
  ''' <returns>Il valore letto da FieldName, convertito in FieldType oppure DefaultValue se FieldName è NULL</returns>
  <Extension()>
  Public Function GetValue(Of FieldType)(ByVal DR As DataRow, ByVal FieldName As String, _
                                         Optional DefaultValue As FieldType = Nothing) As FieldType
    If DR.IsNull(FieldName) Then
      Return DefaultValue
    Else
      ' DefaultValue covers only DBNull; a non-null value that cannot be converted to FieldType
      ' raises an exception instead of returning DefaultValue.
      Return DR(FieldName)
    End If
  End Function

  ''' <summary>Ottiene in modo "Type Safe" il contenuto di un campo di questa DataRow se questultimo esiste, evitando alcune eccezioni</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo</typeparam>
  ''' <param name="DR">Indica il record in cui cercare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <param name="DefaultValue">Valore di default utilizzato se il campo non esiste o è NULL: in assenza di indicazione si utilizzerà FieldType.Default</param>
  ''' <returns>Il valore letto da FieldName, convertito in FieldType oppure DefaultValue se FieldName non esiste o è NULL</returns>
  <Extension()>
  Public Function GetValueIfExists(Of FieldType)(ByVal DR As DataRow, ByVal FieldName As String, _
                                                 Optional DefaultValue As FieldType = Nothing) As FieldType

    ' A missing column returns DefaultValue instead of throwing, which GetValue would do.
    If Not DR.Table.Columns.Contains(FieldName) Then Return DefaultValue
    If DR.IsNull(FieldName) Then Return DefaultValue
    Return DR(FieldName)
  End Function

  ''' <summary>Ottiene in modo "Type Safe" il contenuto di un campo di questa DataRow, gestendone la possibilità di NULL</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo e quindi del valore in uscita.</typeparam>
  ''' <param name="DR">Indica il record da cui recuperare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <returns>
  ''' Il valore GetNullable(Of FieldType), se gestibile come DBNull, oppure non inizializzato (Nothing) se NULL.
  ''' Nota: assegnare successivamente il valore ad una variabile di tipo Nullable(Of FieldType) equivale ad assegnarle Nothing
  ''' </returns>
  <Extension()>
  Public Function GetNullable(Of FieldType As Structure)(ByVal DR As DataRow, ByVal FieldName As String) As Nullable(Of FieldType)
    If DR.IsNull(FieldName) Then
      Return Nothing
    Else
      ' CType only converts the value; if it cannot be converted to FieldType, an exception is
      ' raised instead of returning Nothing.
      Return CType(DR(FieldName), FieldType)
    End If
  End Function

  ''' <summary>Ottiene in modo "Type Safe" il contenuto nullable di un campo di questa DataRow</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo e quindi del valore in uscita.</typeparam>
  ''' <param name="DR">Indica il record da cui recuperare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <param name="NullValue">Indica il valore che viene interpretato come NULL (Nothing)</param>
  ''' <returns>
  ''' Il valore GetNullable(Of FieldType) se non rientra tra i casi NullValue oppure DBNull.
  ''' Nota: assegnare successivamente il valore ad una variabile di tipo Nullable(Of FieldType) equivale ad assegnarle Nothing
  ''' </returns>
  <Extension()>
  Public Function GetNullable(Of FieldType As Structure)(ByVal DR As DataRow, ByVal FieldName As String, ByVal NullValue As FieldType) As Nullable(Of FieldType)
    ' IsNull is tested first and OrElse short-circuits, so the comparison with NullValue never
    ' receives DBNull.
    If DR.IsNull(FieldName) OrElse DR(FieldName) = NullValue Then
      Return Nothing
    Else
      Return CType(DR(FieldName), FieldType)
    End If
  End Function

  ''' <summary>Ottiene in modo "Type Safe" il contenuto nullable di un campo in questa DataRow solo se questultimo esiste</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo e quindi del valore in uscita.</typeparam>
  ''' <param name="DR">Indica il record in cui cercare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <returns>
  ''' Il valore GetNullable(Of FieldType) se il campo esiste e se si può convertire a NullableType, oppure non
  ''' inizializzato (che equivale a NULL) negli altri casi.
  ''' </returns>
  <Extension()>
  Public Function GetNullableIfExists(Of FieldType As Structure)(ByVal DR As DataRow, ByVal FieldName As String) As Nullable(Of FieldType)
    ' A missing column gives Nothing, the same result as a NULL field.
    If Not DR.Table.Columns.Contains(FieldName) Then Return Nothing
    If DR.IsNull(FieldName) Then Return Nothing
    Return CType(DR(FieldName), FieldType)
  End Function

  ''' <summary>Ottiene in modo "Type Safe" il contenuto nullable di un campo in questa DataRow solo se questultimo esiste</summary>
  ''' <typeparam name="FieldType">Indica il tipo atteso per il campo e quindi del valore in uscita.</typeparam>
  ''' <param name="DR">Indica il record da cui recuperare il valore</param>
  ''' <param name="FieldName">Indica il nome del campo da valutare</param>
  ''' <param name="NullValue">Indica il valore che viene interpretato come NULL (Nothing)</param>
  ''' <returns>
  ''' Il valore GetNullable(Of FieldType) se il campo esiste e se si può convertire a NullableType, non rientra
  ''' tra i casi NullValue e DBNull, altrimenti restituisce non inizializzato che corrisponde a "NULL".
  ''' </returns>
  <Extension()>
  Public Function GetNullableIfExists(Of FieldType As Structure)(ByVal DR As DataRow, ByVal FieldName As String, ByVal NullValue As FieldType) As Nullable(Of FieldType)
    If Not DR.Table.Columns.Contains(FieldName) Then Return Nothing
    If DR.IsNull(FieldName) OrElse DR(FieldName) = NullValue Then Return Nothing
    Return CType(DR(FieldName), FieldType)
  End Function

  ''' <summary>Restituisce una descrizione di una DataRow in base a tutte le colonne che appartengono alla PRIMARY KEY del DataTable padre</summary>
  ''' <param name="DR">Identifica la riga da analizzare</param>
  ''' <returns>Ritorna una stringa indicante i campi della primary key con la forma "Campo=valore, Campo2=valore2,...CampoN=valoreN"</returns>
  <Extension()>
  Public Function GetPrimaryKeyDescription(ByVal DR As DataRow) As String
    Dim sb As New StringBuilder

    If DR Is Nothing Then Return ""
    Dim PK As DataColumn() = DR.Table.PrimaryKey
    ' A table with no primary key gives an empty description, so error lines then start with
    ' "[]".
    If PK Is Nothing OrElse PK.Length = 0 Then Return ""

    For Each col As DataColumn In PK
      ' The separator goes before every key column except the first, e.g. "Id = 4, Line = 2".
      If sb.Length > 0 Then sb.Append(", ")
      sb.Append(String.Format("{0} = {1}", col.ColumnName, DR(col, If(DR.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Default))))
    Next
    Return sb.ToString
  End Function

  ''' <summary>Restituisce una descrizione delle prime MaxRows righe errate di una DataTable</summary>
  ''' <param name="DT">Identifica il DataTable da analizzare, se nothing non verrà restituita alcuna stringa</param>
  ''' <param name="MaxRows">Indica il numero massimo di righe da monitorare</param>
  ''' <returns>Una stringa di risposta (fino a MaxRows righe); può restituire una stringa vuota in assenza di errori.</returns>
  <Extension()>
  Public Function GetFirstErrorsDescription(ByVal DT As DataTable, ByVal MaxRows As Integer) As String
    Dim Rows() As DataRow
    Dim iCount As Integer = 0
    Dim sb As New StringBuilder

    If DT Is Nothing Then Return ""
    ' HasErrors lets a table without errors return before GetErrors is called.
    If Not DT.HasErrors Then Return ""
    Rows = DT.GetErrors

    For Each DR As DataRow In Rows
      sb.AppendLine(String.Format("[{0}]: {1}", DR.GetPrimaryKeyDescription, DR.RowError))
      iCount += 1
      ' The check comes after the append, so at least one error row is always shown even when
      ' MaxRows is zero or negative. The trailer also appears when the error count equals
      ' MaxRows, e.g. "mostrate solo prime 2 su 2".
      If iCount >= MaxRows Then
        sb.AppendLine(String.Format("[...] mostrate solo prime {0:N0} su {1:N0} righe errate.", MaxRows, Rows.Length))
        Exit For
      End If
    Next

    Return sb.ToString
  End Function


  ''' <summary>Crea un file di testo suddiviso in campi contenente tutto il contenuto di un DataTable e le info sugli errori</summary>
  ''' <param name="DT">Identifica il DataTable da Analizzare ed esportare</param>
  ''' <param name="DumpFilename">Indica il nome del file di DUMP da creare; altri file di dump con estensione diversa avranno lo stesso nome base</param>
  ''' <remarks>Se esistente il file di dump verrà sovrascritto</remarks>
  <Extension()>
  Public Sub Dump(ByVal DT As DataTable, ByVal DumpFilename As String)
    ' Complete writes every row with counts and original values.
    Dump(DT, DumpFilename, DataTableDumpFlags.Complete)
  End Sub

  ''' <summary>Crea un file di testo suddiviso in campi contenente tutto il contenuto di un DataTable e le info sugli errori</summary>
  ''' <param name="DT">Identifica il DataTable da Analizzare ed esportare</param>
  ''' <param name="DumpFilename">Indica il nome del file di DUMP da creare; altri file di dump con estensione diversa avranno lo stesso nome base</param>
  ''' <param name="Flags">Specifica modalità di dump predefinite da utilizzare</param>
  ''' <remarks>Se esistente il file di dump verrà sovrascritto</remarks>
  <Extension()>
  Public Sub Dump(ByVal DT As DataTable, ByVal DumpFilename As String, ByVal Flags As DataTableDumpFlags)
    ' False overwrites an existing file. The writer is opened before the Try, so if the file
    ' cannot be created there is nothing to close.
    Dim w As New StreamWriter(DumpFilename, False)
    Dim sErr As String
    Dim sOV, sCV As String
    Dim iCount, iErr, iMod, iAdd, iRem, iNoch As Integer

    Try
      ' Intestazione strutture
      w.Write("RowState;")
      For Each c As DataColumn In DT.Columns
        w.Write($"{c.ColumnName} [{c.DataType.Name}];")
      Next
      ' The last header column matches the row error written at the end of each record.
      w.WriteLine("ERRORS")
      ' Scrittura Records
      iCount = DT.Rows.Count
      For Each r As DataRow In DT.Rows
        Select Case r.RowState
          Case DataRowState.Added : iAdd += 1
          Case DataRowState.Deleted : iRem += 1
          Case DataRowState.Modified : iMod += 1
          ' Unchanged rows are counted here.
          Case Else : iNoch += 1
        End Select
        If r.HasErrors Then iErr += 1
        ' The state and error counts are taken before these filters, so the trailer always
        ' counts every row of the table, not only the rows written.
        If (Flags And DataTableDumpFlags.OnlyChangedRecords) > 0 AndAlso r.RowState = DataRowState.Unchanged Then Continue For
        ' With both Only flags set, a row is written only if it is changed and also has errors,
        ' as in Minimal.
        If (Flags And DataTableDumpFlags.OnlyErrorRecords) > 0 AndAlso Not r.HasErrors Then Continue For
        w.Write(r.RowState.ToString & ";")
        ' Rows in the Deleted state throw when their current or default version is read, so only
        ' their Original version can be dumped.
        Dim ver As DataRowVersion = If(r.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Default)
        For Each c As DataColumn In DT.Columns
          If (Flags And DataTableDumpFlags.IncludeOriginalValueIfChanged) = 0 Then
            w.Write(SHA.IsNull(r(c, ver), "NULL"))
          Else
            sCV = SHA.IsNull(r(c, ver), "NULL")
            ' Added rows have no Original version, so the current value stands in and no braced
            ' original is written for them.
            If r.HasVersion(DataRowVersion.Original) Then
              sOV = SHA.IsNull(r(c, DataRowVersion.Original), "NULL")
            Else
              sOV = sCV
            End If
            w.Write(sCV)
            ' The original appears in braces only when its text differs from the current one,
            ' e.g. a field changed from 3 to 5 is written as "5 {3}".
            If sCV <> sOV Then w.Write($" {{{sOV}}}")
          End If
          sErr = r.GetColumnError(c)
          ' A column error follows the value in square brackets inside the same field.
          If If(sErr, "").Length > 0 Then w.Write(" [" & sErr & "]")
          w.Write(";")
        Next
        sErr = If(r.RowError, "")
        ' The row error fills the ERRORS column and is empty when the row has none.
        w.WriteLine(sErr)
      Next
      If (Flags And DataTableDumpFlags.WriteCountAtEnd) > 0 Then
        ' The trailer is a plain sentence, not a delimited record, so readers of the file must
        ' skip it.
        w.WriteLine("Conteggio record. Totali: {0:N0} di cui {1:N0} aggiunti, {2:N0} modificati, {3:N0} eliminati, {4:N0} non modificati. Di tutti questi {5:N0} contengono almeno un errore", _
                    iCount, iAdd, iMod, iRem, iNoch, iErr)
      End If
      '  Chiusura
      w.Flush()
    Finally
      ' Runs even if a row fails midway, which leaves a partially written file but releases it.
      w.Close()
      w.Dispose()
    End Try
  End Sub

  ''' <summary>Flags possibi per esportazione di DataTable ASCII sequenziale</summary>
  <Flags()>
  Public Enum DataTableDumpFlags
    ''' <summary>Indica che viene eseguito il dump di tutta la tabella oppure solo le righe modificate</summary>
    OnlyChangedRecords = &H1
    ''' <summary>Indica che viene esportato solo le informazioni con errori</summary>
    OnlyErrorRecords = &H2
    ''' <summary>Indica che viene scritto un trailer per indicare il numero totale di record, quelli con errori, aggiunti, cancellati e modificati</summary>
    WriteCountAtEnd = &H4
    ''' <summary>Indica se viene inclusa anche la versione originale dei campi modificati nellesportazione (i dati precedenti vengono riportati tra graffe)</summary>
    IncludeOriginalValueIfChanged = &H8
    ''' <summary>Indica che viene fatto un dump completo della tabella, inclusi i conteggi e i valori originali (no solo modifiche, no solo errori)</summary>
    Complete = WriteCountAtEnd Or IncludeOriginalValueIfChanged
    ''' <summary>Indica che viene fatto un dump minimale: solo righe modificate con errori, con i conteggi finali</summary>
    Minimal = OnlyChangedRecords Or OnlyErrorRecords Or WriteCountAtEnd
  End Enum
End Module

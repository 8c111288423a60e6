Option Strict On
Option Explicit On
Option Infer Off
Imports ZENMEFEN.WinForms.Dialogs

''' <summary>
''' Moves whole months of punch records between the database and per-month ".atb" files in the
''' documents folder, and lists the months available on each side. Export writes a month's records
''' to its file and deletes them from the database in one transaction, rolling back both on failure.
''' Import reads a file back into the database in a transaction and deletes the file only after the
''' commit. The batch functions share one WaitDialog across months and stop at the first failure or
''' cancel. AutoArchive picks database months older than a configured age and exports them.
''' </summary>
Friend Module Archive

#Region "Retrieval da DB/File"

  Public Function GetArchivedMonths() As ArchiveInfo()
    Dim Ar As New List(Of ArchiveInfo)
    For Each FI As IO.FileInfo In New IO.DirectoryInfo(Config.DocumentsFolderPath).GetFiles("*.atb")
      ' Files whose name is shorter than seven characters are skipped, the same length rule
      ' applied to the database Month column below.
      If FI.Name.Length >= 7 Then Ar.Add(New ArchiveInfo(FI))
    Next
    Return Ar.ToArray
  End Function

  Public Function GetDatabaseMonths() As ArchiveInfo()
    Dim Mesi As New ArchiveList
    ' Normalised to the first day of the month, so it matches only an entry whose Month is exactly
    ' that day at midnight.
    Dim CurrentMonth As Date = New Date(Now.Year, Now.Month, 1)
    Try
      ' Both queries run inside the Try, so the connection is closed in Finally even if either
      ' query fails.
      For Each DR As DataRow In DM.GetDataTable("SELECT * FROM TimbsPerMonth").Rows
        If CStr(DR("Month")).Length >= 7 Then Mesi.Add(New ArchiveInfo(DR))
      Next
      For Each DR As DataRow In DM.GetDataTable("SELECT * FROM NewTimbEditsPerMonth").Rows
        If CStr(DR("Month")).Length >= 7 Then Mesi.AddDR(DR)
      Next
    Finally
      DM.CloseConnection()
    End Try
    ' The current month is dropped so it is never offered for archiving. Exit For right after
    ' Remove also ends the enumeration of the list just changed.
    For Each C As ArchiveInfo In Mesi
      If C.Month = CurrentMonth Then
        Mesi.Remove(C)
        Exit For
      End If
    Next
    Return Mesi.ToArray
  End Function

#End Region

#Region "Esportazione"

  ''' <summary>
  ''' Returns False after rolling back the deletions and putting the file back as it was before this
  ''' call.
  ''' </summary>
  Private Function ExportMonth(ByVal Month As ArchiveInfo, ByVal Dlg As WaitDialog) As Boolean
    Dim Filename As String = IO.Path.Combine(Config.DocumentsFolderPath, Month.Filename & ".atb")
    Dim FS As IO.FileStream = Nothing
    Dim BW As IO.BinaryWriter = Nothing
    Dim Timbs As New TimbEditResultInfoList
    Dim SW As New Stopwatch
    Dim LastMS As Integer = 0
    Dim D As Integer = 0
    Dim FileExists As Boolean = False
    Dim StartLength As Long = -1
    Try
      AddLog(EventType.Info, "Esportazione di " & Month.Filename & " (formato nuovo con modifiche timbrature)...")
      SW.Start()
      FileExists = IO.File.Exists(Filename)
      ' Append mode keeps any earlier content of an existing file. StartLength records the size
      ' before writing so the catch block can truncate back to it.
      FS = New IO.FileStream(Filename, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.None)
      StartLength = FS.Length
      BW = New IO.BinaryWriter(FS)
      DM.CreateTransaction()
      ' The range runs from the first day of the month to the first day of the next.
      Timbs = TimbEditResultInfoList.LoadFromDB(0, Month.Month, Month.Month.AddMonths(1), 0, True, True) ' work-code punches too: the whole month leaves
      Dlg.ProgressMax = Timbs.Count
      Dlg.Progress = 0
      For Each Timb As TimbEditResultInfo In Timbs
        Timb.WriteToFile(BW, Month.Format)
        ' A record may carry an original punch, an edit, or both, and only the rows actually
        ' present are deleted.
        If Timb.OrigTimb IsNot Nothing Then
          DM.Execute("DELETE FROM Timbs WHERE ID = " & CStr(Timb.OrigTimbID))
        End If
        If Timb.EditTimb IsNot Nothing Then
          DM.Execute("DELETE FROM TimbEdits WHERE ID = " & CStr(Timb.EditTimbID))
        End If
        ' The dialog is refreshed at most every 50 ms, and DoEvents keeps it responsive. Cancel is
        ' checked by ExportMonths only between months.
        If (SW.ElapsedMilliseconds - LastMS) > 50 Then
          Dlg.Progress = D
          Dlg.Status = "Salvataggio timbratura " & CStr(D) & " di " & CStr(Timbs.Count)
          Application.DoEvents()
          LastMS = CInt(SW.ElapsedMilliseconds) 'La durata di questa procedura è ben al di sotto di Int32.MaxValue
        End If
        D += 1
      Next
      Dlg.ProgressEnd()
      ' The file is closed before the commit, so a failing commit still reaches the catch block,
      ' which then truncates the file.
      BW.Flush()
      BW.Close()
      BW.Dispose()
      BW = Nothing
      FS.Close()
      FS.Dispose()
      FS = Nothing
      DM.CommitTransaction()
      AddLog(EventType.Info, "...completata in " & SW.Elapsed.ToString)
      Return True
    Catch ex As Exception
      DM.RollBackTransaction()
      Try
        If BW IsNot Nothing Then
          BW.Flush()
          BW.Close()
          BW.Dispose()
          BW = Nothing
          ' BinaryWriter.Close also closes the underlying stream, so FS must not be closed again.
          FS = Nothing 'Chiuso insieme al BinaryWriter
        End If
        If FS IsNot Nothing Then
          FS.Flush()
          FS.Close()
          FS.Dispose()
          FS = Nothing
        End If
        ' A file created by this call is deleted, and an existing one is cut back to StartLength.
        ' StartLength stays -1 when opening failed, and then the file is left alone.
        If Not FileExists Then
          IO.File.Delete(Filename)
        ElseIf StartLength >= 0 Then
          Using TS As New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
            TS.SetLength(StartLength)
          End Using
        End If
      Catch
      End Try
      ElabEx(ex, "Errore scrittura archivio: " & Filename)
      Return False
    Finally
      DM.CloseConnection()
    End Try
  End Function

  Public Function ExportMonths(ByVal Months As ArchiveInfo(), ByVal IsAuto As Boolean) As Boolean
    Try
      AddLog(EventType.Info, "Inizio procedura di archiviazione")
      Using Dlg As New WaitDialog(MainFrm)
        Dlg.Title = "Archiviazione in corso..."
        Dlg.Status = "Preparazione archiviazione..."
        If Not IsAuto Then Dlg.Show()
        For Each M As ArchiveInfo In Months
          Dlg.Status = "Archiviazione " & M.Filename & "..."
          ' The loop stops at the first failed month or cancel. Compaction below still runs on the
          ' months already exported.
          If Not ExportMonth(M, Dlg) OrElse Dlg.Cancelled Then Exit For
        Next
        Dlg.ProgressEnd()
        Dlg.Status = "Compattazione database..."
        AddLog(EventType.Info, "Compattazione database...")
        DB.SecureCompactDB(IsAuto)
        AddLog(EventType.Info, "...completata! Fine archiviazione")
      End Using
      Return True
    Catch ex As Exception
      ElabEx(ex, "Errore archiviazione mesi")
      Return False
    Finally
      DM.CloseConnection()
    End Try
  End Function

#End Region

#Region "Importazione"

  Private Function ImportMonth(ByVal Month As ArchiveInfo, ByVal Dlg As WaitDialog) As Boolean
    Dim Filename As String = IO.Path.Combine(Config.DocumentsFolderPath, Month.Filename & ".atb")
    Dim FS As IO.FileStream = Nothing
    Dim BR As IO.BinaryReader = Nothing
    Dim SW As New Stopwatch
    Dim LastMS As Integer = 0
    Dim D As Integer = 0
    Try
      AddLog(EventType.Info, "Importazione di " & Month.Filename & "...")
      SW.Start()
      FS = New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
      BR = New IO.BinaryReader(FS)
      DM.CreateTransaction()
      ' Estimates the record count. For example, 10,000 bytes with a record length of 40 gives
      ' 250.
      Dlg.ProgressMax = CInt(FS.Length \ CLng(Month.FileRecordLength))
      Dlg.Progress = 0
      Do While FS.Position < FS.Length
        ' Month.Format selects the record decoder. Each record is written to the database inside
        ' the single transaction.
        Select Case Month.Format
          Case ArchiveFormat.OrigTimbsOnly
            Dim Timb As TimbInfo = TimbInfo.FromBinaryReader(BR)
            Timb.WriteToDB(Nothing)
          Case ArchiveFormat.OrigAndEditTimbs, ArchiveFormat.OrigAndEditTimbsWithTermID
            Dim Timb As TimbEditResultInfo = TimbEditResultInfo.FromBinaryReader(BR, Month.Format)
            Timb.WriteToDB()
        End Select
        If (SW.ElapsedMilliseconds - LastMS) > 50 Then
          Dlg.Progress = D
          Dlg.Status = "Salvataggio timbratura " & CStr(D) & " di " & CStr(Dlg.ProgressMax)
          Application.DoEvents()
          LastMS = CInt(SW.ElapsedMilliseconds) 'La durata di questa procedura è ben al di sotto di Int32.MaxValue
        End If
        D += 1
      Loop
      Dlg.ProgressEnd()
      BR.Close()
      BR.Dispose()
      BR = Nothing
      FS.Close()
      FS.Dispose()
      FS = Nothing
      DM.CommitTransaction()
      ' Deleting only after the commit means a failed import leaves the archive in place.
      IO.File.Delete(Filename)
      AddLog(EventType.Info, "...completata in " & SW.Elapsed.ToString)
      Return True
    Catch ex As Exception
      DM.RollBackTransaction()
      ElabEx(ex, "Errore ripristino timbrature: " & Filename)
      Return False
    Finally
      ' On the error path the streams are still open and get closed here. On success they are
      ' already Nothing.
      If BR IsNot Nothing Then
        BR.Close()
        BR.Dispose()
      End If
      If FS IsNot Nothing Then
        FS.Close()
        FS.Dispose()
      End If
      DM.CloseConnection()
    End Try
  End Function

  Public Function ImportMonths(ByVal Months As ArchiveInfo(), ByVal IsAuto As Boolean) As Boolean
    Try
      AddLog(EventType.Info, "Inizio procedura di ripristino archivi")
      Using Dlg As New WaitDialog(MainFrm)
        Dlg.Title = "Ripristino in corso..."
        Dlg.Status = "Preparazione ripristino..."
        If Not IsAuto Then Dlg.Show()
        For Each M As ArchiveInfo In Months
          Dlg.Status = "Ripristino di " & M.Filename & "..."
          If Not ImportMonth(M, Dlg) OrElse Dlg.Cancelled Then Exit For
        Next
        Dlg.ProgressEnd()
        AddLog(EventType.Info, "Fine ripristino archivi")
      End Using
      Return True
    Catch ex As Exception
      ElabEx(ex, "Errore ripristino mesi archiviati")
      Return False
    Finally
      DM.CloseConnection()
    End Try
  End Function

#End Region

  ''' <summary>
  ''' For example, if the current month is month 6 and OlderThanMonths is 3, the threshold is the
  ''' first day of month 3, so month 2 qualifies and month 3 does not.
  ''' </summary>
  Public Function GetOlderMonths(ByVal Months As ArchiveInfo(), ByVal OlderThanMonths As Integer) As ArchiveInfo()
    Dim Ar As New List(Of ArchiveInfo)
    Dim Threshold As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-OlderThanMonths)
    For Each M As ArchiveInfo In Months
      If M.Month < Threshold Then Ar.Add(M)
    Next
    Return Ar.ToArray
  End Function

  Public Sub AutoArchive(ByVal IsAuto As Boolean)
    Try
      If Not Config.AutoArchive Then
        AddLog(EventType.Info, "Archiviazione automatica non configurata: non verrà eseguita")
        Exit Sub
      End If
      ' The candidates come from GetDatabaseMonths, which already leaves out the current month.
      Dim OlderMonths As ArchiveInfo() = GetOlderMonths(GetDatabaseMonths, Config.AutoArchiveMonths)
      If OlderMonths.Length = 0 Then
        AddLog(EventType.Info, "Archiviazione automatica: nessun mese da archiviare")
        Exit Sub
      End If
      ExportMonths(OlderMonths, IsAuto)
    Catch ex As Exception
      ElabEx(ex, "Errore archiviazione automatica")
    End Try
  End Sub

End Module

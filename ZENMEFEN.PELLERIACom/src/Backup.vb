Imports System.IO

Module Backup
    ''' <summary>
    ''' Returns True when the backup is done or skipped (backup disabled, already made today, or
    ''' database file missing) and False only on an error. IsAuto chooses a log entry over an error
    ''' dialog.
    ''' </summary>
    Public Function DoBackup(ByVal IsAuto As Boolean) As Boolean
        Dim ConfigFolder As String = Config.DocumentsFolderPath
        If Not Config.AutoBackup Then Return True
        If Config.AutoBackupLastDate = Now.Date Then Return True 'Backup giá fatto oggi
        If Not File.Exists(ConfiguredDBFilename) Then 'Database non trovato
            Return True
        End If
        Try
            DM.CloseConnection()
            ' Copying to db-backup-last first means a failed copy leaves the numbered backups
            ' untouched.
            File.Copy(ConfiguredDBFilename, Path.Combine(ConfigFolder, "db-backup-last.s3db"), True)
            'Eliminazione estensione massimo numero di backup
            Dim FName As String = Path.Combine(ConfigFolder, "db-backup-" & 10 & ".s3db")
            If File.Exists(FName) Then File.Delete(FName)
            'Scorrimento estensioni db-backup-x
            For x As Integer = 9 To 1 Step -1
                FName = Path.Combine(ConfigFolder, "db-backup-" & x & ".s3db")
                If File.Exists(FName) Then
                    File.Copy(FName, Path.Combine(ConfigFolder, "db-backup-" & x + 1 & ".s3db"), True)
                End If
            Next
            FName = Path.Combine(ConfigFolder, "db-backup-1.s3db")
            If File.Exists(FName) Then File.Delete(FName)
            File.Move(Path.Combine(ConfigFolder, "db-backup-last.s3db"), Path.Combine(ConfigFolder, "db-backup-1.s3db"))
            ' The date is recorded only after success, so a failed backup is retried on the next
            ' call the same day.
            Config.AutoBackupLastDate = Now.Date
            Return True
        Catch ex As Exception
            If Not IsAuto Then
                If AboutBox IsNot Nothing AndAlso AboutBox.Visible Then AboutBox.SendToBack()
                ElabEx(ex, "Errore backup automatico")
                If AboutBox IsNot Nothing AndAlso AboutBox.Visible Then AboutBox.BringToFront()
            Else
                AddLog(EventType.Error, "Errore esecuzione backup automatico", ex)
            End If
            Return False
        End Try
    End Function

End Module

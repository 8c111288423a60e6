''' <summary>
''' Describes one monthly archive, built from a data row or from a file whose name holds year, month
''' and an optional format suffix. Format selects a record length from the shared table. That length
''' turns the file size into a record count and a flag for a partial last record. Filename rebuilds
''' the name from Month and Format for the path under Config.DocumentsFolderPath.
''' </summary>
Public Class ArchiveInfo

    Public Month As Date
    Public Format As ArchiveFormat
    Public TimbCount As Integer
    ''' <summary>
    ''' FileRecordLength indexes this table by Format's numeric value: the base record length, then
    ''' that length plus TimbEditInfo.RecordLen(1) or RecordLen(2).
    ''' </summary>
    Public Shared FileRecordLengths() As Integer = {TimbInfo.RecordLen, TimbInfo.RecordLen + TimbEditInfo.RecordLen(1), TimbInfo.RecordLen + TimbEditInfo.RecordLen(2)}
    Public IsCorruptedLength As Boolean

    Public Sub New(DR As DataRow)
        Dim cMonth As String = DR("Month")
        ' The Month text must hold the year in its first four characters and the month at
        ' positions 5 and 6; the day is always 1.
        Me.Month = New Date(CInt(cMonth.Substring(0, 4)), CInt(cMonth.Substring(5, 2)), 1)
        ' Rows from a data table are always given the I-suffix format.
        Format = ArchiveFormat.OrigAndEditTimbsWithTermID
        TimbCount = SHA.IsNull(DR("TimbsCount"), 0)
    End Sub

    Public Sub New(File As IO.FileInfo)
        Dim cFileName As String = File.Name
        If cFileName.Length < 7 Then Throw New ApplicationException("Nome dell'archivio non previsto: " & cFileName)
        Me.Month = New Date(CInt(cFileName.Substring(0, 4)), CInt(cFileName.Substring(5, 2)), 1)
        Dim cSuffix As Char
        ' The eighth character is the suffix, compared case-insensitively. A 7-character name gets
        ' Chr(0), which falls to Case Else.
        If cFileName.Length > 7 Then cSuffix = cFileName.Substring(7, 1).ToUpper Else cSuffix = Chr(0)
        Select Case cSuffix
            Case "I"c
                Format = ArchiveFormat.OrigAndEditTimbsWithTermID
            Case "N"c
                Format = ArchiveFormat.OrigAndEditTimbs
            Case Else
                Format = ArchiveFormat.OrigTimbsOnly
        End Select
        ' Integer division drops a trailing partial record.
        TimbCount = CInt(File.Length \ FileRecordLength)
        ' A nonzero remainder converts to True: with records of 40 bytes, a 100-byte file gives
        ' TimbCount 2 and remainder 20.
        IsCorruptedLength = File.Length Mod FileRecordLength
    End Sub

    Public ReadOnly Property FileRecordLength As Integer
        Get
            Return FileRecordLengths(Format)
        End Get
    End Property

    Public ReadOnly Property Filename As String
        Get
            Dim Suffix As Char
            Select Case Format
                Case ArchiveFormat.OrigTimbsOnly
                    Suffix = Chr(0)
                Case ArchiveFormat.OrigAndEditTimbs
                    Suffix = "N"c
                Case ArchiveFormat.OrigAndEditTimbsWithTermID
                    Suffix = "I"c
            End Select
            ' Without a suffix the name is just year and month, matching the 7-character names the
            ' file constructor accepts.
            If Suffix = Chr(0) Then Return String.Format("{0:0000}-{1:00}", Month.Year, Month.Month)
            Return String.Format("{0:0000}-{1:00}{2}", Month.Year, Month.Month, Suffix)
        End Get
    End Property

    Public ReadOnly Property CompleteFilename As String
        Get
            Return IO.Path.Combine(Config.DocumentsFolderPath, Filename & ".atb")
        End Get
    End Property

    Public Function Description() As String
        ' The month name follows the current culture.
        Return Month.ToString("MMMM yyyy")
    End Function

End Class

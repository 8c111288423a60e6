' Stand-in for the SevenZipSharp library (not available here): only the members that
' ZENMEFEN.Data calls, reading .7z archives with the managed SharpCompress library.
Imports System.Collections.ObjectModel
Imports SharpCompress.Archives
Imports SharpCompress.Archives.SevenZip

Public MustInherit Class SevenZipBase
    ''' <summary>SharpCompress needs no native 7z library: the path is ignored.</summary>
    Public Shared Sub SetLibraryPath(libraryPath As String)
    End Sub
End Class

Public Class SevenZipExtractor
    Inherits SevenZipBase
    Implements IDisposable

    Private ReadOnly Archive As SevenZipArchive

    Public Sub New(archiveFullName As String)
        Archive = SevenZipArchive.Open(archiveFullName)
    End Sub

    ''' <summary>Names of the file entries, as stored in the archive.</summary>
    Public ReadOnly Property ArchiveFileNames As ReadOnlyCollection(Of String)
        Get
            Return New ReadOnlyCollection(Of String)((From E In Archive.Entries Where Not E.IsDirectory Select E.Key).ToList())
        End Get
    End Property

    ''' <summary>Writes the entry's content into the stream; an unknown name throws ArgumentOutOfRangeException.</summary>
    Public Sub ExtractFile(fileName As String, stream As IO.Stream)
        Dim Entry = Archive.Entries.FirstOrDefault(Function(E) Not E.IsDirectory AndAlso String.Equals(E.Key, fileName, StringComparison.OrdinalIgnoreCase))
        If Entry Is Nothing Then Throw New ArgumentOutOfRangeException(NameOf(fileName), fileName, "File not found in the archive")
        Using S = Entry.OpenEntryStream()
            S.CopyTo(stream)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Archive.Dispose()
    End Sub
End Class

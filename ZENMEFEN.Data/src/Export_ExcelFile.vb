' Writer for xlsx files built on SpreadsheetFileBase. It keeps only the Filename, reading a file
' back throws NotSupportedException, and disposal releases nothing.
Partial Public Class Export
    Partial Public Class ExcelFile
        Inherits SpreadsheetFileBase

        'Impostati al momento dell'import dell'origine dati.
        Private CurrentSource As TableEnumerator

        Public Sub New()
        End Sub

        Public Sub New(Filename As String)
            MyBase.new(Filename)
        End Sub

        Public Overrides Sub ExportTo(Source As TableEnumerator)
            Throw New NotSupportedException("Non ancora implementato")
        End Sub

        Protected Overrides Sub OnDispose(disposing As Boolean)
        End Sub
    End Class
End Class

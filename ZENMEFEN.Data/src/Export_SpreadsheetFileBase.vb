' Base for the file writers. It stores the target Filename, fixes the ImportFrom and ExportTo
' contract on TableEnumerator, and adds convenience overloads that first wrap a DataTable,
' DataGridView or ListView in its enumerator. Disposal runs the derived OnDispose once, and later
' Dispose calls do nothing.
Partial Public Class Export
    Public MustInherit Class SpreadsheetFileBase
        Implements IDisposable

        Public Filename As String

        MustOverride Sub ImportFrom(Source As TableEnumerator, Title As String)
        MustOverride Sub ExportTo(Source As TableEnumerator)
        Protected MustOverride Sub OnDispose(disposing As Boolean)

        Protected Sub New()
        End Sub

        Protected Sub New(Filename As String)
            Me.Filename = Filename
        End Sub

        ''' <summary>
        ''' A Title of Nothing lets each writer pick its own default; XMLSpreadsheetFile, for
        ''' example, uses "Tabella " plus the source name.
        ''' </summary>
        Public Sub ImportFrom(Source As TableEnumerator)
            ImportFrom(Source, Nothing)
        End Sub

        ''' <summary>
        ''' These overloads build the enumerator directly instead of going through
        ''' GetTableEnumerator, so the parameter type alone picks the adapter.
        ''' </summary>
        Public Sub ImportFrom(Source As DataTable, Optional Title As String = Nothing)
            ImportFrom(New DataTableEnumerator(Source), Title)
        End Sub

        Public Sub ImportFrom(Source As DataGridView, Optional Title As String = Nothing)
            ImportFrom(New DataGridViewEnumerator(Source), Title)
        End Sub

        Public Sub ImportFrom(Source As ListView, Optional Title As String = Nothing)
            ImportFrom(New ListViewEnumerator(Source), Title)
        End Sub

        Public Sub ExportTo(Source As DataTable)
            Me.ExportTo(New DataTableEnumerator(Source))
        End Sub

        Public Sub ExportTo(Source As DataGridView)
            ExportTo(New DataGridViewEnumerator(Source))
        End Sub

        Public Sub ExportTo(Source As ListView)
            ExportTo(New ListViewEnumerator(Source))
        End Sub

        ' IDisposable
        Private disposedValue As Boolean ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

        ''' <summary>
        ''' disposedValue is set after OnDispose, so a second call skips it. Here disposing is
        ''' always True, because only Dispose() calls this method.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                OnDispose(disposing)
            End If
            Me.disposedValue = True
        End Sub

    End Class
End Class

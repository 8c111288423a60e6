' Stand-in for the Microsoft ReportViewer report engine (Microsoft.Reporting.WinForms, not available
' here): only the members 006 calls. LocalReport reads from the embedded .rdlc definition only its
' data set with the fields to show and its subreports with their parameters; it lays out no page.
' Processing gives one row per main row and subreport row; Render writes those rows as CSV for
' "EXCEL" and as tab-separated text, after the report parameters, for the other formats.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Public Enum DisplayMode
    Normal
    PrintLayout
End Enum

Public Enum ZoomMode
    FullPage
    PageWidth
    Percent
End Enum

Public Class ReportDataSource
    Public Property Name As String
    ''' <summary>A DataTable or DataView.</summary>
    Public Property Value As Object

    Public Sub New()
    End Sub

    Public Sub New(name As String, value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class ReportDataSourceCollection
    Inherits Collection(Of ReportDataSource)

    Default Public Overloads ReadOnly Property Item(name As String) As ReportDataSource
        Get
            Return Me.FirstOrDefault(Function(D) String.Equals(D.Name, name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property
End Class

Public Class ReportParameter
    Public Property Name As String
    Public ReadOnly Property Values As New Specialized.StringCollection

    Public Sub New(name As String, value As String)
        Me.Name = name
        Values.Add(value)
    End Sub
End Class

Public Class ReportParameterInfo
    Public ReadOnly Property Name As String
    Public ReadOnly Property Values As IList(Of String)

    Friend Sub New(name As String, value As String)
        Me.Name = name
        Values = {value}
    End Sub
End Class

Public Delegate Sub SubreportProcessingEventHandler(sender As Object, e As SubreportProcessingEventArgs)

Public Class SubreportProcessingEventArgs
    Inherits EventArgs
    Public ReadOnly Property ReportPath As String
    Public ReadOnly Property Parameters As ReadOnlyCollection(Of ReportParameterInfo)
    ''' <summary>The handler adds the subreport's data here.</summary>
    Public ReadOnly Property DataSources As New ReportDataSourceCollection

    Friend Sub New(reportPath As String, parameters As IList(Of ReportParameterInfo))
        Me.ReportPath = reportPath
        Me.Parameters = New ReadOnlyCollection(Of ReportParameterInfo)(parameters)
    End Sub
End Class

Public Class LocalReport

    Public ReadOnly Property DataSources As New ReportDataSourceCollection
    Public Property EnableExternalImages As Boolean
    Public Property EnableHyperlinks As Boolean
    ''' <summary>Manifest resource name of the .rdlc, looked up in the loaded assemblies.</summary>
    Public Property ReportEmbeddedResource As String
    Private ReadOnly Parameters As New Dictionary(Of String, ReportParameter)(StringComparer.OrdinalIgnoreCase)

    Public Event SubreportProcessing As SubreportProcessingEventHandler

    Private Class SubreportInfo
        Public Name, DataSet As String
        Public Fields As List(Of String)
        Public Params As List(Of KeyValuePair(Of String, String))
    End Class

    Public Sub SetParameters(parameter As ReportParameter)
        Parameters(parameter.Name) = parameter
    End Sub

    Public Function Render(format As String) As Byte()
        Dim Sep As String
        Select Case format.ToUpperInvariant()
            Case "EXCEL", "EXCELOPENXML" : Sep = ";"
            Case "PDF", "WORD", "WORDOPENXML", "IMAGE" : Sep = vbTab
            Case Else : Throw New ArgumentException("Formato di rendering non supportato: " & format, NameOf(format))
        End Select
        Dim Table = Process()
        Dim SB As New StringBuilder
        If Sep = vbTab Then
            For Each P In Parameters.Values
                SB.AppendLine(P.Name & ": " & String.Join(", ", P.Values.Cast(Of String)))
            Next
            SB.AppendLine()
        End If
        SB.AppendLine(String.Join(Sep, Table.Columns.Cast(Of DataColumn).Select(Function(C) Cell(C.ColumnName, Sep))))
        For Each R As DataRow In Table.Rows
            SB.AppendLine(String.Join(Sep, R.ItemArray.Select(Function(V) Cell(Convert.ToString(V, CultureInfo.CurrentCulture), Sep))))
        Next
        Return Encoding.UTF8.GetBytes(SB.ToString())
    End Function

    Private Shared Function Cell(Text As String, Sep As String) As String
        If Sep = ";" AndAlso (Text.Contains(";") OrElse Text.Contains("""") OrElse Text.Contains(vbLf)) Then Return """" & Text.Replace("""", """""") & """"
        Return Text.Replace(Sep, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

    ''' <summary>
    ''' Processes the report: raises SubreportProcessing once per main row and subreport, and returns
    ''' the main row's fields joined to each row of the subreport's data (or alone when it has none).
    ''' </summary>
    Friend Function Process() As DataTable
        If String.IsNullOrEmpty(ReportEmbeddedResource) Then Throw New InvalidOperationException("La definizione del report non è stata specificata.")
        Dim Def = LoadDefinition(ReportEmbeddedResource)
        If Def Is Nothing Then Throw New InvalidOperationException("Definizione del report non trovata: " & ReportEmbeddedResource)
        Dim Fields As List(Of String) = Nothing
        Dim DataSetName = GetDataSet(Def, Fields)
        Dim Main = ToTable(If(DataSources(DataSetName), DataSources.FirstOrDefault()))
        Dim Result As New DataTable("Report")
        If Main Is Nothing Then Return Result
        Dim MainMap = Map(Main, Fields, Result, Nothing, Nothing)

        ' Subreport definitions are resources beside the main one: <namespace>.<ReportName>.rdlc
        Dim Prefix = ReportEmbeddedResource.Substring(0, ReportEmbeddedResource.LastIndexOf("."c, ReportEmbeddedResource.Length - 6) + 1)
        Dim Subs As New List(Of SubreportInfo)
        For Each S In Elements(Def, "Subreport")
            Dim Info As New SubreportInfo With {.Name = Elements(S, "ReportName").First().Value.Trim()}
            Info.Params = Elements(S, "Parameter").Select(Function(P) New KeyValuePair(Of String, String)(P.Attribute("Name").Value, Elements(P, "Value").First().Value.Trim())).ToList()
            Dim SubDef = LoadDefinition(Prefix & Info.Name & ".rdlc")
            Info.Fields = New List(Of String)
            If SubDef IsNot Nothing Then Info.DataSet = GetDataSet(SubDef, Info.Fields)
            Subs.Add(Info)
        Next

        For Each R As DataRow In Main.Rows
            Dim Added As Boolean = False
            For Each S In Subs
                Dim E As New SubreportProcessingEventArgs(S.Name, S.Params.Select(Function(P) New ReportParameterInfo(P.Key, Evaluate(P.Value, R))).ToList())
                RaiseEvent SubreportProcessing(Me, E)
                Dim SubTable = ToTable(If(E.DataSources(S.DataSet), E.DataSources.FirstOrDefault()))
                If SubTable Is Nothing Then Continue For
                Dim SubMap = Map(SubTable, S.Fields, Result, MainMap, S.DataSet)
                For Each SR As DataRow In SubTable.Rows
                    Result.Rows.Add(Fill(Fill(Result.NewRow(), R, MainMap), SR, SubMap))
                    Added = True
                Next
            Next
            If Not Added Then Result.Rows.Add(Fill(Result.NewRow(), R, MainMap))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Columns of Table to show (those the definition lists, else all but binary ones), added to
    ''' Result; a name already taken by the main data set is qualified with the data set's name.
    ''' </summary>
    Private Shared Function Map(Table As DataTable, Fields As List(Of String), Result As DataTable, MainMap As Dictionary(Of String, String), Qualifier As String) As Dictionary(Of String, String)
        Dim Names = If(Fields.Count > 0, Fields.Where(Function(F) Table.Columns.Contains(F)),
                       Table.Columns.Cast(Of DataColumn).Where(Function(C) C.DataType IsNot GetType(Byte())).Select(Function(C) C.ColumnName))
        Dim M As New Dictionary(Of String, String)
        For Each N In Names
            Dim Target = If(MainMap IsNot Nothing AndAlso MainMap.ContainsValue(N), If(Qualifier, "Sub") & "." & N, N)
            If Not Result.Columns.Contains(Target) Then Result.Columns.Add(Target, Table.Columns(N).DataType)
            M(N) = Target
        Next
        Return M
    End Function

    Private Shared Function Fill(Target As DataRow, Source As DataRow, M As Dictionary(Of String, String)) As DataRow
        For Each P In M
            Target(P.Value) = Source(P.Key)
        Next
        Return Target
    End Function

    ''' <summary>Value of a parameter expression: "=Fields!X.Value" of the row, else the constant.</summary>
    Private Shared Function Evaluate(Expression As String, Row As DataRow) As String
        Dim M = Regex.Match(Expression, "^=\s*Fields!(\w+)\.Value\s*$")
        If Not M.Success Then Return Expression.TrimStart("="c)
        Dim V = Row(M.Groups(1).Value)
        Return If(IsDBNull(V), Nothing, Convert.ToString(V, CultureInfo.CurrentCulture))
    End Function

    Private Shared Function ToTable(Source As ReportDataSource) As DataTable
        If Source Is Nothing Then Return Nothing
        If TypeOf Source.Value Is DataView Then Return CType(Source.Value, DataView).ToTable()
        Return TryCast(Source.Value, DataTable)
    End Function

    ''' <summary>Name of the definition's first data set, and the DataField of each of its fields.</summary>
    Private Shared Function GetDataSet(Def As XDocument, ByRef Fields As List(Of String)) As String
        Dim DS = Elements(Def, "DataSet").FirstOrDefault()
        Fields = If(DS Is Nothing, New List(Of String), Elements(DS, "DataField").Select(Function(X) X.Value.Trim()).ToList())
        Return DS?.Attribute("Name")?.Value
    End Function

    Private Shared Function Elements(Parent As XContainer, LocalName As String) As IEnumerable(Of XElement)
        Return Parent.Descendants().Where(Function(X) X.Name.LocalName = LocalName)
    End Function

    Private Shared Function LoadDefinition(ResourceName As String) As XDocument
        For Each A In AppDomain.CurrentDomain.GetAssemblies().Where(Function(X) Not X.IsDynamic)
            Using S = A.GetManifestResourceStream(ResourceName)
                If S IsNot Nothing Then Return XDocument.Load(S)
            End Using
        Next
        Return Nothing
    End Function

End Class

''' <summary>
''' Typed DataSet of the time-card report, in the shape of a designer-generated one, with the members
''' TimeCardCalc uses. Table Cartellini holds one card per user (or per user and terminal), table Days
''' the days of each card, tied to it by UserID, Month and TermID. The column names are the field
''' names of the .rdlc reports.
''' </summary>
Partial Public Class CartellinoDataSet
    Inherits DataSet

    Public ReadOnly Property Cartellini As New CartelliniDataTable
    Public ReadOnly Property Days As New DaysDataTable

    Public Sub New()
        DataSetName = "CartellinoDataSet"
        Tables.Add(Cartellini)
        Tables.Add(Days)
    End Sub

    Partial Public Class CartelliniDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "Cartellini"
            Columns.Add("UserID", GetType(Integer))
            Columns.Add("Code", GetType(String))
            Columns.Add("Month", GetType(Date))
            Columns.Add("Name", GetType(String))
            Columns.Add("Surname", GetType(String))
            Columns.Add("Picture", GetType(Byte()))
            Columns.Add("Active", GetType(Boolean))
            Columns.Add("UserWorkedDays", GetType(Integer))
            Columns.Add("MonthDays", GetType(Integer))
            Columns.Add("WorkingDays", GetType(Integer))
            Columns.Add("Holidays", GetType(Integer))
            Columns.Add("WorkedTime", GetType(String))
            Columns.Add("TermCode", GetType(String))
            Columns.Add("TermName", GetType(String))
            Columns.Add("TermID", GetType(Integer))
            Columns.Add("MonthDescription", GetType(String))
            Columns.Add("PrintDate", GetType(Date))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>Picture is an Object because the user's picture may be DBNull.</summary>
        Public Function AddCartelliniRow(UserID As Integer, Code As String, Month As Date, Name As String, Surname As String, Picture As Object, Active As Boolean,
                                         UserWorkedDays As Integer, MonthDays As Integer, WorkingDays As Integer, Holidays As Integer, WorkedTime As String,
                                         TermCode As String, TermName As String, TermID As Integer, MonthDescription As String, PrintDate As Date) As CartelliniRow
            Dim Row = CType(NewRow(), CartelliniRow)
            Row.ItemArray = New Object() {UserID, Code, Month, Name, Surname, Picture, Active, UserWorkedDays, MonthDays, WorkingDays, Holidays, WorkedTime,
                                          TermCode, TermName, TermID, MonthDescription, PrintDate}
            Rows.Add(Row)
            Return Row
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New CartelliniRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(CartelliniRow)
        End Function
    End Class

    Partial Public Class DaysDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "Days"
            Columns.Add("UserID", GetType(Integer))
            Columns.Add("Month", GetType(Date))
            Columns.Add("TermID", GetType(Integer))
            Columns.Add("Day", GetType(Date))
            Columns.Add("WorkedHours", GetType(String))
            ' Up to 8 punches of the day; the IsOrig flag tells an unedited punch.
            For I As Integer = 1 To 8
                Columns.Add("Timb" & I, GetType(Date))
                Columns.Add("Timb" & I & "IsOrig", GetType(Boolean))
            Next
        End Sub

        Public Function NewDaysRow() As DaysRow
            Return CType(NewRow(), DaysRow)
        End Function

        Public Sub AddDaysRow(Row As DaysRow)
            Rows.Add(Row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New DaysRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(DaysRow)
        End Function
    End Class

    Partial Public Class CartelliniRow
        Inherits DataRow

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property UserID As Integer
            Get
                Return CInt(Me("UserID"))
            End Get
            Set(value As Integer)
                Me("UserID") = value
            End Set
        End Property
    End Class

    Partial Public Class DaysRow
        Inherits DataRow

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property UserID As Integer
            Get
                Return CInt(Me("UserID"))
            End Get
            Set(value As Integer)
                Me("UserID") = value
            End Set
        End Property

        Public Property Month As Date
            Get
                Return CDate(Me("Month"))
            End Get
            Set(value As Date)
                Me("Month") = value
            End Set
        End Property

        Public Property TermID As Integer
            Get
                Return CInt(Me("TermID"))
            End Get
            Set(value As Integer)
                Me("TermID") = value
            End Set
        End Property

        Public Property Day As Date
            Get
                Return CDate(Me("Day"))
            End Get
            Set(value As Date)
                Me("Day") = value
            End Set
        End Property

        Public Property WorkedHours As String
            Get
                Return CStr(Me("WorkedHours"))
            End Get
            Set(value As String)
                Me("WorkedHours") = value
            End Set
        End Property
    End Class

End Class

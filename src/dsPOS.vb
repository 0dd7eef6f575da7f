' Typed DataSet of the point-of-sale cash rows, written by hand in the DataSet designer's form.
Partial Public Class dsPOS
    Inherits DataSet

    Private ReadOnly tablePOSCash As New POSCashDataTable

    Public Sub New()
        ' Registers the table with the set; POSCash returns this same instance, which
        ' POSData.FillCash clears and then fills.
        Tables.Add(tablePOSCash)
    End Sub

    Public ReadOnly Property POSCash As POSCashDataTable
        Get
            Return tablePOSCash
        End Get
    End Property

    ' Keyed on id, so that filling it again updates its rows instead of adding them twice.
    Public Class POSCashDataTable
        Inherits TypedTableBase(Of POSCashRow)

        Public Sub New()
            TableName = "POSCash"
            ' Columns.Add returns the column it creates, so this one call both adds id and makes
            ' it the table's only key column.
            PrimaryKey = New DataColumn() {Columns.Add("id", GetType(Integer))}
            Columns.Add("cashdate", GetType(Date))
            Columns.Add("amount", GetType(Decimal))
            Columns.Add("description", GetType(String))
        End Sub

        ''' <summary>
        ''' With GetRowType, makes the table build POSCashRow objects for new and filled rows, so
        ''' enumerating POSCash yields typed rows with the properties below.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New POSCashRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(POSCashRow)
        End Function
    End Class

    Public Class POSCashRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property id As Integer
            Get
                Return CInt(Me("id"))
            End Get
        End Property

        Public ReadOnly Property cashdate As Date
            Get
                Return CDate(Me("cashdate"))
            End Get
        End Property

        ''' <summary>
        ''' Each getter reads its column by name and converts it; a DBNull value cannot be converted
        ''' by CDec, CDate or CInt, so a null column makes the getter throw.
        ''' </summary>
        Public ReadOnly Property amount As Decimal
            Get
                Return CDec(Me("amount"))
            End Get
        End Property

        Public ReadOnly Property description As String
            Get
                Return CStr(Me("description"))
            End Get
        End Property
    End Class

End Class

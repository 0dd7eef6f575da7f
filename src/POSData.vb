' Reads the point-of-sale cash rows and the vouchers' articles from PostgreSQL (schema.sql) and
' writes one article per cash row.
Public Class POSData

    ' The one place the connection string is read: the host's appSettings key "POSConnection",
    ' else the database "pos" on this machine.
    Public Shared ReadOnly Property ConnectionString As String
        Get
            Return If(ConfigurationManager.AppSettings("POSConnection"), "Host=localhost;Database=pos;Username=pos;Password=pos")
        End Get
    End Property

    ' Runs sql with values as the parameters @p0, @p1, ... and returns the first column of its first row.
    Private Function Execute(sql As String, ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection(ConnectionString), command As New NpgsqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            connection.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    ' The highest voucher number stored, 0 when there is none.
    Public Function GetDocLastNumber() As Integer
        Return CInt(Execute("SELECT COALESCE(MAX(docnumber), 0) FROM docarticle"))
    End Function

    Public Function GetDocItemCount(docNumber As Integer) As Integer
        Return CInt(Execute("SELECT COUNT(*) FROM docarticle WHERE docnumber = @p0", docNumber))
    End Function

    ' Refills ds.POSCash with every cash row, or with those that the SQL condition "where" selects;
    ' the condition reads the values as @p0, @p1 and so on.
    Public Sub FillCash(ds As dsPOS, where As String, ParamArray values() As Object)
        Dim sql = "SELECT id, cashdate, amount, description FROM poscash"
        If where <> "" Then sql &= " WHERE " & where
        Using adapter As New NpgsqlDataAdapter(sql, ConnectionString)
            For i = 0 To values.Length - 1
                adapter.SelectCommand.Parameters.AddWithValue("p" & i, values(i))
            Next
            ds.POSCash.Clear()
            adapter.Fill(ds.POSCash)
        End Using
    End Sub

    Public Sub CreateArticle(ds As dsPOS, docNumber As Integer, row As dsPOS.POSCashRow)
        Execute("INSERT INTO docarticle (docnumber, poscashid, articledate, amount, description) VALUES (@p0, @p1, @p2, @p3, @p4)",
                docNumber, row.id, row.cashdate, row.amount, row.description)
    End Sub

End Class

' Tests against the PostgreSQL database that POSData.ConnectionString names, with schema.sql
' applied; each test empties the tables and stores the data it needs. The dialog's tests need a
' display (Xvfb).

' Empties the tables and sets the company's settings as the accounting program does.
Public MustInherit Class DatabaseTest
    Protected ReadOnly Data As New POSData

    Public Sub New()
        ' RESTART IDENTITY resets the id sequence, so Store's rows get ids 1..count, which its
        ' "WHERE id = 1" and the assertions on ids depend on.
        Sql("TRUNCATE docarticle, poscash RESTART IDENTITY")
        ' The settings are shared, so resetting them here undoes a previous test's change, such as
        ' the Gregorian mask set in the first dialog test.
        SharedData.AppConfig.Company.TarikhMask = "0000/00/00"
        SharedData.AppConfig.Company.TarikhShamsi = True
    End Sub

    Protected Shared Sub Sql(text As String, ParamArray values() As Object)
        Using connection As New NpgsqlConnection(POSData.ConnectionString), command As New NpgsqlCommand(text, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ' Stores cash rows 1..count with amounts 100, 200, ... and one article of cash row 1 in each
    ' of docNumbers.
    Protected Shared Sub Store(count As Integer, ParamArray docNumbers() As Integer)
        ' A date plus an integer adds days in PostgreSQL, so Store(3) gives dates 2026-12-02..04,
        ' amounts 100, 200, 300 and descriptions "1", "2", "3".
        Sql("INSERT INTO poscash (cashdate, amount, description) SELECT @p0::date + n, @p1 * n, n::text FROM generate_series(1, @p2) n",
            New Date(2026, 12, 1), 100D, count)
        ' unnest turns the array into one row per number, duplicates included: Store(1, 3, 3, 5)
        ' gives voucher 3 two articles and voucher 5 one; no numbers gives none.
        Sql("INSERT INTO docarticle (docnumber, poscashid, articledate, amount, description) SELECT d, id, cashdate, amount, description FROM poscash, unnest(@p0) d WHERE id = 1",
            docNumbers)
    End Sub
End Class

<Collection("database")>
Public Class POSDocPanelTests
    Inherits DatabaseTest

    <Fact>
    Public Sub OpensOnTheLastVoucherWithItsCountAndTheCompanyMask()
        ' Voucher 5 is the highest stored and holds one article, hence the expected 5 and "1".
        Store(1, 3, 3, 5)
        Using dialog As New POSDocPanel
            Assert.Equal(5D, dialog.NumDocNumber.Value)
            Assert.Equal("1", dialog.lblDocNum.Text)
            Assert.Equal("0000/00/00", dialog.txtDateFrom.Mask)
            Assert.Equal("0000/00/00", dialog.txtDateTo.Mask)
        End Using
        SharedData.AppConfig.Company.TarikhMask = "00/00/00"
        SharedData.AppConfig.Company.TarikhShamsi = False
        Using dialog As New POSDocPanel
            Assert.Equal(5D, dialog.NumDocNumber.Value)
            Assert.False(dialog.txtDateFrom.IsShamsi)
            Assert.False(dialog.txtDateTo.IsShamsi)
        End Using
    End Sub

    <Fact>
    Public Sub ChangingTheNumberShowsThatVouchersCount()
        Store(1, 3, 3, 5)
        Using dialog As New POSDocPanel
            dialog.NumDocNumber.Value = 3
            Assert.Equal("2", dialog.lblDocNum.Text)
            dialog.NumDocNumber.Value = 4
            Assert.Equal("0", dialog.lblDocNum.Text)
        End Using
    End Sub

    ' Cash rows 1..3 fall on 2026-12-02..04; row 1 already has an article in voucher 5.
    <Fact>
    Public Sub StartAddsOneArticlePerCashRowToTheChosenVoucher()
        Store(3, 5)
        Using dialog As New POSDocPanel
            ' PerformClick only raises Click on a control that can be selected, which needs the
            ' form shown.
            dialog.Show()
            dialog.txtDateFrom.GeorgianValue = New Date(2026, 12, 2)
            dialog.txtDateTo.GeorgianValue = New Date(2026, 12, 3)
            dialog.NumDocNumber.Value = 2
            ' The counts expect the first Start to take only row 2, since row 1 already has an
            ' article; by all to take rows 1..3; and the last Start, in the same range, to find
            ' none left.
            dialog.btnStart.PerformClick()
            dialog.rbByAll.PerformClick()
            dialog.NumDocNumber.Value = 3
            dialog.btnStart.PerformClick()
            dialog.rbByDate.PerformClick()
            dialog.NumDocNumber.Value = 4
            dialog.btnStart.PerformClick()
        End Using
        Assert.Equal(1, Data.GetDocItemCount(2))
        Assert.Equal(3, Data.GetDocItemCount(3))
        Assert.Equal(0, Data.GetDocItemCount(4))
        Assert.Equal(1, Data.GetDocItemCount(5))
    End Sub

    <Fact>
    Public Sub OnlyThoseWithoutVoucherEnablesTheDatePanel()
        Store(1, 1)
        Using dialog As New POSDocPanel
            dialog.Show()
            dialog.rbByAll.PerformClick()
            Assert.False(dialog.pnlByDate.Enabled)
            dialog.rbByDate.PerformClick()
            Assert.True(dialog.pnlByDate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CancelClosesTheDialog()
        Store(1, 1)
        Using dialog As New POSDocPanel
            dialog.Show()
            dialog.btnCancel.PerformClick()
            Assert.False(dialog.Visible)
        End Using
    End Sub
End Class

<Collection("database")>
Public Class POSDataTests
    Inherits DatabaseTest

    <Fact>
    Public Sub FillCashLoadsEveryRowOrTheFilteredOnesOnce()
        Store(3)
        Dim all As New dsPOS, filtered As New dsPOS
        Data.FillCash(all, "")
        ' Filling twice still leaves three rows because rows are merged on id.
        Data.FillCash(all, "")
        ' Of the amounts 100, 200 and 300, only rows 2 and 3 pass.
        Data.FillCash(filtered, "amount > 150")
        Assert.Equal(3, all.POSCash.Count)
        Assert.Equal({2, 3}, filtered.POSCash.Select(Function(row) row.id))
    End Sub

    <Fact>
    Public Sub GetDocLastNumberIsZeroWithoutVouchers()
        Store(2)
        ' Cash rows alone store no article, so MAX is null and COALESCE gives 0.
        Assert.Equal(0, Data.GetDocLastNumber())
    End Sub
End Class

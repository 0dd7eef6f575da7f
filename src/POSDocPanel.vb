' Loads point-of-sale cash rows into a shared dataset and adds one article per row to the chosen
' voucher, while a label tracks that voucher's current item count. The constructor sets the
' starting voucher number and date masks from company settings.
Imports AccWin.AccTools

Public Class POSDocPanel

    Dim objPOS As New POSData
    Dim dsoPOS As New dsPOS

    Public Sub New()
        InitializeComponent()
        ' Setting 0 first makes the next assignment a real change even when the last number is
        ' 1, so the item-count label is refreshed.
        NumDocNumber.Value = 0
        NumDocNumber.Value = objPOS.GetDocLastNumber()
        txtDateTo.IsShamsi = SharedData.AppConfig.Company.TarikhShamsi
        txtDateFrom.IsShamsi = SharedData.AppConfig.Company.TarikhShamsi
        ' The date masks are set only when the designer mask differs from the company mask.
        If txtDateTo.Mask <> SharedData.AppConfig.Company.TarikhMask Then
            txtDateTo.Mask = SharedData.AppConfig.Company.TarikhMask
            txtDateFrom.Mask = SharedData.AppConfig.Company.TarikhMask
        End If
    End Sub
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim MyWhere As String = ""
        If rbByDate.Checked Then MyWhere = "cashdate BETWEEN @p0 AND @p1 AND id NOT IN (SELECT poscashid FROM docarticle)"
        objPOS.FillCash(dsoPOS, MyWhere, txtDateFrom.GeorgianValue, txtDateTo.GeorgianValue)
        ' Every filled cash row goes into the same voucher number.
        For Each itm As dsPOS.POSCashRow In dsoPOS.POSCash
            objPOS.CreateArticle(dsoPOS, NumDocNumber.Value, itm)
        Next
        lblDocNum.Text = CStr(objPOS.GetDocItemCount(NumDocNumber.Value))
    End Sub

    Private Sub rbByDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbByDate.CheckedChanged
        pnlByDate.Enabled = rbByDate.Checked
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub NumDocNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDocNumber.ValueChanged
        lblDocNum.Text = CStr(objPOS.GetDocItemCount(NumDocNumber.Value))
    End Sub


End Class

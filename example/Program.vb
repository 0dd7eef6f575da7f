' Plays the accounting program's part: sets the company's date settings and opens the dialog.
Module Program
    Sub Main()
        AccWin.AccTools.SharedData.AppConfig.Company.TarikhMask = "0000/00/00"
        AccWin.AccTools.SharedData.AppConfig.Company.TarikhShamsi = True
        Dim dialog As New POSDocPanel
        dialog.ShowDialog()
    End Sub
End Module

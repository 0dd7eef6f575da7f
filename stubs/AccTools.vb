' Stand-in for the accounting program's AccWin.AccTools library: its base form, its date box and
' the company settings that the program sets before it opens a dialog.
Namespace Global.AccWin.AccTools

    Public Class BaseForm
        Inherits Form
    End Class

    Public Class SharedData
        Public Shared ReadOnly AppConfig As New Config

        Public Class Config
            Public ReadOnly Company As New CompanySettings
        End Class

        Public Class CompanySettings
            Public TarikhMask As String
            Public TarikhShamsi As Boolean
        End Class
    End Class

    ' A masked date box "year/month/day" that shows and reads its date as Shamsi when IsShamsi is
    ' set, with as many year digits as the mask's first group holds.
    Public Class AccDateFull
        Inherits MaskedTextBox

        Private _isShamsi As Boolean

        Private ReadOnly Property DateCalendar As Calendar
            Get
                If _isShamsi Then Return New PersianCalendar
                Return New GregorianCalendar
            End Get
        End Property

        Public Property GeorgianValue As Date
            Get
                Dim parts = Text.Split("/"c), shown = DateCalendar
                Return shown.ToDateTime(shown.ToFourDigitYear(CInt(parts(0))), CInt(parts(1)), CInt(parts(2)), 0, 0, 0, 0)
            End Get
            Set(value As Date)
                Dim shown = DateCalendar, year = shown.GetYear(value).ToString("0000")
                If MyBase.Mask <> "" Then year = year.Substring(4 - MyBase.Mask.IndexOf("/"c))
                Text = year & "/" & shown.GetMonth(value).ToString("00") & "/" & shown.GetDayOfMonth(value).ToString("00")
            End Set
        End Property

        Public Property IsShamsi As Boolean
            Get
                Return _isShamsi
            End Get
            Set(value As Boolean)
                Dim shown = GeorgianValue
                _isShamsi = value
                GeorgianValue = shown
            End Set
        End Property

        Public Shadows Property Mask As String
            Get
                Return MyBase.Mask
            End Get
            Set(value As String)
                Dim shown = GeorgianValue
                MyBase.Mask = value
                GeorgianValue = shown
            End Set
        End Property

        Public Property DateValue As FenletorLib.PersianDate
            Get
                Return New FenletorLib.PersianDate With {.GeorgianValue = GeorgianValue}
            End Get
            Set(value As FenletorLib.PersianDate)
                GeorgianValue = value.GeorgianValue
            End Set
        End Property

        ' The date as Shamsi text "yyyy/MM/dd", as FenletorLib.PersianDate writes it.
        Public Property GeorgianStr As String
            Get
                Return DateValue.GeorgianStr
            End Get
            Set(value As String)
                DateValue = New FenletorLib.PersianDate With {.GeorgianStr = value}
            End Set
        End Property
    End Class

End Namespace

' Stand-in for the FenletorLib control library: its Shamsi date and its numeric up-down box.
Namespace Global.FenletorLib

    Public Class azNumericUpDown
        Inherits NumericUpDown
    End Class

    ' One moment, read and set as a Date, as its ticks, or as Shamsi text "yyyy/MM/dd".
    Public Class PersianDate
        Private Shared ReadOnly Shamsi As New PersianCalendar

        Public Property GeorgianValue As Date = Date.Today

        Public Property Ticks As Long
            Get
                Return GeorgianValue.Ticks
            End Get
            Set(value As Long)
                GeorgianValue = New Date(value)
            End Set
        End Property

        ' Setting the text keeps the time of day.
        Public Property GeorgianStr As String
            Get
                Return Shamsi.GetYear(GeorgianValue).ToString("0000") & "/" & Shamsi.GetMonth(GeorgianValue).ToString("00") & "/" & Shamsi.GetDayOfMonth(GeorgianValue).ToString("00")
            End Get
            Set(value As String)
                Dim parts = value.Split("/"c)
                GeorgianValue = Shamsi.ToDateTime(Shamsi.ToFourDigitYear(CInt(parts(0))), CInt(parts(1)), CInt(parts(2)), 0, 0, 0, 0) + GeorgianValue.TimeOfDay
            End Set
        End Property
    End Class

End Namespace

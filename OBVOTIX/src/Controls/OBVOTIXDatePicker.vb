''' <summary>Date picker that starts blank (no date set) and shows the date once one is chosen or set.</summary>
Public Class OBVOTIXDatePicker
    Inherits DateTimePicker

    Private HasDate As Boolean

    Public Sub New()
        Format = DateTimePickerFormat.Custom
        CustomFormat = " "
    End Sub

    Public Shadows Property Value As Date
        Get
            Return MyBase.Value
        End Get
        Set(value As Date)
            ShowDate()
            MyBase.Value = value
        End Set
    End Property

    ''' <summary>The date as yyyyMMdd, 0 when no date is set.</summary>
    Public ReadOnly Property ValueAsInteger As Integer
        Get
            If Not HasDate Then Return 0
            Return MyBase.Value.Year * 10000 + MyBase.Value.Month * 100 + MyBase.Value.Day
        End Get
    End Property

    Private Sub ShowDate()
        HasDate = True
        CustomFormat = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        Invalidate()
    End Sub

    Protected Overrides Sub OnValueChanged(e As EventArgs)
        ShowDate()
        MyBase.OnValueChanged(e)
    End Sub

    ''' <summary>Opening the calendar sets the date it shows, as it ticks a picker's check box.</summary>
    Private Sub OBVOTIXDatePicker_DropDown(sender As Object, e As EventArgs) Handles Me.DropDown
        If Not HasDate Then OnValueChanged(e)
    End Sub
End Class

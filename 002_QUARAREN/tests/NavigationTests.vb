''' <summary>
''' Steps the shown month through the month list, the year box, the arrow buttons, a grey day of the
''' next month and the today button, and checks the grid's month after each.
''' </summary>
Public Class NavigationTests
    Inherits CalendarTest

    <Fact>
    Public Sub MonthListYearBoxButtonsAndAGreyDayShowTheirMonth()
        Start()
        Calendar.MonthCombo.SelectedIndex = 2
        Assert.Equal(New Date(Today.Year, 3, 1), ShownMonth(Calendar))
        Calendar.CmYear.Value = 2030
        Assert.Equal(New Date(2030, 3, 1), ShownMonth(Calendar))
        Calendar.MonthCombo.SelectedIndex = 0
        ' From January 2030, Dec rolls the year back as well as the month.
        Ui.Click(Calendar.Dec)
        Assert.Equal(New Date(2029, 12, 1), ShownMonth(Calendar))
        Ui.Click(Calendar.Inc)
        Assert.Equal(New Date(2030, 1, 1), ShownMonth(Calendar))
        ' 1 February 2030 ends January's grid, in grey: a click shows February instead of a menu.
        Assert.Null(DayMenu(Calendar, New Date(2030, 2, 1)))
        Assert.Equal(New Date(2030, 2, 1), ShownMonth(Calendar))
        Ui.Click(Calendar.BtnToday)
        Assert.Equal(New Date(Today.Year, Today.Month, 1), ShownMonth(Calendar))
    End Sub
End Class

Public Class StartTests
    Inherits CalendarTest

    <Fact>
    Public Sub StartShowsThisMonthWithTheRecordedAndForecastDaysAndTheStatus()
        Dim last As Date = Today.AddDays(-4)
        WriteData(last.AddDays(-56), last.AddDays(-28), last)
        Start()

        Assert.Equal(New Date(Today.Year, Today.Month, 1), ShownMonth(Calendar))
        Assert.Contains("today", Marks(Calendar, Today))
        Assert.Contains("menstruation", Marks(Calendar, last))
        Assert.Contains("fertile", Marks(Calendar, last.AddDays(14)))
        Assert.Contains("menstruation forecast", Marks(Calendar, last.AddDays(28)))
        Assert.Contains("fertile forecast", Marks(Calendar, last.AddDays(28 + 14)))
        Dim cl As ClassCalendar = Ui.Member(Calendar, "Cl")
        Assert.Equal(5, cl.CycleDay)
        Assert.Equal("Today is a menstruation day", cl.TodayDayType)
        Assert.Equal(28, AverageCycle)
    End Sub
End Class

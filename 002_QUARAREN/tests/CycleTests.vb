Imports Converter.DateConverter

''' <summary>
''' Marks and clears cycle starts through a day's menu, then checks Data.txt and the marks drawn on
''' the grid.
''' </summary>
Public Class CycleTests
    Inherits CalendarTest

    <Fact>
    Public Sub MarkingACycleStartWritesDataTxtAndDrawsIt()
        Start()
        Dim day As Date = Today.AddDays(-3)
        ' Three days back may fall in the previous month, and DayMenu finds the cell only in the
        ' month shown.
        ShowMonth(Calendar, day)
        Dim menu As Menu = DayMenu(Calendar, day)
        Assert.True(Item(menu, "Cycle start date").Enabled)
        Assert.False(Item(menu, "Clear cycle").Enabled)
        Ui.Run(Sub() Item(menu, "Cycle start date").PerformClick())

        ' With no earlier data, the file holds just the header and the one new start.
        Assert.Equal({"en-US Formatted", LocaleToDB(day)}, File.ReadAllLines(DataFile("Data.txt")))
        Assert.Contains("menstruation", Marks(Calendar, day))
    End Sub

    <Fact>
    Public Sub ACycleStartIsAllowedOnlyWhereMinCycleAndMaxCycleAllowItAndNeverInTheFuture()
        ' Starts 59 days apart; MinCycle 22 and MaxCycle 37 by default.
        Dim last As Date = Today.AddDays(-25)
        Dim first As Date = last.AddDays(-59)
        WriteData(first, last)
        Start()
        Dim allowed As New List(Of Integer)
        ' Days counted from the first start; the last start is day 59, today day 84.
        For Each offset As Integer In New Integer() {-38, -37, -22, -21, 21, 22, 37, 38, 80, 81, 85}
            ShowMonth(Calendar, first.AddDays(offset))
            If Item(DayMenu(Calendar, first.AddDays(offset)), "Cycle start date").Enabled Then allowed.Add(offset)
        Next
        ' Worked: between the two starts, a day must be 22 to 37 days after day 0 and 22 to 37
        ' days before day 59, which gives 22 to 37. After the last start the range is 81 to 96,
        ' cut to 84 by today, so 85 fails. Before the first start it is -37 to -22.
        Assert.Equal({-37, -22, 22, 37, 81}, allowed)

        ShowMonth(Calendar, first.AddDays(30))
        Dim menu As Menu = DayMenu(Calendar, first.AddDays(30))
        Ui.Run(Sub() Item(menu, "Cycle start date").PerformClick())
        ' Day 30 is written between the two stored starts, so Data.txt stays in date order.
        Assert.Equal({"en-US Formatted", LocaleToDB(first), LocaleToDB(first.AddDays(30)), LocaleToDB(last)}, File.ReadAllLines(DataFile("Data.txt")))
    End Sub

    <Fact>
    Public Sub ClearingACycleRemovesItsDate()
        Dim first As Date = Today.AddDays(-40)
        WriteData(first, Today.AddDays(-12))
        Start()
        ShowMonth(Calendar, first)
        Dim menu As Menu = DayMenu(Calendar, first)
        Assert.True(Item(menu, "Clear cycle").Enabled)
        Ui.Run(Sub() Item(menu, "Clear cycle").PerformClick())

        Assert.Equal({"en-US Formatted", LocaleToDB(Today.AddDays(-12))}, File.ReadAllLines(DataFile("Data.txt")))
        Assert.DoesNotContain("menstruation", Marks(Calendar, first))
    End Sub

    <Fact>
    Public Sub ClearIsOnlyOnAStoredStartWarnsOfALongerCycleAgainAndTheLastOneDeletesDataTxt()
        Dim starts() As Date = {Today.AddDays(-80), Today.AddDays(-50), Today.AddDays(-20)}
        WriteData(starts)
        Start()
        ShowMonth(Calendar, starts(1).AddDays(1))
        Assert.False(Item(DayMenu(Calendar, starts(1).AddDays(1)), "Clear cycle").Enabled)

        ' The middle start is cleared first, and that is the only clear that warns. Clearing the
        ' first then leaves a single start, and clearing that one leaves none.
        For Each day As Date In New Date() {starts(1), starts(0), starts(2)}
            ShowMonth(Calendar, day)
            Dim menu As Menu = DayMenu(Calendar, day)
            Ui.Run(Sub() Item(menu, "Clear cycle").PerformClick())
        Next

        ' Without the middle start, the first cycle lasts 60 days, more than MaxCycle.
        Assert.Equal(1, Ui.Messages.Count)
        Assert.Contains("The cycle starting at " & CStr(starts(0)), Ui.Messages(0))
        Assert.False(File.Exists(DataFile("Data.txt")))
    End Sub
End Class

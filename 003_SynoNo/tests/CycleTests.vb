Imports Converter.DateConverter

''' <summary>
''' Drives the calendar through moving between months and through marking, limiting and clearing
''' cycle starts. The tests check the month shown, Data.txt in the data folder and its copy in the
''' home folder. Each test writes its starting files before calling Start and works the form only
''' after it.
''' </summary>
Public Class CycleTests
    Inherits CalendarTest

    <Fact>
    Public Sub MonthListYearBoxButtonsAndAGreyDayShowTheirMonth()
        Start()
        Calendar.CmYear.Value = 2030
        ' A year of 2030 with the first month selected shows January 2030, so Dec steps back
        ' across the year to December 2029.
        Calendar.MonthCombo.SelectedIndex = 0
        Ui.Click(Calendar.Dec)
        Assert.Equal(New Date(2029, 12, 1), ShownMonth(Calendar))
        Ui.Click(Calendar.Inc)
        Assert.Equal(New Date(2030, 1, 1), ShownMonth(Calendar))
        ' Asking for the menu of a day outside the shown month gets no menu, but the view moves to
        ' that day's month, February here.
        Assert.Null(DayMenu(Calendar, New Date(2030, 2, 1)))
        Assert.Equal(New Date(2030, 2, 1), ShownMonth(Calendar))
        Ui.Click(Calendar.BtnToday)
        Assert.Equal(New Date(Today.Year, Today.Month, 1), ShownMonth(Calendar))
    End Sub

    <Fact>
    Public Sub AfterDataTxtIsRemovedTheNextMonthShowsWithTheDefaultAverage()
        WriteData(Today.AddDays(-40), Today.AddDays(-10))
        Start()
        ' Both copies are gone, so neither folder can supply the dates when the next month is
        ' drawn, and the average falls back to 28.
        File.Delete(DataFile("Data.txt"))
        File.Delete(HomeDir & "\Data.txt")
        Ui.Click(Calendar.Inc)

        Assert.Equal(New Date(Today.Year, Today.Month, 1).AddMonths(1), ShownMonth(Calendar))
        Assert.Equal(28, AverageCycle)
    End Sub

    <Fact>
    Public Sub MarkingACycleStartWritesDataTxtDrawsItAndCopiesItHome()
        Start()
        Dim day As Date = Today.AddDays(-3)
        ShowMonth(Calendar, day)
        Dim menu As Menu = DayMenu(Calendar, day)
        Assert.False(Item(menu, "Clear cycle").Enabled)
        Ui.Run(Sub() Item(menu, "Cycle start date").PerformClick())

        Assert.Equal({"en-US Formatted", LocaleToDB(day)}, File.ReadAllLines(DataFile("Data.txt")))
        Assert.Equal(File.ReadAllLines(DataFile("Data.txt")), File.ReadAllLines(HomeDir & "\Data.txt"))
        Assert.Contains("menstruation", Marks(Calendar, day))
    End Sub

    <Fact>
    Public Sub ACycleStartFollowsTheMinCycleThatSettingsSaveAndNeverTheFuture()
        Dim last As Date = Today.AddDays(-25)
        Dim first As Date = last.AddDays(-59)
        WriteData(first, last)
        Start()
        SaveSettings(Sub(o) o.CmbMin.SelectedItem = 20)
        Dim allowed As New List(Of Integer)
        ' Days counted from the first start; the last start is day 59, today day 84.
        For Each offset As Integer In New Integer() {-36, -35, -20, -19, 19, 20, 39, 40, 78, 79, 85}
            ShowMonth(Calendar, first.AddDays(offset))
            If Item(DayMenu(Calendar, first.AddDays(offset)), "Cycle start date").Enabled Then allowed.Add(offset)
        Next
        ' With MinCycle at 20, offsets ±19 from the first start are refused, and so are 40 and 78,
        ' which lie 19 days either side of the last start, and 85, which is after today. 20, 39
        ' and 79 lie exactly 20 days from a start and are allowed.
        Assert.Equal({-35, -20, 20, 39, 79}, allowed)
    End Sub

    <Fact>
    Public Sub ClearIsOnlyOnAStoredStartWarnsAgainAndTheLastOneDeletesDataTxt()
        Dim starts() As Date = {Today.AddDays(-80), Today.AddDays(-50), Today.AddDays(-20)}
        WriteData(starts)
        Start()
        ShowMonth(Calendar, starts(1).AddDays(1))
        Assert.False(Item(DayMenu(Calendar, starts(1).AddDays(1)), "Clear cycle").Enabled)

        For Each day As Date In New Date() {starts(1), starts(0), starts(2)}
            ShowMonth(Calendar, day)
            Dim menu As Menu = DayMenu(Calendar, day)
            Ui.Run(Sub() Item(menu, "Clear cycle").PerformClick())
            ' Clearing the middle start first leaves the outer two starts, which are now 60 days
            ' apart.
            If day = starts(1) Then Assert.Equal({"en-US Formatted", LocaleToDB(starts(0)), LocaleToDB(starts(2))}, File.ReadAllLines(HomeDir & "\Data.txt"))
        Next

        ' The three clears give only one message, naming starts(0). Clearing the last remaining
        ' start deletes Data.txt instead of leaving just its header.
        Assert.Equal(1, Ui.Messages.Count)
        Assert.Contains("The cycle starting at " & CStr(starts(0)), Ui.Messages(0))
        Assert.False(File.Exists(DataFile("Data.txt")))
    End Sub

    <Fact>
    Public Sub ADateInADataTxtPutIntoTheHomeFolderShowsAfterTheNextActivation()
        Start()
        ' This first activation comes before the files are written, so the second activation is
        ' the one that must pick them up.
        Activate()
        Dim day As Date = Today.AddDays(-6)
        File.WriteAllLines(HomeDir & "\Data.txt", {FormatAttribute, LocaleToDB(day)})
        ' A regsync.txt line gives the key, then the value name and its data after the colon.
        File.WriteAllLines(HomeDir & "\regsync.txt", {"SOFTWARE\EVRAFEN\QUARAREN;MinCycle:25"})
        Activate()

        Assert.Equal("25", Setting("MinCycle"))
        Ui.Click(Calendar.BtnToday)
        Assert.Contains("menstruation", Marks(Calendar, day))
    End Sub
End Class

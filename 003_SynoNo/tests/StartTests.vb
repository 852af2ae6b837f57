Imports OpenNETCF.Win32

''' <summary>
''' Checks what the calendar shows and writes when the program starts. It also checks the trial and
''' registration handling that runs on activation and from About. Start creates and shows the form,
''' while Activate raises its activation, which the trial tests need. The trial start stored in the
''' registry decides whether activation only reports the days left or shows About and ends the
''' program.
''' </summary>
Public Class StartTests
    Inherits CalendarTest

    <Fact>
    Public Sub StartShowsThisMonthWithTheRecordedAndForecastDaysAndTheStatus()
        Dim last As Date = Today.AddDays(-4)
        ' Three starts 28 days apart give an average of 28. The fertile mark falls 14 days after a
        ' start, and both marks are forecast again 28 days on.
        WriteData(last.AddDays(-56), last.AddDays(-28), last)
        Start()

        Assert.Equal(New Date(Today.Year, Today.Month, 1), ShownMonth(Calendar))
        Assert.Contains("today", Marks(Calendar, Today))
        Assert.Contains("menstruation", Marks(Calendar, last))
        Assert.Contains("fertile", Marks(Calendar, last.AddDays(14)))
        Assert.Contains("menstruation forecast", Marks(Calendar, last.AddDays(28)))
        Assert.Contains("fertile forecast", Marks(Calendar, last.AddDays(28 + 14)))
        Dim cl As ClassCalendar = Ui.Member(Calendar, "Cl")
        ' The last start was 4 days ago and counts as day 1, so today is day 5.
        Assert.Equal(5, cl.CycleDay)
        Assert.Equal("Today is a menstruation day", cl.TodayDayType)
        Assert.Equal(28, AverageCycle)
    End Sub

    <Fact>
    Public Sub StartRewritesFilesOfAnOlderLocaleFormAndWarnsOfACycleLongerThanMaxCycle()
        ' These dates are in day.month.year form with no header. Starting the program rewrites
        ' both files in month/day/year form behind the header.
        File.WriteAllLines(DataFile("Data.txt"), {"13.05.2024", "10.07.2024"})
        File.WriteAllLines(DataFile("notes.txt"), {"13.05.2024-&nbsp-first"})
        Start()

        Assert.Equal({"en-US Formatted", "5/13/2024", "7/10/2024"}, File.ReadAllLines(DataFile("Data.txt")))
        Assert.Equal({"en-US Formatted", "5/13/2024-&nbsp-first"}, File.ReadAllLines(DataFile("notes.txt")))
        Assert.Equal(1, Ui.Messages.Count)
        ' May 13 to July 10, 2024 is 58 days, so exactly one warning names that start.
        Assert.Contains("The cycle starting at " & CStr(New Date(2024, 5, 13)) & " is superior", Ui.Messages(0))
        ' A day holding both a start and a note carries both marks, in this order.
        Assert.Equal("menstruation,note", Marks(Calendar, New Date(2024, 5, 13)))
    End Sub

    <Fact>
    Public Sub ADataTxtHoldingOnlyItsHeaderAndAnEmptyNotesTxtStartWithNoCycleToCountFromAndNoCycleListed()
        File.WriteAllLines(DataFile("Data.txt"), {FormatAttribute})
        ' notes.txt has no content at all, not even a header, and starting the program writes the
        ' header into it.
        File.WriteAllText(DataFile("notes.txt"), "")
        Start()

        Dim cl As ClassCalendar = Ui.Member(Calendar, "Cl")
        ' With no stored start there is no cycle day to count, so the day is 0, and no forecast
        ' falls within the next 28 days.
        Assert.Equal(0, cl.CycleDay)
        Assert.Equal("You are not fertile today", cl.TodayDayType)
        Assert.Empty(Enumerable.Range(0, 28).Select(Function(d) Marks(Calendar, Today.AddDays(d))).Where(Function(m) m.Contains("forecast")))
        ShowMonth(Calendar, Today)
        Dim menu As Menu = DayMenu(Calendar, Today)
        Assert.True(Item(menu, "Cycle start date").Enabled)
        Assert.False(Item(menu, "Clear cycle").Enabled)
        Dim cycles() As String = Nothing
        Ui.Run(Sub() Calendar.MenuItem4.PerformClick(),
               Function(f)
                   Dim info As FrmInfo = TryCast(f, FrmInfo)
                   If info Is Nothing Then Return False
                   cycles = Rows(info.LVcyc)
                   info.Close()
                   Return True
               End Function)
        Assert.Empty(cycles)
        Assert.Equal({FormatAttribute}, File.ReadAllLines(DataFile("notes.txt")))
    End Sub

    <Fact>
    Public Sub FirstActivationRecordsTheTrialAndAnExpiredTrialShowsAboutAndEndsTheProgram()
        Start()
        Activate()
        ' The first activation stores today as the trial start under this value and sets the value
        ' checked below.
        Dim started As Date = CDate(Registry.LocalMachine.OpenSubKey("SOFTWARE\BMgT\iDteK", False).GetValue("iDte"))
        Assert.Equal(Today, started)
        Assert.NotNull(Registry.LocalMachine.OpenSubKey("ControlPanel\UI\Znach", False).GetValue("Assu"))
        Assert.Equal({"Trial version: This is a shareware program with a trial period of 5 days."}, Ui.Messages)
        Assert.Equal("5 days left in the trial period", regInfoStr)
        Calendar.Dispose()

        ' Five days later, as the test writes the trial start.
        Registry.LocalMachine.OpenSubKey("SOFTWARE\BMgT\iDteK", True).SetValue("iDte", CStr(Today.AddDays(-5)))
        Ui.Messages.Clear()
        MyCurDay = Nothing
        ' MyCurDay is reset and a new form is built, as a new process would have them. About is
        ' answered by the helper below, and the form is disposed by the time the activation
        ' returns.
        Calendar = New FrmCalendar
        Dim shown As String = Nothing
        Dim ended As Boolean
        Ui.RunProgram(Calendar, Sub()
                                    Activate(Function(f) About(f, shown))
                                    ended = Calendar.IsDisposed
                                End Sub)
        Assert.Equal({"Girl's best friend: The trial period has expired. Please register."}, Ui.Messages)
        Assert.Equal("Trial period expired", shown)
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub AboutShowsTheDaysLeftAndRefusesAWrongRegistrationCode()
        Start()
        Activate()
        Ui.Messages.Clear()
        Dim shown As String = Nothing
        Dim stayedOpen As Boolean
        Ui.Run(Sub() Calendar.MenuItem8.PerformClick(),
               Function(f)
                   Dim about As FrmAbout = TryCast(f, FrmAbout)
                   If about Is Nothing Then Return False
                   shown = about.LblRegInfo.Text
                   about.FldPass.Text = "not the code"
                   ' A wrong code leaves About open, gives one message and creates no SOFTWARE\Orn
                   ' key.
                   about.BtnSavePass.PerformClick()
                   stayedOpen = about.Visible
                   about.Close()
                   Return True
               End Function)

        Assert.Equal("5 days left in the trial period", shown)
        Assert.True(stayedOpen)
        Assert.Equal({"Girl's best friend: Sorry, your registration code has not been accepted."}, Ui.Messages)
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Orn", False))
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Start()
        Calendar.MenuItem2.PerformClick()
        Assert.True(Calendar.IsDisposed)
    End Sub

    ''' <summary>
    ''' Answers only the About form, copying its registration text into shown before closing it, and
    ''' returns False for any other form.
    ''' </summary>
    Private Function About(ByVal f As Form, ByRef shown As String) As Boolean
        Dim form As FrmAbout = TryCast(f, FrmAbout)
        If form Is Nothing Then Return False
        shown = form.LblRegInfo.Text
        form.Close()
        Return True
    End Function
End Class

Imports Microsoft.Win32

''' <summary>
''' Checks what starting and activating the program shows: the month and its marks, conversion of
''' old data files, cycle warnings, and the trial and registration states.
''' </summary>
Public Class StartTests
    Inherits CalendarTest

    <Fact>
    Public Sub StartShowsThisMonthWithTheRecordedAndForecastDaysAndTheStatus()
        Dim last As Date = Today.AddDays(-4)
        ' Starts are 28 days apart and the last is four days ago, so the average is 28 and today
        ' is cycle day 5, counting the start as day 1.
        WriteData(last.AddDays(-56), last.AddDays(-28), last)
        Start()

        Assert.Equal(New Date(Today.Year, Today.Month, 1), ShownMonth(Calendar))
        Assert.Equal(Today.Month - 1, Calendar.MonthCombo.SelectedIndex)
        Assert.Contains("today", Marks(Calendar, Today))
        Assert.Contains("menstruation", Marks(Calendar, last))
        ' The fertile mark falls 14 days after the last start. The forecasts repeat the start and
        ' fertile days one average cycle later, at 28 and 42.
        Assert.Contains("fertile", Marks(Calendar, last.AddDays(14)))
        Assert.Contains("menstruation forecast", Marks(Calendar, last.AddDays(28)))
        Assert.Contains("fertile forecast", Marks(Calendar, last.AddDays(28 + 14)))
        Dim cl As ClassCalendar = Ui.Member(Calendar, "Cl")
        Assert.Equal(5, cl.CycleDay)
        Assert.Equal("Today is a menstruation day", cl.TodayDayType)
        Assert.Equal(28, General.AverageCycle)
        ' Both cycles lie within the range, so no warning is shown.
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub StartRewritesFilesOfAnOlderLocaleFormAndReadsThem()
        ' Day.month.year dates with no header line, as an older locale wrote them.
        File.WriteAllLines(DataFile("Data.txt"), {"13.05.2024", "10.06.2024"})
        File.WriteAllLines(DataFile("notes.txt"), {"13.05.2024-&nbsp-first"})
        Start()

        ' Rewritten as month/day/year after the header, and read as 13 May and 10 June.
        Assert.Equal({"en-US Formatted", "5/13/2024", "6/10/2024"}, File.ReadAllLines(DataFile("Data.txt")))
        Assert.Equal({"en-US Formatted", "5/13/2024-&nbsp-first"}, File.ReadAllLines(DataFile("notes.txt")))
        ' Marks comes back in its own check order, menstruation before note.
        Assert.Equal("menstruation,note", Marks(Calendar, New Date(2024, 5, 13)))
    End Sub

    <Fact>
    Public Sub StartWarnsOfACycleLongerThanMaxCycle()
        ' 1 January to 20 February is 50 days, past the maximum. 20 February to 15 March 2024 is
        ' 24 days, so only the first cycle is warned of.
        WriteData(New Date(2024, 1, 1), New Date(2024, 2, 20), New Date(2024, 3, 15))
        Start()

        Assert.Equal(1, Ui.Messages.Count)
        Assert.Contains("The cycle starting at " & CStr(New Date(2024, 1, 1)) & " is superior", Ui.Messages(0))
    End Sub

    <Fact>
    Public Sub ADataTxtHoldingOnlyItsHeaderAndAnEmptyNotesTxtStartWithNoCycleToCountFromAndNoCycleListed()
        File.WriteAllLines(DataFile("Data.txt"), {General.FormatAttribute})
        File.WriteAllText(DataFile("notes.txt"), "")
        Start()

        Dim cl As ClassCalendar = Ui.Member(Calendar, "Cl")
        Assert.Equal(0, cl.CycleDay)
        Assert.Equal("You are not fertile today", cl.TodayDayType)
        ' Days 0 to 27 from today hold no forecast.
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
        ' The empty notes.txt is rewritten with just its header.
        Assert.Equal({General.FormatAttribute}, File.ReadAllLines(DataFile("notes.txt")))
    End Sub

    <Fact>
    Public Sub FirstActivationRecordsTheTrialStartAndShowsTheSharewareMessage()
        Start()
        Activate()

        Assert.Equal(Today, CDate(Registry.LocalMachine.OpenSubKey("SOFTWARE\BMgT\iDteK").GetValue("iDte")))
        Assert.Equal({"Trial version: This is a shareware program with a trial period of 5 days."}, Ui.Messages)
        ' Five days are left on the first day of a five-day trial.
        Assert.Equal("5 days left in the trial period", General.regInfoStr)
    End Sub

    <Fact>
    Public Sub ALaterDayShowsTheDaysLeftInAbout()
        ' Two days into the five-day trial leaves 3 days, and no message appears on activation.
        TrialBegan(2)
        Start()
        Activate()
        Dim shown As String = Nothing
        Ui.Run(Sub() Calendar.MenuItem8.PerformClick(), Function(f) About(f, shown))

        Assert.Empty(Ui.Messages)
        Assert.Equal("3 days left in the trial period", shown)
    End Sub

    <Fact>
    Public Sub AnExpiredTrialShowsAboutAndEndsTheProgram()
        ' Begun five days ago, the five-day trial has run out.
        TrialBegan(5)
        ' Not started with Start: RunProgram runs it under Application.Run on a thread of its own,
        ' since this case ends the program.
        Calendar = New FrmCalendar
        Dim shown As String = Nothing
        Dim ended As Boolean
        Ui.RunProgram(Calendar, Sub()
                                    Activate(Function(f) About(f, shown))
                                    ' Read right after activation, while the message loop still
                                    ' runs.
                                    ended = Calendar.IsDisposed
                                End Sub)

        Assert.Equal({"Girl's best friend: The trial period has expired. Please register."}, Ui.Messages)
        Assert.Equal("Trial period expired", shown)
        Assert.False(General.PermitWork)
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub AboutRefusesAWrongRegistrationCodeAndStaysOpen()
        Start()
        Dim stayedOpen As Boolean
        Ui.Run(Sub() Calendar.MenuItem8.PerformClick(),
               Function(f)
                   Dim about As FrmAbout = TryCast(f, FrmAbout)
                   If about Is Nothing Then Return False
                   about.FldPass.Text = "not the code"
                   about.BtnSavePass.PerformClick()
                   ' Read before closing: a refused code leaves About open.
                   stayedOpen = about.Visible
                   about.Close()
                   Return True
               End Function)

        Assert.True(stayedOpen)
        Assert.Equal({"Girl's best friend: Sorry, your registration code has not been accepted."}, Ui.Messages)
        ' Nothing is written under SOFTWARE\Orn for a refused code.
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Orn"))
    End Sub

    ''' <summary>Records the start of the trial daysAgo days back, as the program itself does.</summary>
    Private Sub TrialBegan(ByVal daysAgo As Integer)
        ' Run under Ui.Run so any message box the call shows is answered. It is then cleared from
        ' Messages, so each test sees only its own messages.
        Ui.Run(Sub() Call New Zapischik.iDateIserter("SOFTWARE\BMgT\iDteK", "iDte", Today.AddDays(-daysAgo), "SOFTWARE\UI\Znach", "Assu", 5).Insert_iDate())
        Ui.Messages.Clear()
    End Sub

    ''' <summary>Reads the registration state that About shows, and closes it.</summary>
    Private Function About(ByVal f As Form, ByRef shown As String) As Boolean
        Dim form As FrmAbout = TryCast(f, FrmAbout)
        ' Other windows return False and are left to Ui's default handling.
        If form Is Nothing Then Return False
        shown = form.LblRegInfo.Text
        form.Close()
        Return True
    End Function
End Class

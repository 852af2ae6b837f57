Imports Microsoft.Win32

''' <summary>
''' Checks what the main menu's items open or start: the legend, the user guide, synchronisation and
''' exit.
''' </summary>
Public Class MenuTests
    Inherits CalendarTest

    <Fact>
    Public Sub LegendShowsTheFiveSymbolsOfEachIconSet()
        Start()
        For Each iconSet As General.IconsSetType In [Enum].GetValues(GetType(General.IconsSetType))
            ' Set before the legend opens, so each pass paints with that set.
            General.IconsSet = iconSet
            ' A fresh bitmap for each pass keeps the previous set's colours out of the check.
            Dim drawn As New Bitmap(238, 268)
            Ui.Run(Sub() Calendar.MenuItem6.PerformClick(),
                   Function(f)
                       If Not TypeOf f Is FrmLegend Then Return False
                       ' OnPaint is called directly to paint the legend into the bitmap.
                       Ui.Invoke(f, "OnPaint", New PaintEventArgs(Graphics.FromImage(drawn), New Rectangle(0, 0, 238, 268)))
                       f.Close()
                       Return True
                   End Function)
            ' Menstruation, fertile, today, and the two forecasts.
            Assert.Subset(Colours(drawn), New HashSet(Of Integer)({&HD03030, &H3060D0, &H30A030, &HF090A0, &H90C0F0}))
        Next
    End Sub

    <Fact>
    Public Sub UserGuideOpensQuararenChmBesideTheProgram()
        Start()
        ' Started puts a recording xdg-open first on PATH, so the guide's path comes back as the
        ' argument the program passed.
        Dim guide As String = Started("xdg-open", Sub() Calendar.MenuItemHelp.PerformClick())

        Assert.Equal(DataFile("quararen.chm"), guide)
        Assert.True(File.Exists(guide))
    End Sub

    <Fact>
    Public Sub SynchronizeNowCarriesTheNewerDataFileEachWay()
        Dim home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(home)
        ' A fresh folder for each run stands for the handheld's side. At first it holds only
        ' AC.txt, while Data.txt exists only beside the program.
        Environment.SetEnvironmentVariable("GBFSYNC_HOME", home)
        Try
            WriteData(Today.AddDays(-3))
            File.WriteAllText(Path.Combine(home, "AC.txt"), "30")
            Start()
            Calendar.MenuItem5.PerformClick()
            ' Both files must arrive: Data.txt goes out to the folder, and AC.txt comes in from
            ' it.
            WaitFor(Function() File.Exists(Path.Combine(home, "Data.txt")) AndAlso File.Exists(DataFile("AC.txt")))
            Assert.Equal(File.ReadAllLines(DataFile("Data.txt")), File.ReadAllLines(Path.Combine(home, "Data.txt")))
            Assert.Equal("30", File.ReadAllText(DataFile("AC.txt")))

            ' The handheld marks a start later: its Data.txt is the newer one now.
            File.WriteAllLines(Path.Combine(home, "Data.txt"), {General.FormatAttribute, Converter.DateConverter.LocaleToDB(Today.AddDays(-2))})
            ' Pushed a minute ahead so the folder's copy is newer than the local Data.txt, even
            ' within the same second.
            File.SetLastWriteTime(Path.Combine(home, "Data.txt"), Now.AddMinutes(1))
            Calendar.MenuItem5.PerformClick()
            WaitFor(Function() File.ReadAllLines(DataFile("Data.txt")).Contains(Converter.DateConverter.LocaleToDB(Today.AddDays(-2))))
        Finally
            ' Cleared even on failure, so the variable does not reach later tests.
            Environment.SetEnvironmentVariable("GBFSYNC_HOME", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub StartRegistersGbfsyncOnceToStartWhenAHandheldConnects()
        Const AutoStartKey As String = "SOFTWARE\Microsoft\Windows CE Services\AutoStartOnConnect"
        Dim autoStart As RegistryKey = Registry.LocalMachine.CreateSubKey(AutoStartKey)
        ' A stale gbfsync entry from another folder and an unrelated entry; only the first is
        ' expected to be replaced.
        autoStart.SetValue("Old", "C:\Program Files\Old\gbfsync.exe")
        autoStart.SetValue("Other", "C:\Program Files\other.exe")
        autoStart.Close()
        Start()
        Calendar.Dispose()
        Start()

        autoStart = Registry.LocalMachine.OpenSubKey(AutoStartKey)
        ' Values are compared, not value names; sorting fixes their order.
        Dim entries = autoStart.GetValueNames().Select(Function(n) CStr(autoStart.GetValue(n))).OrderBy(Function(e) e)
        Assert.Equal({Application.StartupPath & "\gbfsync.exe", "C:\Program Files\other.exe"}, entries)
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Start()
        Calendar.MenuItem2.PerformClick()
        Assert.True(Calendar.IsDisposed)
    End Sub

    ''' <summary>Waits, up to 20 seconds, for what a program started from the menu does.</summary>
    Private Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(20)
        Do Until done()
            Assert.True(Now < until, "timed out")
            Threading.Thread.Sleep(100)
        Loop
    End Sub
End Class

''' <summary>
''' Each test starts on an empty data folder, the program's own (MyPath, a temporary copy of the
''' test output), on an empty handheld registry (the Coredll stand-in's folder, COREDLL_REGISTRY)
''' and on an empty home folder, whose earlier content is put back afterwards.
''' </summary>
Public MustInherit Class CalendarTest
    Implements IDisposable

    Protected Const HomeDir As String = "\Program Files\Girls Best Friend"
    Protected Calendar As FrmCalendar
    Private ReadOnly SavedHome As String = HomeDir & " (before the tests)"

    Public Sub New()
        MyPath = Path.GetDirectoryName(GetType(FrmCalendar).Assembly.Location)
        For Each name As String In New String() {"Data.txt", "notes.txt", "AC.txt", "regsync.txt"}
            File.Delete(DataFile(name))
        Next
        Dim store As String = Environment.GetEnvironmentVariable("COREDLL_REGISTRY")
        If Directory.Exists(store) Then Directory.Delete(store, True)
        If Directory.Exists(HomeDir) And Not Directory.Exists(SavedHome) Then Directory.Move(HomeDir, SavedHome)
        Directory.CreateDirectory(HomeDir)
        ' The module's state as a new process has it.
        MyCurDay = Nothing
        n = 0
        Ui.Messages.Clear()
    End Sub

    Protected Function DataFile(ByVal name As String) As String
        Return Path.Combine(MyPath, name)
    End Function

    ''' <summary>Writes Data.txt as the program does: its header, then the dates.</summary>
    Protected Sub WriteData(ByVal ParamArray starts() As Date)
        File.WriteAllLines(DataFile("Data.txt"), New String() {FormatAttribute}.Concat(starts.Select(Function(d) Converter.DateConverter.LocaleToDB(d))))
    End Sub

    ''' <summary>Starts the program as its Sub Main does: the calendar is created and shown.</summary>
    Protected Sub Start()
        Calendar = New FrmCalendar
        Ui.Run(Sub() Calendar.Show())
    End Sub

    ''' <summary>Brings the calendar to the front, as switching to its window does.</summary>
    Protected Sub Activate(Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        Ui.Run(Sub() Ui.Invoke(Calendar, "OnActivated", EventArgs.Empty), answer)
    End Sub

    ''' <summary>Opens Tools > Settings, makes the changes and closes it, which saves them.</summary>
    Protected Sub SaveSettings(ByVal changes As Action(Of FrmOptions))
        Ui.Run(Sub() Calendar.MenuItemOptions.PerformClick(),
               Function(f)
                   If Not TypeOf f Is FrmOptions Then Return False
                   changes(f)
                   f.Close()
                   Return True
               End Function)
    End Sub

    Protected Function Setting(ByVal name As String) As String
        Return RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Calendar Is Nothing Then Calendar.Dispose()
        Directory.Delete(HomeDir, True)
        If Directory.Exists(SavedHome) Then Directory.Move(SavedHome, HomeDir)
    End Sub
End Class

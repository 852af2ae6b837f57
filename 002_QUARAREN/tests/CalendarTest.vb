Imports Microsoft.Win32

''' <summary>
''' Each test starts on an empty data folder, the program's own (Application.StartupPath, a
''' temporary copy of the test output), and on an empty registry (MONO_REGISTRY_PATH).
''' </summary>
Public MustInherit Class CalendarTest
    Implements IDisposable

    Protected Calendar As FrmCalendar

    Public Sub New()
        For Each name As String In New String() {"Data.txt", "notes.txt", "AC.txt", "regsync.txt"}
            File.Delete(DataFile(name))
        Next
        For Each key As String In New String() {"SOFTWARE\EVRAFEN", "SOFTWARE\BMgT", "SOFTWARE\UI", "SOFTWARE\Orn", "SOFTWARE\Microsoft"}
            Registry.LocalMachine.DeleteSubKeyTree(key, False)
        Next
        ' The module's state as a new process has it.
        General.MyCurDay = Nothing
        General.n = 0
        Ui.Messages.Clear()
    End Sub

    Protected Function DataFile(ByVal name As String) As String
        Return Path.Combine(Application.StartupPath, name)
    End Function

    ''' <summary>Writes Data.txt as the program does: its header, then the dates.</summary>
    Protected Sub WriteData(ByVal ParamArray starts() As Date)
        File.WriteAllLines(DataFile("Data.txt"), New String() {General.FormatAttribute}.Concat(starts.Select(Function(d) Converter.DateConverter.LocaleToDB(d))))
    End Sub

    ''' <summary>Starts the program as Windows Forms does: the calendar is created and shown.</summary>
    Protected Sub Start()
        Calendar = New FrmCalendar
        Ui.Run(Sub() Calendar.Show())
    End Sub

    ''' <summary>Brings the calendar to the front, as switching to its window does.</summary>
    Protected Sub Activate(Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        Ui.Run(Sub() Ui.Invoke(Calendar, "OnActivated", EventArgs.Empty), answer)
    End Sub

    Protected Function Setting(ByVal name As String) As Object
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN")
        If key Is Nothing Then Return Nothing
        Return key.GetValue(name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Calendar Is Nothing Then Calendar.Dispose()
    End Sub
End Class

Imports Microsoft.Win32

''' <summary>
''' Saves settings through the options dialog and checks the files and registry values they land in,
''' the redraw and the refusals.
''' </summary>
Public Class SettingsTests
    Inherits CalendarTest

    <Fact>
    Public Sub SettingsAreSavedComeBackAndTheCalendarRedrawsWithTheNewLook()
        Start()
        Ui.Run(Sub() Calendar.MenuItemOptions.PerformClick(),
               Function(f)
                   Dim o As FrmOptions = TryCast(f, FrmOptions)
                   If o Is Nothing Then Return False
                   o.NumAverage.Text = "30"
                   ' The lists hold numbers, so items are picked by value.
                   o.CmbMin.SelectedItem = 24
                   o.CmbMax.SelectedItem = 40
                   o.NumOvulation.Text = "13"
                   o.NumMenstruation.Text = "6"
                   o.CmbBack.SelectedIndex = 2
                   o.CmbIcons.SelectedIndex = 1
                   o.ChFont.Checked = False
                   ' Closing the dialog is what saves it.
                   o.Close()
                   Return True
               End Function)

        Assert.Equal({"30"}, File.ReadAllLines(DataFile("AC.txt")))
        ' The background and icon set are stored one above their list index: index 2 as 3 and
        ' index 1 as 2. An unchecked font box is stored as 2.
        Assert.Equal({"24", "40", "13", "6", "3", "2", "2"}, New String() {"MinCycle", "MaxCycle", "Ovulation", "Menstruation", "BackColor", "IconsSet", "FontStyle"}.Select(Function(n) CStr(Setting(n))))
        ' regsync.txt lists only the four cycle settings, each as key;name:value, and leaves out
        ' the look.
        Assert.Equal({"SOFTWARE\EVRAFEN\QUARAREN;MinCycle:24", "SOFTWARE\EVRAFEN\QUARAREN;MaxCycle:40", "SOFTWARE\EVRAFEN\QUARAREN;Ovulation:13", "SOFTWARE\EVRAFEN\QUARAREN;Menstruation:6"}, File.ReadAllLines(DataFile("regsync.txt")))
        ' The green background's placeholder colour, beside the grid.
        Assert.Equal(&HC8F0C8, CType(Ui.Member(Ui.Member(Calendar, "Cl"), "_RectAll"), Bitmap).GetPixel(236, 150).ToArgb() And &HFFFFFF)
        ' The module's globals change at once, with no restart.
        Assert.Equal(General.IconsSetType.Careful, General.IconsSet)
        Assert.Equal(FontStyle.Regular, General.wFont)

        Dim shown As String = Nothing
        Ui.Run(Sub() Calendar.MenuItemOptions.PerformClick(),
               Function(f)
                   Dim o As FrmOptions = TryCast(f, FrmOptions)
                   If o Is Nothing Then Return False
                   shown = String.Join(" ", o.NumAverage.Text, o.CmbMin.SelectedItem, o.CmbMax.SelectedItem, o.NumOvulation.Text, o.NumMenstruation.Text, o.CmbBack.SelectedIndex, o.CmbIcons.SelectedIndex, o.ChFont.Checked)
                   o.Close()
                   Return True
               End Function)
        ' The dialog shows list indexes again, not the stored registry numbers.
        Assert.Equal("30 24 40 13 6 2 1 False", shown)

        ' The next start reads the look back from the registry.
        Calendar.Dispose()
        ' Set to other values first, so the check proves the look comes from the registry and not
        ' from what the last run left.
        General.BackGroundColor = General.BackgroundType.Blue
        General.IconsSet = General.IconsSetType.Classic
        General.wFont = FontStyle.Bold
        Start()
        Assert.Equal({General.BackgroundType.Green, General.IconsSetType.Careful, FontStyle.Regular}, New Object() {General.BackGroundColor, General.IconsSet, General.wFont})
    End Sub

    <Fact>
    Public Sub SettingsRefuseAnEmptyFieldOrAnAverageOutsideTheRangeAndResetRefillsTheDefaults()
        Start()
        Dim stayedOpen As New List(Of Boolean)
        Dim reset As String = Nothing
        Dim savedAnyway As Object = Nothing
        Ui.Run(Sub() Calendar.MenuItemOptions.PerformClick(),
               Function(f)
                   Dim o As FrmOptions = TryCast(f, FrmOptions)
                   If o Is Nothing Then Return False
                   For Each field As NumericUpDown In New NumericUpDown() {o.NumAverage, o.NumOvulation, o.NumMenstruation}
                       ' Emptied as typing does, in the box's own text field.
                       field.Controls.OfType(Of TextBox)().Single().Text = ""
                       ' Each empty field is refused on closing and leaves the dialog open, with
                       ' one message for each.
                       o.Close()
                       stayedOpen.Add(o.Visible)
                   Next
                   o.NumAverage.Controls.OfType(Of TextBox)().Single().Text = "2-8"
                   ' A text that is not a number is also refused, and its message quotes it.
                   o.Close()
                   ' Still unset, so the refused close wrote nothing to the registry.
                   savedAnyway = Setting("MinCycle")
                   o.NumAverage.Text = "36"
                   ' 36 is refused for lying outside the min and max range, and the dialog stays
                   ' open.
                   o.Close()
                   stayedOpen.Add(o.Visible)
                   o.CmbMin.SelectedItem = 25
                   o.NumOvulation.Text = "10"
                   ' The reset item puts back average 28, min 22, max 35, ovulation 14 and
                   ' menstruation 5, which undoes the min and ovulation just changed.
                   o.MenuItem1.PerformClick()
                   reset = String.Join(" ", o.NumAverage.Text, o.CmbMin.SelectedItem, o.CmbMax.SelectedItem, o.NumOvulation.Text, o.NumMenstruation.Text)
                   ' This close saves the defaults, hence MinCycle 22.
                   o.Close()
                   Return True
               End Function)

        ' Four entries: the three empty fields and the out-of-range average. The non-number close
        ' is not recorded here.
        Assert.Equal({True, True, True, True}, stayedOpen)
        Assert.Equal(6, Ui.Messages.Count)
        Assert.Contains("The average cycle can't contain an empty value.", Ui.Messages(0))
        Assert.Contains("2-8", Ui.Messages(3))
        Assert.Null(savedAnyway)
        Assert.Contains("The average cycle value be between the max and the min values.", Ui.Messages(4))
        Assert.Equal("28 22 35 14 5", reset)
        Assert.Equal("22", Setting("MinCycle"))
    End Sub

    <Fact>
    Public Sub SettingsThatTheRegistryRefusesAreReportedOnceAndTheDialogCloses()
        Start()
        ' A file where the settings key would be: writing the key is refused, as it is to a user
        ' without administrator rights.
        Dim blocked As String = Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", "software", "evrafen")
        ' A plain file named like the key's folder under the test registry blocks creating the
        ' key.
        Directory.CreateDirectory(Path.GetDirectoryName(blocked))
        File.WriteAllText(blocked, "")
        Dim closed As Boolean
        Try
            Ui.Run(Sub() Calendar.MenuItemOptions.PerformClick(),
                   Function(f)
                       Dim o As FrmOptions = TryCast(f, FrmOptions)
                       If o Is Nothing Then Return False
                       o.NumAverage.Text = "30"
                       o.Close()
                       closed = Not o.Visible
                       Return True
                   End Function)
        Finally
            ' Removed even on failure, so the next test's setup can clear the registry.
            File.Delete(blocked)
        End Try

        Assert.True(closed)
        ' AC.txt is still written even though the registry write fails.
        Assert.Equal({"30"}, File.ReadAllLines(DataFile("AC.txt")))
        Assert.Single(Ui.Messages)
    End Sub

    <Fact>
    Public Sub ActivationLoadsRegsyncTxtIntoTheRegistry()
        Start()
        Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN").SetValue("MinCycle", "22")
        ' Each line is key;name:value. MinCycle already exists at 22, and Ovulation does not exist
        ' yet.
        File.WriteAllLines(DataFile("regsync.txt"), {"SOFTWARE\EVRAFEN\QUARAREN;MinCycle:25", "SOFTWARE\EVRAFEN\QUARAREN;Ovulation:12"})
        Activate()

        ' Activation overwrites an existing value and adds a missing one.
        Assert.Equal("25", Setting("MinCycle"))
        Assert.Equal("12", Setting("Ovulation"))
    End Sub
End Class

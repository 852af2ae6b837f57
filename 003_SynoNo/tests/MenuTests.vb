Imports Converter.DateConverter

''' <summary>
''' Works the menus of the calendar and the forms they open: the note editor, the tables of cycles
''' and notes, Settings, the legend and help. Each test passes Ui.Run a function that returns False
''' for any form other than its own. For its own form, the function acts on it and closes it. The
''' test then checks the files in the data folder, their copies in the home folder, the registry
''' values and what the calendar draws.
''' </summary>
Public Class MenuTests
    Inherits CalendarTest

    <Fact>
    Public Sub ANoteIsSavedOnOneLineMarksItsDayAndIsCopiedHomeWhileTheKeyboardFollowsTheFocus()
        Start()
        Dim day As Date = Today.AddDays(-1)
        Dim keyboard As New List(Of Boolean)
        ShowMonth(Calendar, day)
        Dim menu As Menu = DayMenu(Calendar, day)
        Ui.Run(Sub() Item(menu, "Text note").PerformClick(),
               Function(f)
                   Dim note As FrmNote = TryCast(f, FrmNote)
                   If note Is Nothing Then Return False
                   ' The focus events are raised directly, so the keyboard state is read once
                   ' after the box gains focus and once after it loses it.
                   Ui.Invoke(note.NoteTxt, "OnGotFocus", EventArgs.Empty)
                   keyboard.Add(note.KeyBoard.Enabled)
                   ' CRLF and LF breaks alike are each saved as one space, so the note stays on
                   ' its single line after the date and the -&nbsp- separator.
                   note.NoteTxt.Text = "first line" & vbCrLf & "second" & vbLf & "third"
                   Ui.Invoke(note.NoteTxt, "OnLostFocus", EventArgs.Empty)
                   keyboard.Add(note.KeyBoard.Enabled)
                   Ui.Click(note.BtnClose)
                   Return True
               End Function)

        Assert.Equal({True, False}, keyboard)
        Assert.Equal({"en-US Formatted", LocaleToDB(day) & "-&nbsp-first line second third"}, File.ReadAllLines(DataFile("notes.txt")))
        Assert.Equal(File.ReadAllLines(DataFile("notes.txt")), File.ReadAllLines(HomeDir & "\notes.txt"))
        Assert.Contains("note", Marks(Calendar, day))
    End Sub

    <Fact>
    Public Sub TablesListCyclesAndNotesSortByAColumnAndShowTheClickedCycleAndCopyAnEditedNoteHome()
        ' January 10 to February 7 is 28 days. February 7 to March 10, across the 29 days of
        ' February 2024, is 32. The last start has no end yet and is listed with 0.
        Dim starts() As Date = {New Date(2024, 1, 10), New Date(2024, 2, 7), New Date(2024, 3, 10)}
        WriteData(starts)
        File.WriteAllLines(DataFile("notes.txt"), {FormatAttribute, "1/10/2024-&nbsp-a note longer than twenty characters", "3/10/2024-&nbsp-short"})
        Start()
        Dim cycles(), sorted(), notes() As String
        Ui.Run(Sub() Calendar.MenuItem4.PerformClick(),
               Function(f)
                   If TypeOf f Is FrmNote Then
                       CType(f, FrmNote).NoteTxt.Text &= " (edited)"
                       Ui.Click(CType(f, FrmNote).BtnClose)
                       Return True
                   End If
                   Dim info As FrmInfo = TryCast(f, FrmInfo)
                   If info Is Nothing Then Return False
                   cycles = Rows(info.LVcyc)
                   notes = Rows(info.LVnotes)
                   ' Activating the second note opens its editor. The FrmNote branch above answers
                   ' it by appending text and closing it, and only then does this function go on.
                   info.LVnotes.Items(1).Focused = True
                   Ui.Invoke(info.LVnotes, "OnItemActivate", EventArgs.Empty)
                   ' Sorting by column 1, the length, orders the rows 0, 28, 32. Item 2 in that
                   ' order is the February cycle, and activating it makes the calendar show
                   ' February 2024.
                   Ui.Invoke(info.LVcyc, "OnColumnClick", New ColumnClickEventArgs(1))
                   sorted = Rows(info.LVcyc)
                   info.LVcyc.Items(2).Focused = True
                   Ui.Invoke(info.LVcyc, "OnItemActivate", EventArgs.Empty)
                   Return True
               End Function)

        Assert.Equal({CStr(starts(0)) & " 28", CStr(starts(1)) & " 32", CStr(starts(2)) & " 0"}, cycles)
        ' Note text is cut to 20 characters, here "a note longer than t", and "..." is added even
        ' to a note that needs no cutting.
        Assert.Equal({CStr(starts(0)) & " a note longer than t...", CStr(starts(2)) & " short..."}, notes)
        Assert.Equal({CStr(starts(2)) & " 0", CStr(starts(0)) & " 28", CStr(starts(1)) & " 32"}, sorted)
        Assert.Equal(New Date(2024, 2, 1), ShownMonth(Calendar))
        ' Index 2 of the home copy, after the header and the January note, holds the edited March
        ' note.
        Assert.Equal("3/10/2024-&nbsp-short (edited)", File.ReadAllLines(HomeDir & "\notes.txt")(2))
    End Sub

    <Fact>
    Public Sub SettingsAreSavedCopiedHomeAndReadBackByTheNextStart()
        ' A 38-day cycle: longer than the 37 days used while no MaxCycle is stored.
        WriteData(New Date(2024, 1, 1), New Date(2024, 2, 8))
        Start()
        SaveSettings(Sub(o)
                         o.NumAverage.Text = "30"
                         o.CmbMin.SelectedItem = 24
                         o.CmbMax.SelectedItem = 40
                         o.NumOvulation.Text = "13"
                         o.CmbBack.SelectedIndex = 2
                         o.CmbIcons.SelectedIndex = 1
                         o.ChFont.Checked = False
                     End Sub)

        Assert.Equal({"30"}, File.ReadAllLines(DataFile("AC.txt")))
        ' The stored values for the three lists are one above the selected index, so index 2 gives
        ' 3 and index 1 gives 2. Menstruation keeps its default of 5, and FontStyle is 2 once the
        ' box is unchecked.
        Assert.Equal({"24", "40", "13", "5", "3", "2", "2"}, New String() {"MinCycle", "MaxCycle", "Ovulation", "Menstruation", "BackColor", "IconsSet", "FontStyle"}.Select(Function(n) Setting(n)))
        ' Only the four cycle settings are written to regsync.txt; the display choices are kept in
        ' the registry alone.
        Assert.Equal({"SOFTWARE\EVRAFEN\QUARAREN;MinCycle:24", "SOFTWARE\EVRAFEN\QUARAREN;MaxCycle:40", "SOFTWARE\EVRAFEN\QUARAREN;Ovulation:13", "SOFTWARE\EVRAFEN\QUARAREN;Menstruation:5"}, File.ReadAllLines(HomeDir & "\regsync.txt"))
        ' The alpha byte is masked off, so only the RGB of one pixel of the drawn calendar is
        ' compared.
        Assert.Equal(&HC8F0C8, CType(Ui.Member(Ui.Member(Calendar, "Cl"), "_RectAll"), Bitmap).GetPixel(236, 150).ToArgb() And &HFFFFFF)

        Calendar.Dispose()
        Assert.Equal(2, Ui.Messages.Count)
        Ui.Messages.Clear()
        ' The globals are set to other values first, so the next Start has to read the saved ones
        ' back. With MaxCycle now 40, the 38-day cycle gives no message.
        BackGroundColor = BackgroundType.Blue
        IconsSet = IconsSetType.Classic
        wFont = FontStyle.Bold
        Start()
        Assert.Equal({BackgroundType.Green, IconsSetType.Careful, FontStyle.Regular}, New Object() {BackGroundColor, IconsSet, wFont})
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub SettingsRefuseAnEmptyFieldOrAnAverageOutsideTheRangeAndResetRefillsTheDefaults()
        Start()
        Dim stayedOpen As New List(Of Boolean)
        Dim reset As String = Nothing
        Dim savedAnyway As Object = Nothing
        SaveSettings(Sub(o)
                         For Each field As NumericUpDown In New NumericUpDown() {o.NumAverage, o.NumOvulation, o.NumMenstruation}
                             ' Emptied as typing does, in the box's own text field.
                             field.Controls.OfType(Of TextBox)().Single().Text = ""
                             o.Close()
                             ' Each emptied field refuses the close and keeps the form open,
                             ' adding one message per field.
                             stayedOpen.Add(o.Visible)
                         Next
                         o.NumAverage.Controls.OfType(Of TextBox)().Single().Text = "2-8"
                         o.Close()
                         ' This is read while the form is still open. The refused close with "2-8"
                         ' stored nothing, so MinCycle is still absent.
                         savedAnyway = Setting("MinCycle")
                         ' 36 is above the default maximum of 35, so this close is refused too.
                         o.NumAverage.Text = "36"
                         o.Close()
                         stayedOpen.Add(o.Visible)
                         o.CmbMin.SelectedItem = 25
                         ' MenuItem1 refills every field with its default, discarding the 25
                         ' chosen just before. The final close in SaveSettings then stores
                         ' MinCycle as 22.
                         o.MenuItem1.PerformClick()
                         reset = String.Join(" ", o.NumAverage.Text, o.CmbMin.SelectedItem, o.CmbMax.SelectedItem, o.NumOvulation.Text, o.NumMenstruation.Text)
                     End Sub)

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
    Public Sub LegendShowsTheFiveSymbolsOfEachIconSet()
        Start()
        For Each iconSet As IconsSetType In [Enum].GetValues(GetType(IconsSetType))
            General.IconsSet = iconSet
            Dim drawn As New Bitmap(240, 268)
            Ui.Run(Sub() Calendar.MenuItem6.PerformClick(),
                   Function(f)
                       If Not TypeOf f Is FrmLegend Then Return False
                       Ui.Invoke(f, "OnPaint", New PaintEventArgs(Graphics.FromImage(drawn), New Rectangle(0, 0, 240, 268)))
                       f.Close()
                       Return True
                   End Function)
            ' Each icon set must draw at least these five colours.
            Assert.Subset(Colours(drawn), New HashSet(Of Integer)({&HD03030, &H3060D0, &H30A030, &HF090A0, &H90C0F0}))
        Next
    End Sub

    <Fact>
    Public Sub HelpStartsTheHandheldHelpViewerOnTheGuideAndNothingBreaksWithoutIt()
        Start()
        ' The first click is made outside Started and must finish without throwing. The second
        ' click records the started viewer's argument.
        Calendar.MenuItemHelp.PerformClick()

        Dim opened As String = Started("peghelp.exe", Sub() Calendar.MenuItemHelp.PerformClick())
        Assert.Equal("\Windows\quararen.htm#Main_Contents", opened)
    End Sub
End Class

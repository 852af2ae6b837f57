' Runs a month calendar on Windows CE for marking cycle start dates and keeping text notes per
' day. The start dates live in Data.txt beside the executable: one header line, then one date per
' line. Adding or clearing a date rewrites that file, redraws through Cl.GoToMonth and Cl.Refresh,
' and copies the text files out to a fixed home folder. On each activation those files are copied
' back in and registry values are loaded from a sync file. A click on a day of the shown month
' opens a context menu whose items are enabled by the add and clear checks.
Imports System.Globalization
Imports System.IO
Imports System.ComponentModel

Public Class FrmCalendar

    ''' <summary>
    ''' Entry point: runs a new form as the application's main window until it closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New FrmCalendar)
    End Sub
#Region "VARIABLES AND PROCEDURES USED TO RUN ANOTHER EXE"
    ''' <summary>
    ''' Native process creation from CoreDll. The shared wrapper below calls it to launch the help
    ''' viewer.
    ''' </summary>
    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, _
                                                        ByVal cmdLine As String, _
                                                        ByVal lpProcessAttributes As IntPtr, _
                                                        ByVal lpThreadAttributes As IntPtr, _
                                                        ByVal boolInheritHandles As Integer, _
                                                        ByVal dwCreationFlags As Integer, _
                                                        ByVal lpEnvironment As IntPtr, _
                                                        ByVal lpszCurrentDir As IntPtr, _
                                                        ByVal si() As Byte, _
                                                        ByVal pi As ProcessInfo) As Integer
    Public Declare Function WaitForSingleObject Lib "CoreDll.dll" (ByVal Handle As IntPtr, ByVal Wait As Integer) As Integer
    Public Declare Function GetLastError Lib "CoreDll.dll" () As Integer
    Public Declare Function CloseHandle Lib "CoreDll.dll" (ByVal Handle As IntPtr) As Integer
    ''' <summary>
    ''' Declared as a class with sequential layout, so it marshals as a pointer to the native
    ''' structure that CreateProcess fills in.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class
    ''' <summary>
    ''' Wrapper that supplies null attributes, no flags and a zeroed startup buffer. A Nothing pi is
    ''' replaced with a fresh one, so callers may omit it.
    ''' </summary>
    Public Shared Function CreateProcess(ByVal ExeName As String, ByVal CmdLine As String, ByVal pi As ProcessInfo) As Boolean
        Dim si() As Byte
        If pi Is Nothing Then
            pi = New ProcessInfo()
        End If
        si = New Byte(1 + (4 * 32) - 1) {}
        CreateProcess(ExeName, CmdLine, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, si, pi)
        Return True
    End Function
#End Region
    'Used for placing graphic images, installed form resources
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    ''' <summary>
    ''' Assigned only in InitCal, which runs at the end of Load. Handlers that can fire earlier test
    ''' it for Nothing first.
    ''' </summary>
    Private Cl As ClassCalendar
    'The form itself constructor
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent. Assigning the WithEvents fields here is what wires their
        ' Handles clauses, and Parent adds each button to the form.
        InitializeButtons()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub InitializeButtons()
        '
        'BtnToday
        '
        Me.BtnToday = New AdvancedButton()
        ' The three buttons share the top 20-pixel strip: Dec at x 152, Inc at 168 and Today at
        ' 184, each flush against the next.
        Me.BtnToday.Bounds = New Rectangle(184, 0, 56, 20)
        ' Each button takes a normal and a pressed image, read from resources embedded under the
        ' assembly's default namespace.
        Me.BtnToday.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.totoday.gif"))
        Me.BtnToday.IconOn = New Bitmap(asm.GetManifestResourceStream("SynoNo.totodayon.gif"))
        Me.BtnToday.Parent = Me

        '
        'Dec
        '
        Me.Dec = New AdvancedButton()
        Me.Dec.Bounds = New Rectangle(152, 0, 16, 20)
        Me.Dec.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.back.gif"))
        Me.Dec.IconOn = New Bitmap(asm.GetManifestResourceStream("SynoNo.backon.gif"))
        Me.Dec.Parent = Me
        '
        'Inc
        '
        Me.Inc = New AdvancedButton()
        Me.Inc.Bounds = New Rectangle(168, 0, 16, 20)
        Me.Inc.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.forward.gif"))
        Me.Inc.IconOn = New Bitmap(asm.GetManifestResourceStream("SynoNo.forwardon.gif"))
        Me.Inc.Parent = Me
    End Sub
    '------------------------------------------------------------------------------------------
    'Эта личка для проверки, можно ли добавить цикл, либо очистить. 
    Private Function CheckAddPossibility() As Boolean
        Dim wCountData As Integer
        ' A start date may not lie in the future.
        If Cl.SelectedItem.wDate > Today Then
            Return False
        End If
        If File.Exists(MyPath & "\Data.txt") = False Then
            Return True
        End If
        Dim regValue As String
        Dim MinCycle As Integer = 0
        Dim MaxCycle As Integer = 0
        regValue = RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "MinCycle")

        ' A stored value that converts to 0 falls back to the defaults below. MinCycle and
        ' MaxCycle bound the allowed days between two starts.
        MinCycle = CInt(regValue)
        regValue = RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "MaxCycle")

        MaxCycle = CInt(regValue)
        If MinCycle = 0 Then MinCycle = 22
        If MaxCycle = 0 Then MaxCycle = 37
        Dim mDates() As Date
        Dim reader As IO.StreamReader
        Dim canAdd As Boolean
        reader = IO.File.OpenText(MyPath & "\Data.txt")
        ' Skips the header line that WriteCycles and ClearCycles always write first.
        reader.ReadLine()
        While (reader.Peek() <> -1)
            ReDim Preserve mDates(wCountData)
            mDates(wCountData) = DateConverter.DateConverter.DBtoLocale(reader.ReadLine)
            wCountData = wCountData + 1
        End While
        reader.Close()
        ' A file that holds only its header has no start yet, as with no file.
        If wCountData = 0 Then Return True
        ' The range checks below need the dates in ascending order, since index 0 must be the
        ' earliest and UBound the latest.
        Array.Sort(mDates)
        'Простой случай -- date of interest -- первая.
        If Cl.SelectedItem.wDate <= mDates(0).AddDays(-MinCycle) And Cl.SelectedItem.wDate >= mDates(0).AddDays(-MaxCycle) Then
            canAdd = True
            'Найдем случай, когда date of interest - последняя
        ElseIf Cl.SelectedItem.wDate >= mDates(UBound(mDates)).AddDays(MinCycle) And Cl.SelectedItem.wDate <= mDates(UBound(mDates)).AddDays(MaxCycle) Then
            canAdd = True
        Else
            canAdd = False
        End If
        ' Between two neighbours, the gap must hold at least two minimum cycles. For starts on
        ' days 100 and 150 with Min 22, the gap of 50 is at least 44, so days 122 through 128
        ' qualify even when the edge checks failed.
        If UBound(mDates) >= 1 Then
            For wCountData = 1 To UBound(mDates)
                If DateDiff(DateInterval.Day, mDates(wCountData - 1), mDates(wCountData)) >= MinCycle * 2 And Cl.SelectedItem.wDate >= mDates(wCountData - 1).AddDays(MinCycle) And Cl.SelectedItem.wDate <= mDates(wCountData).AddDays(-MinCycle) Then
                    canAdd = True
                    Exit For
                End If

            Next

        End If
        Return canAdd
    End Function
    '---------------------------------------------------------------------
    Private Function CheckClearPossibility() As Boolean
        Dim wCountData As Integer
        Dim canClear As Boolean
        ' With no file there is nothing to clear, so the menu item stays disabled.
        If File.Exists(MyPath & "\Data.txt") = False Then
            Return False
        End If

        ' Starts as an empty array, so a header-only file leaves UBound at -1, the loop never runs
        ' and the result stays False.
        Dim mDates(-1) As Date

        Dim reader As IO.StreamReader
        reader = IO.File.OpenText(MyPath & "\Data.txt")
        reader.ReadLine()
        While (reader.Peek() <> -1)
            ReDim Preserve mDates(wCountData)
            mDates(wCountData) = DateConverter.DateConverter.DBtoLocale(reader.ReadLine)
            wCountData = wCountData + 1
        End While
        reader.Close()
        Array.Sort(mDates)
        For wCountData = 0 To UBound(mDates)
            ' Clearing is offered only on a day that exactly equals a recorded start.
            If Cl.SelectedItem.wDate = mDates(wCountData) Then
                canClear = True
                Exit For
            Else
                canClear = False
            End If

        Next
        Return canClear
    End Function
    '---------------------------------------------------------------------
    Private Sub WriteCycles(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim wCountDay As Integer = 0
        Dim mDates() As Date

        Dim reader As IO.StreamReader
        Dim line As String
        Dim writer As IO.StreamWriter

        ' A new file gets the header line first, so every reader can skip exactly one line.
        If File.Exists(MyPath & "\Data.txt") = False Then
            writer = IO.File.AppendText(MyPath & "\Data.txt")
            writer.WriteLine(FormatAttribute)
            writer.Close()
        End If

        writer = IO.File.AppendText(MyPath & "\Data.txt")
        ' Appends the selected date, then reads everything back so the whole file can be rewritten
        ' in sorted order. The read always finds at least this line, so mDates is never empty.
        writer.WriteLine(DateConverter.DateConverter.LocaleToDB(Cl.SelectedItem.wDate))
        writer.Close()
        reader = IO.File.OpenText(MyPath & "\Data.txt")
        reader.ReadLine()
        While (reader.Peek() <> -1)
            wCountDay = wCountDay + 1
            line = reader.ReadLine()
            ReDim Preserve mDates(wCountDay - 1)
            mDates(wCountDay - 1) = DateConverter.DateConverter.DBtoLocale(line)
        End While
        reader.Close()
        Array.Sort(mDates)
        ' Delete followed by append rebuilds the file from scratch: the header, then the sorted
        ' dates.
        IO.File.Delete(MyPath + "\Data.txt")
        writer = IO.File.AppendText(MyPath & "\Data.txt")
        writer.WriteLine(FormatAttribute)
        For wCountDay = 0 To UBound(mDates)
            writer.WriteLine(DateConverter.DateConverter.LocaleToDB(mDates(wCountDay)))
        Next
        writer.Close()
        ' GoToMonth runs before Refresh so the redraw reflects the new file contents.
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
        ' Pushes the changed data out to the home folder, the reverse of CopyFilesFromHomeDir on
        ' activation.
        CopyFilesToHomeDir()
    End Sub
    '---------------------------------------------------------------------------
    Private Sub ClearCycles(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim wCountDay As Integer = 0
        Dim MyDates() As Date
        If File.Exists(MyPath & "\Data.txt") Then
            Dim reader As IO.StreamReader
            ' Keeps the array one slot longer than the number of dates kept, which is why the
            ' write loop stops at UBound minus 1. With three dates kept, the upper bound is 3 and
            ' indices 0 to 2 are written.
            ReDim Preserve MyDates(0)
            Dim line As String
            reader = IO.File.OpenText(MyPath & "\Data.txt")
            reader.ReadLine()
            While (reader.Peek() <> -1)
                line = reader.ReadLine()
                ' Each line matching the selected day is dropped, so duplicates of that day are
                ' removed too.
                If DateConverter.DateConverter.DBtoLocale(line) <> Cl.SelectedItem.wDate Then
                    ReDim Preserve MyDates(wCountDay + 1)
                    MyDates(wCountDay) = DateConverter.DateConverter.DBtoLocale(line)
                    wCountDay = wCountDay + 1
                End If
            End While
            reader.Close()
            IO.File.Delete(MyPath & "\Data.txt")
            ' When no dates remain, the file is not recreated. Later checks then treat the data as
            ' absent: adding is allowed and clearing is not.
            If wCountDay <> 0 Then
                Dim writer As IO.StreamWriter
                writer = IO.File.AppendText(MyPath & "\Data.txt")
                writer.WriteLine(FormatAttribute)
                For wCountDay = 0 To (UBound(MyDates) - 1)
                    writer.WriteLine(DateConverter.DateConverter.LocaleToDB(MyDates(wCountDay)))

                Next
                writer.Close()
            End If

        End If
        ' Runs after Data.txt has been rewritten and before the calendar is redrawn.
        CheckForAbnormalIntervals()
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
        CopyFilesToHomeDir()
    End Sub
    '--------------------------------------------------------------------------
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim mForm As New FrmInfo
        Dim CultureInfo As CultureInfo = CultureInfo.CurrentCulture
        mForm.ShowDialog()
        ' When a cycle was picked in the dialog, the focused list item's text is parsed with the
        ' current culture and the combo and spinner jump to its month and year. Otherwise the view
        ' is redrawn only if notes changed.
        If mForm.CycleSelect Then
            CmYear.Value = Convert.ToDateTime(mForm.LVcyc.FocusedItem.Text, CultureInfo).Year
            MonthCombo.SelectedIndex = Convert.ToDateTime(mForm.LVcyc.FocusedItem.Text, CultureInfo).Month - 1
            Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
            Cl.Refresh(CreateGraphics)
        ElseIf mForm.NotesChanged Then
            Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
            Cl.Refresh(CreateGraphics)
        End If
        ' Only a note change alters the files worth copying out; picking a cycle just moves the
        ' view.
        If mForm.NotesChanged Then CopyFilesToHomeDir()

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ShowLegend()
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim myFrmAbout As New FrmAbout
        myFrmAbout.ShowDialog()

    End Sub
    Private Sub MenuItemOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemOptions.Click
        Dim myFrmOptions As New FrmOptions
        myFrmOptions.ShowDialog()
        'icons could have been changed
        Cl.PlacePics()
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
    End Sub
    Private Sub MenuItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelp.Click
        Dim cmdLine As String
        Dim pi As New ProcessInfo
        Dim exeName As String = "peghelp.exe"
        ' The help page and its anchor are passed as the command line to the viewer executable.
        cmdLine = "\Windows\quararen.htm#Main_Contents"
        CreateProcess(exeName, cmdLine, pi)
    End Sub

    Private Sub FrmCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mFStyle As String
        Dim mBackColor As String
        Dim mIconsSet As String
        Dim scounter As Integer
        Dim LItem As ListItem
        ' Ensures the settings key exists before the three lookups below. A missing value gives
        ' Nothing and falls back to the quoted default.
        RegistryModule.CreateNewKey(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN")

        mBackColor = RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "BackColor")
        If mBackColor = Nothing Then
            mBackColor = "2"
        End If
        ' Values outside 1 to 3 leave BackGroundColor at whatever it already holds; the IconsSet
        ' mapping below behaves the same way.
        Select Case mBackColor
            Case "1"
                BackGroundColor = BackgroundType.None
            Case "2"
                BackGroundColor = BackgroundType.Blue
            Case "3"
                BackGroundColor = BackgroundType.Green
        End Select

        mIconsSet = RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "IconsSet")
        If mIconsSet = Nothing Then
            mIconsSet = "1"
        End If
        Select Case mIconsSet
            Case "1"
                IconsSet = IconsSetType.Classic
            Case "2"
                IconsSet = IconsSetType.Careful
            Case "3"
                IconsSet = IconsSetType.Butterfly
        End Select

        mFStyle = RegistryModule.QueryValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "FontStyle")
        If mFStyle = Nothing Then
            mFStyle = "1"
        End If
        ' Bold is the default; any stored value other than "1" selects regular text.
        If mFStyle = "1" Then
            wFont = FontStyle.Bold
        Else
            wFont = FontStyle.Regular
        End If
        ' MyPath must be set before CheckForAbnormalIntervals and InitCal, and before any Data.txt
        ' access.
        MyPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Me.MonthCombo.Items.Clear()
        For scounter = 1 To 12
            ' Each item carries its month number as its ID, which the SelectedIndexChanged handler
            ' copies into MyMonth.
            LItem = New ListItem(MonthName(scounter, False), scounter)
            Me.MonthCombo.Items.Add(LItem)
        Next
        ' These assignments raise the combo and spinner handlers, but Cl is still Nothing here, so
        ' they return without drawing.
        Me.MonthCombo.SelectedIndex = Now.Month - 1
        Me.CmYear.Value = Now.Year
        CheckForAbnormalIntervals()
        InitCal()
    End Sub

    Private Sub FrmCalendar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Reacts to a day rollover since the last activation, including the first one, when
        ' MyCurDay has not yet been set.
        If Not (MyCurDay = Today) Then
            MyCurDay = Today
            Inserting_iDate()
            ProverkaPrav()

        End If
        ' Runs on every activation, so edits made in the home folder are copied in before the sync
        ' file is loaded into the registry.
        CopyFilesFromHomeDir()
        LoadSyncFileValuesToReg()
    End Sub

    Private Sub FrmCalendar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' Paint can arrive before Load has created Cl.
        If Cl Is Nothing Then
            Exit Sub
        Else
            Cl.Refresh(Me.CreateGraphics)
        End If


    End Sub

    Private Sub FrmCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Cl.ClickDate(e.X, e.Y)
        ' A SelectedIndex of -1 means the click hit no day, and nothing happens.
        If Not (Cl.SelectedIndex = -1) Then
            ' A day from a neighbouring month shown on the grid switches to that month. The combo
            ' and spinner handlers then redraw, and no menu opens.
            If (Cl.SelectedItem.wDate.Month <> MonthCombo.SelectedIndex + 1) Then
                Dim mYear As Integer = Cl.SelectedItem.wDate.Year
                Dim mMonth As Integer = Cl.SelectedItem.wDate.Month - 1
                MonthCombo.SelectedIndex = mMonth
                CmYear.Value = mYear
            Else
                'We need to create situational
                'Check the possible cases
                Dim mContextMenu As New ContextMenu
                Dim mItem As New MenuItem

                mItem.Text = "Cycle start date"

                ' The handler is attached only when the check passes; otherwise the item is shown
                ' greyed out.
                If CheckAddPossibility() = True Then
                    AddHandler mItem.Click, AddressOf WriteCycles
                Else
                    mItem.Enabled = False
                End If
                mContextMenu.MenuItems.Add(mItem)

                mItem = New MenuItem
                mItem.Text = "Clear cycle"
                If CheckClearPossibility() = True Then
                    AddHandler mItem.Click, AddressOf ClearCycles
                Else
                    mItem.Enabled = False
                End If
                mContextMenu.MenuItems.Add(mItem)
                mItem = New MenuItem
                mItem.Text = "Text note"
                AddHandler mItem.Click, AddressOf OpenNote

                mContextMenu.MenuItems.Add(mItem)

                ' Clicks to the right of x 200 on the 240-wide calendar open the menu 30 pixels
                ' further left.
                If e.X <= 200 Then
                    mContextMenu.Show(Me, New Point(e.X, e.Y + 5))
                Else
                    mContextMenu.Show(Me, New Point(e.X - 30, e.Y + 5))

                End If
            End If
        End If
    End Sub

    Private Sub MonthCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthCombo.SelectedIndexChanged
        Dim Lbl As ListItem = MonthCombo.SelectedItem
        MyMonth = Lbl.ID
        ' Also fires during Load, before Cl exists, when the month list is filled.
        If Cl Is Nothing Then
            Exit Sub
        Else
            Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
            Cl.Refresh(CreateGraphics)

        End If
    End Sub

    Private Sub Dec_Click() Handles Dec.Click
        ' Wraps from the first month to the last month of the previous year. The spinner change
        ' also raises CmYear_ValueChanged, which redraws once more.
        If MonthCombo.SelectedIndex > 0 Then
            MonthCombo.SelectedIndex -= 1
        Else
            ' MyYear moves first, so when CmYear_ValueChanged runs, the spinner minus MyYear.Year
            ' is 0 and MyYear is not shifted twice.
            MyYear = MyYear.AddYears(-1)
            CmYear.Value -= 1
            MonthCombo.SelectedIndex = 11
        End If
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
    End Sub

    Private Sub Inc_Click() Handles Inc.Click
        ' Mirror of Dec_Click: moving past the last month wraps to the first month of the next
        ' year.
        If MonthCombo.SelectedIndex < 11 Then
            MonthCombo.SelectedIndex += 1
        Else
            MyYear = MyYear.AddYears(1)
            CmYear.Value += 1
            MonthCombo.SelectedIndex = 0
        End If
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
    End Sub

    Private Sub CmYear_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmYear.ValueChanged
        ' Moves MyYear by the difference from the spinner. For example, MyYear in year Y with the
        ' spinner at Y plus 2 adds two years, and a difference of 0 leaves it unchanged.
        MyYear = MyYear.AddYears(System.Convert.ToInt32(CmYear.Value - MyYear.Year))
        If Cl Is Nothing Then
            Exit Sub
        Else
            Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
            Cl.Refresh(CreateGraphics)
        End If
    End Sub

    Private Sub CmYear_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmYear.TextChanged
        ' Same update as the ValueChanged handler, so typing a year applies it before the spinner
        ' commits the value.
        MyYear = MyYear.AddYears(System.Convert.ToInt32(CmYear.Value - MyYear.Year))
        If Cl Is Nothing Then
            Exit Sub
        Else
            Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
            Cl.Refresh(CreateGraphics)
        End If
    End Sub

    Private Sub BtnToday_Click() Handles BtnToday.Click

        ' MyYear takes today's full date, not only its year.
        MyYear = Today
        MonthCombo.SelectedIndex = Today.Month - 1
        CmYear.Value = Today.Year
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
    End Sub
  
    Private Sub InitCal()
        ' Dimensions and position are passed straight to the constructor. Initialize must follow
        ' before any GoToMonth or Refresh call.
        Cl = New ClassCalendar(240, 275, 0, 0)
        Cl.Initialize()

    End Sub
   
    Private Sub ShowLegend()

        Dim legend As New FrmLegend

        legend.ShowDialog()

    End Sub
    Private Structure Notes

        Public wDate As Date
        Public wNote As String

    End Structure
   
    Private Sub OpenNote(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Mynote As New ClassNotes
        ' Loads the selected day's note into Mynote, then writes Mynote.NoteText back for the same
        ' date. The calendar is redrawn and the files are copied out afterwards.
        Mynote.OpenTextNote(Cl.SelectedItem.wDate)

        Mynote.WriteTextNote(Mynote.NoteText, Cl.SelectedItem.wDate)
        Cl.GoToMonth(Convert.ToInt32(CmYear.Value), MonthCombo.SelectedIndex + 1)
        Cl.Refresh(CreateGraphics)
        CopyFilesToHomeDir()
    End Sub
    Private Sub LoadSyncFileValuesToReg()
        Dim SyncFilePath As String = MyPath + "\regsync.txt"
        ' Reads regsync.txt from the application folder and applies its values through
        ' SaveToRegistry.
        Dim regsync As New RegistrySyncro.RegistrySync(SyncFilePath)
        regsync.SaveToRegistry()
        regsync = Nothing

    End Sub
    Private Sub CopyFilesFromHomeDir()
        Dim mydir As String = "\Program Files\Girls Best Friend"
        Dim MyAppPath As String = System.IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' When the executable already runs from the home folder, source and target are the same
        ' and nothing is copied.
        If MyAppPath = mydir Then
            Exit Sub
        End If
        Dim strFiles() As String
        Dim strFileName As String
        If Not (IO.Directory.Exists(mydir)) Then
            IO.Directory.CreateDirectory(mydir)
        End If
        strFiles = IO.Directory.GetFiles(mydir)
        For Each strFileName In strFiles
            ' Only files whose names end in the letters txt are copied. The match is
            ' case-sensitive.
            If Microsoft.VisualBasic.Right(strFileName, 3) = "txt" Then
                ' Rewrites the first occurrence of the home folder path with the application
                ' folder, overwriting any existing copy.
                IO.File.Copy(strFileName, Replace(strFileName, mydir, MyAppPath, 1), True)

            End If
        Next


    End Sub

End Class

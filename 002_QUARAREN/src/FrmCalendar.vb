' Shows a monthly calendar whose month combo and year control stay in step with the displayed
' month. A right-click style menu on a clicked day marks or clears a cycle start date or opens a
' text note. Cycle starts are stored one per line in Data.txt in the startup folder, under a
' header line from General.FormatAttribute; every reader skips that first line, and writers
' rewrite the whole file in sorted order. Colour, icon, font and cycle-length settings come from
' HKLM and fall back to defaults. After each change the handlers call GoToMonth with the combo
' index plus one, then Refresh.
Imports Converter
Imports System.Globalization
Imports System.IO

Public Class FrmCalendar
    ''' <summary>
    ''' InitializeButtons loads its images through this reference; each resource name must match an
    ''' embedded file including its QUARAREN. prefix, or GetManifestResourceStream returns Nothing
    ''' and the Bitmap constructor throws.
    ''' </summary>
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly                             ' Создаем ссылку для доступа к ресурсам сборки

    ''' <summary>
    ''' InitializeButtons must follow InitializeComponent; assigning the WithEvents fields BtnToday,
    ''' Dec and Inc is what attaches their Handles clauses.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Необходимо для поддержки конструктора форм Windows Forms
        InitializeComponent()

        'Добавьте любой код инициализации после вызова InitializeComponent

        InitializeButtons()

    End Sub

    ''' <summary>
    ''' Builds a 20-pixel strip at the top: Dec at x 152 and Inc at 168 (16 wide each), then Today
    ''' at 184 (56 wide), ending at 240, the width given to the calendar in InitCal. Setting Parent
    ''' adds each button to the form.
    ''' </summary>
    Private Sub InitializeButtons()
        Me.BtnToday = New QUARAREN.AdvancedButton
        Me.BtnToday.Bounds = New System.Drawing.Rectangle(184, 0, 56, 20)
        Me.BtnToday.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.totoday.gif"))
        Me.BtnToday.IconOn = New Bitmap(asm.GetManifestResourceStream("QUARAREN.totodayon.gif"))
        Me.BtnToday.Parent = Me
        '
        'Dec
        '
        Me.Dec = New QUARAREN.AdvancedButton
        Me.Dec.Bounds = New System.Drawing.Rectangle(152, 0, 16, 20)
        Me.Dec.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.back.gif"))
        Me.Dec.IconOn = New Bitmap(asm.GetManifestResourceStream("QUARAREN.backon.gif"))
        Me.Dec.Parent = Me
        '
        'Inc
        '
        Me.Inc = New QUARAREN.AdvancedButton
        Me.Inc.Bounds = New System.Drawing.Rectangle(168, 0, 16, 20)
        Me.Inc.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.forward.gif"))
        Me.Inc.IconOn = New Bitmap(asm.GetManifestResourceStream("QUARAREN.forwardon.gif"))

        Me.Inc.Parent = Me
    End Sub

    Private Structure Notes
        Public wDate As Date
        Public wNote As String
    End Structure
    ''' <summary>
    ''' Shared by every registry read in the form; each read opens the key, reads one value and
    ''' closes it again.
    ''' </summary>
    Private MainKey As Microsoft.Win32.RegistryKey
    Private MyRegistry As Microsoft.Win32.Registry
    Private Cl As ClassCalendar

    ''' <summary>
    ''' Decides whether the selected day may become a cycle start. Future days are refused, and with
    ''' no file any past day is allowed. Otherwise the day must be MaxCycle to MinCycle days before
    ''' the earliest start, MinCycle to MaxCycle days after the latest, or inside a gap of at least
    ''' 2*MinCycle, keeping MinCycle from both ends. With defaults and a latest start on March 1,
    ''' days March 23 to April 7 qualify; starts on January 1 and March 1 (59 days apart) also allow
    ''' January 23 to February 7.
    ''' </summary>
    Private Function CheckAddPossibility() As Boolean
        If Cl.SelectedItem.wDate > Today Then Return False

        If Not File.Exists(Application.StartupPath + "\Data.txt") Then Return True

        Dim data() As Date
        Dim i, MaxCycle, MinCycle As Integer
        Dim sr As StreamReader

        Try
            ' A missing key makes GetValue throw; the empty Catch leaves both bounds at 0.
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            MinCycle = MainKey.GetValue("MinCycle")
            MaxCycle = MainKey.GetValue("MaxCycle")
            MainKey.Close()
        Catch ex As Exception
        End Try

        ' An Integer compared with Nothing tests for 0, so a stored zero also falls back to 22 and
        ' 37.
        If MinCycle = Nothing Then MinCycle = 22
        If MaxCycle = Nothing Then MaxCycle = 37

        sr = File.OpenText(Application.StartupPath + "\Data.txt")
        sr.ReadLine()
        Do While sr.Peek() <> -1
            ReDim Preserve data(i)
            data(i) = Converter.DateConverter.DBtoLocale(sr.ReadLine)
            i = i + 1
        Loop
        sr.Close()
        ' A file that holds only its header has no start yet, as with no file.
        If i = 0 Then Return True
        ' Sorting is required because data(0) and data(UBound(data)) are read as the earliest and
        ' latest starts.
        Array.Sort(data) 'сортировка массива
        If Cl.SelectedItem.wDate <= data(0).AddDays(-MinCycle) And Cl.SelectedItem.wDate >= data(0).AddDays(-MaxCycle) Then
            CheckAddPossibility = True
        ElseIf Cl.SelectedItem.wDate >= data(UBound(data)).AddDays(MinCycle) And Cl.SelectedItem.wDate <= data(UBound(data)).AddDays(MaxCycle) Then
            CheckAddPossibility = True
        Else
            CheckAddPossibility = False
        End If

        ' The gap loop can only turn the result on, never off, so a day allowed by the edge
        ' windows stays allowed.
        If UBound(data) >= 1 Then
            For i = 1 To UBound(data)
                If DateDiff(DateInterval.Day, data(i - 1), data(i)) >= MinCycle * 2 And Cl.SelectedItem.wDate >= data(i - 1).AddDays(MinCycle) And Cl.SelectedItem.wDate <= data(i).AddDays(-MinCycle) Then
                    CheckAddPossibility = True
                    Exit For
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Enables "Clear cycle" only when the selected day exactly equals a stored start; with no file
    ''' it returns False.
    ''' </summary>
    Private Function CheckClearPossibility() As Boolean
        If Not File.Exists(Application.StartupPath + "\Data.txt") Then Return False

        Dim data(-1) As Date
        Dim i As Integer

        Dim sr As StreamReader = File.OpenText(Application.StartupPath + "\Data.txt")
        sr.ReadLine()
        Do While sr.Peek <> -1
            ReDim Preserve data(i)
            data(i) = Converter.DateConverter.DBtoLocale(sr.ReadLine)
            i = i + 1
        Loop
        sr.Close()

        Array.Sort(data)
        For i = 0 To UBound(data)
            If Cl.SelectedItem.wDate = data(i) Then
                CheckClearPossibility = True
                Exit For
            Else
                CheckClearPossibility = False
            End If
        Next
    End Function
    ''' <summary>
    ''' Appends the selected day, reads every date back, sorts, deletes Data.txt and writes the
    ''' header plus all dates again. A file holding March 1 that gains January 5 ends as January 5,
    ''' March 1.
    ''' </summary>
    Private Sub WriteCycles(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Обработчик для пункта меню "Начало цикла"
        Dim i As Integer = 0

        ' The header goes in first on a new file so that the header-skipping readers do not drop
        ' the first date.
        If Not File.Exists(Application.StartupPath + "\Data.txt") Then
            Dim fs As StreamWriter = File.AppendText(Application.StartupPath + "\Data.txt")
            fs.WriteLine(General.FormatAttribute)
            fs.Close()
        End If

        Dim fs1 As StreamWriter = File.AppendText(Application.StartupPath + "\Data.txt")
        fs1.WriteLine(Converter.DateConverter.LocaleToDB(Cl.SelectedItem.wDate))
        fs1.Close()

        Dim data() As Date
        Dim s As String
        Dim sr As StreamReader

        sr = File.OpenText(Application.StartupPath + "\Data.txt")
        sr.ReadLine()
        Do While sr.Peek() <> -1
            i = i + 1
            s = sr.ReadLine
            ReDim Preserve data(i - 1)
            data(i - 1) = Converter.DateConverter.DBtoLocale(s)
        Loop
        sr.Close()
        Array.Sort(data) 'сортировка массива
        ' Between the delete and the new AppendText the file does not exist.
        File.Delete(Application.StartupPath + "\Data.txt") 'удаляем файл
        fs1 = File.AppendText(Application.StartupPath + "\Data.txt") 'создаем новый
        fs1.WriteLine(General.FormatAttribute)

        For i = 0 To UBound(data)
            fs1.WriteLine(Converter.DateConverter.LocaleToDB(data(i)))
        Next i

        fs1.Close()
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub


    ''' <summary>
    ''' Keeps every stored date except the selected one, deletes Data.txt, and writes it again only
    ''' if a date remains. When the last start is removed the file stays deleted, so
    ''' CheckAddPossibility later allows any past day. The array is grown one slot ahead of i, which
    ''' is why the write loop stops at UBound(data) - 1.
    ''' </summary>
    Private Sub ClearCycles(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Обработчик для пункта меню "Очистить цикл"
        Dim i As Integer = 0
        Dim data() As Date
        If File.Exists(Application.StartupPath + "\Data.txt") Then
            ReDim Preserve data(0)
            Dim sr As StreamReader = File.OpenText(Application.StartupPath + "\Data.txt")
            sr.ReadLine()

            Do While sr.Peek <> -1
                Dim s As String = sr.ReadLine
                If Converter.DateConverter.DBtoLocale(s) <> Cl.SelectedItem.wDate Then
                    ReDim Preserve data(i + 1)
                    data(i) = Converter.DateConverter.DBtoLocale(s)
                    i += 1
                End If
            Loop

            sr.Close()
            File.Delete(Application.StartupPath + "\Data.txt") 'удаляем файл

            If i <> 0 Then

                Dim fs1 As StreamWriter = File.AppendText(Application.StartupPath + "\Data.txt")
                fs1.WriteLine(General.FormatAttribute)
                For i = 0 To UBound(data) - 1
                    fs1.WriteLine(Converter.DateConverter.LocaleToDB(data(i)))
                Next i
                fs1.Close()
            End If
        End If

        ' Called after the stored dates change, as in FrmCalendar_Load.
        General.CheckForAbnormalIntervals()
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' Opens FrmInfo modally. If a cycle was picked there, LVcycStr is parsed with the current
    ''' culture and the form jumps to its month; if only notes changed, the same month is redrawn.
    ''' Setting CmYear and MonthCombo already fires their own redraw handlers before the explicit
    ''' one.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim ResultDialog As QUARAREN.FrmInfo = New FrmInfo
        Dim myCI As CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        ResultDialog.ShowDialog()

        If ResultDialog.CycleSelect = True Then
            CmYear.Value = Convert.ToDateTime(ResultDialog.LVcycStr, myCI).Year
            MonthCombo.SelectedIndex = Convert.ToDateTime(ResultDialog.LVcycStr, myCI).Month - 1
            Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
            Cl.Refresh(Me.CreateGraphics())
        ElseIf ResultDialog.NotesChanged = True Then
            Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
            Cl.Refresh(Me.CreateGraphics())
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ShowLegend()
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim ResultDialog As QUARAREN.FrmAbout = New FrmAbout()
        ResultDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Redraws after the dialog closes whatever its result, calling PlacePics first so any changed
    ''' options show.
    ''' </summary>
    Private Sub MenuItemOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemOptions.Click
        Dim ResultDialog As QUARAREN.FrmOptions = New FrmOptions()
        ResultDialog.ShowDialog()
        Cl.PlacePics()
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' The path is wrapped in quotes so a startup folder containing spaces reaches xdg-open as one
    ''' argument.
    ''' </summary>
    Private Sub MenuItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelp.Click
        ' Mono's shell execute hands no document to an opener, so the desktop's opener is started.
        System.Diagnostics.Process.Start("xdg-open", """" & IO.Path.Combine(Application.StartupPath, "quararen.chm") & """")
    End Sub

    ''' <summary>
    ''' Settings are copied into General before InitCal builds the calendar. MonthCombo and CmYear
    ''' are set while the calendar object is still Nothing, so their change handlers return early
    ''' and the first drawing happens only after InitCal.
    ''' </summary>
    Private Sub FrmCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddToAS_autorun()

        Dim LocalBackColor, LocalIconsSet, LocalFontStyle As String

        Try
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            ' If the key cannot be opened, the exception leaves the string Nothing and the default
            ' applies. If the key exists but lacks the value, CInt yields 0, stored as "0", which
            ' matches no Case and leaves BackGroundColor as it was.
            LocalBackColor = CInt(MainKey.GetValue("BackColor"))
            MainKey.Close()
        Catch ex As Exception
        End Try

        ' Blue is the background when no setting could be read.
        If LocalBackColor = Nothing Then LocalBackColor = "2"
        Select Case LocalBackColor
            Case "1" 'White
                General.BackGroundColor = General.BackgroundType.None

            Case "2" 'Blue
                General.BackGroundColor = General.BackgroundType.Blue

            Case "3" 'Green
                General.BackGroundColor = General.BackgroundType.Green

        End Select

        Try
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            LocalIconsSet = CInt(MainKey.GetValue("IconsSet"))
            MainKey.Close()
        Catch ex As Exception
        End Try

        ' Classic icons are the default when no setting could be read.
        If LocalIconsSet = Nothing Then LocalIconsSet = "1"
        Select Case LocalIconsSet
            Case "1" 'Classic
                General.IconsSet = General.IconsSetType.Classic

            Case "2" 'Сareful
                General.IconsSet = General.IconsSetType.Careful

            Case "3" 'Butterfly
                General.IconsSet = General.IconsSetType.Butterfly
        End Select

        Try
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            LocalFontStyle = CInt(MainKey.GetValue("FontStyle"))
            MainKey.Close()
        Catch ex As Exception
        End Try
        If LocalFontStyle = Nothing Then LocalFontStyle = "1"
        ' Only "1" gives bold; every other value, including "0", gives regular.
        If LocalFontStyle = "1" Then
            General.wFont = FontStyle.Bold
        Else
            General.wFont = FontStyle.Regular
        End If

        ' Each item carries its 1-based month number as ID, which MonthCombo_SelectedIndexChanged
        ' copies into General.MyMonth.
        MonthCombo.Items.Clear()
        Dim I As Integer
        For I = 1 To 12
            Dim lstItem As New ListItem(MonthName(I, False), I)
            MonthCombo.Items.Add(lstItem)
        Next

        MonthCombo.SelectedIndex = Now.Month - 1
        CmYear.Value = Now.Year

        General.CheckForAbnormalIntervals()

        InitCal()
    End Sub

    ''' <summary>
    ''' On the first activation after the date has moved on, the current day is updated and the
    ''' General routines run once for it. The regsync.txt values are pushed to the registry on every
    ''' activation.
    ''' </summary>
    Private Sub FrmCalendar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Проверяем - если индикаторный лист не принадлежит сегодняшнему дню то
        If General.MyCurDay <> Today Then
            General.MyCurDay = Today ' Текущий лист индикатора = Сегодня
            General.Inserting_iDate() 'Добавляем Текущую дату в массив Прав
            General.ProverkaPrav()
        End If
        LoadSyncFileValuesToReg()
    End Sub

    ''' <summary>
    ''' Does nothing before InitCal; draws with a new Graphics from CreateGraphics instead of
    ''' e.Graphics.
    ''' </summary>
    Private Sub FrmCalendar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If Cl Is Nothing Then Exit Sub
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' When a day is hit (SelectedIndex not -1) and it belongs to another month, the form switches
    ''' to that month. Otherwise it shows a menu of three entries for that day.
    ''' </summary>
    Private Sub FrmCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Cl.ClickDate(e.X, e.Y)

        If Cl.SelectedIndex <> -1 Then

            If Cl.SelectedItem.wDate.Month <> (MonthCombo.SelectedIndex + 1) Then
                Dim year, month As Integer
                year = Cl.SelectedItem.wDate.Year
                month = Cl.SelectedItem.wDate.Month - 1
                ' Setting MonthCombo and then CmYear each fires a handler that redraws, so no
                ' explicit redraw follows.
                MonthCombo.SelectedIndex = month
                CmYear.Value = year

            Else

                Dim m As New ContextMenu
                Dim miAdd As New MenuItem

                ' Меню для добавления цикла

                miAdd.Text = "Cycle start date"
                ' An entry that fails its check is shown disabled rather than left out, and gets
                ' no handler.
                If CheckAddPossibility() Then
                    AddHandler miAdd.Click, AddressOf WriteCycles
                Else
                    miAdd.Enabled = False
                End If
                m.MenuItems.Add(miAdd)


                miAdd = New MenuItem
                miAdd.Text = "Clear cycle"
                If CheckClearPossibility() Then
                    AddHandler miAdd.Click, AddressOf ClearCycles
                Else
                    miAdd.Enabled = False
                End If
                m.MenuItems.Add(miAdd)

                miAdd = New MenuItem
                miAdd.Text = "Text note"
                AddHandler miAdd.Click, AddressOf OpenNote
                m.MenuItems.Add(miAdd)

                ' Clicks right of x 200 on the 240-wide calendar move the menu 30 pixels left so
                ' it stays near the form.
                If e.X <= 200 Then
                    m.Show(Me, New Point(e.X, e.Y + 5))
                Else
                    m.Show(Me, New Point(e.X - 30, e.Y + 5))
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Runs while Load fills the combo; the Nothing check stops drawing before InitCal.
    ''' </summary>
    Private Sub MonthCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthCombo.SelectedIndexChanged

        Dim L As ListItem = MonthCombo.SelectedItem
        General.MyMonth = L.ID
        If Cl Is Nothing Then Exit Sub
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())

    End Sub

    ''' <summary>
    ''' Going back from January selects December and lowers the year. MyYear is shifted first, so
    ''' the CmYear_ValueChanged fired next computes a difference of 0 and leaves it unchanged.
    ''' </summary>
    Private Sub Dec_Click() Handles Dec.Click
        If MonthCombo.SelectedIndex > 0 Then
            MonthCombo.SelectedIndex -= 1
        Else
            General.MyYear = General.MyYear.AddYears(-1)
            CmYear.Value -= 1
            MonthCombo.SelectedIndex = 11
        End If
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' Mirrors Dec_Click: going forward from December selects January of the next year.
    ''' </summary>
    Private Sub Inc_Click() Handles Inc.Click
        If MonthCombo.SelectedIndex < 11 Then
            MonthCombo.SelectedIndex += 1
        Else
            General.MyYear = General.MyYear.AddYears(1)
            CmYear.Value += 1
            MonthCombo.SelectedIndex = 0
        End If
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())

    End Sub

    ''' <summary>
    ''' MyYear is moved by the year difference so its month and day are kept; AddYears turns
    ''' February 29 into February 28 in a non-leap year.
    ''' </summary>
    Private Sub CmYear_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmYear.ValueChanged

        General.MyYear = General.MyYear.AddYears(CmYear.Value - General.MyYear.Year)
        If Cl Is Nothing Then Exit Sub
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' Repeats the ValueChanged logic for typed text, so a typed year takes effect before the value
    ''' is committed.
    ''' </summary>
    Private Sub CmYear_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmYear.TextChanged

        General.MyYear = General.MyYear.AddYears(CmYear.Value - General.MyYear.Year)
        If Cl Is Nothing Then Exit Sub
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())

    End Sub
    Private Sub BtnToday_Click() Handles BtnToday.Click
        General.MyYear = Today
        MonthCombo.SelectedIndex = Today.Month - 1
        CmYear.Value = Today.Year
        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub
    ''' <summary>
    ''' Creates a 240 by 275 calendar at the form's top-left; Initialize must run before any
    ''' GoToMonth or Refresh call.
    ''' </summary>
    Private Sub InitCal()
        Cl = New ClassCalendar(240, 275, 0, 0)
        Cl.Initialize()
    End Sub

    Private Sub ShowLegend()
        Dim ResultDialog As QUARAREN.FrmLegend = New FrmLegend
        ResultDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the note for the selected day, writes back whatever NoteText holds afterwards, and
    ''' then redraws the month.
    ''' </summary>
    Private Sub OpenNote(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Обработчик для пункта меню "Заметка"

        Dim Notes As General.ClassNotes = New General.ClassNotes

        Notes.OpenTextNote(Cl.SelectedItem.wDate) 'открываем заметку
        Notes.WriteTextNote(Notes.NoteText, Cl.SelectedItem.wDate)

        Cl.GoToMonth(CmYear.Value, MonthCombo.SelectedIndex + 1)
        Cl.Refresh(Me.CreateGraphics())
    End Sub

    ''' <summary>
    ''' Acts only when the AutoStartOnConnect key exists. Through RAPI it removes the first entry
    ''' matching gbfsync.exe and then adds the copy in the startup folder, so repeated starts keep
    ''' one entry. The Exit For also keeps the loop from continuing over a list it has just changed.
    ''' In the pattern the dot matches any character.
    ''' </summary>
    Private Sub AddToAS_autorun()
        ' Программа проверяет наличие параметра SOFTWARE\Microsoft\Windows CE Services\AutoStartOnConnect
        ' Если параметр есть прогрмма проверяет наличие AS строки в параметре
        ' Если ее нет - она добавляется

        MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows CE Services\AutoStartOnConnect", False)
        If IsNothing(MainKey) Then Exit Sub
        MainKey.Close()
        Dim rapi As OpenNETCF.Desktop.Communication.RAPI = New OpenNETCF.Desktop.Communication.RAPI
        Dim keyvalue As String

        For Each keyvalue In rapi.ActiveSync.AutoStartOnConnect
            If System.Text.RegularExpressions.Regex.IsMatch(keyvalue, "gbfsync.exe") Then
                rapi.ActiveSync.AutoStartOnConnect.Remove(keyvalue)
                Exit For
            End If
        Next

        rapi.ActiveSync.AutoStartOnConnect.Add(Application.StartupPath + "\gbfsync.exe")

    End Sub
    ''' <summary>
    ''' Reads regsync.txt from the startup folder and writes its values into the registry;
    ''' FrmCalendar_Activated calls this on every activation.
    ''' </summary>
    Private Sub LoadSyncFileValuesToReg()
        'Загружает из файла regsync.txt значения в реестр 
        Dim location As String = Application.StartupPath + "\regsync.txt"

        Dim regSync As QUARAREN.RegistrySyncro.RegistrySync = New QUARAREN.RegistrySyncro.RegistrySync(location)
        regSync.SaveToRegistry()
        regSync = Nothing
    End Sub

    ''' <summary>
    ''' Starts the sync tool from the startup folder, the same path that AddToAS_autorun registers.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        System.Diagnostics.Process.Start(Application.StartupPath + "\gbfsync.exe")
    End Sub
End Class

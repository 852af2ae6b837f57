Imports System.Reflection

''' <summary>
''' Drives the programs' windows as a user does. A call that opens a modal window or a menu waits
''' there; a timer, which that wait keeps running, answers it.
''' </summary>
Public Module Ui
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly

    ''' <summary>"caption: text" of each message box that Run has closed.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' Runs action. Each window that it opens is handed to answer, when given, until answer
    ''' returns True; a message box that answer leaves is recorded in Messages and closed with its
    ''' first button (OK, or Yes).
    ''' </summary>
    Public Sub Run(ByVal action As Action, Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        Dim known As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim started As Date = Now
        Dim timer As New Timer()
        timer.Interval = 20
        AddHandler timer.Tick, Sub() AnswerForms(known, answer, Now - started > TimeSpan.FromSeconds(30))
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub

    Private Sub AnswerForms(ByVal known As List(Of Form), ByVal answer As Func(Of Form, Boolean), ByVal late As Boolean)
        Dim shown As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible And Not known.Contains(f)).ToList()
        ' Message boxes go first: the window under one may not have finished loading.
        If shown.Exists(Function(f) f.GetType().Name = "MessageBoxForm") Then shown.RemoveAll(Function(f) f.GetType().Name <> "MessageBoxForm")
        For Each f As Form In shown
            ' Known while it is answered. A timer does not tick again while it is busy, so a
            ' window that the answer opens in turn is answered by a timer of its own.
            known.Add(f)
            Dim taken As Boolean
            If Not answer Is Nothing Then Run(Sub() taken = answer(f), answer)
            If taken Then Continue For
            Dim firstButton As Button = f.Controls.OfType(Of Button)().FirstOrDefault()
            If f.GetType().Name = "MessageBoxForm" And Not firstButton Is Nothing Then
                Messages.Add(f.Text & ": " & CStr(Member(f, "msgbox_text")))
                firstButton.PerformClick()
            ElseIf late Then
                Messages.Add("unanswered: " & f.Text)
                f.Close()
            Else
                known.Remove(f)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the program's main form as its start does (Application.Run), on a thread of its own,
    ''' and calls whenRunning once its message loop runs; the form is closed afterwards if it is
    ''' still open. For a call that ends the program (Application.Exit).
    ''' </summary>
    Public Sub RunProgram(ByVal form As Form, ByVal whenRunning As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Dim timer As New Timer()
                                               timer.Interval = 20
                                               AddHandler timer.Tick, Sub()
                                                                          timer.Dispose()
                                                                          Try
                                                                              whenRunning()
                                                                          Catch ex As Exception
                                                                              failure = ex
                                                                          End Try
                                                                          If Not form.IsDisposed Then form.Close()
                                                                      End Sub
                                               timer.Start()
                                               Application.Run(form)
                                           End Sub)
        thread.Start()
        thread.Join()
        If Not failure Is Nothing Then Throw failure
    End Sub

    ''' <summary>
    ''' Runs action with a program of that name first on the search path, one that records its
    ''' arguments; gives them, once it has run (Nothing after 20 seconds without).
    ''' </summary>
    Public Function Started(ByVal program As String, ByVal action As Action) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim record As String = IO.Path.Combine(folder, "arguments")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, program), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & record & """" & vbLf)
        Process.Start("chmod", "+x """ & IO.Path.Combine(folder, program) & """").WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & ":" & searchPath)
        Try
            action()
            Dim until As Date = Now.AddSeconds(20)
            Do Until IO.File.Exists(record) Or Now > until
                Threading.Thread.Sleep(100)
            Loop
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
        If Not IO.File.Exists(record) Then Return Nothing
        Return IO.File.ReadAllText(record).Trim()
    End Function

    ''' <summary>The colours of a picture, without alpha.</summary>
    Public Function Colours(ByVal picture As Bitmap) As HashSet(Of Integer)
        Colours = New HashSet(Of Integer)
        For x As Integer = 0 To picture.Width - 1
            For y As Integer = 0 To picture.Height - 1
                Colours.Add(picture.GetPixel(x, y).ToArgb() And &HFFFFFF)
            Next
        Next
    End Function

    ''' <summary>Calls a method that the program calls itself, such as an event handler.</summary>
    Public Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = target.GetType()
        Do Until Not t.GetMethod(name, Members) Is Nothing
            t = t.BaseType
        Loop
        Try
            Return t.GetMethod(name, Members).Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Clicks a control of the program, as the mouse does.</summary>
    Public Sub Click(ByVal control As Control)
        Invoke(control, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>The text of each row of a list, its columns parted by spaces.</summary>
    Public Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>The value of a field or property, whatever its access.</summary>
    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        Do
            Dim p As PropertyInfo = t.GetProperty(name, Members)
            If Not p Is Nothing Then Return p.GetValue(target, Nothing)
            Dim f As FieldInfo = t.GetField(name, Members)
            If Not f Is Nothing Then Return f.GetValue(target)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>Shows the month of day through the calendar's year box and month list.</summary>
    Public Sub ShowMonth(ByVal calendar As Form, ByVal day As Date)
        CType(Member(calendar, "CmYear"), NumericUpDown).Value = day.Year
        CType(Member(calendar, "MonthCombo"), ComboBox).SelectedIndex = day.Month - 1
    End Sub

    ''' <summary>The first day of the month that the calendar's grid shows.</summary>
    Public Function ShownMonth(ByVal calendar As Form) As Date
        ' The 16th cell always lies in the shown month.
        Dim day As Date = CType(Member(Member(calendar, "Cl"), "Squares"), Array).GetValue(15).wDate
        Return New Date(day.Year, day.Month, 1)
    End Function

    ''' <summary>Where the grid of the shown month writes the number of day.</summary>
    Public Function Cell(ByVal calendar As Form, ByVal day As Date) As Point
        Dim first As Date = ShownMonth(calendar)
        Dim i As Integer = (day - first.AddDays(-((first.DayOfWeek + 6) Mod 7))).Days
        Return New Point(40 + 26 * (i Mod 7), 52 + 26 * (i \ 7))
    End Function

    ''' <summary>
    ''' The marks that the calendar draws on day, after showing its month: each is told by the
    ''' colour of its placeholder picture at a point that the day number leaves free.
    ''' </summary>
    Public Function Marks(ByVal calendar As Form, ByVal day As Date) As String
        ShowMonth(calendar, day)
        Dim c As Point = Cell(calendar, day)
        Dim grid As Bitmap = Member(Member(calendar, "Cl"), "_RectAll")
        Dim found As New List(Of String)
        For Each m As Object() In New Object()() {
                New Object() {"menstruation", 14, -7, &HD03030}, New Object() {"fertile", 18, -7, &H3060D0},
                New Object() {"menstruation forecast", -3, 10, &HF090A0}, New Object() {"fertile forecast", -3, 10, &H90C0F0},
                New Object() {"today", 18, 16, &H30A030}, New Object() {"note", -7, 4, &HE0C000}}
            If (grid.GetPixel(c.X + m(1), c.Y + m(2)).ToArgb() And &HFFFFFF) = m(3) Then found.Add(m(0))
        Next
        Return String.Join(",", found)
    End Function

    ''' <summary>Clicks day in the calendar's grid; gives the menu that opens, closed again, or Nothing.</summary>
    Public Function DayMenu(ByVal calendar As Form, ByVal day As Date) As Menu
        Dim c As Point = Cell(calendar, day)
        Dim menu As Menu = Nothing
        ' The menu's own message loop runs no timer, so a thread of its own waits for the menu and
        ' has the calendar's thread close it.
        Dim done As Boolean
        Dim watcher As New Threading.Thread(Sub()
                                                Do Until done Or Not Member(calendar, "ActiveTracker") Is Nothing
                                                    Threading.Thread.Sleep(20)
                                                Loop
                                                If done Then Return
                                                calendar.BeginInvoke(New MethodInvoker(Sub()
                                                                                           Dim tracker As Object = Member(calendar, "ActiveTracker")
                                                                                           menu = Member(tracker, "TopMenu")
                                                                                           Invoke(tracker, "Deactivate")
                                                                                       End Sub))
                                            End Sub)
        watcher.Start()
        Try
            Invoke(calendar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, c.X + 4, c.Y + 4, 0))
        Finally
            done = True
            watcher.Join()
        End Try
        Return menu
    End Function

    ''' <summary>The item of a menu that has that text.</summary>
    Public Function Item(ByVal menu As Menu, ByVal text As String) As MenuItem
        Return menu.MenuItems.Cast(Of MenuItem)().First(Function(i) i.Text = text)
    End Function
End Module

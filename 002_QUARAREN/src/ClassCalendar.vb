' Builds a six-week, Monday-first month grid and paints it into an off-screen bitmap, marking
' recorded and predicted bleeding days, ovulation windows, note days and today. ReadingDS loads
' cycle starts from Data.txt into shared General fields (MyLoadDate, n, LastCycleDate,
' AverageCycle, OvulBeg, MenstPer). PlaceSquares fixes the 42 cell positions, PlaceDays gives each
' cell its date, type and note flag, DrawCalendar renders the bitmap, and Refresh copies it to a
' form. Initialize must run before GoToMonth, because it loads the icons and allocates Squares,
' which PlaceDays and DrawCalendar index. ClickDate maps a point to a cell index that
' SelectedIndex and SelectedItem read back.
Imports Converter

Public Class ClassCalendar

    ''' <summary>
    ''' One grid cell: Location is the point where its day number is drawn, and icons and the click
    ''' box are placed relative to it; Type picks which icon DrawCalendar draws.
    ''' </summary>
    Public Structure DayItem
        Public Location As Point
        Public wDate As Date
        Public Type As DayType
        Public Note As Boolean
    End Structure

    ''' <summary>
    ''' Bleeding is the zero member, so a default DayItem reads as Bleeding.
    ''' </summary>
    Public Enum DayType
        Bleeding
        Ovulation
        BleedingPrev
        OvulationPrev
        NoType
    End Enum

    ''' <summary>
    ''' X_move and Y_move are per-icon-set pixel offsets that DrawCalendar adds to the cell
    ''' position, because the sets' images differ in size and anchor.
    ''' </summary>
    Private Structure ThemePic
        Public Icon As Bitmap
        Public X_move As Integer
        Public Y_move As Integer
    End Structure

    Private imAttr As System.Drawing.Imaging.ImageAttributes
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
    Private PicToday, PicNote As Bitmap
    Private ThIconM, ThIconO As ThemePic, ThIconMP, ThIconOP As ThemePic
    Private PicBack As Bitmap
    ''' <summary>
    ''' Always 42 entries after PlaceSquares (indices 0 to 41), six rows of seven, row-major from
    ''' the Monday that starts the grid.
    ''' </summary>
    Private Squares() As DayItem
    ''' <summary>
    ''' Filled by PopulateCycles with every start date in Data.txt, in file order, whatever month is
    ''' shown.
    ''' </summary>
    Private Cycles() As Date
    ''' <summary>
    ''' Note dates from notes.txt; PlaceDays sets Note on a cell whose date equals one of them.
    ''' </summary>
    Private NotesArr() As Date
    Private _RectAll As Bitmap
    Private Left, Top, Width, Height As Integer
    ''' <summary>
    ''' Index into Squares of the last clicked cell, or -1 when the click hit no cell; it is 0 until
    ''' the first click.
    ''' </summary>
    Private SelItem As Integer
    Private DaysBefNextCycle As Integer

    Public Sub New(ByVal wWidth As Integer, ByVal wHeight As Integer, ByVal wTop As Integer, ByVal wLeft As Integer)
        ' The calendar is drawn at Left, Top on this bitmap, in the form's own coordinates, the
        ' ones ClickDate compares with; Refresh copies it to the form's corner.
        _RectAll = New Bitmap(wLeft + wWidth, wTop + wHeight)
        Height = wHeight : Width = wWidth : Left = wLeft : Top = wTop
    End Sub

    ''' <summary>
    ''' The order matters: icons before drawing, data before day types, and PlaceSquares before
    ''' PlaceDays, since PlaceDays writes into the Squares array that PlaceSquares allocates.
    ''' </summary>
    Public Sub Initialize()
        PlacePics()
        ReadingDS()
        PopulateCycles(Now.Year, Now.Month)
        PlaceSquares()
        PlaceDays(Now.Year, Now.Month)
        DrawCalendar(Now.Year, Now.Month)
    End Sub

    ''' <summary>
    ''' The first line of Data.txt is a header and is skipped; each later line is one start date in
    ''' the format DateConverter.DBtoLocale reads.
    ''' </summary>
    Private Sub PopulateCycles(ByVal wYear As Integer, ByVal wMonth As Integer)
        Cycles = New Date() {}
        With New Date(wYear, wMonth, 1)
            ' DayOfWeek counts Sunday as 0; mapping it to 7 makes the offset Monday-based. A month
            ' starting on Wednesday gives wDay = 3, so the grid begins two days earlier; one
            ' starting on Sunday goes back six days.
            Dim wDay As Integer = .DayOfWeek
            If wDay = 0 Then wDay = 7
            Dim wFirstDay As Date = .AddDays(-(wDay - 1))
            Dim wLastDay As Date = wFirstDay.AddDays(41)
            Dim wDayArr As Integer
            If IO.File.Exists(Application.StartupPath & "\Data.txt") Then
                Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\Data.txt")
                sr.ReadLine()
                Dim tDate As Date
                Do While sr.Peek <> -1
                    tDate = DateConverter.DBtoLocale(sr.ReadLine)
                    ReDim Preserve Cycles(wDayArr)
                    Cycles(wDayArr) = tDate
                    wDayArr += 1
                Loop
                sr.Close()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Public so a settings change can reload the images; they show only after the next
    ''' DrawCalendar. A BackGroundColor or IconsSet value matching no Case leaves the earlier
    ''' bitmaps in place.
    ''' </summary>
    Public Sub PlacePics()
        Select Case General.BackGroundColor
            Case General.BackgroundType.Blue : PicBack = New Bitmap(asm.GetManifestResourceStream("QUARAREN.Back4.gif"))
            Case General.BackgroundType.Green : PicBack = New Bitmap(asm.GetManifestResourceStream("QUARAREN.back3.gif"))
            Case General.BackgroundType.None : PicBack = Nothing
        End Select
        Select Case General.IconsSet
            Case General.IconsSetType.Classic
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.Romashka.gif"))
                ThIconM.X_move = 0 : ThIconM.Y_move = 0
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.Coeur.gif"))
                ThIconO.X_move = 0 : ThIconO.Y_move = 0
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.PredRed.gif"))
                ThIconMP.X_move = 0 : ThIconMP.Y_move = 0
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.PredBlue.gif"))
                ThIconOP.X_move = 0 : ThIconOP.Y_move = 0
            Case General.IconsSetType.Careful
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.mens_car.gif"))
                ThIconM.X_move = 5 : ThIconM.Y_move = 0
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.ovul_car.gif"))
                ThIconO.X_move = 5 : ThIconO.Y_move = 0
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.mens_pred_car.gif"))
                ThIconMP.X_move = 11 : ThIconMP.Y_move = -6
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.ovul_pred_car.gif"))
                ThIconOP.X_move = 11 : ThIconOP.Y_move = -6
            Case General.IconsSetType.Butterfly
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.mens_butter.gif"))
                ThIconM.X_move = 5 : ThIconM.Y_move = -2
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.ovul_butter.gif"))
                ThIconO.X_move = 5 : ThIconO.Y_move = -2
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.mens_pred_butter.gif"))
                ThIconMP.X_move = 11 : ThIconMP.Y_move = -8
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("QUARAREN.ovul_pred_butter.gif"))
                ThIconOP.X_move = 11 : ThIconOP.Y_move = -8
        End Select
        PicToday = New Bitmap(asm.GetManifestResourceStream("QUARAREN.Today.gif"))
        PicNote = New Bitmap(asm.GetManifestResourceStream("QUARAREN.note.gif"))
    End Sub

    ''' <summary>
    ''' Cells start at (Left + 40, Top + 52) and step 26 pixels both ways, so index 7 sits at (Left
    ''' + 40, Top + 78) and index 41 at (Left + 196, Top + 182).
    ''' </summary>
    Private Sub PlaceSquares()
        Dim wPoint As Point : wPoint.X = Left + 40 : wPoint.Y = Top + 52
        Dim wX, wY As Integer : wX = 0 : wY = 0
        Do
            wX += 1
            ' The eighth cell of a row wraps: back to the first column and down one row. The first
            ' cell of each row takes no horizontal step.
            If wX > 7 Then
                wX = 1 : wPoint.X = Left + 40 : wPoint.Y += 26
            ElseIf wX > 1 Then
                wPoint.X += 26
            End If
            ReDim Preserve Squares(wY)
            Squares(wY).Location = New Point(wPoint.X, wPoint.Y)
            wY += 1
        Loop Until wY > 41
    End Sub

    ''' <summary>
    ''' The first line of notes.txt is a header and is skipped. With only the header, NotesArr keeps
    ''' its single default-date element.
    ''' </summary>
    Private Sub PopulateNotes()
        Dim s1 As String = "-&nbsp-"
        ReDim NotesArr(0)
        Dim wc As Integer
        Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\notes.txt")
        Dim s As String = sr.ReadLine
        Do While sr.Peek() <> -1
            s = sr.ReadLine
            ReDim Preserve NotesArr(wc)
            ' The date is the text before the first "-&nbsp-" on each line, so every line after
            ' the header must contain that separator.
            NotesArr(wc) = DateConverter.DBtoLocale(Microsoft.VisualBasic.Left(s, InStr(s, s1, CompareMethod.Binary) - 1))
            wc += 1
        Loop
        sr.Close()
    End Sub

    ''' <summary>
    ''' Each of the 42 cells gets its date, starting from the Monday on or before the first of the
    ''' month, plus a day type from the shared cycle data and a note flag.
    ''' </summary>
    Private Sub PlaceDays(ByVal wYear As Integer, ByVal wMonth As Integer)
        With New Date(wYear, wMonth, 1)
            Dim wDay As Integer = .DayOfWeek
            If wDay = 0 Then wDay = 7
            Dim wFirstDay As Date = .AddDays(-(wDay - 1))
            Dim i, j, MyLength As Integer
            ReDim NotesArr(0)
            If IO.File.Exists(Application.StartupPath & "\notes.txt") Then
                PopulateNotes()
                MyLength = UBound(NotesArr)
                For i = 0 To MyLength
                    If Squares(j).wDate = NotesArr(i) Then Squares(j).Note = True
                Next
            End If
            ' wFirstDay moves one day per cell, so inside the loop it is the date of cell j.
            For j = 0 To 41
                Squares(j).Type = DayType.NoType : Squares(j).Note = False
                ' Transition is the number of whole average cycles from the last recorded start to
                ' this cell. With AverageCycle 28 and a cell 60 days later it is 2, so the
                ' predicted start is 56 days after the last one.
                Transition = DateDiff(DateInterval.Day, General.LastCycleDate, wFirstDay) \ General.AverageCycle
                ' With no start data every cell stays NoType and only dates and notes are set.
                If Not General.NoFile Then
                    If wFirstDay > General.LastCycleDate Then
                        If General.Transition >= 1 Then
                            General.MyPredictLastCycleDate = General.LastCycleDate.AddDays(General.AverageCycle * General.Transition)
                        Else
                            General.MyPredictLastCycleDate = General.LastCycleDate.AddDays(General.AverageCycle)
                        End If
                    Else
                        General.MyPredictLastCycleDate = General.LastCycleDate.AddDays(General.AverageCycle)
                    End If
                    ' Recorded bleeding covers MenstPer days from each stored start. Predicted
                    ' bleeding covers MenstPer days from the predicted start. Predicted ovulation
                    ' spans seven days centred AverageCycle - OvulBeg days after it; with 28 and
                    ' 14 that is days 11 to 17.
                    For i = 0 To General.n
                        If wFirstDay >= General.MyLoadDate(i).Date And wFirstDay <= General.MyLoadDate(i).Date.AddDays(General.MenstPer - 1) Then
                            Squares(j).Type = DayType.Bleeding
                        Else
                            If wFirstDay >= General.MyPredictLastCycleDate.Date And wFirstDay <= General.MyPredictLastCycleDate.Date.AddDays(General.MenstPer - 1) Then
                                Squares(j).Type = DayType.BleedingPrev
                            Else
                                If wFirstDay >= General.MyPredictLastCycleDate.AddDays(General.AverageCycle - General.OvulBeg - 3) And wFirstDay <= General.MyPredictLastCycleDate.AddDays(General.AverageCycle - General.OvulBeg + 3) Then
                                    Squares(j).Type = DayType.OvulationPrev
                                End If
                            End If
                        End If
                    Next
                    ' Ovulation is checked last, so it overrides any type set above. Its seven-day
                    ' window is centred OvulBeg days before the next start: for a 30-day gap and
                    ' OvulBeg 14, days 13 to 19 after the start. The first and last entries use
                    ' AverageCycle in place of a measured gap.
                    For i = 0 To General.n
                        If i <> General.n And i <> 0 Then
                            DaysBefNextCycle = DateDiff(DateInterval.Day, General.MyLoadDate(i), General.MyLoadDate(i + 1))
                        Else : DaysBefNextCycle = General.AverageCycle
                        End If
                        If wFirstDay >= General.MyLoadDate(i).Date.AddDays(DaysBefNextCycle - General.OvulBeg - 3) And wFirstDay <= General.MyLoadDate(i).Date.AddDays(DaysBefNextCycle - General.OvulBeg + 3) Then
                            Squares(j).Type = DayType.Ovulation
                        End If
                    Next
                End If
                ' The note match must come after wDate is set, because it compares dates.
                Squares(j).wDate = wFirstDay
                If IO.File.Exists(Application.StartupPath & "\notes.txt") Then
                    MyLength = UBound(NotesArr)
                    For i = 0 To MyLength
                        If Squares(j).wDate = NotesArr(i) Then Squares(j).Note = True
                    Next
                End If
                wFirstDay = wFirstDay.AddDays(1)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Refreshes the shared cycle values and is called from Initialize, GoToMonth and TodayDayType,
    ''' so every redraw reads Data.txt, AC.txt and the registry again.
    ''' </summary>
    Private Sub ReadingDS()
        Dim GapSum As Integer
        If IO.File.Exists(Application.StartupPath & "\Data.txt") Then
            n = 0 : ReDim Preserve MyLoadDate(0)
            Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\Data.txt")
            sr.ReadLine()
            Do While sr.Peek() <> -1
                ' Growing to n + 1 leaves one spare default-date element at the end. After
                ' Array.Sort it moves to index 0, the real starts sit at 1 to n, and MyLoadDate(n)
                ' is the latest start.
                ReDim Preserve MyLoadDate(n + 1)
                MyLoadDate(n) = DateConverter.DBtoLocale(sr.ReadLine)
                ' Gaps are summed in file order before sorting. With n dates there are n - 1 gaps,
                ' e.g. starts on 1 Jan, 29 Jan and 28 Feb give gaps 28 and 30, so GapSum = 58 and
                ' the average is 29.
                If n > 0 Then GapSum += Microsoft.VisualBasic.DateDiff(DateInterval.Day, MyLoadDate(n - 1), MyLoadDate(n))
                n += 1
            Loop
            sr.Close()
            Array.Sort(MyLoadDate)
            LastCycleDate = General.MyLoadDate(n)
            ' A file that holds only its header has no start to count from.
            General.NoFile = (n = 0)
        Else : General.NoFile = True : n = 0
        End If
        ' One start gives no gap, so AverageCycle comes from the first line of AC.txt when it
        ' exists, otherwise 28.
        If n > 1 Then
            AverageCycle = GapSum / (n - 1)
        Else
            If IO.File.Exists(Application.StartupPath & "\AC.txt") Then
                Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\AC.txt")
                AverageCycle = sr.ReadLine : sr.Close()
            Else : AverageCycle = 28
            End If
        End If
        ' A missing key or value raises an exception, which falls back to OvulBeg 14 and MenstPer
        ' 5.
        Try
            Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            OvulBeg = k.GetValue("Ovulation") : MenstPer = k.GetValue("Menstruation")
            k.Close()
        Catch ex As Exception
            OvulBeg = 14 : MenstPer = 5
        End Try
        ' A zero from the registry gets the same defaults as a missing key.
        If OvulBeg = 0 Then OvulBeg = 14
        If MenstPer = 0 Then MenstPer = 5
    End Sub

    ''' <summary>
    ''' Repaints the whole calendar area of _RectAll. Only cells in the requested month get icons
    ''' and the today marker; other cells show a gray day number.
    ''' </summary>
    Private Sub DrawCalendar(ByVal wYear As Integer, ByVal wMonth As Integer)
        Dim _Graph As Graphics = Graphics.FromImage(_RectAll)
        _Graph.FillRectangle(New SolidBrush(Color.White), Left, Top, Width, Height)
        ' The background is drawn at a fixed 240 by 275 pixels from Left, Top.
        imAttr = New System.Drawing.Imaging.ImageAttributes
        If Not IsNothing(PicBack) Then _Graph.DrawImage(PicBack, New Rectangle(Left, Top, 240, 275), 0, 0, 240, 275, GraphicsUnit.Pixel, imAttr)
        Dim wPen As System.Drawing.Pen = New Pen(Color.Gray)
        Dim wPoint As Point = New Point(Left + 35, 40)
        With wPoint : _Graph.DrawLine(wPen, .X, .Y, .X + 7 * 25, .Y) : End With
        Dim wBrush As New SolidBrush(Color.Navy)
        wPoint = New Point(Left - 5, 20)
        ' With FirstDayOfWeek.Monday, i = 7 names Sunday, the column drawn in red.
        For i As Integer = 1 To 7
            If i = 7 Then wBrush = New SolidBrush(Color.Red)
            wPoint = New Point(wPoint.X + 27, wPoint.Y)
            _Graph.DrawString(WeekdayName(i, True, FirstDayOfWeek.Monday), New Font("Tahoma", 8, FontStyle.Bold), wBrush, wPoint.X + 10, wPoint.Y + 2)
        Next

        For i As Integer = 0 To UBound(Squares)
            ' Each day number is drawn twice, first in white one pixel up and left as a shadow,
            ' then in its real colour.
            If Squares(i).wDate.Month <> wMonth Or Squares(i).wDate.Year <> wYear Then
                _Graph.DrawString(Squares(i).wDate.Day.ToString, New Font("Tahoma", 8.5, General.wFont), New SolidBrush(Color.White), Squares(i).Location.X - 1, Squares(i).Location.Y - 1)
                _Graph.DrawString(Squares(i).wDate.Day.ToString, New Font("Tahoma", 8.5, General.wFont), New SolidBrush(Color.Gray), Squares(i).Location.X, Squares(i).Location.Y)
            Else
                If Squares(i).Note = True Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    ' The top-left pixel colour of each image becomes transparent, so every icon
                    ' needs its background colour in that corner.
                    imAttr.SetColorKey(PicNote.GetPixel(0, 0), PicNote.GetPixel(0, 0))
                    _Graph.DrawImage(PicNote, New Rectangle(Squares(i).Location.X - 9, Squares(i).Location.Y, 12, 12), 0, 0, 12, 12, GraphicsUnit.Pixel, imAttr)
                End If
                If Squares(i).Type = DayType.Bleeding Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    imAttr.SetColorKey(ThIconM.Icon.GetPixel(0, 0), ThIconM.Icon.GetPixel(0, 0))
                    _Graph.DrawImage(ThIconM.Icon, New Rectangle(Squares(i).Location.X + 1 + ThIconM.X_move, Squares(i).Location.Y - 9 + ThIconM.Y_move, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(i).Type = DayType.Ovulation Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    imAttr.SetColorKey(ThIconO.Icon.GetPixel(0, 0), ThIconO.Icon.GetPixel(0, 0))
                    _Graph.DrawImage(ThIconO.Icon, New Rectangle(Squares(i).Location.X + 1 + ThIconO.X_move, Squares(i).Location.Y - 9 + ThIconO.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(i).Type = DayType.BleedingPrev Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    imAttr.SetColorKey(ThIconMP.Icon.GetPixel(0, 0), ThIconMP.Icon.GetPixel(0, 0))
                    _Graph.DrawImage(ThIconMP.Icon, New Rectangle(Squares(i).Location.X - 5 + ThIconMP.X_move, Squares(i).Location.Y - 3 + ThIconMP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(i).Type = DayType.OvulationPrev Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    imAttr.SetColorKey(ThIconOP.Icon.GetPixel(0, 0), ThIconOP.Icon.GetPixel(0, 0))
                    _Graph.DrawImage(ThIconOP.Icon, New Rectangle(Squares(i).Location.X - 5 + ThIconOP.X_move, Squares(i).Location.Y - 3 + ThIconOP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                End If
                ' Today's date gets a green number and the PicToday strip 12 pixels below it;
                ' other in-month days are dark blue.
                _Graph.DrawString(Squares(i).wDate.Day.ToString, New Font("Tahoma", 8.5, General.wFont), New SolidBrush(Color.White), Squares(i).Location.X - 1, Squares(i).Location.Y - 1)
                If Squares(i).wDate <> Today Then
                    _Graph.DrawString(Squares(i).wDate.Day.ToString, New Font("Tahoma", 8.5, General.wFont), New SolidBrush(Color.DarkBlue), Squares(i).Location.X, Squares(i).Location.Y)
                Else
                    _Graph.DrawString(Squares(i).wDate.Day.ToString, New Font("Tahoma", 8.5, General.wFont), New SolidBrush(Color.Green), Squares(i).Location.X, Squares(i).Location.Y)
                    imAttr = New System.Drawing.Imaging.ImageAttributes
                    imAttr.SetColorKey(PicToday.GetPixel(0, 0), PicToday.GetPixel(0, 0))
                    _Graph.DrawImage(PicToday, New Rectangle(Squares(i).Location.X, Squares(i).Location.Y + 12, 20, 6), 0, 0, 20, 6, GraphicsUnit.Pixel, imAttr)
                End If
            End If
        Next
        ' These status lines use fixed form coordinates rather than Left and Top, so they stay in
        ' place if the grid moves.
        _Graph.DrawString("Today is: " & (Now).Date.ToLongDateString, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 199)
        _Graph.DrawString("Today is: " & (Now).Date.ToLongDateString, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.Chocolate), 35, 200)
        _Graph.DrawString("You are on the " & CycleDay & " day of your cycle.", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 214)
        _Graph.DrawString("You are on the " & CycleDay & " day of your cycle.", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.Green), 35, 215)
        ' Reading TodayDayType calls ReadingDS again. The colour is chosen by exact text match, so
        ' changing the wording in TodayDayType changes the colour to dark blue.
        Dim s As String = TodayDayType, c As Color
        If TodayDayType = "You are fertile today" Then
            c = Color.SlateBlue
        ElseIf TodayDayType = "Today is a menstruation day" Then
            c = Color.Red
        Else : c = Color.DarkBlue
        End If
        _Graph.DrawString(s, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 229)
        _Graph.DrawString(s, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(c), 35, 230)
        _Graph.DrawString("Your average monthly cycle is : " & AverageCycle & " days", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 244)
        _Graph.DrawString("Your average monthly cycle is : " & AverageCycle & " days", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.DarkViolet), 35, 245)
        _Graph.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the finished bitmap to the target's origin and then disposes the Graphics it was
    ''' given. Drawing errors show in a message box instead of propagating.
    ''' </summary>
    Public Sub Refresh(ByVal wGraphics As Graphics)
        Try : wGraphics.DrawImage(_RectAll, 0, 0)
        Catch ex As Exception : MessageBox.Show("Refresh - " & ex.Message)
        End Try
        ' Each caller hands over a Graphics of its own, from CreateGraphics.
        wGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the first cell whose hit box contains the point, or -1.
    ''' </summary>
    Private Function DetermineMousePosition(ByVal xPoint As Integer, ByVal yPoint As Integer) As Integer
        For i As Integer = 0 To UBound(Squares)
            Dim wRectangleClick As Rectangle
            ' The 25-pixel box starts 8 pixels above and left of the cell's Location. With cells
            ' 26 pixels apart the boxes leave a one-pixel gap, so a point never falls in two.
            wRectangleClick = New Rectangle(Squares(i).Location.X - 8, Squares(i).Location.Y - 8, 25, 25)
            With wRectangleClick
                If .Contains(xPoint, yPoint) Then Return i
            End With
        Next : Return -1
    End Function

    Public Sub ClickDate(ByVal x As Integer, ByVal y As Integer)
        SelItem = DetermineMousePosition(x, y)
    End Sub

    ''' <summary>
    ''' Reloads all data before redrawing, so file edits show on the next month change. Cell
    ''' positions are reused, not recomputed.
    ''' </summary>
    Public Sub GoToMonth(ByVal wYear As Integer, ByVal wMonth As Integer)
        ReadingDS()
        PopulateCycles(wYear, wMonth)
        PlaceDays(wYear, wMonth)
        DrawCalendar(wYear, wMonth)
    End Sub

    ''' <summary>
    ''' With SelItem = -1 the Get returns a default DayItem, whose Type reads as Bleeding.
    ''' SelectedIndex tells the two cases apart.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As DayItem
        Get
            If SelItem <> -1 Then Return Squares(SelItem)
        End Get
    End Property

    Public ReadOnly Property SelectedIndex() As Integer
        Get
            Return SelItem
        End Get
    End Property

    ''' <summary>
    ''' Counts days from the last start to tomorrow, so the start day itself is day 1. A start two
    ''' days before today gives 3. It also stores the result in General.OnTheDay.
    ''' </summary>
    Public ReadOnly Property CycleDay() As Object
        Get
            If Not General.NoFile Then
                General.OnTheDay = DateDiff(DateInterval.Day, General.LastCycleDate, Today.AddDays(1))
            Else
                General.OnTheDay = 0
            End If
            Return General.OnTheDay
        End Get
    End Property

    ''' <summary>
    ''' Builds its own sorted copy of the start dates instead of using MyLoadDate. Each start is
    ''' tested in turn, and a later match overwrites the text set by an earlier one.
    ''' </summary>
    Public ReadOnly Property TodayDayType() As String
        Get
            Dim _toDay As String
            ReadingDS()
            If IO.File.Exists(Application.StartupPath & "\Data.txt") Then
                Dim wcDate(-1) As Date
                Dim sr As IO.StreamReader = IO.File.OpenText(Application.StartupPath & "\Data.txt")
                sr.ReadLine()
                Dim wc As Integer
                Do While sr.Peek <> -1
                    ReDim Preserve wcDate(wc)
                    wcDate(wc) = DateConverter.DBtoLocale(sr.ReadLine)
                    wc += 1
                Loop : sr.Close()
                Array.Sort(wcDate)
                For i As Integer = 0 To UBound(wcDate)
                    ' Menstruation covers MenstPer days from a start. With MenstPer 5, that is the
                    ' start and the four days after it.
                    If (Now).Date >= wcDate(i) And (Now).Date <= wcDate(i).AddDays(General.MenstPer - 1) Then
                        _toDay = "Today is a menstruation day"
                    Else
                        ' The fertile window runs from OvulBeg + 2 days to OvulBeg - 3 days before
                        ' the next start. For a next start 30 days away and OvulBeg 14, that is
                        ' days 14 to 19. After the last start, AverageCycle stands in for the gap:
                        ' days 12 to 17 with 28.
                        If i <> UBound(wcDate) Then
                            If (Now).Date >= wcDate(i + 1).AddDays(-General.OvulBeg - 2) And (Now).Date <= wcDate(i + 1).AddDays(-General.OvulBeg + 3) Then
                                _toDay = "You are fertile today"
                            End If
                        Else
                            If i = UBound(wcDate) Then
                                If (Now).Date >= wcDate(i).AddDays(General.AverageCycle - General.OvulBeg - 2) And (Now).Date <= wcDate(i).AddDays(General.AverageCycle - General.OvulBeg + 3) Then _toDay = "You are fertile today"
                            Else : _toDay = "You are not fertile today"
                            End If
                        End If
                    End If
                Next
                ' No matching window, or a file holding only its header, leaves the text empty,
                ' which becomes the not-fertile message.
                If _toDay = "" Then _toDay = "You are not fertile today"
            Else : _toDay = "You are not fertile today"
            End If
            Return _toDay
        End Get
    End Property

End Class

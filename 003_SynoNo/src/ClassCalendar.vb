' Builds a 42-day month grid, Monday first, and paints it into an off-screen bitmap. The grid
' marks recorded and predicted bleeding days, ovulation windows, days with notes and today. Cycle
' start dates come from Data.txt, whose first line is skipped, and notes come from notes.txt. The
' average cycle, ovulation offset and period length come from those dates, AC.txt, the registry or
' fixed defaults, and all of them go into shared state such as MyLoadDate, n, LastCycleDate and
' AverageCycle. Initialize and GoToMonth run the same chain (read the data, classify each square's
' date, draw), and the form shows the result through Refresh and maps taps to squares through
' ClickDate.
Imports System.IO
Imports DateConverter

Public Class ClassCalendar
#Region "Structures"
	''' <summary>
	''' An icon plus a pixel offset that DrawCalendar adds to the icon's usual spot, so icon sets of
	''' different shapes still line up with the day number.
	''' </summary>
	Private Structure ThemePic
        Dim Icon As Bitmap
        Dim X_move As Integer
        Dim Y_move As Integer
    End Structure
    ''' <summary>
    ''' PlaceDays picks one value per square. The Prev values are predictions made from the average
    ''' cycle, and NoType draws no icon.
    ''' </summary>
    Public Enum DayType
		Bleeding
        Ovulation
        BleedingPrev
        OvulationPrev
        NoType
    End Enum
    ''' <summary>
    ''' Location is where the day number is drawn, and it also anchors the icons and the tap box.
    ''' </summary>
    Public Structure DayItem
        Public Location As Point
        Public wDate As Date
        Public Type As DayType
        Public Note As Boolean
    End Structure
#End Region
#Region "Private Declarations"
    Private imAttr As System.Drawing.Imaging.ImageAttributes
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
    Private PicToday As Bitmap
    Private PicNote As Bitmap
    Private ThIconM As ThemePic
    Private ThIconO As ThemePic
    Private ThIconMP As ThemePic
    Private ThIconOP As ThemePic
    Private PicBack As Bitmap
    ''' <summary>
    ''' Holds 42 cells in six rows of seven. Index 0 is the Monday on or before the 1st of the shown
    ''' month.
    ''' </summary>
    Private Squares As DayItem()
	Private Cycles As Date()
	Private NotesArr As Date()
    Private _RectAll As Bitmap
    Private Left As Integer
    Private Top As Integer
    Private Width As Integer
    Private Height As Integer
    ''' <summary>
    ''' Index into Squares from the last tap, or -1 when the tap hit no square.
    ''' </summary>
    Private SelItem As Integer
	Private DaysBefNextCycle As Integer
#End Region
#Region "Public Declarations"
#End Region
#Region "Constructors"
	Public Sub New(ByVal wWidth As Integer, ByVal wHeight As Integer, ByVal wTop As Integer, ByVal wLeft As Integer)
		' This off-screen bitmap holds the whole calendar, drawn at Left, Top in the form's own
		' coordinates, the ones ClickDate compares with. Refresh copies it to the form's corner.
		_RectAll = New Bitmap(wLeft + wWidth, wTop + wHeight)
		Me.Height = wHeight
		Me.Width = wWidth
        Me.Left = wLeft
        Me.Top = wTop
    End Sub
#End Region
#Region "Private Subs & Functions"
    ''' <summary>
    ''' Order matters. PlacePics loads the bitmaps DrawCalendar paints, ReadingDS fills the data
    ''' PlaceDays reads, and PlaceSquares must allocate Squares before PlaceDays writes into it.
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
	''' Works out the 42-day span of the grid, then loads every date line of Data.txt into Cycles,
	''' whatever month it falls in.
	''' </summary>
	Private Sub PopulateCycles(ByVal wYear As Integer, ByVal wMonth As Integer)
        Dim wDateStart As Date
		Dim wDateEnd As Date
		Dim wCurDate As Date
        Dim wDayOfWeek As Integer
        Dim wCount As Integer

        ReDim Cycles(-1)

		wCurDate = New Date(wYear, wMonth, 1)
		With wCurDate
			' DayOfWeek counts Sunday as 0, so it becomes 7 and the start steps back dayOfWeek - 1
			' days. If the 1st is a Wednesday (3), the start is 2 days earlier, a Monday; a Sunday
			' 1st steps back 6 days.
			wDayOfWeek = .DayOfWeek
			If wDayOfWeek = 0 Then
				wDayOfWeek = 7
			End If
			wDateStart = .AddDays(1 - wDayOfWeek)
			' Adding 41 days to the first cell gives the 42nd cell.
			wDateEnd = wDateStart.AddDays(41)
		End With

        If File.Exists(MyPath + "\Data.txt") Then
            Dim wStream As System.IO.StreamReader
            Dim wData As Date
            wStream = File.OpenText(MyPath + "\Data.txt")
            ' The first line is a header; each later line holds one date, converted by DBtoLocale.
            wStream.ReadLine()
            While wStream.Peek <> -1
                wData = DateConverter.DateConverter.DBtoLocale(wStream.ReadLine)

                ReDim Preserve Cycles(wCount)
                Cycles(wCount) = wData

                wCount += 1
            End While
            wStream.Close()
        End If
	End Sub
    Public Sub PlacePics()
        Select Case BackGroundColor
            Case BackgroundType.Blue
                PicBack = New Bitmap(asm.GetManifestResourceStream("SynoNo.Back4.gif"))
            Case BackgroundType.Green
                PicBack = New Bitmap(asm.GetManifestResourceStream("SynoNo.back3.gif"))
            Case BackgroundType.None
                PicBack = Nothing
        End Select
        Select Case IconsSet
            Case IconsSetType.Classic
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.Romashka.gif"))
                ThIconM.X_move = 0
                ThIconM.Y_move = 0
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.Coeur.gif"))
                ThIconO.X_move = 0
                ThIconO.Y_move = 0
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.PredRed.gif"))
                ThIconMP.X_move = 0
                ThIconMP.Y_move = 0
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.PredBlue.gif"))
                ThIconOP.X_move = 0
                ThIconOP.Y_move = 0
            Case IconsSetType.Careful
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.mens_car.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = 0
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_car.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = 0
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.mens_pred_car.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -6
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_pred_car.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -6
            Case IconsSetType.Butterfly
                ThIconM.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.mens_butter.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = -2
                ThIconO.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_butter.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = -2
                ThIconMP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.mens_pred_butter.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -8
                ThIconOP.Icon = New Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_pred_butter.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -8
        End Select
        PicToday = New Bitmap(asm.GetManifestResourceStream("SynoNo.Today.gif"))
        PicNote = New Bitmap(asm.GetManifestResourceStream("SynoNo.note.gif"))
    End Sub
    ''' <summary>
    ''' Positions run left to right, 26 px apart, starting at Left + 40, Top + 52, and wrap after
    ''' seven. For example, index 8 is row 1, column 1, at Left + 66, Top + 78.
    ''' </summary>
    Private Sub PlaceSquares()
        Dim wCount As Integer
        Dim wXcnt As Integer
        Dim wPoint As Point
        With wPoint
			.X = Left + 40
			.Y = Top + 52
        End With
        wXcnt = 0
        wCount = 0
        Do
            wXcnt += 1
            If wXcnt > 7 Then
                wXcnt = 1

                wPoint.X = Left + 40
                wPoint.Y = wPoint.Y + 26
            ElseIf wXcnt > 1 Then
                wPoint.X = wPoint.X + 26
            End If
            ReDim Preserve Squares(wCount)
            With Squares(wCount)
                .Location = New Point(wPoint.X, wPoint.Y)
            End With
            wCount += 1
        Loop Until wCount > 41
    End Sub
    ''' <summary>
    ''' Fills NotesArr with the date of each notes.txt line after the header. With only a header,
    ''' NotesArr keeps its single default entry.
    ''' </summary>
    Private Sub PopulateNotes()
        Dim wStream As System.IO.StreamReader
        Dim wFileLine As String
        Dim wPoint As String = "-&nbsp-"
        Dim wCounter As Integer
        ReDim NotesArr(0)
        wStream = File.OpenText(MyPath + "\notes.txt")
        wFileLine = wStream.ReadLine
        Do While wStream.Peek <> -1
            wFileLine = wStream.ReadLine
            ReDim Preserve NotesArr(wCounter)
            ' Each notes line starts with its date text, followed by the "-&nbsp-" separator.
            ' InStr is 1-based, so Left takes pos - 1 characters. A line without the separator
            ' makes the length -1, and Strings.Left throws.
            NotesArr(wCounter) = DateConverter.DateConverter.DBtoLocale(Strings.Left(wFileLine, InStr(wFileLine, wPoint) - 1))
            wCounter += 1
        Loop
        wStream.Close()
    End Sub
    ''' <summary>
    ''' Gives each of the 42 squares its date, a DayType from the loaded starts and the predictions,
    ''' and a note flag. Squares is reused across months, so each square is reset before it is
    ''' classified.
    ''' </summary>
    Private Sub PlaceDays(ByVal wYear As Integer, ByVal wMonth As Integer)
        Dim wDateStart As Date
        Dim wDayOfWeek As Integer
        Dim wCurDate As Date
        Dim wCount As Integer
        Dim I As Integer
        Dim K As Integer

        wCurDate = New Date(wYear, wMonth, 1)

        With wCurDate
            wDayOfWeek = .DayOfWeek
            If wDayOfWeek = 0 Then
                wDayOfWeek = 7
            End If
            wDateStart = .AddDays(1 - wDayOfWeek)
        End With

        ReDim NotesArr(0)
        If File.Exists(MyPath + "\notes.txt") Then
            PopulateNotes()
            For K = 0 To UBound(NotesArr)
                If Squares(wCount).wDate = NotesArr(K) Then
                    Squares(wCount).Note = True
                End If
            Next
        End If

        wCount = 0
        Do
            Squares(wCount).Type = DayType.NoType
            Squares(wCount).Note = False
            ' Whole average cycles between the last recorded start and this cell, using integer
            ' division. With AverageCycle 28, a cell 60 days after LastCycleDate gives 60 \ 28 =
            ' 2.
            Transition = DateDiff(DateInterval.Day, LastCycleDate, wDateStart, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) \ AverageCycle
            ' Without data every square keeps NoType and only the date and note are set.
            If Not NoFile Then
                ' After the last start, the prediction jumps Transition cycles ahead, but at least
                ' one. In the example above that is LastCycleDate + 56; any earlier cell uses
                ' LastCycleDate + AverageCycle.
                If wDateStart > LastCycleDate Then
                    If Transition >= 1 Then
                        MyPredictLastCycleDate = LastCycleDate.AddDays(AverageCycle * Transition)
                    Else
                        MyPredictLastCycleDate = LastCycleDate.AddDays(AverageCycle)
                    End If
                Else
                    MyPredictLastCycleDate = LastCycleDate.AddDays(AverageCycle)
                End If
                ' Every loaded start is tested, and the last matching pass sets the type. The
                ' prediction tests don't depend on I.
                For I = 0 To n
                    If wDateStart >= MyLoadDate(I).Date And wDateStart <= MyLoadDate(I).Date.AddDays(MenstPer - 1) Then
                        Squares(wCount).Type = DayType.Bleeding
                    ElseIf wDateStart >= MyPredictLastCycleDate.Date And wDateStart <= MyPredictLastCycleDate.Date.AddDays(MenstPer - 1) Then
                        Squares(wCount).Type = DayType.BleedingPrev
                    ElseIf wDateStart >= MyPredictLastCycleDate.AddDays(AverageCycle - OvulBeg - 3) And wDateStart <= MyPredictLastCycleDate.AddDays(AverageCycle - OvulBeg + 3) Then
                        Squares(wCount).Type = DayType.OvulationPrev
                    End If
                Next
                ' This loop runs second, so an Ovulation mark replaces any type set above for the
                ' same cell.
                For I = 0 To n
                    ' Starts between the first and last use the real gap to the next start, while
                    ' the first and last use AverageCycle. With a 30-day gap and OvulBeg 14, the
                    ' window covers days 13 to 19 after that start.
                    If I <> n And I <> 0 Then
                        DaysBefNextCycle = DateDiff(DateInterval.Day, MyLoadDate(I), MyLoadDate(I + 1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    Else
                        DaysBefNextCycle = AverageCycle
                    End If
                    If wDateStart >= MyLoadDate(I).Date.AddDays(DaysBefNextCycle - OvulBeg - 3) And wDateStart <= MyLoadDate(I).Date.AddDays(DaysBefNextCycle - OvulBeg + 3) Then
                        Squares(wCount).Type = DayType.Ovulation
                    End If
                Next
            End If
            ' The cell's date is stored here, and the note match just below relies on it.
            Squares(wCount).wDate = wDateStart
            If File.Exists(MyPath + "\notes.txt") Then
                For K = 0 To UBound(NotesArr)
                    If Squares(wCount).wDate = NotesArr(K) Then
                        Squares(wCount).Note = True
                    End If
                Next
            End If
            wDateStart = wDateStart.AddDays(1)
            wCount += 1
        Loop Until wCount > 41
    End Sub
    ''' <summary>
    ''' Reloads the start dates and derives AverageCycle, OvulBeg and MenstPer. PlaceDays, CycleDay
    ''' and TodayDayType all read these values, so it runs before each of them.
    ''' </summary>
    Private Sub ReadingDS()
        Dim GapSum As Integer
        Dim wReg As OpenNETCF.Win32.RegistryKey
        Dim wStream As System.IO.StreamReader
        If File.Exists(MyPath + "\Data.txt") Then
            n = 0
            ReDim Preserve MyLoadDate(0)
            wStream = File.OpenText(MyPath + "\Data.txt")
            wStream.ReadLine()
            While wStream.Peek <> -1
                ' The array always stays one slot longer than the count read so far. After
                ' Array.Sort, that empty default Date, the earliest possible value, moves to index
                ' 0, so when at least one date was read, MyLoadDate(n) is the latest start.
                ReDim Preserve MyLoadDate(n + 1)
                MyLoadDate(n) = DateConverter.DateConverter.DBtoLocale(wStream.ReadLine)
                If n > 0 Then
                    ' Gaps are summed in file order, before sorting. For starts 28 and then 30
                    ' days apart, n ends at 3 and GapSum is 58.
                    GapSum += DateDiff(DateInterval.Day, MyLoadDate(n - 1), MyLoadDate(n), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                End If
                n += 1
            End While
            wStream.Close()
            Array.Sort(MyLoadDate)
            LastCycleDate = MyLoadDate(n)
            ' A file that holds only its header has no start to count from.
            NoFile = (n = 0)
        Else
            NoFile = True
            n = 0
        End If
        If n > 1 Then
            ' This is the mean of the n - 1 gaps, so the example above gives 58 / 2 = 29. With one
            ' start or none, AC.txt or 28 is used instead.
            AverageCycle = GapSum / (n - 1)
        ElseIf File.Exists(MyPath + "\AC.txt") Then
            wStream = File.OpenText(MyPath + "\AC.txt")
            AverageCycle = CInt(wStream.ReadLine)
            wStream.Close()
        Else
            AverageCycle = 28
        End If
        ' If the key or its values are missing, the catch sets 14 and 5. A stored zero gets the
        ' same defaults below.
        Try
            wReg = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            OvulBeg = CInt(wReg.GetValue("Ovulation"))
            MenstPer = CInt(wReg.GetValue("Menstruation"))
            wReg.Dispose()
        Catch ex As Exception
            OvulBeg = 14
            MenstPer = 5
        End Try
        If OvulBeg = 0 Then
            OvulBeg = 14
        End If
        If MenstPer = 0 Then
            MenstPer = 5
        End If
    End Sub
    ''' <summary>
    ''' Paints the header, the 42 squares and four status lines into _RectAll. Squares must already
    ''' hold dates and types from PlaceDays.
    ''' </summary>
    Private Sub DrawCalendar(ByVal wYear As Integer, ByVal wMonth As Integer)
		Dim g As Graphics = Graphics.FromImage(_RectAll)


        ' Only the calendar rectangle is cleared; the rest of the bitmap is left as it was.
        g.FillRectangle(New SolidBrush(Color.White), Left, Top, Me.Width, Me.Height)

        imAttr = New System.Drawing.Imaging.ImageAttributes()
        If Not IsNothing(PicBack) Then
            g.DrawImage(PicBack, New Rectangle(Left, Top, 240, 275), 0, 0, 240, 275, GraphicsUnit.Pixel, imAttr)
        End If
        Dim wMyPen As New Pen(Color.Gray)
        Dim wPoint As New Point(Left + 35, 40)
        With wPoint
            g.DrawLine(wMyPen, .X, .Y, .X + 175, .Y)
        End With
        Dim CurBr As New SolidBrush(Color.Navy)
        Dim wPointDN As New Point(Left - 5, 20)
        With wPointDN
            For I As Integer = 1 To 7
                If I = 7 Then
                    CurBr = New SolidBrush(Color.Red)
                End If
                wPointDN = New Point(.X + 27, .Y)
                With wPointDN
                    g.DrawString(WeekdayName(I, True, Microsoft.VisualBasic.FirstDayOfWeek.Monday), New Font("Tahoma", 8, FontStyle.Bold), CurBr, .X + 10, .Y + 2)
                End With
            Next
        End With
        For I As Integer = 0 To UBound(Squares)
            ' Days outside the shown month are drawn in gray and get no icons or note marks.
            If Squares(I).wDate.Month <> wMonth Or Squares(I).wDate.Year <> wYear Then
                ' Each text is drawn twice, first in white one pixel up and left, then in its
                ' colour, which gives it a light outline.
                g.DrawString(Squares(I).wDate.Day.ToString, New Font("Tahoma", 8.5F, wFont), New SolidBrush(Color.White), Squares(I).Location.X - 1, Squares(I).Location.Y - 1)
                g.DrawString(Squares(I).wDate.Day.ToString, New Font("Tahoma", 8.5F, wFont), New SolidBrush(Color.Gray), Squares(I).Location.X, Squares(I).Location.Y)
            Else
                If Squares(I).Note Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    ' The colour key makes the icon's top-left pixel colour transparent, so each
                    ' image's corner colour acts as its background.
                    imAttr.SetColorKey(PicNote.GetPixel(0, 0), PicNote.GetPixel(0, 0))
                    g.DrawImage(PicNote, New Rectangle(Squares(I).Location.X - 9, Squares(I).Location.Y, 12, 12), 0, 0, 12, 12, GraphicsUnit.Pixel, imAttr)
                End If

                ' A square shows at most one cycle icon, chosen by its Type, and the theme offsets
                ' shift it.
                If Squares(I).Type = DayType.Bleeding Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    imAttr.SetColorKey(ThIconM.Icon.GetPixel(0, 0), ThIconM.Icon.GetPixel(0, 0))
                    g.DrawImage(ThIconM.Icon, New Rectangle(Squares(I).Location.X + 1 + ThIconM.X_move, Squares(I).Location.Y - 9 + ThIconM.Y_move, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(I).Type = DayType.Ovulation Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    imAttr.SetColorKey(ThIconO.Icon.GetPixel(0, 0), ThIconO.Icon.GetPixel(0, 0))
                    g.DrawImage(ThIconO.Icon, New Rectangle(Squares(I).Location.X + 1 + ThIconO.X_move, Squares(I).Location.Y - 9 + ThIconO.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(I).Type = DayType.BleedingPrev Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    imAttr.SetColorKey(ThIconMP.Icon.GetPixel(0, 0), ThIconMP.Icon.GetPixel(0, 0))
                    g.DrawImage(ThIconMP.Icon, New Rectangle(Squares(I).Location.X - 5 + ThIconMP.X_move, Squares(I).Location.Y - 3 + ThIconMP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                ElseIf Squares(I).Type = DayType.OvulationPrev Then
                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    imAttr.SetColorKey(ThIconOP.Icon.GetPixel(0, 0), ThIconOP.Icon.GetPixel(0, 0))
                    g.DrawImage(ThIconOP.Icon, New Rectangle(Squares(I).Location.X - 5 + ThIconOP.X_move, Squares(I).Location.Y - 3 + ThIconOP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)
                End If

                g.DrawString(Squares(I).wDate.Day.ToString, New Font("Tahoma", 8.5F, wFont), New SolidBrush(Color.White), Squares(I).Location.X - 1, Squares(I).Location.Y - 1)

                ' The cell dates are built from midnight dates, so they compare equal to Today on
                ' the matching day. Today is drawn in green with a marker under the number.
                If Squares(I).wDate <> Today Then
                    g.DrawString(Squares(I).wDate.Day.ToString, New Font("Tahoma", 8.5F, wFont), New SolidBrush(Color.DarkBlue), Squares(I).Location.X, Squares(I).Location.Y)
                Else
                    g.DrawString(Squares(I).wDate.Day.ToString, New Font("Tahoma", 8.5F, wFont), New SolidBrush(Color.Green), Squares(I).Location.X, Squares(I).Location.Y)

                    imAttr = New System.Drawing.Imaging.ImageAttributes()
                    imAttr.SetColorKey(PicToday.GetPixel(0, 0), PicToday.GetPixel(0, 0))
                    g.DrawImage(PicToday, New Rectangle(Squares(I).Location.X, Squares(I).Location.Y + 12, 20, 6), 0, 0, 20, 6, GraphicsUnit.Pixel, imAttr)
                End If
            End If
        Next
        ' The status lines use fixed coordinates that are not offset by Left or Top.
        g.DrawString("Today is: " & Now.Date.ToLongDateString, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 199)
        g.DrawString("Today is: " & Now.Date.ToLongDateString, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.Chocolate), 35, 200)
        g.DrawString("You are on the " & CycleDay & " day of your cycle.", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 214)
        g.DrawString("You are on the " & CycleDay & " day of your cycle.", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.Green), 35, 215)
        ' Each read of TodayDayType reruns ReadingDS and reads Data.txt again, and this method
        ' reads it up to three times. The colour choice matches its exact return strings.
        Dim wDayType As String = TodayDayType
        Dim ColorDT As Color
        If TodayDayType = "You are fertile today" Then
            ColorDT = Color.SlateBlue
        ElseIf TodayDayType = "Today is a menstruation day" Then
            ColorDT = Color.Red
        Else
            ColorDT = Color.DarkBlue
        End If

        g.DrawString(wDayType, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 229)
        g.DrawString(wDayType, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(ColorDT), 35, 230)
        g.DrawString("Your average monthly cycle is : " & AverageCycle & " days", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.White), 34, 244)
        g.DrawString("Your average monthly cycle is : " & AverageCycle & " days", New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.DarkViolet), 35, 245)

        g.Dispose()
    End Sub
	Public Sub Refresh(ByVal wGraphics As Graphics)
		Try
			wGraphics.DrawImage(_RectAll, 0, 0)
		Catch ex As Exception
			' An error is shown rather than thrown, and the Graphics is still disposed afterwards.
			MessageBox.Show("Refresh - " & ex.Message)
		End Try
		' Each caller hands over a Graphics of its own, from CreateGraphics.
		wGraphics.Dispose()
	End Sub
    ''' <summary>
    ''' Each square's hit box is 25 px square and starts 8 px up and left of its Location. The first
    ''' box that contains the point wins, and -1 means no square was hit.
    ''' </summary>
    Private Function DetermineMousePosition(ByVal xPoint As Integer, ByVal yPoint As Integer) As Integer
        Dim I As Integer
        Dim wRec As Rectangle
        For I = 0 To UBound(Squares)
            wRec = New Rectangle(Squares(I).Location.X - 8, Squares(I).Location.Y - 8, 25, 25)
            With wRec
                If .Contains(xPoint, yPoint) Then
                    DetermineMousePosition = I
                    Exit Function
                End If
            End With
        Next
        DetermineMousePosition = -1
    End Function
    ''' <summary>
    ''' Only stores the index; the caller reads it back through SelectedIndex or SelectedItem.
    ''' </summary>
    Public Sub ClickDate(ByVal x As Integer, ByVal y As Integer)
        SelItem = DetermineMousePosition(x, y)
    End Sub
#End Region
#Region "Public Properties"
    ''' <summary>
    ''' Rereads the data files each time, so edits show on navigation. It keeps the square positions
    ''' set by Initialize, so Initialize must have run first.
    ''' </summary>
    Public Sub GoToMonth(ByVal wYear As Integer, ByVal wMonth As Integer)
        ReadingDS()
        PopulateCycles(wYear, wMonth)
        PlaceDays(wYear, wMonth)
        DrawCalendar(wYear, wMonth)
    End Sub
    ''' <summary>
    ''' When SelItem is -1 the getter ends without Return, so it yields an empty DayItem.
    ''' </summary>
    ReadOnly Property SelectedItem() As DayItem
        Get
            If SelItem <> -1 Then
                Return Squares(SelItem)
            End If
        End Get
    End Property
    ReadOnly Property SelectedIndex() As Integer
        Get
            Return SelItem
        End Get
    End Property
    ''' <summary>
    ''' Counts from the last start to tomorrow, so the start day itself is day 1; a start 3 days ago
    ''' gives 4. It returns 0 when there is no data.
    ''' </summary>
    ReadOnly Property CycleDay() As Object
        Get
            If Not NoFile Then
                OnTheDay = DateDiff(DateInterval.Day, LastCycleDate, DateAndTime.Today.AddDays(1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Else
                OnTheDay = 0
            End If
            Return OnTheDay
        End Get
    End Property
	''' <summary>
	''' Classifies the current date against every recorded start, read again from Data.txt and
	''' sorted. A later start that matches overwrites an earlier result.
	''' </summary>
	Public ReadOnly Property TodayDayType() As String
        Get
            Dim J As Integer
            Dim wResult As String
            Dim T(-1) As Date
            Dim q As Integer
			Dim wStream As System.IO.StreamReader
            ReadingDS()
            If Not System.IO.File.Exists(MyPath + "\Data.txt") Then
                Return "You are not fertile today"
            Else
                wStream = File.OpenText(MyPath + "\Data.txt")

                wStream.ReadLine()
                While wStream.Peek <> -1
                    ReDim Preserve T(q)
                    T(q) = DateConverter.DateConverter.DBtoLocale(wStream.ReadLine)
                    q = q + 1
                End While
                wStream.Close()
                Array.Sort(T)
                For J = 0 To UBound(T)
                    ' A menstruation day is any of the MenstPer days beginning at a start.
                    If (DateTime.Now.Date >= T(J)) And DateTime.Now.Date <= T(J).AddDays(MenstPer - 1) Then
                        wResult = "Today is a menstruation day"
                    ElseIf J <> UBound(T) Then
                        ' The fertile window is measured back from the next start. With OvulBeg 14
                        ' it runs from 16 days before the next start to 11 days before it.
                        If DateTime.Now.Date >= T(J + 1).AddDays(-OvulBeg - 2) And DateTime.Now.Date <= T(J + 1).AddDays(-OvulBeg + 3) Then
                            wResult = "You are fertile today"
                        End If
                    ElseIf J = UBound(T) Then
                        ' For the latest start, the next start is projected as AverageCycle days
                        ' later, and the same window is used.
                        If DateTime.Now.Date >= T(J).AddDays(AverageCycle - OvulBeg - 2) And DateTime.Now.Date <= T(J).AddDays(AverageCycle - OvulBeg + 3) Then
                            wResult = "You are fertile today"
                        End If
                    Else
                        wResult = "You are not fertile today"
                    End If
                Next
                ' If no start matched, the result is not fertile; an unset String compares equal
                ' to "".
                If wResult = "" Then
                    wResult = "You are not fertile today"
                End If
                Return wResult
            End If
        End Get
    End Property
#End Region
End Class

''' <summary>
''' Paints a legend of the calendar's symbols, drawing each theme icon with a sample day number
''' beside its caption. OnPaint calls Place_Pics on every repaint, so the four ThIcon fields always
''' match the current General.IconsSet before they are read. Each icon is drawn with a fresh imAttr
''' that makes its top-left pixel colour transparent. Day numbers are drawn twice, white and then
''' dark blue one pixel left and down, which gives a shadow. Captions start at X 45 and are spaced
''' 25 pixels apart, from Y 55 to 155, level with the sample rows.
''' </summary>
Public Class FrmLegend

    ''' <summary>
    ''' An embedded bitmap plus the pixel offsets added to its drawing rectangle, so artwork of
    ''' different shapes lines up with the same day number.
    ''' </summary>
    Private Structure ThemePic
        Dim Icon As Bitmap
        Dim X_move As Integer
        Dim Y_move As Integer
    End Structure

    Dim ThIconM As ThemePic
    Dim ThIconO As ThemePic
    Dim ThIconMP As ThemePic
    Dim ThIconOP As ThemePic

    Dim imAttr As Imaging.ImageAttributes

    ''' <summary>
    ''' Resource names used with this assembly carry the "QUARAREN." prefix.
    ''' </summary>
    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

    Public Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reloads all four bitmaps from embedded resources on each call. The fields are assigned only
    ''' for the three listed theme values.
    ''' </summary>
    Private Sub Place_Pics()
        Select Case General.IconsSet
            Case General.IconsSetType.Classic
                ThIconM.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.Romashka.gif"))
                ThIconM.X_move = 0
                ThIconM.Y_move = 0

                ThIconO.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.Coeur.gif"))
                ThIconO.X_move = 0
                ThIconO.Y_move = 0

                ThIconMP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.PredRed.gif"))
                ThIconMP.X_move = 0
                ThIconMP.Y_move = 0

                ThIconOP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.PredBlue.gif"))
                ThIconOP.X_move = 0
                ThIconOP.Y_move = 0

            ' These icons are shifted right, and the forecast pair also up, e.g. the menstruation
            ' forecast lands at X 20+6-7+11 = 30 and Y 50+72+7-6 = 123.
            Case General.IconsSetType.Careful
                ThIconM.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.mens_car.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = 0

                ThIconO.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.ovul_car.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = 0

                ThIconMP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.mens_pred_car.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -6

                ThIconOP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.ovul_pred_car.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -6

            Case General.IconsSetType.Butterfly
                ThIconM.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.mens_butter.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = -2

                ThIconO.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.ovul_butter.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = -2

                ThIconMP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.mens_pred_butter.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -8

                ThIconOP.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.ovul_pred_butter.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -8
        End Select
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim g As Graphics = e.Graphics

        Place_Pics()

        Dim BlackBrush As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim GreenBrush As New Drawing.SolidBrush(Drawing.Color.Green)
        Dim DayBrush As New Drawing.SolidBrush(Drawing.Color.DarkBlue)
        Dim WhiteBrush As New Drawing.SolidBrush(Drawing.Color.White)

        ' Clears the whole client area to white before anything else is drawn.
        g.FillRectangle(New Drawing.SolidBrush(Color.White), New Rectangle(0, 0, Me.Width, Me.Height))

        Dim Legend As New Point(15, 5)

        'Creat New Point Of Display on Form
        Dim Point As Drawing.Point

        'The location of the Rectangle Titel
        Point = Legend

        Dim fontT As Drawing.Font = New Drawing.Font("Tahoma", 10, FontStyle.Bold)
        'Draw String ( The Text On Rectangle )        

        g.DrawString("SIGNS USED IN THE CALENDAR", fontT, BlackBrush, Point.X + 5, Point.Y + 5)

        ' Base point for the sample column; every icon, day number and caption below is placed
        ' relative to it.
        Dim PointMess As New Point(20, 50)

        'Creat New Point Of Display on Form
        Point = PointMess

        'Of my Diplayed one by one in the days
        Dim offy As Integer = 22

        Dim fontM As Drawing.Font = New Drawing.Font("Tahoma", 8, FontStyle.Regular)

        ' Low and high keys are the same colour, so only that exact pixel colour turns
        ' transparent.
        imAttr = New Imaging.ImageAttributes

        'The color of pixel 0,0 is treated as transparent
        imAttr.SetColorKey( _
               ThIconM.Icon.GetPixel(0, 0), ThIconM.Icon.GetPixel(0, 0))

        ' Source and destination are both 16x16, so the icon is drawn unscaled. In the Classic
        ' theme it lands at (26, 47).
        g.DrawImage(ThIconM.Icon, New Rectangle(Point.X + 6 + ThIconM.X_move, Point.Y - 3 + ThIconM.Y_move, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, imAttr)

        ' Today.Day is an Integer converted to text. The white copy sits one pixel right of and
        ' above the dark blue one.
        g.DrawString(Today.Day, fontM, WhiteBrush, Point.X + 6, Point.Y + 4)
        g.DrawString(Today.Day, fontM, DayBrush, Point.X + 5, Point.Y + 5)

        imAttr = New Imaging.ImageAttributes

        imAttr.SetColorKey( _
               ThIconO.Icon.GetPixel(0, 0), ThIconO.Icon.GetPixel(0, 0))

        ' Drawn 25 pixels below the first icon and 20 pixels wide, again unscaled.
        g.DrawImage(ThIconO.Icon, New Rectangle(Point.X + 6 + ThIconO.X_move, Point.Y + 22 + ThIconO.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)

        g.DrawString(Today.Day, fontM, WhiteBrush, Point.X + 6, Point.Y + 29)
        g.DrawString(Today.Day, fontM, DayBrush, Point.X + 5, Point.Y + 30)

        '*******

        fontM = New Drawing.Font("Tahoma", 8.5, FontStyle.Regular)

        ' Drawn without a colour key, so any background in this image stays visible. It sits at Y
        ' 50+47+22 = 119.
        Dim TodayImage As New Bitmap(asm.GetManifestResourceStream("QUARAREN.Today.gif"))

        g.DrawImage(TodayImage, Point.X + 6 - 4, Point.Y + 47 + offy)

        ' The same green number is drawn twice, one pixel apart, which thickens it.
        g.DrawString(Today.Day, fontM, GreenBrush, Point.X + 6, Point.Y + 54)
        g.DrawString(Today.Day, fontM, GreenBrush, Point.X + 5, Point.Y + 55)

        '******
        fontM = New Drawing.Font("Tahoma", 8, FontStyle.Regular)
        imAttr = New Imaging.ImageAttributes

        imAttr.SetColorKey( _
               ThIconMP.Icon.GetPixel(0, 0), ThIconMP.Icon.GetPixel(0, 0))

        ' The extra -7 and +7 shift the forecast icons left and down before the theme offsets are
        ' applied.
        g.DrawImage(ThIconMP.Icon, New Rectangle(Point.X + 6 - 7 + ThIconMP.X_move, Point.Y + 72 + 7 + ThIconMP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)

        g.DrawString(Today.Day, fontM, WhiteBrush, Point.X + 6, Point.Y + 79)

        g.DrawString(Today.Day, fontM, DayBrush, Point.X + 5, Point.Y + 80)

        imAttr = New Imaging.ImageAttributes

        imAttr.SetColorKey( _
               ThIconOP.Icon.GetPixel(0, 0), ThIconOP.Icon.GetPixel(0, 0))

        ' Same placement as the previous icon, 25 pixels lower.
        g.DrawImage(ThIconOP.Icon, New Rectangle(Point.X + 6 - 7 + ThIconOP.X_move, Point.Y + 97 + 7 + ThIconOP.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr)

        g.DrawString(Today.Day, fontM, WhiteBrush, Point.X + 6, Point.Y + 104)

        g.DrawString(Today.Day, fontM, DayBrush, Point.X + 5, Point.Y + 105)

        '*******

        fontM = New Drawing.Font("Tahoma", 8.5, FontStyle.Regular)

        ' Caption rows at Y 55, 80, 105, 130 and 155 line up with the day numbers drawn above.
        g.DrawString(" - Menstruation period", fontM, BlackBrush, Point.X + 25, Point.Y + 5)

        g.DrawString(" - Risky days (high chance of fertility)", fontM, BlackBrush, Point.X + 25, Point.Y + 5 + 25)

        g.DrawString(" - Today", fontM, BlackBrush, Point.X + 25, Point.Y + 5 + 25 + 25)

        g.DrawString(" - Menstruation forecast", fontM, BlackBrush, Point.X + 25, Point.Y + 5 + 25 + 25 + 25)

        g.DrawString(" - Risky days forecast", fontM, BlackBrush, Point.X + 25, Point.Y + 5 + 25 + 25 + 25 + 25)

    End Sub

End Class

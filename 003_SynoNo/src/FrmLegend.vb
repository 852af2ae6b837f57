''' <summary>
''' Draws a legend window that explains the calendar's signs: a title, four theme icons with today's
''' day number over them, the today marker, and a text label beside each row. All drawing happens in
''' OnPaint. It first calls Place_Pics to load the icon bitmaps and their pixel offsets for the
''' current IconsSet value, so the form follows that setting at every repaint. The four ThemePic
''' fields are the state the two methods share. Each icon is drawn with a colour key taken from its
''' own top-left pixel, so its background disappears.
''' </summary>
Public Class FrmLegend
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs an icon with a pixel nudge added to its drawing rectangle, so icon sets of different
    ''' shapes line up with the same day-number positions.
    ''' </summary>
    Private Structure ThemePic
        Public Icon As System.Drawing.Bitmap
        Public X_move As Integer
        Public Y_move As Integer
    End Structure

    ''' <summary>
    ''' One ThemePic per icon row in OnPaint; Place_Pics must fill them before OnPaint reads their
    ''' Icon, because both drawing and GetPixel need a bitmap.
    ''' </summary>
    Private ThIconM As ThemePic
    Private ThIconO As ThemePic
    Private ThIconMP As ThemePic
    Private ThIconOP As ThemePic

    ''' <summary>
    ''' Replaced with a fresh instance before each icon, so every draw keys out only that icon's own
    ''' background colour.
    ''' </summary>
    Private imAttr As System.Drawing.Imaging.ImageAttributes
    ''' <summary>
    ''' Every picture here is read by name from this assembly's embedded resources.
    ''' </summary>
    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

    Private Sub Place_Pics()
        ' Each case sets all four icons, and a value matching no case leaves the fields as an
        ' earlier call set them. Classic icons need no offset, while Careful and Butterfly move
        ' their forecast icons right and up; for example, Careful shifts them 11 px right and 6 px
        ' up.
        Select Case IconsSet
            Case IconsSetType.Classic
                ThIconM.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.Romashka.gif"))
                ThIconM.X_move = 0
                ThIconM.Y_move = 0
                ThIconO.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.Coeur.gif"))
                ThIconO.X_move = 0
                ThIconO.Y_move = 0
                ThIconMP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.PredRed.gif"))
                ThIconMP.X_move = 0
                ThIconMP.Y_move = 0
                ThIconOP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.PredBlue.gif"))
                ThIconOP.X_move = 0
                ThIconOP.Y_move = 0
            Case IconsSetType.Careful
                ThIconM.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.mens_car.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = 0
                ThIconO.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_car.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = 0
                ThIconMP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.mens_pred_car.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -6
                ThIconOP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_pred_car.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -6
            Case IconsSetType.Butterfly
                ThIconM.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.mens_butter.gif"))
                ThIconM.X_move = 5
                ThIconM.Y_move = -2
                ThIconO.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_butter.gif"))
                ThIconO.X_move = 5
                ThIconO.Y_move = -2
                ThIconMP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.mens_pred_butter.gif"))
                ThIconMP.X_move = 11
                ThIconMP.Y_move = -8
                ThIconOP.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.ovul_pred_butter.gif"))
                ThIconOP.X_move = 11
                ThIconOP.Y_move = -8
        End Select
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' Called on every paint, so the bitmaps are read again from the resources each time and a
        ' change of IconsSet shows at the next repaint.
        Place_Pics()

        Dim brBl As New SolidBrush(Color.Black)
        Dim brG As New SolidBrush(Color.Green)
        Dim brDb As New SolidBrush(Color.DarkBlue)
        Dim brWh As New SolidBrush(Color.White)

        Dim P_TXT As Point
        P_TXT = New Point(15, 5)
        Dim font As New Font("Tahoma", 10, FontStyle.Bold)
        g.DrawString("SIGNS USED IN THE CALENDAR", font, brBl, P_TXT.X + 25, P_TXT.Y + 5)

        ' Rows sit 25 px apart starting at Y = 50. The labels at the end use the same spacing
        ' (Y+5, +30, +55, +80, +105), so each label lines up with its icon.
        P_TXT = New Point(20, 50)
        font = New Font("Tahoma", 8, FontStyle.Regular)

        imAttr = New Imaging.ImageAttributes
        ' The colour of the top-left pixel becomes transparent, so that background colour drops
        ' out everywhere in the icon.
        imAttr.SetColorKey(ThIconM.Icon.GetPixel(0, 0), ThIconM.Icon.GetPixel(0, 0))

        ' Only this icon uses a 16 by 16 source area; the others take 20 by 16.
        g.DrawImage(ThIconM.Icon, New Rectangle(P_TXT.X + 6 + ThIconM.X_move, P_TXT.Y - 3 + ThIconM.Y_move, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, imAttr) 'MensTodayPic
        ' The day is drawn twice, white one pixel right of and above the dark blue copy, which
        ' leaves a light edge that keeps the number readable over the icon.
        g.DrawString(Today.Day, font, brWh, P_TXT.X + 6, P_TXT.Y + 4) 'TD.ForeColor
        g.DrawString(Today.Day, font, brDb, P_TXT.X + 5, P_TXT.Y + 5) 'TD.ForeColor

        imAttr = New Imaging.ImageAttributes
        imAttr.SetColorKey(ThIconO.Icon.GetPixel(0, 0), ThIconO.Icon.GetPixel(0, 0))

        g.DrawImage(ThIconO.Icon, New Rectangle(P_TXT.X + 6 + ThIconO.X_move, P_TXT.Y + 22 + ThIconO.Y_move, 20, 16), 0, 0, 20, 16, GraphicsUnit.Pixel, imAttr) 'OvulTodayPic
        g.DrawString(Today.Day, font, brWh, P_TXT.X + 6, P_TXT.Y + 29) 'TD.ForeColor
        g.DrawString(Today.Day, font, brDb, P_TXT.X + 5, P_TXT.Y + 30) 'TD.ForeColor

        font = New Font("Tahoma", 8.5, FontStyle.Regular)
        Dim ImToday As New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.Today.gif"))
        ' Drawn at its own size with no colour key; the two green copies of the day, one pixel
        ' apart, give a heavier stroke.
        g.DrawImage(ImToday, P_TXT.X + 6 - 4, P_TXT.Y + 47 + 22) 'Today.gif
        g.DrawString(Today.Day, font, brG, P_TXT.X + 6, P_TXT.Y + 54) 'TD.ForeColor
        g.DrawString(Today.Day, font, brG, P_TXT.X + 5, P_TXT.Y + 55) 'TD.ForeColor

        font = New Font("Tahoma", 8, FontStyle.Regular)

        imAttr = New Imaging.ImageAttributes
        imAttr.SetColorKey(ThIconMP.Icon.GetPixel(0, 0), ThIconMP.Icon.GetPixel(0, 0))
        ' Forecast icons start 7 px left of and 7 px below the row, then add the theme offset; for
        ' Careful the rectangle's left is 20+6-7+11 = 30 and its top is 50+72+7-6 = 123.
        g.DrawImage(ThIconMP.Icon, New Rectangle(P_TXT.X + 6 - 7 + ThIconMP.X_move, P_TXT.Y + 72 + 7 + ThIconMP.Y_move, 20, 16), _
        0, 0, 20, 16, GraphicsUnit.Pixel, imAttr) 'MensPredPic

        g.DrawString(Today.Day, font, brWh, P_TXT.X + 6, P_TXT.Y + 79) 'TD.ForeColor
        g.DrawString(Today.Day, font, brDb, P_TXT.X + 5, P_TXT.Y + 80) 'TD.ForeColor
        imAttr = New Imaging.ImageAttributes
        imAttr.SetColorKey(ThIconOP.Icon.GetPixel(0, 0), ThIconOP.Icon.GetPixel(0, 0))

        g.DrawImage(ThIconOP.Icon, New Rectangle(P_TXT.X + 6 - 7 + ThIconOP.X_move, P_TXT.Y + 97 + 7 + ThIconOP.Y_move, 20, 16), _
        0, 0, 20, 16, GraphicsUnit.Pixel, imAttr) 'OvulPredPic

        g.DrawString(Today.Day, font, brWh, P_TXT.X + 6, P_TXT.Y + 104) 'TD.ForeColor
        g.DrawString(Today.Day, font, brDb, P_TXT.X + 5, P_TXT.Y + 105) 'TD.ForeColor

        font = New Font("Tahoma", 8.5, FontStyle.Regular)
        ' Labels start 25 px right of the row origin, to the right of the icons and day numbers.
        g.DrawString(" - Menstruation period", font, brBl, P_TXT.X + 25, P_TXT.Y + 5)
        g.DrawString(" - Risky days (high chance of fertility)", font, brBl, P_TXT.X + 25, P_TXT.Y + 5 + 25)
        g.DrawString(" - Today", font, brBl, P_TXT.X + 25, P_TXT.Y + 5 + 50)
        g.DrawString(" - Menstruation forecast", font, brBl, P_TXT.X + 25, P_TXT.Y + 5 + 75)
        g.DrawString(" - Risky days forecast", font, brBl, P_TXT.X + 25, P_TXT.Y + 5 + 100)
    End Sub

End Class

' Holds the program's shared settings and state as module fields, and works with two text files
' under MyPath: a notes file of date-separator-text lines and a data file of one date per line.
' Once normalized, each file starts with the FormatAttribute header line. ClassNotes reads the
' notes file to prefill a note dialog for one date, then rewrites or appends to that file when a
' note is saved. CheckForAbnormalIntervals reads a cycle limit from the registry and normalizes
' both files before parsing the data file, because the parsing skips the first line as a header.
' It then warns about gaps longer than the limit.
Imports System.IO
Imports Microsoft
Imports System.Globalization
Imports System.Windows.Forms
Imports Converter.DateConverter
Imports OpenNETCF.Win32

Module General
    ''' <summary>
    ''' Declared without an element type, so each of its 43 by 3 elements is an Object.
    ''' </summary>
    Public MyCoordinates(42, 2)
    Public MyClic As Integer
    Public MyStartDate As DateTime
    Public MyClickedItem As Integer
    Public MyLoadDate(0) As DateTime
    Public AverageCycle As Integer
    Public LastCycleDate As DateTime
    Public MyCurDay As DateTime
    Public MyPredictLastCycleDate As DateTime
    Public n As Integer
    Public l As Integer
    Public NoFile As Boolean
    Public Transition As Integer
    Public OnTheDay As Integer
    Public MyPath As String
    Public MyMonth As Integer = Now.Month
    Public MyYear As DateTime = Now
    Public BackGroundColor As BackgroundType
    Public IconsSet As IconsSetType
    Public MinCycle As Integer
    Public MaxCycle As Integer
    Public OvulBeg As Integer
    Public MenstPer As Integer
    Public PermitWork As Boolean = True
    ''' <summary>
    ''' Written as the first line of every rewritten file; a first line equal to it tells the
    ''' Normalize routines the file is already converted, and readers skip that line.
    ''' </summary>
    Public FormatAttribute As String = "en-US Formatted"
    Public regInfoStr As String
    Public wFont As Drawing.FontStyle

    Enum BackgroundType
        None
        Green
        Blue
    End Enum

    Enum IconsSetType
        Classic
        Careful
        Butterfly
    End Enum

    Class ClassNotes
        Private iText As String
        Private iDate As DateTime

        ''' <summary>
        ''' Only loads and shows the note; it stores the dialog's final text in iText and the date
        ''' in iDate for NoteText and NoteDate, and saving is left to WriteTextNote.
        ''' </summary>
        Public Sub OpenTextNote(ByVal wDate As DateTime)
            Dim noteForm As New FrmNote
            Dim mySeparator As String = "-&nbsp-"
            iDate = wDate
            noteForm.Location = New Point(60, 50)
            If File.Exists(MyPath & "\notes.txt") Then
                Dim noteList(0) As Notes
                Dim rStr As StreamReader = File.OpenText(MyPath & "\notes.txt")
                Dim j As Integer
                ' The first line is skipped as the header without checking it.
                rStr.ReadLine()
                Dim strLine As String
                While rStr.Peek <> -1
                    strLine = rStr.ReadLine()
                    ReDim Preserve noteList(j)
                    ' InStr is 1-based, so the date is the text before the seven-character
                    ' separator and the note is what follows it; for "D-&nbsp-hi" (length 10,
                    ' separator at 2) Left takes 1 character giving "D" and Right takes 10-2-6=2
                    ' giving "hi".
                    noteList(j).wDate = DBtoLocale(Left(strLine, InStr(strLine, mySeparator) - 1))
                    noteList(j).wNote = Right(strLine, Len(strLine) - InStr(strLine, mySeparator) - 6)
                    j = j + 1
                End While
                rStr.Close()
                ' The first entry whose date equals wDate exactly, time part included, fills the
                ' dialog; later duplicates are ignored.
                For j = 0 To UBound(noteList)
                    If noteList(j).wDate = wDate Then
                        noteForm.NoteTxt.Text = noteList(j).wNote
                        Exit For
                    End If
                Next
            End If
            noteForm.LblDate.Text = wDate.ToShortDateString()
            noteForm.ShowDialog()
            iText = noteForm.NoteTxt.Text
            noteForm.Dispose()
        End Sub

        Public ReadOnly Property NoteText() As String
            Get
                Return iText
            End Get
        End Property

        Public ReadOnly Property NoteDate() As DateTime
            Get
                Return iDate
            End Get
        End Property

        ''' <summary>
        ''' An existing note for wDate is replaced and the whole file is rewritten; otherwise a new
        ''' line is appended. Saving empty text for an existing date removes that note, and empty
        ''' text for a new date writes nothing.
        ''' </summary>
        Public Sub WriteTextNote(ByVal wText As String, ByVal wDate As DateTime)
            Dim mySeparator As String = "-&nbsp-"
            Dim open As Boolean = True
            Dim j As Integer
            Dim noteList() As Notes
            Dim written As Boolean
            ' The dialog's placeholder text counts as no note, so the file is left untouched.
            If wText = "<Type here your note>" Then Exit Sub
            ' Line breaks become spaces so that each note stays on one line of the file, as the
            ' reader expects.
            wText = Replace(Replace(wText, vbCrLf, " "), vbLf, " ")
            If File.Exists(MyPath & "\notes.txt") Then
                ' The open flag records whether the header still has to be written before
                ' appending; it is True when the file is missing or empty.
                open = False
                Dim rStr As StreamReader = File.OpenText(MyPath & "\notes.txt")
                ' Gives noteList one element, so the UBound loop below runs even when the file has
                ' no note lines.
                ReDim noteList(0)
                ' An empty file still needs its header.
                If rStr.Peek() <> -1 Then rStr.ReadLine() Else open = True
                Dim strLine As String
                While rStr.Peek <> -1
                    strLine = rStr.ReadLine()
                    ReDim Preserve noteList(j)
                    noteList(j).wDate = DBtoLocale(Left(strLine, InStr(strLine, mySeparator) - 1))
                    noteList(j).wNote = Right(strLine, Len(strLine) - InStr(strLine, mySeparator) - 6)
                    j = j + 1
                End While
                rStr.Close()
                For j = 0 To UBound(noteList)
                    If noteList(j).wDate = wDate Then
                        noteList(j).wNote = wText
                        written = True
                        Exit For
                    End If
                Next
            End If
            Dim wStr As StreamWriter
            Dim strLn As String
            ' When no entry matched, only the new line is appended and the existing lines stay as
            ' they are.
            If Not written Then
                If wText <> "" Then
                    wStr = File.AppendText(MyPath & "\notes.txt")
                    If open Then wStr.WriteLine(FormatAttribute)
                    strLn = LocaleToDB(wDate) & mySeparator & wText
                    wStr.WriteLine(strLn)
                End If
            Else
                ' Deleting first makes AppendText start a fresh file, which then receives the
                ' header and the updated list.
                File.Delete(MyPath & "\notes.txt")
                wStr = File.AppendText(MyPath & "\notes.txt")
                wStr.WriteLine(FormatAttribute)
                For j = 0 To UBound(noteList)
                    ' Entries whose text is empty are dropped, which is how clearing a note
                    ' deletes it.
                    If noteList(j).wNote <> "" Then
                        strLn = LocaleToDB(noteList(j).wDate) & mySeparator & noteList(j).wNote
                        wStr.WriteLine(strLn)
                    End If
                Next
            End If
            If wStr IsNot Nothing Then wStr.Close()
        End Sub

        Private Structure Notes
            Dim wDate As DateTime
            Dim wNote As String
        End Structure

    End Class

    ''' <summary>
    ''' Runs only when the data file exists. Each consecutive pair of dates is compared, and every
    ''' gap above MaxCycle shows its own message; with MaxCycle 37, dates Jan 1 and Feb 10 differ by
    ''' 40 days and trigger a warning naming Jan 1.
    ''' </summary>
    Function CheckForAbnormalIntervals()
        Dim i As Integer = 0
        Dim Dates() As DateTime
        Dim msg As String
        If System.IO.File.Exists(MyPath & "\Data.txt") Then
            Dim reg As OpenNETCF.Win32.RegistryKey
            Try
                reg = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
                MaxCycle = CInt(reg.GetValue("MaxCycle"))
                reg.Dispose()
                If MaxCycle = 0 Then MaxCycle = 37
            Catch ex As Exception
                ' If the registry key cannot be opened or read, or holds no MaxCycle, the limit falls
                ' back to 37 days.
                MaxCycle = 37
            End Try
            ' Must run before the read below, which discards the first line as the header that
            ' NormalizeDates guarantees.
            NormalizeDates(MyPath & "\Data.txt")
            NormalizeNotes(MyPath & "\notes.txt")
            Dim Str As StreamReader = File.OpenText(MyPath & "\Data.txt")
            Str.ReadLine()
            While Str.Peek <> -1
                i = i + 1
                ReDim Preserve Dates(i - 1)
                Dates(i - 1) = DBtoLocale(Str.ReadLine())
            End While
            Str.Close()
            ' At least two dates are needed to form one interval.
            If i > 1 Then
                For i = 1 To UBound(Dates)
                    If DateDiff(DateInterval.Day, Dates(i - 1), Dates(i)) > MaxCycle Then
                        msg = "The cycle starting at " & Dates(i - 1).Date & " is superior to the maximum allowed cycle set in the options. Please, open the Settings dialog box to correct this value or insert a new cycle after the above mentioned."
                        MessageBox.Show(msg, "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Leaves a missing or already-headed file alone. Otherwise it splits every line into a date
    ''' and a text, converts the dates with DateConverter.Normalize, and rewrites the file with the
    ''' header. If the conversion returns Nothing, the file stays unchanged and a message is shown.
    ''' </summary>
    Public Sub NormalizeNotes(ByVal file As String)
        Dim j As Integer
        If Not System.IO.File.Exists(file) Then Exit Sub
        Dim rStr As StreamReader = System.IO.File.OpenText(file)
        Dim Dates(-1) As String
        Dim wText() As String
        If rStr.ReadLine() = FormatAttribute Then
            rStr.Close()
            Exit Sub
        End If
        rStr.Close()
        ' The file is reopened because the first line, read above, is a note entry rather than a
        ' header and must be parsed too.
        rStr = System.IO.File.OpenText(file)
        Dim mySeparator As String = "-&nbsp-"
        Dim strLine As String
        While rStr.Peek <> -1
            ReDim Preserve Dates(j)
            ReDim Preserve wText(j)
            strLine = rStr.ReadLine()
            Dates(j) = Left(strLine, InStr(strLine, mySeparator) - 1)
            wText(j) = Right(strLine, Len(strLine) - InStr(strLine, mySeparator) - 6)
            j = j + 1
        End While
        rStr.Close()
        Dates = DateConverter.DateConverter.Normalize(Dates)
        If Dates Is Nothing Then
            MessageBox.Show("The data file could not be formatted. Please, contact the support service.", "Girl's Best Friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim wStr As StreamWriter = System.IO.File.CreateText(file)
        wStr.WriteLine(FormatAttribute)
        j = 0
        ' Each converted date is paired with the note at the same index, so the order from the
        ' input is kept.
        For Each dateText As String In Dates
            wStr.WriteLine(dateText & mySeparator & wText(j))
            j = j + 1
        Next
        wStr.Close()
    End Sub

    ''' <summary>
    ''' Same conversion as NormalizeNotes but for whole lines holding only dates; it does not check
    ''' that the file exists, so callers check first, as CheckForAbnormalIntervals does.
    ''' </summary>
    Public Sub NormalizeDates(ByVal file As String)
        Dim vDate(-1) As String
        Dim j As Integer
        Dim rStr As StreamReader = System.IO.File.OpenText(file)
        If rStr.ReadLine() = FormatAttribute Then
            rStr.Close()
            Exit Sub
        End If
        rStr.Close()
        rStr = System.IO.File.OpenText(file)
        While rStr.Peek <> -1
            ReDim Preserve vDate(j)
            vDate(j) = rStr.ReadLine()
            j = j + 1
        End While
        rStr.Close()
        vDate = DateConverter.DateConverter.Normalize(vDate)
        If vDate Is Nothing Then
            MessageBox.Show("The data file could not be formatted. Please, contact the support service.", "Girl's Best Friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim wStr As StreamWriter = System.IO.File.CreateText(file)
        wStr.WriteLine(FormatAttribute)
        For Each dateText As String In vDate
            wStr.WriteLine(dateText)
        Next
        wStr.Close()
    End Sub

    Sub Inserting_iDate()
        ' Passes today's date and the count 5, the same count given to Prover in ProverkaPrav,
        ' then calls Insert_iDate.
        Dim Autre As New Zapischik.iDateIserter("SOFTWARE\BMgT\iDteK", "iDte", Today, "ControlPanel\UI\Znach", "Assu", 5)
        Autre.Insert_iDate()
    End Sub

    ''' <summary>
    ''' Results 1 and 2 allow use. Result 3 shows a message and FrmAbout, and closes the application
    ''' unless PermitWork is True once the dialog returns. Any other result leaves PermitWork and
    ''' regInfoStr as they were.
    ''' </summary>
    Sub ProverkaPrav()
        Dim provera As New Prover("SOFTWARE\Orn", "Crp", "SOFTWARE\BMgT\iDteK", "iDte", 5, "ControlPanel\UI\Znach", "Assu")
        Dim myAbout As FrmAbout
        Select Case provera.TsiCupleno
            Case 1
                PermitWork = True
                regInfoStr = "Registered software"
            Case 2
                PermitWork = True
                ' Days left is 5 minus the days since provera.iDte; if provera.iDte was two days
                ' ago, the text reads "3 days left in the trial period".
                regInfoStr = CStr(5 - DateDiff(DateInterval.Day, provera.iDte, Today)) & " days left in the trial period"
            Case 3
                PermitWork = False
                regInfoStr = "Trial period expired"
                MessageBox.Show("The trial period has expired. Please register.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                myAbout = New FrmAbout
                myAbout.ShowDialog()
                If Not PermitWork Then Application.Exit()
        End Select
    End Sub

    ''' <summary>
    ''' Copies every file in the executable's folder whose name ends in "txt" (case-sensitive, no
    ''' dot checked) into the fixed home folder, overwriting existing copies.
    ''' </summary>
    Public Sub CopyFilesToHomeDir()
        Dim homeDir As String = "\Program Files\Girls Best Friend"
        Dim execDir As String = Reflection.Assembly.GetExecutingAssembly().Location
        execDir = Path.GetDirectoryName(execDir)
        ' Exact string comparison; running from the home folder itself skips copying files onto
        ' themselves.
        If execDir = homeDir Then Exit Sub
        Dim execFiles() As String = IO.Directory.GetFiles(execDir)
        Dim ext As String
        For Each item As String In execFiles
            ext = Right(item, 3)
            If ext = "txt" Then
                ' The target path swaps the executable folder for the home folder and keeps the
                ' file name.
                File.Copy(item, Replace(item, execDir, homeDir), True)
            End If
        Next
    End Sub

End Module

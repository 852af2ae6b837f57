Option Explicit On
Imports System.IO
Imports Microsoft.Win32


''' <summary>
''' Declares the application's shared state and its file and registry helpers. Data.txt holds one
''' cycle-start date per line, and notes.txt holds one "date-&amp;nbsp-text" row per day, each file
''' after a header line.
''' </summary>
Module General

    Public Enum BackgroundType
        None
        Green
        Blue
    End Enum
    Public Enum IconsSetType
        Classic
        Careful
        Butterfly
    End Enum

    ''' <summary>
    ''' Starts True. ProverkaPrav sets it from the licence state, and only a value of False leads to
    ''' the application exiting.
    ''' </summary>
    Public PermitWork As Boolean = True
    Public NoFile As Boolean
    Public LastCycleDate As Date, AverageCycle As Integer, MyPredictLastCycleDate As Date, OnTheDay As Integer, MinCycle As Integer, MaxCycle As Integer, OvulBeg As Integer, MenstPer As Integer
    Public Transition As Integer, l As Integer, n As Integer
    Public MyLoadDate(0) As Date
    Public MyMonth As Integer = Now.Month
    Public wFont As FontStyle
    Public MyYear As Date = Now
    Public MyCoordinates(42, 2)
    Public regInfoStr As String, BackGroundColor As BackgroundType, IconsSet As IconsSetType
    Public MyClic As Integer, MyStartDate As Date, MyClickedItem As Integer, MyCurDay As Date
    ''' <summary>
    ''' This is the header line written first to Data.txt and notes.txt once they are converted. The
    ''' normalizers treat a file whose first line equals it as already converted, and every reader
    ''' skips that line.
    ''' </summary>
    Public FormatAttribute As String = "en-US Formatted"


    ''' <summary>
    ''' Shows one warning for each pair of adjacent dates in Data.txt that lie more than MaxCycle
    ''' days apart. MaxCycle is read from HKLM. If the key or value is missing, the open or read
    ''' throws and 37 is used instead. Example: two starts 45 days apart with the default value give
    ''' 45 &gt; 37, so one warning names the earlier date.
    ''' </summary>
    Public Function CheckForAbnormalIntervals()
        Dim i As Integer = 0, iDateArray() As Date, CycleReg As RegistryKey
        If File.Exists(Application.StartupPath + "\Data.txt") = True Then
            Try
                CycleReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
                MaxCycle = CInt(CycleReg.GetValue("MaxCycle"))
                CycleReg.Close()
            Catch exp As Exception
                MaxCycle = 37
            End Try
            ' Both files are converted before reading, so the first line is the header and each
            ' date line is in the form DBtoLocale reads.
            NormalizeDates(Application.StartupPath + "\Data.txt")
            NormalizeNotes(Application.StartupPath + "\notes.txt")
            Dim dataFile As StreamReader = File.OpenText(Application.StartupPath + "\Data.txt")
            ' Discards the header line.
            Dim RecDate As String = dataFile.ReadLine()
            While dataFile.Peek <> -1
                i = i + 1
                ReDim Preserve iDateArray(i - 1)
                iDateArray(i - 1) = Converter.DateConverter.DBtoLocale(dataFile.ReadLine())
            End While
            dataFile.Close()
            ' At least two dates are needed to form a gap.
            If i > 1 Then
                For i = 1 To UBound(iDateArray)
                    ' Only neighbours in file order are compared, counting calendar days from the
                    ' earlier line to the later one.
                    If DateDiff(DateInterval.Day, iDateArray(i - 1), iDateArray(i)) > MaxCycle Then
                        MessageBox.Show("The cycle starting at " & CStr(iDateArray(i - 1).Date) & " is superior to the maximum allowed cycle set in the options. Please, open the Settings dialog box to correct this value or insert a new cycle after the above mentioned.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Converts an unconverted notes file in place. Each row is split at the separator into date
    ''' text and note, and all dates go through Normalize as one array. The file is then rewritten
    ''' as the header plus the rows. A missing file, or one already starting with the header, is
    ''' left alone.
    ''' </summary>
    Public Sub NormalizeNotes(ByVal fileName As String)
        If Not File.Exists(fileName) Then Exit Sub

        Dim sArray(-1) As String, i As Integer, dateText As String
        Dim ArchiveFormatted As StreamReader = File.OpenText(fileName)
        If ArchiveFormatted.ReadLine = FormatAttribute Then
            ArchiveFormatted.Close()
            Exit Sub
        Else
            ArchiveFormatted.Close()
            ArchiveFormatted = File.OpenText(fileName)
            Dim SeparatorCode As String = "-&nbsp-"
            Dim d() As String
            While ArchiveFormatted.Peek <> -1
                ReDim Preserve sArray(i), d(i)
                Dim row As String = ArchiveFormatted.ReadLine
                ' The separator is 7 characters long. For the row "abc-&nbsp-xyz", InStr gives 4,
                ' so Left takes 3 characters ("abc"), and Right takes 13 - 4 - 6 = 3 characters
                ' ("xyz").
                sArray(i) = Left(row, InStr(row, SeparatorCode) - 1)
                d(i) = Right(row, Len(row) - InStr(row, SeparatorCode) - 6)
                i += 1
            End While
            ArchiveFormatted.Close()

            ' If Normalize returns Nothing, the file is not rewritten and the user is warned
            ' instead.
            sArray = Converter.DateConverter.Normalize(sArray)
            If Not sArray Is Nothing Then
                Dim Archive As StreamWriter = File.CreateText(fileName)
                Archive.WriteLine(FormatAttribute)
                i = 0
                For Each dateText In sArray
                    ' Each converted date is paired again with the note at the same index.
                    Archive.WriteLine(dateText & SeparatorCode & d(i))
                    i += 1
                Next
                Archive.Close()
            Else
                MessageBox.Show("The data file could not be formatted. Please, contact the support service.", "Girl's Best Friend", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like NormalizeNotes for a file of one date per line. It has no existence check, so the
    ''' caller must confirm the file exists, as CheckForAbnormalIntervals does.
    ''' </summary>
    Public Sub NormalizeDates(ByVal fileName As String)
        Dim sArray(-1) As String, i As Integer, dateText As String
        Dim ArchiveFormatted As StreamReader = File.OpenText(fileName)
        If ArchiveFormatted.ReadLine = FormatAttribute Then
            ArchiveFormatted.Close()
            Exit Sub
        Else
            ArchiveFormatted.Close()
            ArchiveFormatted = File.OpenText(fileName)
            Do Until ArchiveFormatted.Peek = -1
                ReDim Preserve sArray(i)
                sArray(i) = ArchiveFormatted.ReadLine
                i += 1
            Loop
            ArchiveFormatted.Close()

            sArray = Converter.DateConverter.Normalize(sArray)
            If Not sArray Is Nothing Then
                Dim Archive As StreamWriter = File.CreateText(fileName)
                Archive.WriteLine(FormatAttribute)
                For Each dateText In sArray
                    Archive.WriteLine(dateText)
                Next
                Archive.Close()
            Else
                MessageBox.Show("The data file could not be formatted. Please, contact the support service.", "Girl's Best Friend", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores today's date and its derived check value under HKLM, passing a trial length of 5
    ''' days. Once the keys exist, later calls leave them unchanged.
    ''' </summary>
    Public Sub Inserting_iDate()
        Dim Insertion As Zapischik.iDateIserter
        Insertion = New Zapischik.iDateIserter("SOFTWARE\BMgT\iDteK", "iDte", Today, "SOFTWARE\UI\Znach", "Assu", 5)
        Insertion.Insert_iDate()
    End Sub

    ''' <summary>
    ''' Maps TsiCupleno to PermitWork and the status text: 1 means registered, 2 means the trial is
    ''' running, and 3 means the trial has expired.
    ''' </summary>
    Public Sub ProverkaPrav()
        Dim Proverka As Prover
        Proverka = New Prover("SOFTWARE\Orn", "Crp", "SOFTWARE\BMgT\iDteK", "iDte", 5, "SOFTWARE\UI\Znach", "Assu")
        Select Case Proverka.TsiCupleno
            Case 1
                PermitWork = True
                regInfoStr = "Registered software"
            Case 2
                PermitWork = True
                ' Example: if the stored date is 2 days ago, the text reads 5 - 2 = "3 days left".
                regInfoStr = CStr(5 - DateDiff(DateInterval.Day, Proverka.iDte, Microsoft.VisualBasic.Today)) & " days left in the trial period"
            Case 3
                PermitWork = False
                regInfoStr = "Trial period expired"
                MessageBox.Show("The trial period has expired. Please register.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' PermitWork is checked again after the dialog closes, so the application exits
                ' unless the flag was set to True while the dialog was open.
                Dim DemoFrontForm As New FrmAbout
                DemoFrontForm.ShowDialog()
                If PermitWork = False Then System.Windows.Forms.Application.Exit()
        End Select
    End Sub

    ''' <summary>
    ''' Reads and writes per-day notes in notes.txt. OpenTextNote shows the editor and keeps its
    ''' outcome in NoteText and NoteDate, which the caller can pass on to WriteTextNote.
    ''' </summary>
    Public Class ClassNotes

        Private Structure Notes
            Dim wDate As Date, wNote As String
        End Structure

        Public Sub OpenTextNote(ByVal wDate As Date)
            Dim noteForm As New FrmNote
            Dim SeparatorCode As String = "-&nbsp-"
            Dim i As Integer
            ' Set before the dialog, so NoteDate names the day that was shown.
            iDate = wDate
            With noteForm
                .Location = New System.Drawing.Point(60, 50)
            End With
            If File.Exists(Application.StartupPath + "\notes.txt") Then
                Dim noteList(0) As Notes, Reading As StreamReader, row As String
                Reading = File.OpenText(Application.StartupPath + "\notes.txt")
                ' Skips the header line.
                Reading.ReadLine()
                Do While Reading.Peek <> -1
                    row = Reading.ReadLine
                    ReDim Preserve noteList(i)
                    noteList(i).wDate = Converter.DateConverter.DBtoLocale(Left(row, InStr(row, SeparatorCode) - 1))
                    noteList(i).wNote = Right(row, Len(row) - InStr(row, SeparatorCode) - 6)
                    i += 1
                Loop
                Reading.Close()
                ' The first row whose date equals wDate fills the editor. If nothing matches, the
                ' editor keeps its own text.
                For i = 0 To UBound(noteList)
                    If noteList(i).wDate = wDate Then
                        noteForm.NoteTxt.Text = noteList(i).wNote
                        Exit For
                    End If
                Next
            End If
            noteForm.LblDate.Text = wDate.ToShortDateString
            noteForm.ShowDialog()
            ' The text is read after the modal dialog closes and before Dispose, so it holds
            ' whatever the user left there.
            iText = noteForm.NoteTxt.Text
            noteForm.Dispose()
        End Sub

        ''' <summary>
        ''' Ignores the placeholder text and turns line breaks into spaces, so each note stays on
        ''' one row. If a note exists for that date, it is replaced and the whole file is rewritten,
        ''' dropping rows with empty text, so saving an empty text deletes the note. Otherwise
        ''' non-empty text is appended as a new row.
        ''' </summary>
        Public Sub WriteTextNote(ByVal wText As String, ByVal wDate As Date)
            Dim SeparatorCode As String = "-&nbsp-"
            Dim noteslines As StreamWriter, row As String
            Dim i As Integer, noteModified As Boolean
            Dim noteList() As Notes
            ' When True, the header must be written before appending. It stays True only when the
            ' file is missing or empty.
            Dim wProcess As Boolean = True
            If wText = "<Type here your note>" Then
                Exit Sub
            Else
                wText = Replace(Replace(wText, vbCrLf, " "), vbLf, " ")
            End If
            If File.Exists(Application.StartupPath + "\notes.txt") Then
                wProcess = False
                Dim archive As StreamReader = File.OpenText(Application.StartupPath + "\notes.txt")
                ' Gives the list one element even when there are no rows, so the scan below has
                ' something to check.
                ReDim noteList(0)
                If archive.Peek <> -1 Then
                    archive.ReadLine()
                Else : wProcess = True : GoTo terminare ' An empty file still needs its header.
                End If

                Do While archive.Peek <> -1
                    row = archive.ReadLine
                    ReDim Preserve noteList(i)
                    noteList(i).wDate = Converter.DateConverter.DBtoLocale(Left(row, InStr(row, SeparatorCode) - 1))
                    noteList(i).wNote = Right(row, Len(row) - InStr(row, SeparatorCode) - 6)
                    i += 1
                Loop
terminare:      archive.Close()
                For i = 0 To UBound(noteList)
                    If noteList(i).wDate = wDate Then
                        noteList(i).wNote = wText
                        noteModified = True
                        Exit For
                    End If
                Next
            End If
            If Not noteModified Then
                If wText <> "" Then
                    noteslines = File.AppendText(Application.StartupPath + "\notes.txt")
                    If wProcess = True Then noteslines.WriteLine(General.FormatAttribute)
                    row = Converter.DateConverter.LocaleToDB(wDate) & SeparatorCode & wText
                    noteslines.WriteLine(row)
                End If
            Else
                ' The file is deleted and rebuilt from the updated list.
                File.Delete(Application.StartupPath + "\notes.txt")
                noteslines = File.AppendText(Application.StartupPath + "\notes.txt")
                noteslines.WriteLine(General.FormatAttribute)
                For i = 0 To UBound(noteList)
                    If noteList(i).wNote <> "" Then
                        row = Converter.DateConverter.LocaleToDB(noteList(i).wDate) & SeparatorCode & noteList(i).wNote
                        noteslines.WriteLine(row)
                    End If
                Next
            End If
            ' The writer is still Nothing when there was no match and the text was empty, because
            ' nothing was opened.
            If Not noteslines Is Nothing Then noteslines.Close()
        End Sub
        Private iText As String, iDate As Date

        Public ReadOnly Property NoteText() As String
            Get
                Return iText
            End Get
        End Property

        Public ReadOnly Property NoteDate() As Date
            Get
                Return iDate
            End Get
        End Property
    End Class
End Module

Imports Converter.DateConverter

''' <summary>
''' Writes notes through a day's menu and checks notes.txt and the note mark.
''' </summary>
Public Class NoteTests
    Inherits CalendarTest

    <Fact>
    Public Sub ATextNoteIsSavedOnOneLineAndMarksItsDay()
        Start()
        Dim day As Date = Today.AddDays(-1)
        ' A CR-LF pair and a bare line feed each become a single space in the saved line.
        WriteNote(day, "first line" & vbCrLf & "second" & vbLf & "third")

        ' Each line is the date, the separator -&nbsp- and the text.
        Assert.Equal({"en-US Formatted", LocaleToDB(day) & "-&nbsp-first line second third"}, File.ReadAllLines(DataFile("notes.txt")))
        Assert.Contains("note", Marks(Calendar, day))
    End Sub

    <Fact>
    Public Sub ANoteIsReplacedDroppedWhenEmptiedAndThePlaceholderSavesNothing()
        Dim first As Date = Today.AddDays(-2)
        Dim second As Date = Today.AddDays(-1)
        Start()
        ' The placeholder is what an empty note opens with; closing with it unchanged writes no
        ' file.
        Assert.Equal("<Type here your note>", WriteNote(first, "<Type here your note>"))
        Assert.False(File.Exists(DataFile("notes.txt")))
        WriteNote(first, "one")
        WriteNote(second, "two")

        ' The returned text proves the first note was stored and read back when it was reopened.
        Assert.Equal("one", WriteNote(first, "changed"))
        Assert.Equal({"en-US Formatted", LocaleToDB(first) & "-&nbsp-changed", LocaleToDB(second) & "-&nbsp-two"}, File.ReadAllLines(DataFile("notes.txt")))
        ' Emptying the note removes its line; the other day's note stays.
        WriteNote(first, "")
        Assert.Equal({"en-US Formatted", LocaleToDB(second) & "-&nbsp-two"}, File.ReadAllLines(DataFile("notes.txt")))
        Assert.DoesNotContain("note", Marks(Calendar, first))
    End Sub

    ''' <summary>Opens the day's note from its menu, types text and closes it; gives the text it opened with.</summary>
    Private Function WriteNote(ByVal day As Date, ByVal text As String) As String
        ' Stays Nothing if no note window appears.
        Dim opened As String = Nothing
        ShowMonth(Calendar, day)
        Dim menu As Menu = DayMenu(Calendar, day)
        Ui.Run(Sub() Item(menu, "Text note").PerformClick(),
               Function(f)
                   ' Other windows, such as message boxes, are left to Ui's own handling.
                   Dim note As FrmNote = TryCast(f, FrmNote)
                   If note Is Nothing Then Return False
                   opened = note.NoteTxt.Text
                   note.NoteTxt.Text = text
                   Ui.Click(note.BtnClose)
                   Return True
               End Function)
        Return opened
    End Function
End Class

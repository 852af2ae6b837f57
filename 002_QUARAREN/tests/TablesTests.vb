''' <summary>
''' Builds the info window's cycle and note lists from three fixed starts and two notes, then checks
''' their rows, what activating a row opens or shows, and sorting by column.
''' </summary>
Public Class TablesTests
    Inherits CalendarTest

    ''' <summary>
    ''' Gaps: 10 January to 7 February is 28 days, and 7 February to 10 March 2024 is 32 with the
    ''' leap day included. The last cycle lists 0.
    ''' </summary>
    Private ReadOnly Starts() As Date = {New Date(2024, 1, 10), New Date(2024, 2, 7), New Date(2024, 3, 10)}

    Public Sub New()
        WriteData(Starts)
        ' The first note is longer than twenty characters, so its list text is cut.
        File.WriteAllLines(DataFile("notes.txt"), {"en-US Formatted", "1/10/2024-&nbsp-a note longer than twenty characters", "3/10/2024-&nbsp-short"})
    End Sub

    <Fact>
    Public Sub TablesListTheCyclesAndNotesAndOpenWhatIsClicked()
        Start()
        Dim cycles(), notes(), opened, refreshed() As String
        Ui.Run(Sub() Calendar.MenuItem4.PerformClick(),
               Function(f)
                   ' The note opened from the list is answered here, by the same callback as the
                   ' info window.
                   If TypeOf f Is FrmNote Then
                       opened = CType(f, FrmNote).NoteTxt.Text
                       CType(f, FrmNote).NoteTxt.Text = "edited"
                       Ui.Click(CType(f, FrmNote).BtnClose)
                       Return True
                   End If
                   Dim info As FrmInfo = TryCast(f, FrmInfo)
                   If info Is Nothing Then Return False
                   cycles = Rows(info.LVcyc)
                   notes = Rows(info.LVnotes)
                   Activate(info.LVnotes, 1)
                   refreshed = Rows(info.LVnotes)
                   Activate(info.LVcyc, 1)
                   Return True
               End Function)

        Assert.Equal({CStr(Starts(0)) & " 28", CStr(Starts(1)) & " 32", CStr(Starts(2)) & " 0"}, cycles)
        ' Notes are cut to their first 20 characters, and each is followed by three dots.
        Assert.Equal({CStr(Starts(0)) & " a note longer than t...", CStr(Starts(2)) & " short..."}, notes)
        Assert.Equal("short", opened)
        Assert.Equal({CStr(Starts(0)) & " a note longer than t...", CStr(Starts(2)) & " edited..."}, refreshed)
        Assert.Equal(New Date(2024, 2, 1), ShownMonth(Calendar))
    End Sub

    <Fact>
    Public Sub AColumnClickSortsByThatColumnAndASecondOneReverses()
        Start()
        Dim sorted As New List(Of String)
        Ui.Run(Sub() Calendar.MenuItem4.PerformClick(),
               Function(f)
                   Dim info As FrmInfo = TryCast(f, FrmInfo)
                   If info Is Nothing Then Return False
                   For Each click As Object() In New Object()() {New Object() {info.LVcyc, 1}, New Object() {info.LVcyc, 1}, New Object() {info.LVcyc, 0},
                                                                 New Object() {info.LVnotes, 0}, New Object() {info.LVnotes, 1}, New Object() {info.LVnotes, 1}}
                       Ui.Invoke(click(0), "OnColumnClick", New ColumnClickEventArgs(click(1)))
                       ' Keeps the second space-parted word of each row: the length for cycles and
                       ' the note's first word for notes.
                       sorted.Add(String.Join(",", Rows(click(0)).Select(Function(r) r.Split(" "c)(1))))
                   Next
                   info.Close()
                   Return True
               End Function)

        ' Cycles sort by ascending length, then reversed, then in date order. For notes, the first
        ' date click lists March before January, the reverse of how they were first listed.
        Assert.Equal({"0,28,32", "32,28,0", "28,32,0", "short...,a", "a,short...", "short...,a"}, sorted)
    End Sub

    ''' <summary>Clicks a row of a list, which activates it with one click.</summary>
    Private Sub Activate(ByVal list As ListView, ByVal row As Integer)
        list.Items(row).Focused = True
        Ui.Invoke(list, "OnItemActivate", EventArgs.Empty)
    End Sub
End Class

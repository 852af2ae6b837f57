' Lists two sets of records read from text files under MyPath: cycle dates from Data.txt, each
' with the number of days to the next date, and notes from notes.txt, each shown with a shortened
' preview. Both loaders skip the first line of their file, fill a DataTable, then use
' DataTable.Select to order the rows into a ListView. Each loader stores the order it used in a
' field, so that a click on a column header toggles that column between ascending and descending.
' Activating a cycle sets CycleSelect and closes the form, while activating a note opens it
' through ClassNotes, writes it back, sets NotesChanged and reloads the notes in the same order.
Imports Converter.DateConverter

Public Class FrmInfo

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Only the cycle list's columns are added here. Both lists start in ascending date order and
    ''' react to a single click.
    ''' </summary>
    Private Sub FrmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LVcyc.Columns.Add("Date", 95, HorizontalAlignment.Left)
        LVcyc.Columns.Add("Duration", 95, HorizontalAlignment.Left)
        LVcyc.Activation = ItemActivation.OneClick
        LVnotes.Activation = ItemActivation.OneClick
        Populate_LVcyc(OrderCycles.DateASC)
        Populate_LVnotes(OrderNotes.DateASC)
    End Sub

    ''' <summary>
    ''' These are set to True by the item-activation handlers and are never reset in this form.
    ''' </summary>
    Friend CycleSelect As Boolean
    Friend NotesChanged As Boolean
    Private CyclesSorted As OrderCycles
    Private Enum OrderCycles
        DateDESC
        DateASC
        DurationDESC
        DurationASC
    End Enum
    Private NotesSorted As OrderNotes
    Private Enum OrderNotes
        DateDESC
        DateASC
        NoteDESC
        NoteASC
    End Enum

    ''' <summary>
    ''' Rebuilds LVcyc from Data.txt in the requested order and records that order in CyclesSorted
    ''' for the column-click toggle. If the file is missing, the list is left untouched.
    ''' </summary>
    Private Sub Populate_LVcyc(ByVal OrderBY As OrderCycles)
        Dim wDte As DateTime
        Dim CyclesSORTorder As String
        CyclesSorted = OrderBY
        If IO.File.Exists(MyPath & "\Data.txt") Then
            Dim reader As IO.StreamReader = IO.File.OpenText(MyPath & "\Data.txt")
            Dim I As Integer
            Dim count As Integer
            ' Starts as an empty array, so with no data lines UBound is -1 and the row loop below
            ' never runs.
            Dim vCycles(-1) As Date
            Dim CyDuration As Integer
            reader.ReadLine()
            While reader.Peek <> -1
                ReDim Preserve vCycles(count)
                vCycles(count) = DBtoLocale(reader.ReadLine)
                count = count + 1
            End While
            reader.Close()
            ' Sorting ascending first means each duration is measured to the next later date,
            ' whatever display order is chosen afterwards.
            Array.Sort(vCycles)
            Dim CyclesTable As New DataTable
            Dim DataColumns As DataColumn
            DataColumns = New DataColumn("wDte", Type.GetType("System.DateTime"))
            CyclesTable.Columns.Add(DataColumns)
            DataColumns = New DataColumn("Duration", Type.GetType("System.Int32"))
            CyclesTable.Columns.Add(DataColumns)
            ' For the dates 1 Mar, 29 Mar and 26 Apr, the durations are 28, 28 and 0.
            For I = 0 To UBound(vCycles)
                ' The latest date has no successor, so its duration is 0.
                If I <> UBound(vCycles) Then
                    CyDuration = DateDiff(DateInterval.Day, vCycles(I), vCycles(I + 1))
                Else
                    CyDuration = 0
                End If
                wDte = vCycles(I)
                Dim CyRow As DataRow
                CyRow = CyclesTable.NewRow
                CyRow("wDte") = wDte
                CyRow("Duration") = CyDuration
                CyclesTable.Rows.Add(CyRow)
            Next
            Select Case OrderBY
                Case OrderCycles.DateASC
                    CyclesSORTorder = "wDte ASC"
                Case OrderCycles.DateDESC
                    CyclesSORTorder = "wDte DESC"
                Case OrderCycles.DurationASC
                    CyclesSORTorder = "Duration ASC"
                Case OrderCycles.DurationDESC
                    CyclesSORTorder = "Duration DESC"
            End Select
            ' Durations are never negative here because the dates are sorted, so this filter keeps
            ' every row and only the sort string matters.
            Dim rowsArray() As DataRow = CyclesTable.Select("Duration >= 0", CyclesSORTorder)
            LVcyc.Items.Clear()
            For Each row As DataRow In rowsArray
                ' The text passed to the constructor is replaced on the next line by the date.
                Dim Item As New ListViewItem("wDate")
                Item.Text = row("wDte")
                LVcyc.Items.Add(Item)
                Dim SubItem As New ListViewItem.ListViewSubItem
                SubItem.Text = row("Duration")
                Item.SubItems.Add(SubItem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Column 0 toggles date order and any other column toggles duration order. Coming from any
    ''' other sort, the first click gives ascending order.
    ''' </summary>
    Private Sub LVcyc_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LVcyc.ColumnClick
        If e.Column = 0 Then
            If CyclesSorted = OrderCycles.DateASC Then
                Populate_LVcyc(OrderCycles.DateDESC)
            Else
                Populate_LVcyc(OrderCycles.DateASC)
            End If
        Else
            If CyclesSorted = OrderCycles.DurationASC Then
                Populate_LVcyc(OrderCycles.DurationDESC)
            Else
                Populate_LVcyc(OrderCycles.DurationASC)
            End If
        End If
    End Sub
    Private Sub LVcyc_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVcyc.ItemActivate
        CycleSelect = True
        Me.Close()
    End Sub

    Private Sub Populate_LVnotes(ByVal OrderBY As OrderNotes)
        Dim delim As String = "-&nbsp-"
        Dim NotesSORTorder As String
        NotesSorted = OrderBY
        If IO.File.Exists(MyPath & "\notes.txt") Then
            Dim NTable As New DataTable
            Dim DataColumns As DataColumn
            DataColumns = New DataColumn("Dte", Type.GetType("System.DateTime"))
            NTable.Columns.Add(DataColumns)
            DataColumns = New DataColumn("Note", Type.GetType("System.String"))
            NTable.Columns.Add(DataColumns)
            Dim reader As IO.StreamReader = IO.File.OpenText(MyPath & "\notes.txt")
            Dim line As String
            ' Skips the first line only when the file is not empty.
            If reader.Peek <> -1 Then
                reader.ReadLine()
            End If
            While reader.Peek <> -1
                line = reader.ReadLine
                Dim NRow As DataRow
                NRow = NTable.NewRow
                ' Each line must contain the delimiter, and the text before it is the stored date.
                NRow("Dte") = DBtoLocale(Strings.Left(line, (InStr(line, delim) - 1)))
                ' Len - InStr - 6 is the count of characters after the delimiter. For
                ' "d-&nbsp-Hello", InStr is 2 and Len is 13, so 5 characters ("Hello") are kept.
                ' The preview is at most 20 of those characters, right-trimmed, with "..."
                ' appended.
                NRow("Note") = RTrim(Strings.Left(Strings.Right(line, Len(line) - InStr(line, delim) - 6), 20)) & "..."
                NTable.Rows.Add(NRow)
            End While
            reader.Close()
            Select Case OrderBY
                Case OrderNotes.DateASC
                    NotesSORTorder = "Dte ASC"
                Case OrderNotes.DateDESC
                    NotesSORTorder = "Dte DESC"
                Case OrderNotes.NoteASC
                    NotesSORTorder = "Note ASC"
                Case OrderNotes.NoteDESC
                    NotesSORTorder = "Note DESC"
            End Select
            ' Every Note value ends with "...", so this filter keeps all rows.
            Dim rowsArray() As DataRow = NTable.Select("Note <> ''", NotesSORTorder)
            LVnotes.Items.Clear()
            For Each row As DataRow In rowsArray
                Dim items(1) As String
                items(0) = row("Dte")
                items(1) = row("Note")
                Dim LVitem As New ListViewItem(items)
                LVnotes.Items.Add(LVitem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' This works the same way as LVcyc_ColumnClick, with column 1 or higher toggling the note text
    ''' order.
    ''' </summary>
    Private Sub LVnotes_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LVnotes.ColumnClick
        If e.Column = 0 Then
            If NotesSorted = OrderNotes.DateASC Then
                Populate_LVnotes(OrderNotes.DateDESC)
            Else
                Populate_LVnotes(OrderNotes.DateASC)
            End If
        Else
            If NotesSorted = OrderNotes.NoteASC Then
                Populate_LVnotes(OrderNotes.NoteDESC)
            Else
                Populate_LVnotes(OrderNotes.NoteASC)
            End If
        End If
    End Sub
    Private Sub LVnotes_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVnotes.ItemActivate
        Dim cultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim OFnotes As New ClassNotes
        ' Parses the focused row's date text with the current culture to identify which note to
        ' open.
        OFnotes.OpenTextNote(Convert.ToDateTime(LVnotes.FocusedItem.Text, cultureInfo))
        ' Saves whatever NoteText and NoteDate hold after the open, then reloads the list in the
        ' order it was already in.
        OFnotes.WriteTextNote(OFnotes.NoteText, OFnotes.NoteDate)
        NotesChanged = True
        Populate_LVnotes(NotesSorted)
    End Sub
End Class

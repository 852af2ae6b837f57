' Shows two lists built from text files beside the program: cycle start dates from Data.txt, with
' the days until the next date, and shortened notes from notes.txt. Load fills both lists in
' date-ascending order. A column click rebuilds a list, flipping the sort on that column.
' Activating a cycle saves its date text and closes the form. Activating a note reloads and
' rewrites it through ClassNotes, then refreshes the list. The caller can read CycleSelect,
' LVcycStr and NotesChanged after the form closes.
Option Explicit On

Imports Converter.DateConverter

Partial Public Class FrmInfo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Set to True only when a cycle row is activated; the caller uses it to tell a selection from
    ''' a plain close.
    ''' </summary>
    Friend CycleSelect As Boolean
    Public LVcycStr As String

    ''' <summary>
    ''' Set to True after any note is activated and rewritten.
    ''' </summary>
    Friend NotesChanged As Boolean

#Region " FORM Load "

    Private Sub FrmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LVcyc.Columns.Add("Date", 95, HorizontalAlignment.Left)
        LVcyc.Columns.Add("Duration", 95, HorizontalAlignment.Left)

        LVcyc.Activation = ItemActivation.OneClick
        LVnotes.Activation = ItemActivation.OneClick

        Populate_LVcyc(OrderCycles.DateASC)
        Populate_LVnotes(OrderNotes.DateASC)

        LVcyc.Focus()

    End Sub

#End Region

#Region " POPULATE LVcyc "

    Private Enum OrderCycles
        DateDESC
        DateASC
        DurationDESC
        DurationASC
    End Enum
    ''' <summary>
    ''' Remembers the last applied cycle order so a repeated click on the same column can flip its
    ''' direction.
    ''' </summary>
    Private CyclesSorted As OrderCycles

    Private Sub Populate_LVcyc(ByVal OrderBY As OrderCycles)
        ' Starts as an empty array, so a file with only its header line leaves UBound at -1 and no
        ' rows are added.
        Dim DataArr(-1) As DateTime
        Dim Duration As Integer
        Dim Cycle As DateTime

        Dim LVitem As ListViewItem
        Dim SubItem As ListViewItem.ListViewSubItem
        Dim reader As System.IO.StreamReader

        CyclesSorted = OrderBY

        If System.IO.File.Exists(Application.StartupPath & "\" & "Data.txt") Then
            reader = System.IO.File.OpenText(Application.StartupPath & "\" & "Data.txt")
            ' Skips the first line of Data.txt without parsing it.
            reader.ReadLine()

            Dim i As Integer
            While reader.Peek <> -1
                ReDim Preserve DataArr(i)
                DataArr(i) = DBtoLocale(reader.ReadLine)
                i += 1
            End While
            reader.Close()
            ' Sorting must come before the duration loop, because each duration is measured
            ' against the next later date.
            Array.Sort(DataArr)

            Dim dt As New DataTable
            Dim Col As DataColumn

            Col = New DataColumn("wDte", Type.GetType("System.DateTime"))
            dt.Columns.Add(Col)
            Col = New DataColumn("Duration", Type.GetType("System.Int32"))
            dt.Columns.Add(Col)

            Dim nrow As DataRow
            Dim Arr() As DataRow
            Dim Order As String

            ' Each duration is the day count to the following date, for example dates 28 days and
            ' then 30 days apart give 28, 30 and 0 for the last one, which has no successor.
            For i = 0 To UBound(DataArr)
                If i <> UBound(DataArr) Then
                    Duration = DateDiff(DateInterval.Day, DataArr(i), DataArr(i + 1), _
                            FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                Else
                    Duration = 0
                End If
                Cycle = DataArr(i)

                nrow = dt.NewRow
                nrow("wDte") = Cycle
                nrow("Duration") = Duration
                dt.Rows.Add(nrow)
            Next

            Select Case OrderBY
                Case OrderCycles.DateASC
                    Order = "wDte ASC"
                Case OrderCycles.DateDESC
                    Order = "wDte DESC"
                Case OrderCycles.DurationASC
                    Order = "Duration ASC"
                Case OrderCycles.DurationDESC
                    Order = "Duration DESC"
            End Select

            ' After the ascending sort every duration is zero or more, so this filter keeps all
            ' rows and mainly applies the chosen order.
            Arr = dt.Select("Duration >= 0", Order)

            LVcyc.Items.Clear()
            For Each nrow In Arr
                LVitem = New ListViewItem("wDate")
                ' The "wDate" text given to the constructor is replaced here by the row's date,
                ' turned into text by implicit conversion.
                LVitem.Text = nrow("wDte")
                LVcyc.Items.Add(LVitem)
                SubItem = New ListViewItem.ListViewSubItem
                SubItem.Text = nrow("Duration")
                LVitem.SubItems.Add(SubItem)
            Next

        End If
    End Sub

    Private Sub LVcyc_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LVcyc.ColumnClick
        ' Column 0 toggles date order; any other column toggles duration order, and a column not
        ' already ascending starts ascending.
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
        ' Keeps the date text as shown in the list, not a DateTime, for the caller to read.
        LVcycStr = LVcyc.FocusedItem.Text
        Close()

    End Sub

#End Region

#Region " POPULATE LVnotes "

    Private Enum OrderNotes
        DateDESC
        DateASC
        NoteDESC
        NoteASC
    End Enum
    Private NotesSorted As OrderNotes

    Private Sub Populate_LVnotes(ByVal OrderBy As OrderNotes)
        Dim Separator As String = "-&nbsp-"

        NotesSorted = OrderBy

        If System.IO.File.Exists(Application.StartupPath & "\" & "notes.txt") Then

            Dim dt As New DataTable
            Dim Col As DataColumn

            Col = New DataColumn("Dte", Type.GetType("System.DateTime"))
            dt.Columns.Add(Col)
            Col = New DataColumn("Note", Type.GetType("System.String"))
            dt.Columns.Add(Col)

            Dim nrow As DataRow
            Dim Arr() As DataRow
            Dim Order As String

            Dim reader As System.IO.StreamReader
            reader = System.IO.File.OpenText(Application.StartupPath & "\" & "notes.txt")
            ' The first line holds the column names and is skipped only when the file is not
            ' empty.
            If reader.Peek <> -1 Then reader.ReadLine()  ' legge la prima riga che contiene il nome delle colonne

            While reader.Peek <> -1
                Dim line As String
                line = reader.ReadLine

                nrow = dt.NewRow
                ' Each line must contain the separator; the text before it is the note's date.
                nrow("Dte") = DBtoLocale(Strings.Left(line, InStr(line, Separator, CompareMethod.Binary) - 1))
                ' The text after the 7-character separator starts at its position plus 7, for
                ' example "X-&nbsp-Hello world" (length 19, separator at 2) keeps the last 19-2-6
                ' = 11 characters, "Hello world", then at most 20 characters, trimmed, plus "...".
                nrow("Note") = RTrim(Strings.Left(Strings.Right(line, Len(line) - InStr(line, Separator, CompareMethod.Binary) - 6), 20)) & "..."
                dt.Rows.Add(nrow)
            End While
            reader.Close()

            Select Case OrderBy
                Case OrderNotes.DateASC
                    Order = "Dte ASC"
                Case OrderNotes.DateDESC
                    Order = "Dte DESC"
                Case OrderNotes.NoteASC
                    Order = "Note ASC"
                Case OrderNotes.NoteDESC
                    Order = "Note DESC"
            End Select

            ' "..." is always appended, so no note is empty and this filter keeps every row while
            ' sorting it.
            Arr = dt.Select("Note <> ''", Order)

            Dim LVitem As ListViewItem
            Dim subitems(1) As String

            LVnotes.Items.Clear()
            For Each nrow In Arr
                subitems(0) = nrow("Dte")
                subitems(1) = nrow("Note")
                LVitem = New ListViewItem(subitems)
                LVnotes.Items.Add(LVitem)
            Next
        End If

    End Sub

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
        Dim CurrentCulture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture

        Dim xN As New General.ClassNotes

        ' The list shows dates converted with the current culture, so parsing them back with the
        ' same culture finds the note's date.
        xN.OpenTextNote(Convert.ToDateTime(LVnotes.FocusedItem.Text, CurrentCulture))
        xN.WriteTextNote(xN.NoteText, xN.NoteDate)
        NotesChanged = True

        ' Rebuilds the list in the order that was active before the note was opened.
        Populate_LVnotes(NotesSorted)
    End Sub

#End Region

End Class

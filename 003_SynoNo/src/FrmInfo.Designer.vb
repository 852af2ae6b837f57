Partial Class FrmInfo
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents Tb As System.Windows.Forms.TabControl
    Friend WithEvents PgCycles As System.Windows.Forms.TabPage
    Friend WithEvents TbNotes As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Dte As System.Windows.Forms.ColumnHeader
    Friend WithEvents Note As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVnotes As System.Windows.Forms.ListView
    Friend WithEvents LVcyc As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Tb = New System.Windows.Forms.TabControl()
        Me.PgCycles = New System.Windows.Forms.TabPage()
        Me.LVcyc = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TbNotes = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LVnotes = New System.Windows.Forms.ListView()
        Me.Dte = New System.Windows.Forms.ColumnHeader()
        Me.Note = New System.Windows.Forms.ColumnHeader()
        '
        'Tb
        '
        Me.Tb.Controls.Add(Me.PgCycles)
        Me.Tb.Controls.Add(Me.TbNotes)
        Me.Tb.SelectedIndex = 0
        Me.Tb.Size = New System.Drawing.Size(240, 272)
        '
        'PgCycles
        '
        Me.PgCycles.Controls.Add(Me.LVcyc)
        Me.PgCycles.Controls.Add(Me.Label1)
        Me.PgCycles.Location = New System.Drawing.Point(4, 4)
        Me.PgCycles.Size = New System.Drawing.Size(232, 246)
        Me.PgCycles.Text = "Cycles"
        '
        'LVcyc
        '
        Me.LVcyc.FullRowSelect = True
        Me.LVcyc.Location = New System.Drawing.Point(8, 32)
        Me.LVcyc.Size = New System.Drawing.Size(216, 208)
        Me.LVcyc.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.Text = "Table of cycles"
        '
        'TbNotes
        '
        Me.TbNotes.Controls.Add(Me.Label2)
        Me.TbNotes.Controls.Add(Me.LVnotes)
        Me.TbNotes.Location = New System.Drawing.Point(4, 4)
        Me.TbNotes.Size = New System.Drawing.Size(232, 246)
        Me.TbNotes.Text = "Notes"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.Text = "Table of text notes"
        '
        'LVnotes
        '
        Me.LVnotes.Columns.Add(Me.Dte)
        Me.LVnotes.Columns.Add(Me.Note)
        Me.LVnotes.FullRowSelect = True
        Me.LVnotes.Location = New System.Drawing.Point(8, 32)
        Me.LVnotes.Size = New System.Drawing.Size(216, 208)
        Me.LVnotes.View = System.Windows.Forms.View.Details
        '
        'Dte
        '
        Me.Dte.Text = "Date"
        Me.Dte.Width = 95
        '
        'Note
        '
        Me.Note.Text = "Note"
        Me.Note.Width = 119
        '
        'FrmInfo
        '
        Me.Controls.Add(Me.Tb)
        Me.Text = "Tables"

    End Sub

End Class

Partial Public Class FrmInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Tb As System.Windows.Forms.TabControl
    Friend WithEvents PgCycles As System.Windows.Forms.TabPage
    Friend WithEvents TbNotes As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Dte As System.Windows.Forms.ColumnHeader
    Friend WithEvents Note As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVnotes As System.Windows.Forms.ListView
    Friend WithEvents LVcyc As System.Windows.Forms.ListView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmInfo))
        Me.Tb = New System.Windows.Forms.TabControl
        Me.PgCycles = New System.Windows.Forms.TabPage
        Me.LVcyc = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.TbNotes = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.LVnotes = New System.Windows.Forms.ListView
        Me.Dte = New System.Windows.Forms.ColumnHeader
        Me.Note = New System.Windows.Forms.ColumnHeader
        Me.Tb.SuspendLayout()
        Me.PgCycles.SuspendLayout()
        Me.TbNotes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tb
        '
        Me.Tb.Controls.Add(Me.PgCycles)
        Me.Tb.Controls.Add(Me.TbNotes)
        Me.Tb.Location = New System.Drawing.Point(0, 0)
        Me.Tb.Name = "Tb"
        Me.Tb.SelectedIndex = 0
        Me.Tb.Size = New System.Drawing.Size(240, 272)
        Me.Tb.TabIndex = 0
        '
        'PgCycles
        '
        Me.PgCycles.Controls.Add(Me.LVcyc)
        Me.PgCycles.Controls.Add(Me.Label1)
        Me.PgCycles.Location = New System.Drawing.Point(4, 22)
        Me.PgCycles.Name = "PgCycles"
        Me.PgCycles.Size = New System.Drawing.Size(232, 246)
        Me.PgCycles.TabIndex = 0
        Me.PgCycles.Text = "Cycles"
        '
        'LVcyc
        '
        Me.LVcyc.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.LVcyc.FullRowSelect = True
        Me.LVcyc.GridLines = True
        Me.LVcyc.HideSelection = False
        Me.LVcyc.Location = New System.Drawing.Point(8, 32)
        Me.LVcyc.Name = "LVcyc"
        Me.LVcyc.Size = New System.Drawing.Size(216, 208)
        Me.LVcyc.TabIndex = 0
        Me.LVcyc.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Table of cycles"
        '
        'TbNotes
        '
        Me.TbNotes.Controls.Add(Me.Label2)
        Me.TbNotes.Controls.Add(Me.LVnotes)
        Me.TbNotes.Location = New System.Drawing.Point(4, 22)
        Me.TbNotes.Name = "TbNotes"
        Me.TbNotes.Size = New System.Drawing.Size(232, 246)
        Me.TbNotes.TabIndex = 1
        Me.TbNotes.Text = "Notes"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Table of text notes"
        '
        'LVnotes
        '
        Me.LVnotes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Dte, Me.Note})
        Me.LVnotes.FullRowSelect = True
        Me.LVnotes.GridLines = True
        Me.LVnotes.Location = New System.Drawing.Point(8, 32)
        Me.LVnotes.Name = "LVnotes"
        Me.LVnotes.Size = New System.Drawing.Size(216, 208)
        Me.LVnotes.TabIndex = 1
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
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(238, 268)
        Me.Controls.Add(Me.Tb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmInfo"
        Me.ShowInTaskbar = False
        Me.Text = "Tables"
        Me.Tb.ResumeLayout(False)
        Me.PgCycles.ResumeLayout(False)
        Me.TbNotes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

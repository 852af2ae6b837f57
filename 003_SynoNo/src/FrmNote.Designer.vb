Partial Class FrmNote
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents NoteTxt As System.Windows.Forms.TextBox
    Friend WithEvents KeyBoard As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents LblDate As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.NoteTxt = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.KeyBoard = New Microsoft.WindowsCE.Forms.InputPanel
        Me.LblDate = New System.Windows.Forms.Label
        '
        'NoteTxt
        '
        Me.NoteTxt.ForeColor = System.Drawing.Color.MediumBlue
        Me.NoteTxt.Location = New System.Drawing.Point(3, 15)
        Me.NoteTxt.Multiline = True
        Me.NoteTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.NoteTxt.Size = New System.Drawing.Size(114, 105)
        Me.NoteTxt.Text = "<Type here your note>"
        '
        'LblDate
        '
        Me.LblDate.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDate.Location = New System.Drawing.Point(5, 0)
        Me.LblDate.Size = New System.Drawing.Size(72, 15)
        '
        'FrmNote
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.Gold
        Me.ClientSize = New System.Drawing.Size(120, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblDate)
        Me.Controls.Add(Me.NoteTxt)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Note"

    End Sub

End Class

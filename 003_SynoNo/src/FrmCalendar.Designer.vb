Partial Class FrmCalendar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents MonthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelp As System.Windows.Forms.MenuItem
    Friend WithEvents BtnToday As AdvancedButton
    Friend WithEvents PB As System.Windows.Forms.PictureBox
    Friend WithEvents Dec As AdvancedButton
    Friend WithEvents Inc As AdvancedButton
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents CmYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents MainMen As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMen = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItemOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItemHelp = New System.Windows.Forms.MenuItem
        Me.CmYear = New System.Windows.Forms.NumericUpDown
        Me.MonthCombo = New System.Windows.Forms.ComboBox
        '
        'MainMen
        '
        Me.MainMen.MenuItems.Add(Me.MenuItem1)
        Me.MainMen.MenuItems.Add(Me.MenuItem3)
        Me.MainMen.MenuItems.Add(Me.MenuItem7)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.Text = "File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Exit"
        '
        'MenuItem3
        '
        Me.MenuItem3.MenuItems.Add(Me.MenuItemOptions)
        Me.MenuItem3.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem3.Text = "Tools"
        '
        'MenuItemOptions
        '
        Me.MenuItemOptions.Text = "Settings"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "Tables"
        '
        'MenuItem7
        '
        Me.MenuItem7.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem7.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem7.MenuItems.Add(Me.MenuItemHelp)
        Me.MenuItem7.Text = "Help"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "About"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "Legend"
        '
        'MenuItemHelp
        '
        Me.MenuItemHelp.Text = "User guide"
        '
        'CmYear
        '
        Me.CmYear.Location = New System.Drawing.Point(88, 0)
        Me.CmYear.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.CmYear.Minimum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.CmYear.Size = New System.Drawing.Size(64, 20)
        Me.CmYear.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'MonthCombo
        '
        Me.MonthCombo.Size = New System.Drawing.Size(88, 21)
        '
        'FrmCalendar
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.MonthCombo)
        Me.Controls.Add(Me.CmYear)
        Me.Menu = Me.MainMen
        Me.Text = "Girl's best friend"

    End Sub

End Class

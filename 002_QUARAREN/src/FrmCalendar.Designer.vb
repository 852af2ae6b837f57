Partial Class FrmCalendar
    Inherits System.Windows.Forms.Form

    'Переопределяет Dispose, чтобы очистить список компонентов.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Требуется для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'ПРИМЕЧАНИЕ: следующая процедура требуется для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    Friend WithEvents Dec As QUARAREN.AdvancedButton
    Friend WithEvents Inc As QUARAREN.AdvancedButton
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelp As System.Windows.Forms.MenuItem
    Friend WithEvents BtnToday As QUARAREN.AdvancedButton
    Friend WithEvents CmYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents PB As System.Windows.Forms.PictureBox
    Friend WithEvents MainMen As System.Windows.Forms.MainMenu
    Friend WithEvents MonthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmCalendar))
        Me.MainMen = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItemOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItemHelp = New System.Windows.Forms.MenuItem
        Me.CmYear = New System.Windows.Forms.NumericUpDown
        Me.MonthCombo = New System.Windows.Forms.ComboBox
        CType(Me.CmYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMen
        '
        Me.MainMen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3, Me.MenuItem7})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.MenuItem2.Text = "Exit"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemOptions, Me.MenuItem4, Me.MenuItem5})
        Me.MenuItem3.Text = "Tools"
        '
        'MenuItemOptions
        '
        Me.MenuItemOptions.Index = 0
        Me.MenuItemOptions.Text = "Settings"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "Tables"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "Synchronize now"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem8, Me.MenuItem6, Me.MenuItemHelp})
        Me.MenuItem7.Text = "Help"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 0
        Me.MenuItem8.Text = "About"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "Legend"
        '
        'MenuItemHelp
        '
        Me.MenuItemHelp.Index = 2
        Me.MenuItemHelp.Text = "User guide"
        '
        'CmYear
        '
        Me.CmYear.Location = New System.Drawing.Point(88, 0)
        Me.CmYear.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.CmYear.Minimum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.CmYear.Name = "CmYear"
        Me.CmYear.Size = New System.Drawing.Size(64, 20)
        Me.CmYear.TabIndex = 0
        Me.CmYear.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'MonthCombo
        '
        Me.MonthCombo.Location = New System.Drawing.Point(0, 0)
        Me.MonthCombo.Name = "MonthCombo"
        Me.MonthCombo.Size = New System.Drawing.Size(88, 21)
        Me.MonthCombo.TabIndex = 1
        '
        'FrmCalendar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(238, 268)
        Me.Controls.Add(Me.CmYear)
        Me.Controls.Add(Me.MonthCombo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMen
        Me.Name = "FrmCalendar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Girl's best friend"
        CType(Me.CmYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

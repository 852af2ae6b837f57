Partial Class FrmOptions
   Inherits System.Windows.Forms.Form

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

   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents Panel1 As System.Windows.Forms.Panel
   Friend WithEvents MnuOptions As System.Windows.Forms.MainMenu
   Friend WithEvents NumAverage As System.Windows.Forms.NumericUpDown
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents Label5 As System.Windows.Forms.Label
   Friend WithEvents Panel2 As System.Windows.Forms.Panel
   Friend WithEvents Label4 As System.Windows.Forms.Label
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents CmbMax As System.Windows.Forms.ListBox
   Friend WithEvents CmbMin As System.Windows.Forms.ListBox
   Friend WithEvents NumMenstruation As System.Windows.Forms.NumericUpDown
   Friend WithEvents NumOvulation As System.Windows.Forms.NumericUpDown
   Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
   Friend WithEvents Panel3 As System.Windows.Forms.Panel
   Friend WithEvents Label6 As System.Windows.Forms.Label
   Friend WithEvents Label7 As System.Windows.Forms.Label
   Friend WithEvents CmbBack As System.Windows.Forms.ComboBox
   Friend WithEvents CmbIcons As System.Windows.Forms.ComboBox
   Friend WithEvents ChFont As System.Windows.Forms.CheckBox

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer. 
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmOptions))
      Me.Panel1 = New System.Windows.Forms.Panel
      Me.NumMenstruation = New System.Windows.Forms.NumericUpDown
      Me.Label5 = New System.Windows.Forms.Label
      Me.NumOvulation = New System.Windows.Forms.NumericUpDown
      Me.Label1 = New System.Windows.Forms.Label
      Me.NumAverage = New System.Windows.Forms.NumericUpDown
      Me.Label2 = New System.Windows.Forms.Label
      Me.MnuOptions = New System.Windows.Forms.MainMenu
      Me.MenuItem1 = New System.Windows.Forms.MenuItem
      Me.Panel2 = New System.Windows.Forms.Panel
      Me.Label4 = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      Me.CmbMax = New System.Windows.Forms.ListBox
      Me.CmbMin = New System.Windows.Forms.ListBox
      Me.Panel3 = New System.Windows.Forms.Panel
      Me.CmbIcons = New System.Windows.Forms.ComboBox
      Me.CmbBack = New System.Windows.Forms.ComboBox
      Me.ChFont = New System.Windows.Forms.CheckBox
      Me.Label7 = New System.Windows.Forms.Label
      Me.Label6 = New System.Windows.Forms.Label
      Me.Panel1.SuspendLayout()
      CType(Me.NumMenstruation, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.NumOvulation, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.NumAverage, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.Panel2.SuspendLayout()
      Me.Panel3.SuspendLayout()
      Me.SuspendLayout()
      '
      'Panel1
      '
      Me.Panel1.BackColor = System.Drawing.Color.Lavender
      Me.Panel1.Controls.Add(Me.NumMenstruation)
      Me.Panel1.Controls.Add(Me.Label5)
      Me.Panel1.Controls.Add(Me.NumOvulation)
      Me.Panel1.Controls.Add(Me.Label1)
      Me.Panel1.Controls.Add(Me.NumAverage)
      Me.Panel1.Controls.Add(Me.Label2)
      Me.Panel1.Location = New System.Drawing.Point(8, 8)
      Me.Panel1.Name = "Panel1"
      Me.Panel1.Size = New System.Drawing.Size(224, 88)
      Me.Panel1.TabIndex = 1
      '
      'NumMenstruation
      '
      Me.NumMenstruation.Location = New System.Drawing.Point(152, 58)
      Me.NumMenstruation.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
      Me.NumMenstruation.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
      Me.NumMenstruation.Name = "NumMenstruation"
      Me.NumMenstruation.Size = New System.Drawing.Size(48, 20)
      Me.NumMenstruation.TabIndex = 0
      Me.NumMenstruation.Value = New Decimal(New Integer() {5, 0, 0, 0})
      '
      'Label5
      '
      Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label5.ForeColor = System.Drawing.Color.Brown
      Me.Label5.Location = New System.Drawing.Point(7, 61)
      Me.Label5.Name = "Label5"
      Me.Label5.Size = New System.Drawing.Size(136, 16)
      Me.Label5.TabIndex = 1
      Me.Label5.Text = "Menstruation lasts"
      Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'NumOvulation
      '
      Me.NumOvulation.Location = New System.Drawing.Point(152, 32)
      Me.NumOvulation.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
      Me.NumOvulation.Minimum = New Decimal(New Integer() {12, 0, 0, 0})
      Me.NumOvulation.Name = "NumOvulation"
      Me.NumOvulation.Size = New System.Drawing.Size(48, 20)
      Me.NumOvulation.TabIndex = 2
      Me.NumOvulation.Value = New Decimal(New Integer() {14, 0, 0, 0})
      '
      'Label1
      '
      Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label1.ForeColor = System.Drawing.Color.DarkBlue
      Me.Label1.Location = New System.Drawing.Point(8, 28)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(136, 33)
      Me.Label1.TabIndex = 3
      Me.Label1.Text = "Days between ovulation and the end of cycle"
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'NumAverage
      '
      Me.NumAverage.Location = New System.Drawing.Point(152, 7)
      Me.NumAverage.Name = "NumAverage"
      Me.NumAverage.Size = New System.Drawing.Size(48, 20)
      Me.NumAverage.TabIndex = 4
      '
      'Label2
      '
      Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label2.Location = New System.Drawing.Point(8, 7)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(136, 16)
      Me.Label2.TabIndex = 5
      Me.Label2.Text = "Set your ordinary cycle"
      Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'MnuOptions
      '
      Me.MnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
      '
      'MenuItem1
      '
      Me.MenuItem1.Index = 0
      Me.MenuItem1.Text = "Defaults"
      '
      'Panel2
      '
      Me.Panel2.BackColor = System.Drawing.Color.Bisque
      Me.Panel2.Controls.Add(Me.Label4)
      Me.Panel2.Controls.Add(Me.Label3)
      Me.Panel2.Controls.Add(Me.CmbMax)
      Me.Panel2.Controls.Add(Me.CmbMin)
      Me.Panel2.Location = New System.Drawing.Point(8, 96)
      Me.Panel2.Name = "Panel2"
      Me.Panel2.Size = New System.Drawing.Size(224, 104)
      Me.Panel2.TabIndex = 2
      '
      'Label4
      '
      Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label4.Location = New System.Drawing.Point(120, 7)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(104, 40)
      Me.Label4.TabIndex = 0
      Me.Label4.Text = "Choose the maximal applied cycle"
      Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'Label3
      '
      Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label3.ForeColor = System.Drawing.Color.Black
      Me.Label3.Location = New System.Drawing.Point(8, 7)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(96, 40)
      Me.Label3.TabIndex = 1
      Me.Label3.Text = "Choose the minimal applied cycle"
      Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'CmbMax
      '
      Me.CmbMax.Location = New System.Drawing.Point(152, 47)
      Me.CmbMax.Name = "CmbMax"
      Me.CmbMax.Size = New System.Drawing.Size(48, 43)
      Me.CmbMax.TabIndex = 2
      '
      'CmbMin
      '
      Me.CmbMin.Location = New System.Drawing.Point(32, 47)
      Me.CmbMin.Name = "CmbMin"
      Me.CmbMin.Size = New System.Drawing.Size(48, 43)
      Me.CmbMin.TabIndex = 3
      '
      'Panel3
      '
      Me.Panel3.BackColor = System.Drawing.Color.SandyBrown
      Me.Panel3.Controls.Add(Me.CmbIcons)
      Me.Panel3.Controls.Add(Me.CmbBack)
      Me.Panel3.Controls.Add(Me.ChFont)
      Me.Panel3.Controls.Add(Me.Label7)
      Me.Panel3.Controls.Add(Me.Label6)
      Me.Panel3.Location = New System.Drawing.Point(8, 200)
      Me.Panel3.Name = "Panel3"
      Me.Panel3.Size = New System.Drawing.Size(224, 64)
      Me.Panel3.TabIndex = 0
      '
      'CmbIcons
      '
      Me.CmbIcons.Location = New System.Drawing.Point(104, 24)
      Me.CmbIcons.Name = "CmbIcons"
      Me.CmbIcons.Size = New System.Drawing.Size(96, 21)
      Me.CmbIcons.TabIndex = 0
      '
      'CmbBack
      '
      Me.CmbBack.Location = New System.Drawing.Point(104, 3)
      Me.CmbBack.Name = "CmbBack"
      Me.CmbBack.Size = New System.Drawing.Size(96, 21)
      Me.CmbBack.TabIndex = 1
      '
      'ChFont
      '
      Me.ChFont.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.ChFont.Location = New System.Drawing.Point(6, 42)
      Me.ChFont.Name = "ChFont"
      Me.ChFont.Size = New System.Drawing.Size(80, 16)
      Me.ChFont.TabIndex = 2
      Me.ChFont.Text = "Font bold"
      '
      'Label7
      '
      Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label7.Location = New System.Drawing.Point(5, 24)
      Me.Label7.Name = "Label7"
      Me.Label7.Size = New System.Drawing.Size(88, 16)
      Me.Label7.TabIndex = 3
      Me.Label7.Text = "Icons set"
      '
      'Label6
      '
      Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!)
      Me.Label6.Location = New System.Drawing.Point(5, 6)
      Me.Label6.Name = "Label6"
      Me.Label6.Size = New System.Drawing.Size(88, 16)
      Me.Label6.TabIndex = 4
      Me.Label6.Text = "Background"
      '
      'FrmOptions
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(238, 270)
      Me.Controls.Add(Me.Panel3)
      Me.Controls.Add(Me.Panel1)
      Me.Controls.Add(Me.Panel2)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximizeBox = False
      Me.Menu = Me.MnuOptions
      Me.MinimizeBox = False
      Me.Name = "FrmOptions"
      Me.ShowInTaskbar = False
      Me.Text = "Settings"
      Me.Panel1.ResumeLayout(False)
      CType(Me.NumMenstruation, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.NumOvulation, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.NumAverage, System.ComponentModel.ISupportInitialize).EndInit()
      Me.Panel2.ResumeLayout(False)
      Me.Panel3.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAbout
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer created code
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmAbout))
        Me.FldPass = New System.Windows.Forms.TextBox
        Me.BtnSavePass = New System.Windows.Forms.Button
        Me.MyMenu = New System.Windows.Forms.MainMenu
        Me.LblRegInfo = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LblReg = New System.Windows.Forms.Label
        Me.LblEmail = New System.Windows.Forms.Label
        Me.MyBar = New System.Windows.Forms.StatusBar
        Me.LinkEmail = New System.Windows.Forms.LinkLabel
        Me.PB1 = New System.Windows.Forms.PictureBox
        Me.PB2 = New System.Windows.Forms.PictureBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'FldPass
        '
        Me.FldPass.Location = New System.Drawing.Point(24, 184)
        Me.FldPass.Name = "FldPass"
        Me.FldPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.FldPass.Size = New System.Drawing.Size(112, 20)
        Me.FldPass.TabIndex = 0
        Me.FldPass.Text = ""
        '
        'BtnSavePass
        '
        Me.BtnSavePass.BackColor = System.Drawing.Color.Gainsboro
        Me.BtnSavePass.Location = New System.Drawing.Point(152, 184)
        Me.BtnSavePass.Name = "BtnSavePass"
        Me.BtnSavePass.Size = New System.Drawing.Size(64, 20)
        Me.BtnSavePass.TabIndex = 1
        Me.BtnSavePass.Text = "Submit"
        '
        'LblRegInfo
        '
        Me.LblRegInfo.ForeColor = System.Drawing.Color.DarkGreen
        Me.LblRegInfo.Location = New System.Drawing.Point(24, 136)
        Me.LblRegInfo.Name = "LblRegInfo"
        Me.LblRegInfo.Size = New System.Drawing.Size(192, 16)
        Me.LblRegInfo.TabIndex = 2
        Me.LblRegInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(56, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Girl's best friend"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(72, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "by"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(96, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Northwind Studio"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label4.ForeColor = System.Drawing.Color.DodgerBlue
        Me.Label4.Location = New System.Drawing.Point(86, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Version 2.1"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblReg
        '
        Me.LblReg.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LblReg.Location = New System.Drawing.Point(24, 160)
        Me.LblReg.Name = "LblReg"
        Me.LblReg.Size = New System.Drawing.Size(112, 16)
        Me.LblReg.TabIndex = 7
        Me.LblReg.Text = "Registration code"
        Me.LblReg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblEmail
        '
        Me.LblEmail.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LblEmail.ForeColor = System.Drawing.Color.DarkRed
        Me.LblEmail.Location = New System.Drawing.Point(24, 90)
        Me.LblEmail.Name = "LblEmail"
        Me.LblEmail.Size = New System.Drawing.Size(88, 16)
        Me.LblEmail.TabIndex = 8
        Me.LblEmail.Text = "Support E-mail:"
        Me.LblEmail.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MyBar
        '
        Me.MyBar.Location = New System.Drawing.Point(0, 246)
        Me.MyBar.Name = "MyBar"
        Me.MyBar.Size = New System.Drawing.Size(238, 22)
        Me.MyBar.TabIndex = 9
        '
        'LinkEmail
        '
        Me.LinkEmail.Location = New System.Drawing.Point(120, 90)
        Me.LinkEmail.Name = "LinkEmail"
        Me.LinkEmail.Size = New System.Drawing.Size(104, 16)
        Me.LinkEmail.TabIndex = 10
        Me.LinkEmail.TabStop = True
        Me.LinkEmail.Text = "support@northwind.example"
        '
        'PB1
        '
        Me.PB1.Image = CType(resources.GetObject("PB1.Image"), System.Drawing.Image)
        Me.PB1.Location = New System.Drawing.Point(16, 16)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(32, 32)
        Me.PB1.TabIndex = 11
        Me.PB1.TabStop = False
        '
        'PB2
        '
        Me.PB2.Image = CType(resources.GetObject("PB2.Image"), System.Drawing.Image)
        Me.PB2.Location = New System.Drawing.Point(184, 68)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(16, 16)
        Me.PB2.TabIndex = 12
        Me.PB2.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(88, 112)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(136, 16)
        Me.LinkLabel1.TabIndex = 14
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://northwind.example"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label5.ForeColor = System.Drawing.Color.DarkRed
        Me.Label5.Location = New System.Drawing.Point(16, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Home page:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(238, 268)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PB2)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.LinkEmail)
        Me.Controls.Add(Me.FldPass)
        Me.Controls.Add(Me.BtnSavePass)
        Me.Controls.Add(Me.LblRegInfo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LblReg)
        Me.Controls.Add(Me.LblEmail)
        Me.Controls.Add(Me.MyBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MyMenu
        Me.MinimizeBox = False
        Me.Name = "FrmAbout"
        Me.ShowInTaskbar = False
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub

#Region "Designer"

    Friend WithEvents FldPass As System.Windows.Forms.TextBox
    Friend WithEvents BtnSavePass As System.Windows.Forms.Button
    Friend WithEvents MyMenu As System.Windows.Forms.MainMenu
    Friend WithEvents LblRegInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblReg As System.Windows.Forms.Label
    Friend WithEvents LblEmail As System.Windows.Forms.Label
    Friend WithEvents MyBar As New System.Windows.Forms.StatusBar
    Friend WithEvents LinkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB2 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
#End Region

End Class

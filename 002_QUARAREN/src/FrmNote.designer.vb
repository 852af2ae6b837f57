Partial Class FrmNote
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnClose As AdvancedButton = New AdvancedButton

#Region " Windows Form Designer generated code "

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
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents LblDate As System.Windows.Forms.Label
    Friend WithEvents NoteTxt As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.NoteTxt = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.LblDate = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'NoteTxt
        '
        Me.NoteTxt.ForeColor = System.Drawing.Color.MediumBlue
        Me.NoteTxt.Location = New System.Drawing.Point(3, 15)
        Me.NoteTxt.Multiline = True
        Me.NoteTxt.Name = "NoteTxt"
        Me.NoteTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.NoteTxt.Size = New System.Drawing.Size(114, 105)
        Me.NoteTxt.TabIndex = 1
        Me.NoteTxt.Text = "<Type here your note>"
        '
        'LblDate
        '
        Me.LblDate.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LblDate.Location = New System.Drawing.Point(5, 0)
        Me.LblDate.Name = "LblDate"
        Me.LblDate.Size = New System.Drawing.Size(72, 15)
        Me.LblDate.TabIndex = 0
        '
        'FrmNote
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gold
        Me.ClientSize = New System.Drawing.Size(120, 102)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblDate)
        Me.Controls.Add(Me.NoteTxt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "FrmNote"
        Me.ShowInTaskbar = False
        Me.Text = "Note"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

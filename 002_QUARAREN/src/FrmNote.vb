''' <summary>
''' Note window with a close control that is built in code and placed in its top-right area. Text
''' input gets focus when the form loads.
''' </summary>
Public Class FrmNote

    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Me.InitializeButtons()

    End Sub

    ''' <summary>
    ''' Creates the close button with a 12x12 bounds rectangle at (106, 2), normal and hover images,
    ''' and this form as its parent.
    ''' </summary>
    Private Sub InitializeButtons()

        BtnClose = New AdvancedButton

        Me.BtnClose.Bounds = New System.Drawing.Rectangle(106, 2, 12, 12)
        Me.BtnClose.Icon = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.close.gif"))
        Me.BtnClose.IconOn = New Bitmap(Me.asm.GetManifestResourceStream("QUARAREN.closeon.gif"))
        Me.BtnClose.Parent = Me
    End Sub

    Private Sub BtnClose_Click() Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Focus goes to the text box so typing can start at once.
    ''' </summary>
    Private Sub FrmNote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NoteTxt.Focus()
    End Sub

End Class

''' <summary>
''' Shows a note window whose text box takes focus on load, with a small picture close button built
''' in code instead of by the designer. While the text box has focus, KeyBoard.Enabled is True, and
''' it is set back to False when focus leaves.
''' </summary>
Public Class FrmNote

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeButtons()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Because this field is WithEvents, reassigning it in InitializeButtons moves the Click
    ''' handler to the new instance.
    ''' </summary>
    Friend WithEvents BtnClose As New AdvancedButton
    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

    Private Sub InitializeButtons()
        Me.BtnClose = New AdvancedButton
        Me.BtnClose.Bounds = New System.Drawing.Rectangle(106, 2, 12, 12)
        Me.BtnClose.Icon = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.close.gif"))
        Me.BtnClose.IconOn = New System.Drawing.Bitmap(asm.GetManifestResourceStream("SynoNo.closeon.gif"))
        ' Setting Parent adds the button to the form's controls, so it appears on the form.
        Me.BtnClose.Parent = Me

    End Sub

    Private Sub BtnClose_Click() Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmNote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Focusing here raises GotFocus, so KeyBoard is enabled as soon as the form opens.
        Me.NoteTxt.Focus()
    End Sub

    Private Sub NoteTxt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoteTxt.GotFocus
        KeyBoard.Enabled = True
    End Sub

    Private Sub NoteTxt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoteTxt.LostFocus
        ' Any exception from disabling is swallowed, so losing focus never raises an error.
        Try
            KeyBoard.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

End Class

' Shows registration status and accepts a registration code. Load hides the entry controls when
' the shared regInfoStr already reads as registered; the button passes the typed code to VvodParol
' and, on acceptance, sets PermitWork and regInfoStr and closes the form.
Imports System.Windows.Forms

Partial Public Class FrmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub BtnSavePass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSavePass.Click
        'Save the Password
        Dim RegOK As New Zapischik.VvodParol("REG_KEY_PLACEHOLDER", "SOFTWARE\Orn", "Crp", "REG_SALT_PLACEHOLDER", FldPass.Text)
        If RegOK.AcceptPass Then
            MessageBox.Show("The software has been successfully registered. Thank you!", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            PermitWork = True
            ' FrmAbout_Load compares regInfoStr with this exact text, so both strings must stay
            ' identical.
            regInfoStr = "Registered software"
            Me.Close()
        Else
            MessageBox.Show("Sorry, your registration code has not been accepted.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ' regInfoStr is left as is on rejection and the form stays open for another attempt.
            PermitWork = False
        End If
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblRegInfo.Text = regInfoStr
        If regInfoStr = "Registered software" Then
            BtnSavePass.Visible = False
            FldPass.Visible = False
            LblReg.Visible = False
            MyBar.Visible = False
        Else
            MyBar.Text = "To register, go to www.handango.com"
        End If
    End Sub
End Class

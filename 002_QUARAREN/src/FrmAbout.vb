''' <summary>
''' Shows the registration status and lets the user enter a registration code. The load handler
''' reads the shared regInfoStr to decide whether to hide the registration controls. The button
''' handler passes the typed code to Zapischik.VvodParol, and on acceptance sets the shared
''' PermitWork flag and regInfoStr.
''' </summary>
Public Class FrmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub BtnSavePass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSavePass.Click
        Dim MyVvodParol As New Zapischik.VvodParol("MiCvgaR4_5J", "SOFTWARE\Orn", "Crp", "p9_hd-8uI", FldPass.Text)
        If MyVvodParol.AcceptPass = True Then
            MessageBox.Show("The software has been successfully registered. Thank you!", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' This text must match the comparison in FrmAbout_Load exactly, or a registered copy
            ' will still show the registration controls.
            PermitWork = True : regInfoStr = "Registered software"
            Me.Close()
        Else
            MessageBox.Show("Sorry, your registration code has not been accepted.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ' A rejected code also clears PermitWork, even if it was set before.
            PermitWork = False
        End If
    End Sub

    Private Sub FrmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblRegInfo.Text = regInfoStr
        If regInfoStr = "Registered software" Then
            BtnSavePass.Visible = False : FldPass.Visible = False : LblReg.Visible = False
            MyBar.Visible = False
        Else
            MyBar.Text = "To register, go to www.handango.com"
        End If
    End Sub
End Class

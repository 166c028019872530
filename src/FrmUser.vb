''' <summary>
''' The user settings dialog: user name, password (masked) and whether to keep them permanently, filled
''' with the current values. The caller takes the values when it closes with OK.
''' </summary>
Friend Class FrmUser
    Inherits Form

    Friend txtUser As New TextBox With {.Text = user}
    Friend txtPassword As New TextBox With {.Text = password, .PasswordChar = "*"c}
    Friend chkPermanent As New CheckBox With {.Text = lang.getText("frm_permanent")}

    Public Sub New()
        Dim lblUser As New Label With {.Text = lang.getText("frm_username")}
        Dim lblPassword As New Label With {.Text = lang.getText("frm_password")}
        Dim btnOK As New Button With {.Text = lang.getText("frm_ok"), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = lang.getText("frm_cancel"), .DialogResult = DialogResult.Cancel}

        Text = lang.getText("frm_user")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Drawing.Size(330, 140)
        lblUser.SetBounds(10, 15, 110, 20)
        txtUser.SetBounds(120, 12, 200, 20)
        lblPassword.SetBounds(10, 45, 110, 20)
        txtPassword.SetBounds(120, 42, 200, 20)
        chkPermanent.SetBounds(120, 72, 200, 20)
        btnOK.SetBounds(160, 105, 75, 25)
        btnCancel.SetBounds(245, 105, 75, 25)
        Controls.AddRange(New Control() {lblUser, txtUser, lblPassword, txtPassword, chkPermanent, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub
End Class

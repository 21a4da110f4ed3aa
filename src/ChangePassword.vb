' Dialog that changes the signed-in account's password through the remote service. The demo check
' runs before any call to the service. The service gets the account email with the old, new and
' repeated passwords, and the dialog closes only when the change succeeds or the user cancels.
Imports System
Imports System.Windows.Forms

Partial Public Class ChangePassword

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A SecurityLevel of 0 is treated as the demo account, which may not change its password.
        If Common._contactInfo.Item("SecurityLevel") = 0 Then
            MessageBox.Show("Password changing not active with demo account.", "Demo Account", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ChangePassword()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Setting DialogResult first lets the caller see Cancel once the disposed dialog closes.
        Me.Dispose()
    End Sub

    Public Function ChangePassword() As Integer
        ' The two new-password boxes must match before the service is called.
        If txtNewPassword.Text = txtRepeatPassword.Text Then
            ' The service returns 0 on success; any other value is reported as a failure, and the
            ' dialog stays open for another try.
            If Common._service.ChangePassword(Common._contactInfo.Item("email").ToString, txtOldPassword.Text, txtNewPassword.Text, txtRepeatPassword.Text) = 0 Then
                MsgBox("Password changed successfully.", MsgBoxStyle.Information, "Changing Password")
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Dispose()
            Else
                MsgBox("Password change failed.", MsgBoxStyle.Critical, "Changing Password")
            End If
        Else
            MsgBox("New password and repeat password do not match.", MsgBoxStyle.Critical, "Changing Password")
        End If
    End Function

    Private Sub ChangePassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtOldPassword.Focus()
    End Sub
End Class

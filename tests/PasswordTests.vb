''' <summary>Job 6: the change password dialog.</summary>
Module PasswordTests
    Private Function Change(ByVal contact As Integer, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeat As String) As String
        Dim crumbs As Crumbs = SignIn(contact, 1001)
        Dim dialog As New ChangePassword
        dialog.txtOldPassword.Text = oldPassword
        dialog.txtNewPassword.Text = newPassword
        dialog.txtRepeatPassword.Text = repeat
        dialog.Show()
        Answer("OK")
        dialog.OK_Button.PerformClick()
        dialog.Dispose()
        SignOut(crumbs)
        Return Seen.Last
    End Function

    Public Sub PasswordChangesOnlyWithTheOldPasswordAndAMatchingRepeat()
        Equal("Password changing not active with demo account.", Change(1, "demo", "x", "x"), "demo account")
        Equal("New password and repeat password do not match.", Change(2, "user", "new1", "new2"), "mismatch")
        Equal("Password change failed.", Change(2, "wrong", "new1", "new1"), "wrong old password")
        Equal("Password changed successfully.", Change(2, "user", "new1", "new1"), "change")
        Equal("Password changed successfully.", Change(2, "new1", "user", "user"), "the new password in force")
    End Sub
End Module

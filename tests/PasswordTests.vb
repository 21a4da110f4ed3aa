''' <summary>Job 6: the change password dialog, opened from the Tools menu.</summary>
Module PasswordTests
    ''' <summary>Changes the password in the dialog and returns the message it answers with.</summary>
    Private Function Change(ByVal contact As Integer, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeat As String, ByVal ParamArray answers() As String) As String
        ' Signs in with customer 1001 for the given contact. The contact decides the case: contact
        ' 1 gets the demo account answer in the first test.
        Dim crumbs As Crumbs = SignIn(contact, 1001)
        ' The text boxes are filled on the default form instance before the menu click, so the
        ' dialog that the click shows carries these values.
        Dim dialog As ChangePassword = Global.MelteLio.ActiveX.My.MyProject.Forms.ChangePassword
        dialog.txtOldPassword.Text = oldPassword
        dialog.txtNewPassword.Text = newPassword
        dialog.txtRepeatPassword.Text = repeat
        ' The returned message is counted from the entries Seen held before the click, so messages
        ' from signing in don't shift it.
        Dim before As Integer = Seen.Count
        Answer(answers)
        SplashOf(crumbs).ChangePasswordToolStripMenuItem.PerformClick()
        Check(crumbs.FindForm.Enabled, "the page is usable again")
        SignOut(crumbs)
        Return Seen(before + 1)
    End Function

    Public Sub PasswordChangesOnlyWithTheOldPasswordAndAMatchingRepeat()
        ' Each failing case answers OK, OK and then Cancel. The successful change at the end needs
        ' only the two OKs.
        Equal("Password changing not active with demo account.", Change(1, "demo", "x", "x", "OK", "OK", "Cancel"), "demo account")
        Equal("New password and repeat password do not match.", Change(2, "user", "new1", "new2", "OK", "OK", "Cancel"), "mismatch")
        Equal("Password change failed.", Change(2, "wrong", "new1", "new1", "OK", "OK", "Cancel"), "wrong old password")
        Equal("Password changed successfully.", Change(2, "user", "new1", "new1", "OK", "OK"), "change")
    End Sub
End Module

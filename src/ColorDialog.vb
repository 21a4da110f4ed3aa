''' <summary>
''' A dialog around the Colors1 control: OK saves its colors and closes with an OK result, Cancel
''' disposes Colors1 and closes with Cancel, and a link opens a download in a browser.
''' </summary>
Public Class ColorDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Colors1.SaveColors()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Colors1.Dispose()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lnkDownloadRainbow_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDownloadRainbow.LinkClicked
        ' Shell starts the browser without waiting for it, and the process ID it returns is
        ' ignored.
        Shell("iexplore.exe http://downloads.example/download/rainbow.pdf", AppWinStyle.NormalFocus)
    End Sub

End Class

''' <summary>
''' Lets the user pick where the design's store lives (local cache, file or server) through shared
''' state in Common. The radio handlers write Common._storeType as soon as a choice changes. OK
''' saves the type, and for File also the path, under setting keys suffixed with the design ID. Any
''' other way of closing puts back the type captured at load.
''' </summary>
Public Class ImportDialog

    ' The store type when the dialog opened, kept again unless the choice is confirmed with OK.
    Private _storeTypeOnLoad As String

    Private Sub ImportDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is captured before the radios are set, because checking one fires its
        ' CheckedChanged handler, which overwrites Common._storeType.
        _storeTypeOnLoad = Common._storeType
        ' A value other than the three cases leaves every radio unchecked.
        Select Case Common._storeType
            Case "Local"
                Me.radLocalCache.Checked = True
            Case "File"
                Me.radFile.Checked = True
            Case "Server"
                Me.radServer.Checked = True
        End Select
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The path is taken from the text box whatever the choice; with Local selected it is
        ' empty, because that handler clears the box.
        Common._storePath = Me.txtFile.Text
        ' For example, design ID 3 gives the key "StoreType3".
        Common.WriteSetting("StoreType" & Common._designID, Common._storeType)
        If Me.radFile.Checked Then
            Common.WriteSetting("StorePath" & Common._designID, Common._storePath)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ImportDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' FormClosed runs after OK has set its result, so only Cancel or the window's close button
        ' restores the value captured at load.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Common._storeType = _storeTypeOnLoad
    End Sub

    Private Sub butFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butFile.Click
        OpenFileDialog1.InitialDirectory = Common.ReadSetting("StorePath" + Common._designID.ToString, "")
        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtFile.Text = OpenFileDialog1.FileName
        Else
            txtFile.Text = ""
        End If

    End Sub
    Private Sub radFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFile.CheckedChanged
        If radFile.Checked = True Then
            txtFile.Enabled = True
            ' Each time File is selected, any typed path is replaced with the saved one.
            txtFile.Text = Common.ReadSetting("StorePath" + Common._designID.ToString, "")
            butFile.Enabled = True
            Common._storeType = "File"
        Else
            txtFile.Enabled = False
            butFile.Enabled = False
        End If
    End Sub

    Private Sub radLocalCache_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLocalCache.CheckedChanged
        If radLocalCache.Checked = True Then
            Common._storeType = "Local"
            txtFile.Enabled = False
            txtFile.Text = ""
            butFile.Enabled = False
        End If
    End Sub
End Class

''' <summary>Job 1: the host creates Crumbs and sets its keys; job 16: Key3 and Key4.</summary>
Module StartTests
    Friend Function Activities() As DataRow()
        Dim data As New DataSet
        data.ReadXml(DataFile)
        Return data.Tables("Activity").Select()
    End Function

    Public Sub SignInShowsContactAndCustomerAndLogsSession()
        Dim crumbs As New Crumbs
        crumbs.Key0 = 1
        crumbs.Key1 = 2 * 6654
        crumbs.Key2 = 1001 * 2
        Using page As New Form
            page.Controls.Add(crumbs)
            page.Show()
            Pump(200)
            Equal("Welcome Uma User!", crumbs.lblInfoOne.Text, "contact")
            Equal("Account: ACME-001 - Acme Medical Clinic", crumbs.lblInfoTwo.Text, "customer")
        End Using
        Dim session As String = Common.SessionID
        Dim logged = Activities.Where(Function(a) a("SessionID") = session).Select(Function(a) a("Action")).ToList
        Equal("0,1", String.Join(",", logged), "sign-in and sign-out of the session")
    End Sub

    Public Sub WithoutServiceShowsFirewallPicture()
        Dim address As String = Common.ReadSetting("ServiceAddress", "")
        Common.WriteSetting("ServiceAddress", "http://127.0.0.1:9/Service1.svc")
        Try
            Dim crumbs As New Crumbs
            Check(crumbs.Controls.OfType(Of PictureBox).Any(Function(p) p.Image IsNot Nothing), "firewall picture shown")
        Finally
            Common.WriteSetting("ServiceAddress", address)
            Common._service = Common.GetMelteLioService()
        End Try
    End Sub
End Module

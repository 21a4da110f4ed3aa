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

''' <summary>Job 16: linked label data (Key4) and the partner start (Key3).</summary>
Module LinkedDataTests
    Public Sub LinkedLabelDataFillsTheGridAndThePartnerStartHasNoCatalogs()
        Dim xml As String = Path.Combine(Path.GetTempPath, "labeldata.xml")
        File.WriteAllText(xml, "<LabelData><LabelData><Client>ADAMS</Client><Matter>1</Matter></LabelData>" & _
                               "<LabelData><Client>BAKER</Client><Matter>2</Matter></LabelData></LabelData>")
        Dim crumbs As New Crumbs
        crumbs.Key0 = 1
        crumbs.Key1 = 5 * 6654
        crumbs.Key2 = 1002 * 5
        crumbs.Key3 = 1
        crumbs.Key4 = xml
        Try
            Dim page As New Form With {.ClientSize = New Size(1008, 725)}
            page.Controls.Add(crumbs)
            page.Show()
            Equal(0, SplashOf(crumbs).panCatalog.Controls.OfType(Of Button).Count, "catalogs from the partner site")
            Dim design As Design = DesignTests.Open(crumbs, 5)
            Equal("ADAMS", design.DataGridView1.Rows(0).Cells("Client").Value, "linked data")
            Equal(2, design.CountRowsToPrint, "linked rows selected for print")
        Finally
            Common._labelData = Nothing
            Common._fromFusion = False
        End Try
    End Sub
End Module

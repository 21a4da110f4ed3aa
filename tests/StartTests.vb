''' <summary>Job 1: the host creates Crumbs and sets its keys; job 16: Key3 and Key4.</summary>
Module StartTests
    ''' <summary>
    ''' Reads the data file fresh into a new DataSet at each call, so rows the service has written
    ''' since are included. It returns every row of the Activity table.
    ''' </summary>
    Friend Function Activities() As DataRow()
        Dim data As New DataSet
        data.ReadXml(DataFile)
        Return data.Tables("Activity").Select()
    End Function

    Public Sub SignInShowsContactAndCustomerAndLogsSession()
        Dim crumbs As New Crumbs
        ' The keys are built as SignIn builds them: Key1 is 2 times 6654, and Key2 is 1001 times 2
        ' = 2002.
        crumbs.Key0 = 1
        crumbs.Key1 = 2 * 6654
        crumbs.Key2 = 1001 * 2
        ' Leaving the Using block disposes the page. After that, the session's activities are
        ' expected to read 0 then 1.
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

    Public Sub WithoutServiceTheHostShowsTheFirewallPicture()
        ' The Finally block restarts the service and rebuilds Common._service, so later tests find
        ' a working service.
        StopService()
        Try
            Dim shown As Boolean
            ' The host's entry point blocks in its own message loop, so this timer fires there
            ' after 3 seconds. It checks that the first child of Crumbs is a visible PictureBox
            ' with an image, then closes the page so the entry point returns.
            Dim look As New Timer With {.Interval = 3000}
            AddHandler look.Tick, Sub()
                                      look.Stop()
                                      Dim page As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "MelteLio")
                                      Dim picture As PictureBox = TryCast(page.Controls.OfType(Of Crumbs).Single.Controls(0), PictureBox)
                                      shown = picture IsNot Nothing AndAlso picture.Visible AndAlso picture.Image IsNot Nothing
                                      page.Close()
                                  End Sub
            look.Start()
            ' The host writes the control's errors to standard error.
            Dim errors As New StringWriter
            Console.SetError(errors)
            ' The example host's own start; it returns when its page closes.
            Reflection.Assembly.Load("Host").EntryPoint.Invoke(Nothing, New Object() {New String() {"1", "2", "1001"}})
            Check(shown, "firewall picture on the open page")
            Equal("", errors.ToString, "errors without the service")
        Finally
            ' Standard error is given back as a new auto-flushing writer, because the StringWriter
            ' set above would otherwise keep collecting.
            Console.SetError(New StreamWriter(Console.OpenStandardError) With {.AutoFlush = True})
            StartService()
            Common._service = Common.GetMelteLioService()
        End Try
    End Sub
End Module

''' <summary>Job 16: linked label data (Key4) and the partner start (Key3).</summary>
Module LinkedDataTests
    Public Sub LinkedLabelDataFillsTheGridAndThePartnerStartHasNoCatalogs()
        Dim xml As String = Path.Combine(Path.GetTempPath, "labeldata.xml")
        ' Two records, so the grid and the print selection both have two rows to count.
        File.WriteAllText(xml, "<LabelData><LabelData><Client>ADAMS</Client><Matter>1</Matter></LabelData>" & _
                               "<LabelData><Client>BAKER</Client><Matter>2</Matter></LabelData></LabelData>")
        Dim crumbs As New Crumbs
        crumbs.Key0 = 1
        crumbs.Key1 = 5 * 6654
        crumbs.Key2 = 1002 * 5
        ' Key3 set to 1 marks the partner start, and Key4 passes the XML file's path as linked
        ' data.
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
            ' The shared fields set by the linked start are reset, so later tests don't inherit
            ' linked data or the partner flag.
            Common._labelData = Nothing
            Common._fromFusion = False
        End Try
    End Sub
End Module

''' <summary>
''' Does what the hosting web page does: creates Crumbs, sets its keys and shows it.
''' Host country contactID customerID [fromPartnerSite] [labelDataXml]
''' (country 1 us, 2 ca, 3 au; fromPartnerSite 1 when opened from the partner site).
''' </summary>
Module Host
    <STAThread()> _
    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        ' As on the page, an error in the control's own events leaves it shown as it is.
        AddHandler Application.ThreadException, Sub(sender, e) Console.Error.WriteLine(e.Exception.Message)
        Dim crumbs As New MelteLio.ActiveX.Crumbs
        Try
            Dim contactID As Integer = args(1)
            crumbs.Key0 = args(0)
            crumbs.Key1 = contactID * 6654
            crumbs.Key2 = CInt(args(2)) * contactID
            If args.Length > 3 Then crumbs.Key3 = args(3)
            If args.Length > 4 Then crumbs.Key4 = args(4)
        Catch ex As Exception
            ' As on the page, a failing key leaves the control shown as it is.
            Console.Error.WriteLine(ex.Message)
        End Try
        Dim page As New Form
        page.Text = "MelteLio"
        page.ClientSize = New Size(1008, 725)
        page.Controls.Add(crumbs)
        Application.Run(page)
    End Sub
End Module

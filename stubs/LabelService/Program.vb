' Stand-in for the label service and its SQL Server database: not the real service. It answers the
' control's WCF calls and the TQ7 import's SQL from one DataSet kept in a data file.
Imports System.IO
Imports System.ServiceModel
Imports System.Threading

Module Program
    ''' <summary>
    ''' LabelService [--port 8731] [--sql-port 1433] [--data LabelData.xml]: serves the label service
    ''' at http://127.0.0.1:port/Service1.svc and SQL on 127.0.0.1:sql-port.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim port As Integer = Argument(args, "--port", "8731")
        Dim sqlPort As Integer = Argument(args, "--sql-port", "1433")
        Store.Load(Argument(args, "--data", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LabelData.xml")))

        Dim address As String = "http://127.0.0.1:" & port & "/Service1.svc"
        Dim binding As New BasicHttpBinding()
        binding.MaxReceivedMessageSize = 10000000
        binding.ReaderQuotas.MaxStringContentLength = 10000000
        Dim host As New ServiceHost(GetType(Service1))
        host.AddServiceEndpoint(GetType(IService1), binding, address)
        host.Open()
        Dim sql As New TdsServer(sqlPort)
        sql.Start()
        Console.WriteLine("Label service stand-in ready at " & address & ", SQL on 127.0.0.1," & sqlPort)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Function Argument(ByVal args() As String, ByVal name As String, ByVal defaultValue As String) As String
        Dim i As Integer = Array.IndexOf(args, name)
        Return If(i >= 0 AndAlso i < args.Length - 1, args(i + 1), defaultValue)
    End Function
End Module

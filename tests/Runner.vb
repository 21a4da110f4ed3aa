Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the label service stand-in on free ports with a copy of its data, runs every public
''' method of the *Tests modules in order and ends with "N passed, N failed".
''' </summary>
Module Runner
    Friend Root As String
    Friend DataFile As String
    Private _service As Process

    <STAThread()> _
    Function Main(ByVal args() As String) As Integer
        Root = args(0)
        DataFile = Path.Combine(Path.GetTempPath, "LabelData.xml")
        File.Copy(Path.Combine(Root, "stubs", "LabelService", "LabelData.xml"), DataFile, True)
        _service = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --sql-port {2} --data ""{3}""", _
            Path.Combine(Root, "stubs", "bin", "LabelService.exe"), FreePort(), FreePort(), DataFile)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Console.WriteLine(_service.StandardOutput.ReadLine())
        Application.EnableVisualStyles()
        Dim passed, failed As Integer
        Try
            For Each type As Type In GetType(Runner).Assembly.GetTypes.Where(Function(t) t.Name.EndsWith("Tests")).OrderBy(Function(t) t.Name)
                For Each test As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                    Try
                        test.Invoke(Nothing, Nothing)
                        passed += 1
                        Console.WriteLine("PASS " & type.Name & "." & test.Name)
                    Catch ex As TargetInvocationException
                        failed += 1
                        Console.WriteLine("FAIL " & type.Name & "." & test.Name & ": " & ex.InnerException.ToString)
                    Finally
                        Dialogs.Clear()
                    End Try
                Next
            Next
        Finally
            _service.Kill()
        End Try
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function

    Private Function FreePort() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    Friend Sub Check(ByVal condition As Boolean, ByVal message As String)
        If Not condition Then Throw New Exception(message)
    End Sub

    Friend Sub Equal(ByVal expected As Object, ByVal actual As Object, ByVal what As String)
        If Not Object.Equals(expected, actual) Then Throw New Exception(what & ": expected <" & CStr(expected) & "> but was <" & CStr(actual) & ">")
    End Sub
End Module

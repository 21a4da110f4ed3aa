Imports System.Configuration
Imports System.Reflection

''' <summary>
''' Starts the label service stand-in at the addresses of App.config with a copy of its data, runs
''' every public method of the *Tests modules in order and ends with "N passed, N failed".
''' </summary>
Module Runner
    Friend Root As String
    Friend DataFile As String
    ''' <summary>The first exception of the control's event handlers in the running test, which fails it.</summary>
    Friend Raised As Exception
    Private _service As Process

    <STAThread()> _
    Function Main(ByVal args() As String) As Integer
        Root = args(0)
        DataFile = Path.Combine(Path.GetTempPath, "LabelData.xml")
        File.Copy(Path.Combine(Root, "stubs", "LabelService", "LabelData.xml"), DataFile, True)
        GiveCredits(1001, 500)
        GiveCredits(1002, 52)
        StartService()
        Application.EnableVisualStyles()
        AddHandler Application.ThreadException, Sub(sender, e) If Raised Is Nothing Then Raised = e.Exception
        Dim passed, failed As Integer
        Try
            For Each type As Type In GetType(Runner).Assembly.GetTypes.Where(Function(t) t.Name.EndsWith("Tests")).OrderBy(Function(t) t.Name)
                For Each test As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                    Try
                        Dialogs.Clear()
                        Raised = Nothing
                        test.Invoke(Nothing, Nothing)
                        If Raised IsNot Nothing Then Throw New TargetInvocationException(Raised)
                        If Dialogs.Unexpected IsNot Nothing Then Throw New TargetInvocationException(New Exception("unexpected message: " & Dialogs.Unexpected))
                        passed += 1
                        Console.WriteLine("PASS " & type.Name & "." & test.Name)
                    Catch ex As TargetInvocationException
                        failed += 1
                        Console.WriteLine("FAIL " & type.Name & "." & test.Name & ": " & ex.InnerException.ToString)
                    Finally
                        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                            form.Dispose()
                        Next
                    End Try
                Next
            Next
        Finally
            StopService()
        End Try
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function

    ''' <summary>The seed gives no print credits (they come with label orders): the tests' copy gets some.</summary>
    Private Sub GiveCredits(ByVal customerID As Integer, ByVal credits As Integer)
        Dim data As XDocument = XDocument.Load(DataFile)
        data.Root.Elements("Customer").Single(Function(c) c.@CustomerID = customerID).SetAttributeValue("Credits", credits)
        data.Save(DataFile)
    End Sub

    Friend Sub StartService()
        Dim sql As New SqlClient.SqlConnectionStringBuilder(ConfigurationManager.AppSettings("ConnectionString"))
        _service = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --sql-port {2} --data ""{3}""", _
            Path.Combine(Root, "stubs", "bin", "LabelService.exe"), New Uri(ConfigurationManager.AppSettings("ServiceAddress")).Port, sql.DataSource.Split(","c)(1), DataFile)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Console.WriteLine(_service.StandardOutput.ReadLine())
    End Sub

    Friend Sub StopService()
        _service.Kill()
        _service.WaitForExit()
    End Sub

    Friend Sub Check(ByVal condition As Boolean, ByVal message As String)
        If Not condition Then Throw New Exception(message)
    End Sub

    Friend Sub Equal(ByVal expected As Object, ByVal actual As Object, ByVal what As String)
        If Not Object.Equals(expected, actual) Then Throw New Exception(String.Format("{0}: expected <{1}> but was <{2}>", what, expected, actual))
    End Sub
End Module

''' <summary>Signs in the way the host does and shows the control in a window.</summary>
Module Session
    Friend Function SignIn(ByVal contactID As Integer, ByVal customerID As Integer, Optional ByVal country As Integer = 1) As Crumbs
        Dim crumbs As New Crumbs
        crumbs.Key0 = country
        crumbs.Key1 = contactID * 6654
        crumbs.Key2 = customerID * contactID
        Dim page As New Form With {.ClientSize = New Size(1008, 725)}
        page.Controls.Add(crumbs)
        page.Show()
        Pump(100)
        Return crumbs
    End Function

    Friend Sub SignOut(ByVal crumbs As Crumbs)
        crumbs.FindForm.Dispose()
    End Sub

    Friend Function SplashOf(ByVal crumbs As Crumbs) As LabelSplash
        Return crumbs.Controls.OfType(Of LabelSplash).Single
    End Function

    ''' <summary>Hands a message to a control as the message loop does: keys are pre-processed first.</summary>
    Private Sub Send(ByVal control As Control, ByVal msg As Integer, ByVal wParam As Integer, Optional ByVal lParam As Integer = 0)
        Dim m As Message = Message.Create(control.Handle, msg, New IntPtr(wParam), New IntPtr(lParam))
        If msg >= &H100 AndAlso msg <= &H102 AndAlso control.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Exit Sub
        GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {m})
    End Sub

    ''' <summary>A left click at a point of the control, as the window receives it.</summary>
    Friend Sub Click(ByVal control As Control, ByVal at As Point)
        Send(control, &H201, 1, at.Y << 16 Or at.X)
        Send(control, &H202, 0, at.Y << 16 Or at.X)
        Pump(50)
    End Sub

    ''' <summary>A key pressed and released on the control that has the focus.</summary>
    Friend Sub Press(ByVal window As Control, ByVal key As Keys)
        Send(Focused(window), &H100, key)
        Send(Focused(window), &H101, key)
        Pump(20)
    End Sub

    ''' <summary>Characters typed into the control that has the focus.</summary>
    Friend Sub Type(ByVal window As Control, ByVal text As String)
        For Each c As Char In text
            Send(Focused(window), &H102, AscW(c))
        Next
    End Sub

    Private Function Focused(ByVal window As Control) As Control
        Dim child As Control = window.Controls.Cast(Of Control).FirstOrDefault(Function(c) c.ContainsFocus)
        Return If(child Is Nothing, window, Focused(child))
    End Function

    ''' <summary>Raises a control's event the way WinForms does, through its On... method.</summary>
    Friend Sub Raise(ByVal control As Object, ByVal method As String, ByVal e As EventArgs)
        control.GetType.GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {e})
    End Sub
End Module

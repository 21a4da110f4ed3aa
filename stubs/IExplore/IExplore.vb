' Stand-in for the web browser, not the real program: prints the address it is given and fetches
' nothing.
Module IExplore
    Sub Main(ByVal args() As String)
        Console.WriteLine("Open " & String.Join(" ", args))
    End Sub
End Module

' Stand-in for Windows Explorer, not the real program: lists the folder it is given.
Module Explorer
    Sub Main(ByVal args() As String)
        Dim folder As String = String.Join(" ", args)
        Console.WriteLine(folder)
        For Each entry As String In IO.Directory.GetFileSystemEntries(folder)
            Console.WriteLine("  " & IO.Path.GetFileName(entry))
        Next
    End Sub
End Module

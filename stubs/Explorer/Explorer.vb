' Stand-in for Windows' Explorer, the host program that opens URLs the program hands on: it only
' says which URL it was asked to open.
Module Explorer
    Sub Main(ByVal args() As String)
        Console.WriteLine("Explorer: asked to open " & String.Join(" ", args))
    End Sub
End Module

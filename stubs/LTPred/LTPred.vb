' Stand-in for LTPred.exe, the maker's helper that makes a program the default for PDF files: records the program path it is given, one line in LTPred.txt of its working folder.
Module LTPred
    Function Main(args As String()) As Integer
        If args.Length = 0 Then Return 1
        IO.File.AppendAllText(IO.Path.Combine(Environment.CurrentDirectory, "LTPred.txt"), args(0) & vbLf)
        Return 0
    End Function
End Module

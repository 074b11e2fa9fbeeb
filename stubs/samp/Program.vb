' Stand-in for the game client (samp.exe), which is not rebuilt here: it only lets the launcher's
' code run and be seen. It appends the arguments it was started with to samp.log beside itself,
' and prints them.
Module Program

    Sub Main(args As String())
        Dim line As String = String.Join(" ", args)
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samp.log"), line & Environment.NewLine)
        Console.WriteLine(line)
    End Sub

End Module

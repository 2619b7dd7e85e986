' Stand-in for H0171MT.exe, the suite program that takes over after a CrossMall commit.
' It only records the argument it was given, in H0171MT.log beside itself.
Module H0171MT
    Sub Main(ByVal args As String())
        Dim strLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "H0171MT.log")
        IO.File.AppendAllText(strLog, String.Join(" ", args).Trim() & Environment.NewLine)
    End Sub
End Module

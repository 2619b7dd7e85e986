' Stand-in for H0171MT.exe, the suite program that takes over after a CrossMall commit.
' It only records the argument it was given, in H0171MT.log beside itself.
Module H0171MT
    Sub Main(ByVal args As String())
        ' Started as "<folder>\H0171MT.exe", Mono keeps the backslash in the path it was given.
        Dim strExe As String = Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim strLog As String = IO.Path.Combine(IO.Path.GetDirectoryName(strExe), "H0171MT.log")
        IO.File.AppendAllText(strLog, String.Join(" ", args).Trim() & Environment.NewLine)
    End Sub
End Module

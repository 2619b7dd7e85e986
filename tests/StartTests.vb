Imports H0591MTA

Public Class StartTests

    <Fact>
    Public Sub Start_FillsHeaderAndSetsKeys()
        InDomain(AddressOf StartScenario)
    End Sub

    Private Shared Sub StartScenario()
        Prepare()
        ' Backups older than the definition's 30 days go at the start.
        Dim strOld As String = Path.Combine(OkDir, "OK_売上File_" & Format(Today.AddDays(-31), "yyyyMMdd") & ".csv")
        Dim strKept As String = Path.Combine(OkDir, "OK_売上File_" & Format(Today.AddDays(-29), "yyyyMMdd") & ".csv")
        File.WriteAllText(strOld, "")
        File.WriteAllText(strKept, "")
        RunMain(Sub(frm)
                    Assert.False(File.Exists(strOld))
                    Assert.True(File.Exists(strKept))
                    Assert.Equal("売上ＣＳＶ取込処理", frm.CntHP.mcntHP_NAME(0))
                    Assert.Equal("H0591MTA", frm.CntHP.mcntHP_NAME(1))
                    Assert.Equal("1", frm.CntHP.mcntHP_NAME(8))
                    Assert.Equal("担当者一", frm.CntHP.mcntHP_NAME(9))
                    ' At the start the reading keys are on, while F3, F5 to F8 and F12 are off;
                    ' F12 turns on only after a read with OK lines.
                    For Each k In {1, 9, 10, 11, 13, 17, 21}
                        Assert.True(frm.CntFP.mcntFPintF_FUNC(k), "key " & k)
                    Next
                    For Each k In {3, 5, 6, 7, 8, 12}
                        Assert.False(frm.CntFP.mcntFPintF_FUNC(k), "key " & k)
                    Next
                    Assert.Equal(ReadFile, frm.txtRead_File.Text.Replace("\", "/"))
                End Sub)
    End Sub

    <Fact>
    Public Sub F1_ClosesAndWritesSettingsBack()
        InDomain(AddressOf CloseScenario)
    End Sub

    Private Shared Sub CloseScenario()
        ' The settings say level 0; staff 1 of the master has level 9.
        Prepare(settings:=Sub(x)
                              x.Xml担当者 = "1"
                              ' The last read folder is set so its write-back can be checked.
                              x.XmlCSV_READ_PATHLast = CsvDir
                          End Sub)
        RunMain(Sub(frm)
                    Key(frm, 1)
                    Assert.True(frm.IsDisposed)
                End Sub)
        Dim objSys = Settings()
        ' The staff given as "1" comes back padded as "00001", and level 9 from the master
        ' replaces the settings' 0.
        Assert.Equal("00001", objSys.Xml担当者)
        Assert.Equal("9", objSys.Xml担当Level)
        Assert.Equal(CsvDir, objSys.XmlCSV_READ_PATHLast)
        ' Closing also ends the log with a 終了しました。 line.
        Assert.EndsWith("終了しました。" & vbCrLf, LogText())
    End Sub

    <Fact>
    Public Sub Start_WithoutDefinition_WritesDefaults()
        InDomain(AddressOf DefaultsScenario)
    End Sub

    Private Shared Sub DefaultsScenario()
        Prepare()
        ' Without the definition file, the start uses 16 columns (GOOD_LINE's count) and a fixed
        ' read path, and writes a new definition in Shift_JIS.
        File.Delete(DefinitionFile)
        RunMain(Sub(frm)
                    Assert.Equal(16, gintMaxColumn)
                    Assert.Equal("c:\Mate\READ_FILE\URIAGE.CSV", frm.txtRead_File.Text)
                End Sub)
        Assert.Contains("<Xml店舗>Dummy,", File.ReadAllText(DefinitionFile, Shift_JIS))
    End Sub

End Class

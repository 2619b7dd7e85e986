Imports H0591MTA

Public Class StartTests

    <Fact>
    Public Sub Start_FillsHeaderAndSetsKeys()
        InDomain(AddressOf StartScenario)
    End Sub

    Private Shared Sub StartScenario()
        Prepare()
        RunMain(Sub(frm)
                    Assert.Equal("売上ＣＳＶ取込処理", frm.CntHP.mcntHP_NAME(0))
                    Assert.Equal("H0591MTA", frm.CntHP.mcntHP_NAME(1))
                    Assert.Equal("1", frm.CntHP.mcntHP_NAME(8))
                    Assert.Equal("担当者一", frm.CntHP.mcntHP_NAME(9))
                    For Each k In {1, 9, 10, 11, 13, 17, 21}
                        Assert.True(frm.CntFP.mcntFPintF_FUNC(k), "key " & k)
                    Next
                    For Each k In {3, 5, 6, 7, 8, 12}
                        Assert.False(frm.CntFP.mcntFPintF_FUNC(k), "key " & k)
                    Next
                    Assert.Equal(ReadFile, frm.txtRead_File.Text.Replace("\", "/"))
                End Sub)
    End Sub

End Class

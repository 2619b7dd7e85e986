Imports H0591MTA

''' <summary>F9 定義確認, Shift+F9 定義変更 and Shift+F5 設定.</summary>
Public Class DefinitionTests

    <Fact>
    Public Sub F9_ShowsDefinitionWithoutChange()
        InDomain(AddressOf ViewScenario)
    End Sub

    Private Shared Sub ViewScenario()
        Prepare()
        ' The bytes are taken before the run so that the final comparison shows the view left the
        ' definition file's content unchanged, even with its save button clicked.
        Dim bytBefore() As Byte = File.ReadAllBytes(DefinitionFile)
        RunMain(Sub(frm)
                    ' Answer must be set up before Key: F9 shows this dialog modally, so Key
                    ' returns only after the dialog closes, and the timer that Answer starts ticks
                    ' inside that dialog's message loop.
                    Answer(Of FrmH0591MTA_変更)(Sub(f)
                                                  ' Single finds the row whose first cell names the
                                                  ' item and throws if there is none or more than one;
                                                  ' its fifth cell holds the store part, asserted here
                                                  ' as 001.
                                                  Dim row = f.dgv定義.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "Xml店舗")
                                                  Assert.Equal("001", row.Cells(4).Value)
                                                  Assert.True(f.dgv定義.ReadOnly)
                                                  Assert.False(f.btn保存.Enabled)
                                                  ' Save is clicked although it is disabled, so the
                                                  ' byte comparison after RunMain also covers a click
                                                  ' reaching the button.
                                                  f.btn保存.PerformClick()
                                                  f.Close()
                                              End Sub)
                    Key(frm, 9)
                End Sub)
        Assert.Equal(bytBefore, File.ReadAllBytes(DefinitionFile))
    End Sub

    ''' <summary>
    ''' The two scenarios run in separate domains on one set of files; the second calls no Prepare,
    ''' so its program starts from what the first one saved.
    ''' </summary>
    <Fact>
    Public Sub ShiftF9_SavedDefinitionWorksAtOnceAndAtNextStart()
        InDomain(AddressOf ChangeScenario)
        InDomain(AddressOf NextStartScenario)
    End Sub

    Private Shared Sub ChangeScenario()
        ' The saved definition works at once: no header line, the store column moved.
        Prepare()
        ' One data line after the header, so a read that also takes the header line as data counts
        ' 2 lines.
        WriteCsv(ImportTests.GOOD_LINE)
        RunMain(Sub(frm)
                    Answer(Of FrmH0591MTA_変更)(Sub(f)
                                                  Assert.False(f.dgv定義.ReadOnly)
                                                  Dim rows = f.dgv定義.Rows.Cast(Of DataGridViewRow)
                                                  ' The store moves to column 17 and the header entry
                                                  ' becomes 0000; the asserts below find these as item
                                                  ' 3's column and the no-header message, with no
                                                  ' restart in between.
                                                  rows.Single(Function(r) CStr(r.Cells(0).Value) = "Xml店舗").Cells(4).Value = "017"
                                                  rows.Single(Function(r) CStr(r.Cells(0).Value) = "Xmlヘダー").Cells(3).Value = "0000"
                                                  f.btn保存.PerformClick()
                                              End Sub)
                    ShiftKey(frm, 9)
                    Assert.Equal("ヘダーの行はありません。", frm.lblヘッド.Text)
                    Assert.Equal(17, gudt項目Data(3).intColam)
                    Key(frm, 10)
                    ' Worked: WriteCsv wrote the header plus one line, and with no header line
                    ' both are read, giving 2.
                    Assert.Equal("2", frm.lblRead_Co.Text)
                End Sub)
    End Sub

    ''' <summary>
    ''' No Prepare here, so system.xml and the definition saved by ChangeScenario are what this
    ''' fresh domain's program loads at start.
    ''' </summary>
    Private Shared Sub NextStartScenario()
        RunMain(Sub(frm)
                    Assert.Equal(17, gudt項目Data(3).intColam)
                    Assert.Equal("ヘダーの行はありません。", frm.lblヘッド.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF5_TickedStoresReachExecute()
        InDomain(AddressOf StoresScenario)
    End Sub

    Private Shared Sub StoresScenario()
        ' Without a store column every line is the settings' store; the ticks say which stores F12 is for.
        Prepare(definition:=Sub(ByRef d As mFrmH0591MTA.XmlData) d.Xml店舗 = d.Xml店舗.Replace(",0001,001,", ",0000,001,"),
                strSQL:={"INSERT INTO TENPO VALUES (1, 2, '支店')", "INSERT INTO TENPO VALUES (1, 3, '倉庫')"})
        WriteCsv(ImportTests.GOOD_LINE)
        ' Filled on the form's thread and read only after RunMain, whose Join has waited for that
        ' thread to end.
        Dim lstMsg As List(Of String) = Nothing
        RunMain(Sub(frm)
                    Answer(Of FrmH0591MTA_設定)(Sub(f)
                                                  ' Three stores are offered; the third is ticked, and
                                                  ' OK stores the choice before the Shift+F5 dialog
                                                  ' closes.
                                                  Assert.Equal(3, f.clb店舗.Items.Count)
                                                  f.clb店舗.SetItemChecked(2, True)
                                                  f.btnOK.PerformClick()
                                              End Sub)
                    ShiftKey(frm, 5)
                    lstMsg = ReadAndExecute(frm)
                    ' One target store, code 3, follows from the single tick; with the store
                    ' column turned off, the data line counts as the settings' store, and F10 then
                    ' F12 end with only the end message.
                    Assert.Equal(1, gintTenpo_max)
                    Assert.Equal(3, gintTenpo(1))
                End Sub)
        Assert.Equal({"実行処理を終了しました。"}, lstMsg)
    End Sub

End Class

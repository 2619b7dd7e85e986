Imports H0591MTA

''' <summary>Staff sign-in: the lookup at the start and on Shift+F1, and the password.</summary>
Public Class SignInTests

    ''' <summary>
    ''' Staff 2 has password 1234 and level 5, which the sign-in asserts read back.
    ''' </summary>
    Private Shared ReadOnly STAFF2 As String() = {"INSERT INTO TANTO VALUES (1, 2, '担当者二', 1234, 5)"}

    ''' <summary>
    ''' Queues answers for the dialogs in the order they open. The lookup picks the entry starting
    ''' with the code in five digits (2 becomes "00002"), and the password dialog is answered only
    ''' when a password is given.
    ''' </summary>
    Private Shared Sub ChooseStaff(ByVal lngCD As Long, Optional strPassWord As String = Nothing)
        Answer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(f)
                                                    f.lstMaster.SelectedIndex = f.lstMaster.Items.Cast(Of String).ToList().FindIndex(Function(s) s.StartsWith(Format(lngCD, "00000")))
                                                    f.btnOK.PerformClick()
                                                End Sub)
        If strPassWord IsNot Nothing Then
            Answer(Of frmPassWord.mfrmPassWord)(Sub(f)
                                                    f.txtPassWord.Text = strPassWord
                                                    f.btnOK.PerformClick()
                                                End Sub)
        End If
    End Sub

    <Fact>
    Public Sub ShiftF1_RightPassword_SignsInAndIsSaved()
        InDomain(AddressOf RightScenario)
    End Sub

    Private Shared Sub RightScenario()
        ' Staff 9 of the settings is not in the master, so the start opens the lookup first.
        Prepare(settings:=Sub(x) x.Xml担当者 = "00009", strSQL:=STAFF2)
        RunMain(Sub(frm)
                    ' Before Shift+F1, header item 8 shows staff 1 as "1" from the start's answer;
                    ' afterwards it shows "00002", with the name in item 9.
                    Assert.Equal("1", frm.CntHP.mcntHP_NAME(8))
                    ChooseStaff(2, "1234")
                    ShiftKey(frm, 1)
                    Assert.Equal("00002", frm.CntHP.mcntHP_NAME(8))
                    Assert.Equal("担当者二", frm.CntHP.mcntHP_NAME(9))
                    Key(frm, 1)
                End Sub, beforeShown:=Sub() ChooseStaff(1))
        ' Closing with F1 saves the new staff together with its level 5 from the master.
        Assert.Equal("00002", Settings().Xml担当者)
        Assert.Equal("5", Settings().Xml担当Level)
    End Sub

    <Fact>
    Public Sub ShiftF1_WrongPasswordOrCancel_KeepsEarlierStaff()
        InDomain(AddressOf WrongScenario)
    End Sub

    Private Shared Sub WrongScenario()
        Prepare(strSQL:=STAFF2)
        Dim lstMsg As New List(Of String)
        RunMain(Sub(frm)
                    ' The answers are queued in opening order: the lookup, a wrong password (9999
                    ' instead of 1234), the refusal message, and then a second lookup that gets
                    ' cancelled.
                    ChooseStaff(2, "9999")
                    AnswerMsgBox(lstMsg)
                    Answer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(f) f.btnCancel.PerformClick())
                    ShiftKey(frm, 1)
                    Assert.Equal({"パスワードが違います。担当者入力できません"}, lstMsg)
                    ' Neither the refusal nor the cancel replaces staff 1.
                    Assert.Equal(1L, glngIni担当者)
                    Assert.Equal("担当者一", frm.CntHP.mcntHP_NAME(9))
                    Key(frm, 1)
                End Sub)
        Assert.Equal("00001", Settings().Xml担当者)
    End Sub

End Class

' Stand-in for the company's password dialog (frmPassWord): the number typed becomes
' mintPassWord; a cancel leaves it 0.
Namespace frmPassWord

    Public Class mfrmPassWord
        Inherits Form

        Public mintPassWord As Integer

        Friend ReadOnly txtPassWord As New TextBox With {.Dock = DockStyle.Top, .PasswordChar = "*"c, .Name = "txtPassWord"}
        Friend ReadOnly btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Right, .Name = "btnOK"}
        Friend ReadOnly btnCancel As New Button With {.Text = "取消", .Dock = DockStyle.Right, .Name = "btnCancel"}

        Public Sub New()
            Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
            pnlButtons.Controls.AddRange({btnOK, btnCancel})
            Controls.Add(pnlButtons)
            Controls.Add(txtPassWord)
            Text = "パスワード"
            Size = New Size(300, 110)
            StartPosition = FormStartPosition.CenterParent
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler btnOK.Click, Sub()
                                        mintPassWord = CInt(Val(txtPassWord.Text))
                                        Close()
                                    End Sub
            AddHandler btnCancel.Click, Sub() Close()
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            mintPassWord = 0
            txtPassWord.Text = ""
            txtPassWord.Focus()
        End Sub
    End Class

End Namespace

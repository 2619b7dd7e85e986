''' <summary>
''' 対象店舗の設定：gFrm店舗選択 の店舗にチェックを付け、F12 実行の対象にする（CSVに店舗の列が無いとき）
''' </summary>
Public Class FrmH0591MTA_設定
    Inherits System.Windows.Forms.Form

    Friend WithEvents clb店舗 As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Friend WithEvents btnOK As New Button With {.Text = "設定", .Dock = DockStyle.Right}
    Friend WithEvents btnCancel As New Button With {.Text = "取消", .Dock = DockStyle.Right}

    Public Sub New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
        pnlButtons.Controls.AddRange({btnOK, btnCancel})
        Me.Controls.Add(clb店舗)
        Me.Controls.Add(pnlButtons)
        ' The window title comes from the store selection's mstr名称.
        Me.Text = gFrm店舗選択.mstr名称
        Me.Size = New Size(360, 420)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btnCancel
    End Sub

    Private Sub FrmH0591MTA_設定_Load(sender As Object, e As EventArgs) Handles Me.Load
        With gFrm店舗選択
            ' Entries 0 to mintTenpo_Max - 1 are listed, and a count of zero gives an empty list.
            For i As Integer = 0 To .mintTenpo_Max - 1
                ' Item i stands for mudtTENPO_SET(i) and starts checked from its blnTSEL. Codes
                ' are padded to four digits, so 12 shows as 0012.
                clb店舗.Items.Add(Format(.mudtTENPO_SET(i).intCd, "0000") & "  " & .mudtTENPO_SET(i).strName, .mudtTENPO_SET(i).blnTSEL)
            Next
        End With
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Flags are written back by index, so the list must keep the array's order. Closing with
        ' 取消 leaves every blnTSEL unchanged.
        For i As Integer = 0 To gFrm店舗選択.mintTenpo_Max - 1
            gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = clb店舗.GetItemChecked(i)
        Next
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class

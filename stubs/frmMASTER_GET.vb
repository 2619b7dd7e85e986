' Stand-in for the company's master lookup form (frmMASTER_GET): lists the codes and names of a
' master through the connection it is given; here master 14, the staff (TANTO) of the company.
Imports Oracle.DataAccess.Client

Namespace frmMASTER_GET

    Public Class mfrmMASTER_GET
        Inherits Form

        ''' <summary>The masters this stand-in can list: master number, then its table.</summary>
        Private Shared ReadOnly mdicTable As New Dictionary(Of Integer, String) From {{14, "TANTO"}}

        Public mobjCmn As cls共通処理.cls共通
        Public mcnnMate As OracleConnection
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnInCond1_Flag, mblnInCond2_Flag As Boolean
        Public mstrInCond1_Name, mstrInCond2_Name As String
        Public mlngInCond1_From, mlngInCond1_To, mlngInCond2_From, mlngInCond2_To As Long
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long

        Friend ReadOnly lstMaster As New ListBox With {.Dock = DockStyle.Fill, .Name = "lstMaster"}
        Friend ReadOnly btnOK As New Button With {.Text = "選択", .Dock = DockStyle.Right, .Name = "btnOK"}
        Friend ReadOnly btnCancel As New Button With {.Text = "取消", .Dock = DockStyle.Right, .Name = "btnCancel"}
        Private ReadOnly mlstCD As New List(Of Long)

        Public Sub New()
            Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
            pnlButtons.Controls.AddRange({btnOK, btnCancel})
            Controls.Add(lstMaster)
            Controls.Add(pnlButtons)
            Text = "マスター検索"
            Size = New Size(400, 450)
            StartPosition = FormStartPosition.CenterParent
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler btnOK.Click, AddressOf subOK
            AddHandler lstMaster.DoubleClick, AddressOf subOK
            AddHandler btnCancel.Click, Sub() Close()
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            mblnOutFlag = False
            lstMaster.Items.Clear()
            mlstCD.Clear()
            If mdicTable.ContainsKey(mintInMaster) = False Then Exit Sub
            Dim cmd As New OracleCommand("SELECT CD, NAME FROM " & mdicTable(mintInMaster) & " WHERE KAISYA = :KAISYA ORDER BY CD", mcnnMate)
            cmd.Parameters.Add("KAISYA", mintInKaisya)
            Dim dtb As New DataTable
            Using drd = cmd.ExecuteReader()
                dtb.Load(drd)
            End Using
            For Each row As DataRow In dtb.Rows
                mlstCD.Add(CLng(row("CD")))
                lstMaster.Items.Add(Format(CLng(row("CD")), "00000") & "  " & row("NAME").ToString())
            Next
        End Sub

        Private Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
            If lstMaster.SelectedIndex < 0 Then Exit Sub
            mlngOutCD = mlstCD(lstMaster.SelectedIndex)
            mblnOutFlag = True
            Close()
        End Sub
    End Class

End Namespace

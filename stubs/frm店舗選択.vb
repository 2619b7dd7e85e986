' Stand-in for the company's store selection (frm店舗選択): the company's stores, read through
' its connection, each with the tick that says whether it is a target store.
Imports Oracle.DataAccess.Client

Namespace frm店舗選択

    Public Structure udtTENPO_SET
        Public intCd As Integer
        Public strName As String
        Public blnTSEL As Boolean
    End Structure

    Public Class mfrm店舗選択
        Public gobjcommDB As cls共通処理.cls共通
        Public mcnnMate As OracleConnection
        Public mstr名称 As String
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET

        ''' <summary>Clears every tick; the stores are read the first time.</summary>
        Public Sub subProc_Ｇ全解除()
            If mudtTENPO_SET Is Nothing Then
                Dim cmd As New OracleCommand("SELECT CD, NAME FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD", mcnnMate)
                cmd.Parameters.Add("KAISYA", CInt(gobjcommDB.Xml初期設定.Xml会社))
                Dim dtb As New DataTable
                Using drd = cmd.ExecuteReader()
                    dtb.Load(drd)
                End Using
                mintTenpo_Max = dtb.Rows.Count
                ReDim mudtTENPO_SET(Math.Max(0, mintTenpo_Max - 1))
                For i As Integer = 0 To mintTenpo_Max - 1
                    mudtTENPO_SET(i).intCd = CInt(dtb.Rows(i)("CD"))
                    mudtTENPO_SET(i).strName = dtb.Rows(i)("NAME").ToString()
                Next
            End If
            For i As Integer = 0 To mudtTENPO_SET.Length - 1
                mudtTENPO_SET(i).blnTSEL = False
            Next
        End Sub
    End Class

End Namespace

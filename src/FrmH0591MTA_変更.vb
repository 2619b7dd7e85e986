Imports System.Reflection

''' <summary>
''' 画面定義の確認（gblnRead_only True）と変更。1項目1行で 区切り0〜8（Dummy/フォルダ,項目,Flag,col,Check,Num,Zero,Byte,NULL）を表示し、
''' 保存すると起動中の画面と同じ定義ファイルへ書いて画面の定義へ戻し（項目Dataへ変換）、gblnSetFlag を立てる
''' </summary>
Public Class FrmH0591MTA_変更
    Inherits System.Windows.Forms.Form

    Public gblnRead_only As Boolean
    Public gblnSetFlag As Boolean
    ''' <summary>
    ''' A structure whose public String fields each hold one comma-separated definition. When it is
    ''' still empty at load (its Xml名称 is Nothing), the main form's loaded definition is shown
    ''' instead.
    ''' </summary>
    Public mXml画面定義 As mFrmH0591MTA.XmlData

    ''' <summary>
    ''' Grid column k + 1 shows part k of a definition string, because column 0 holds the field
    ''' name.
    ''' </summary>
    Private Shared ReadOnly mstrColumns() As String = {"Dummy", "項目", "Flag", "col", "Check", "Num", "Zero", "Byte", "NULL"}
    ''' <summary>
    ''' Resolved when this form is created, and First throws if no mFrmH0591MTA is open at that
    ''' moment.
    ''' </summary>
    Private ReadOnly mfrmMain As mFrmH0591MTA = Application.OpenForms.OfType(Of mFrmH0591MTA)().First()

    Friend WithEvents dgv定義 As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
    Friend WithEvents btn保存 As New Button With {.Text = "保存", .Dock = DockStyle.Right}
    Friend WithEvents btn終了 As New Button With {.Text = "終了", .Dock = DockStyle.Right}

    Public Sub New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
        pnlButtons.Controls.AddRange({btn保存, btn終了})
        Me.Controls.Add(dgv定義)
        Me.Controls.Add(pnlButtons)
        Me.Size = New Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btn終了
        dgv定義.Columns.Add("定義", "定義")
        For Each strColumn As String In mstrColumns
            dgv定義.Columns.Add(strColumn, strColumn)
        Next
    End Sub

    Private Sub FrmH0591MTA_変更_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 定義確認は定義を渡されないので、画面の読込んだ定義を表示する
        If mXml画面定義.Xml名称 Is Nothing Then
            mXml画面定義 = mfrmMain.mXml画面定義
        End If
        Me.Text = If(gblnRead_only, "定義確認", "定義変更")

        ' There is one row per public field of the structure, in the order GetFields returns them.
        ' Parts beyond the ninth are not shown, such as the empty tenth part that a trailing comma
        ' leaves.
        For Each fi As FieldInfo In GetType(mFrmH0591MTA.XmlData).GetFields()
            Dim strParts() As String = Split(CStr(fi.GetValue(mXml画面定義)), ",")
            Dim intRow As Integer = dgv定義.Rows.Add(fi.Name)
            For k As Integer = 0 To Math.Min(strParts.Length, mstrColumns.Length) - 1
                dgv定義.Rows(intRow).Cells(k + 1).Value = strParts(k)
            Next
        Next
        dgv定義.Columns(0).ReadOnly = True
        dgv定義.ReadOnly = gblnRead_only
        btn保存.Enabled = Not gblnRead_only
    End Sub

    Private Sub btn保存_Click(sender As Object, e As EventArgs) Handles btn保存.Click
        ' Boxed into a ValueType so that each FieldInfo.SetValue changes this one copy; setting a
        ' field on an unboxed structure would change only a temporary copy.
        Dim objXml As ValueType = mXml画面定義
        For Each row As DataGridViewRow In dgv定義.Rows
            Dim fi As FieldInfo = GetType(mFrmH0591MTA.XmlData).GetField(CStr(row.Cells(0).Value))
            Dim lstParts As List(Of String) = Split(CStr(fi.GetValue(objXml)), ",").ToList()
            For k As Integer = 0 To mstrColumns.Length - 1
                Dim strCell As String = If(row.Cells(k + 1).Value, "").ToString()
                ' Existing parts are overwritten, so hidden parts past the ninth stay. An empty
                ' cell past the end adds nothing. A filled one is padded with empty parts first:
                ' with three parts and a value at index 5, two empties are added and the value
                ' lands at index 5.
                If k < lstParts.Count Then
                    lstParts(k) = strCell
                ElseIf strCell <> "" Then
                    lstParts.AddRange(Enumerable.Repeat("", k - lstParts.Count))
                    lstParts.Add(strCell)
                End If
            Next
            fi.SetValue(objXml, String.Join(",", lstParts))
        Next
        mXml画面定義 = DirectCast(objXml, mFrmH0591MTA.XmlData)

        Using writer As New System.IO.StreamWriter(mfrmMain.mstrXml画面定義_File, False, mfrmMain.Shift_JIS)
            mfrmMain.serializer.Serialize(writer, mXml画面定義)
        End Using
        ' The main form must get the new structure before subXml_to_項目Data runs, because that
        ' conversion reads the main form's copy. The file has already been written by then.
        mfrmMain.mXml画面定義 = mXml画面定義
        mfrmMain.subXml_to_項目Data()
        gblnSetFlag = True
        Me.Close()
    End Sub

    Private Sub btn終了_Click(sender As Object, e As EventArgs) Handles btn終了.Click
        Me.Close()
    End Sub

End Class

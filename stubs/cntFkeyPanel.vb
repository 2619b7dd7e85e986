' Stand-in for the company's function-key panel control (cntFkeyPanel): 12 keys showing keys
' 1-12 or, while Shift is held, 13-24, a message line and a progress bar.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>(0) maximum, (1) value of the progress bar.</summary>
        Public mcntFPintPbar(1) As Integer

        ''' <summary>0 while keys 1-12 show, 12 while keys 13-24 show.</summary>
        Private mintOffset As Integer
        Friend ReadOnly mbtnKey(12) As Button
        Friend ReadOnly mlblMsg As New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleCenter}
        Friend ReadOnly mpgbBar As New ProgressBar With {.Dock = DockStyle.Top, .Height = 14}

        Public Sub New()
            Dim pnlKeys As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 12, .RowCount = 1}
            For i As Integer = 1 To 12
                Dim intKey As Integer = i
                pnlKeys.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F / 12))
                mbtnKey(i) = New Button With {.Dock = DockStyle.Fill, .Name = "btnF" & i, .TabStop = False}
                AddHandler mbtnKey(i).Click, Sub() cntFkey_Down_Chk(intKey)
                AddHandler mbtnKey(i).MouseEnter, Sub() RaiseEvent cntFkey_Mouse(True, intKey + mintOffset)
                AddHandler mbtnKey(i).MouseLeave, Sub() RaiseEvent cntFkey_Mouse(False, intKey + mintOffset)
                pnlKeys.Controls.Add(mbtnKey(i), i - 1, 0)
            Next
            Controls.Add(pnlKeys)
            Controls.Add(mpgbBar)
            Controls.Add(mlblMsg)
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
        End Sub

        ''' <summary>1 shows keys 1-12, 2 keys 13-24, 5 the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mintOffset = (intMode - 1) * 12
                    For i As Integer = 1 To 12
                        Dim k As Integer = i + mintOffset
                        mbtnKey(i).Text = mcntFPstrL_NAME(k) & vbCrLf & mcntFPstrB_NAME(k)
                        mbtnKey(i).Enabled = mcntFPintF_FUNC(k)
                        mbtnKey(i).BackColor = If(mcntFPintF_FUNC(k), mcntFPcolBColor(k), SystemColors.Control)
                        mbtnKey(i).ForeColor = mcntFPcolFColor(k)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpgbBar.Maximum = Math.Max(0, mcntFPintPbar(0))
                    mpgbBar.Value = Math.Min(mpgbBar.Maximum, Math.Max(0, mcntFPintPbar(1)))
            End Select
        End Sub

        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            mbtnKey((intKey - 1) Mod 12 + 1).Focus()
        End Sub

        ''' <summary>A press of key intKey (1-12) of the set showing; raises cntFkey_Down when that key is on.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            Dim k As Integer = intKey + mintOffset
            If k >= 1 AndAlso k <= 24 AndAlso mcntFPintF_FUNC(k) Then
                RaiseEvent cntFkey_Down(k)
            End If
        End Sub
    End Class

End Namespace

' Stand-in for the company's header panel control (cntHaedPanel.cntHeadPanel): the title, the
' program id, the version, and the store, terminal and staff shown from mcntHP_NAME(0 to 9).
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String
        Friend ReadOnly mlblName(9) As Label

        Public Sub New()
            For i As Integer = 0 To 9
                mlblName(i) = New Label With {.Name = "lblHP" & i, .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
                Controls.Add(mlblName(i))
            Next
            mlblName(0).SetBounds(260, 8, 480, 40)
            mlblName(0).Font = New Font(Font.FontFamily, 20, FontStyle.Bold)
            mlblName(1).SetBounds(760, 4, 120, 20)
            mlblName(2).SetBounds(880, 4, 120, 20)
            For i As Integer = 3 To 9
                mlblName(i).SetBounds(260 + (i - 3) * 105, 64, If(i = 9, 180, 100), 24)
            Next
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 9
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 9
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub
    End Class

End Namespace

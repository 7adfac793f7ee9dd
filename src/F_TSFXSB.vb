''' <summary>
''' 土石方松实系数换算表（只读）：以自然方为1，给出松方、实方、码方的体积换算系数。
''' </summary>
Public Class F_TSFXSB

    Private Sub F_TSFXSB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xsb() As String = {"项目" & vbTab & "自然方" & vbTab & "松方" & vbTab & "实方" & vbTab & "码方", _
            "土方" & vbTab & "1" & vbTab & "1.33" & vbTab & "0.85" & vbTab & "", _
            "石方" & vbTab & "1" & vbTab & "1.53" & vbTab & "1.31" & vbTab & "", _
            "砂方" & vbTab & "1" & vbTab & "1.07" & vbTab & "0.94" & vbTab & "", _
            "混合料" & vbTab & "1" & vbTab & "1.19" & vbTab & "0.88" & vbTab & "", _
            "块石" & vbTab & "1" & vbTab & "1.75" & vbTab & "1.43" & vbTab & "1.67"}
        With Grid1
            .AutoRedraw = False
            .Rows = 1
            .Column(0).Width = 10
            For i = 0 To xsb.Length - 1
                If i = 0 Then
                    For j = 1 To 5
                        .Cell(0, j).Text = xsb(0).Split(vbTab)(j - 1)
                    Next
                Else
                    .AddItem(xsb(i), False)
                End If
            Next
            For j = 1 To 5
                .Column(j).Width = 85
                .Column(j).Alignment = FlexCell.AlignmentEnum.CenterCenter
            Next
            .Locked = True
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
End Class

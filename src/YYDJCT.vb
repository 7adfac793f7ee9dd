''' <summary>
''' 引用单价：TextBox1 是当前清单的名称（FrmMAIN.loadyydj 填写）。Grid1 列出可以引用的源清单
''' （不是定额、没有引用单价、有编号的行，同 PLYYDJ），选中一行后"引用"，当前行就引用它的单价。
''' </summary>
Public Class YYDJCT
    Private mbh As Integer

    Private Sub YYDJCT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, TextBox1.TextChanged
        On Error Resume Next
        mbh = FXMQD.GridM.ActiveCell.Row
        With Grid1
            .AutoRedraw = False
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Locked = True
            .Rows = 1
            .Column(0).Visible = False
            .Cell(0, 1).Text = "编码"
            .Cell(0, 2).Text = "项目名称"
            .Cell(0, 3).Text = "项目特征"
            .Cell(0, 4).Text = "单位"
            .Cell(0, 5).Text = "单价"
            .Column(2).Width = 160
            For j = 2 To FXMQD.GridM.Rows - 1
                If j <> mbh And DEMC(FXMQD.GridM.Cell(j, 23).Text) = False And FXMQD.GridM.Cell(j, 23).Text <> "引用单价" And FXMQD.GridM.Cell(j, 3).Text <> "" Then
                    .AddItem(FXMQD.GridM.Cell(j, 5).Text & vbTab & FXMQD.GridM.Cell(j, 6).Text & vbTab & FXMQD.GridM.Cell(j, 7).Text & vbTab & FXMQD.GridM.Cell(j, 10).Text & vbTab & FXMQD.GridM.Cell(j, 15).Text, False)
                    .Cell(.Rows - 1, 0).Text = j
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim syh As Integer
        If Grid1.ActiveCell Is Nothing OrElse Grid1.ActiveCell.Row < 1 Then MsgBox("您没有选择需要引用的源清单！") : Exit Sub
        syh = Val(Grid1.Cell(Grid1.ActiveCell.Row, 0).Text)
        If mbh < 1 Or syh < 1 Then MsgBox("您没有选择需要引用的源清单！") : Exit Sub
        With FXMQD.GridM
            .Cell(mbh, 15).Tag = .Cell(syh, 2).Tag
            .Cell(mbh, 23).Text = "引用单价"
            .Cell(mbh, 15).Text = .Cell(syh, 15).Text
        End With
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class

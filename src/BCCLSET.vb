''' <summary>
''' 基础材料设置：列出材料库（FCLK.GRID1）的材料，勾选的在"基础材料标识"列记 "1"，不勾选的清空；
''' 电子标导出按这一列输出基础材料标识。
''' </summary>
Public Class BCCLSET
    Private jcbs As Short

    Private Sub BCCLSET_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        jcbs = GRID_COL("基础材料标识")
        If jcbs = 0 Then MsgBox("材料库没有基础材料标识列。") : Me.Close() : Exit Sub
        With Grid1
            .AutoRedraw = False
            .Rows = 1
            .Column(0).Visible = False
            .Cell(0, 1).Text = "基础材料"
            .Cell(0, 2).Text = "编号"
            .Cell(0, 3).Text = "名称"
            .Cell(0, 4).Text = "规格"
            .Cell(0, 5).Text = "单位"
            .Column(1).CellType = FlexCell.CellTypeEnum.CheckBox
            .Column(3).Width = 200
            .Column(4).Width = 150
            For i = 1 To FCLK.GRID1.Rows - 1
                If FCLK.GRID1.Cell(i, 1).Text <> "" Then
                    .AddItem(IIf(FCLK.GRID1.Cell(i, jcbs).Text <> "", "1", "") & vbTab & FCLK.GRID1.Cell(i, 1).Text & vbTab & FCLK.GRID1.Cell(i, 2).Text & vbTab & FCLK.GRID1.Cell(i, 3).Text & vbTab & FCLK.GRID1.Cell(i, 4).Text, False)
                    .Cell(.Rows - 1, 0).Text = i
                End If
            Next
            For j = 2 To 5
                .Column(j).Locked = True
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Grid1
            For i = 1 To .Rows - 1
                FCLK.GRID1.Cell(Val(.Cell(i, 0).Text), jcbs).Text = IIf(.Cell(i, 1).Text = "1", "1", "")
            Next
        End With
        Me.Close()
    End Sub
End Class

''' <summary>
''' 计日工（附表）：Grid1 第0行表头，数据从第1行起，列 1-6：序号、名称、型号规格、单位、单价、备注。
''' BCGC 按行存为 "|" 连接的文本，DKGC 读回，CG_QD 按列号出报表。
''' </summary>
Public Class KJRG

    Public Sub New()
        InitializeComponent()
        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .DefaultRowHeight = 23
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Vista
            End If
            .Column(1).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(1).Width = 50
            .Column(2).Width = 200
            .Column(3).Width = 120
            .Column(4).Width = 50
            .Column(5).Width = 80
            .Column(6).Width = 150
            .Cell(0, 1).Text = "序号"
            .Cell(0, 2).Text = "名称"
            .Cell(0, 3).Text = "型号规格"
            .Cell(0, 4).Text = "单位"
            .Cell(0, 5).Text = "单价"
            .Cell(0, 6).Text = "备注"
            .Row(0).Height = 30
            .Refresh()
        End With
    End Sub
End Class

''' <summary>
''' 甲供机械（附表）：Grid1 第0行表头，数据从第1行起，列 1-16：序号、机械名称、型号规格、折旧费、修理及替换设备费、安装拆卸费、人工、汽油、柴油、电、风、水、煤、木柴、小计、合计。
''' BCGC 按行存为 "|" 连接的文本，DKGC 读回，CG_QD 按列号出报表。
''' </summary>
Public Class KZBRJX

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
            .Column(2).Width = 160
            .Column(3).Width = 120
            .Column(4).Width = 60
            .Column(5).Width = 70
            .Column(6).Width = 60
            .Column(7).Width = 50
            .Column(8).Width = 50
            .Column(9).Width = 50
            .Column(10).Width = 50
            .Column(11).Width = 50
            .Column(12).Width = 50
            .Column(13).Width = 50
            .Column(14).Width = 50
            .Column(15).Width = 60
            .Column(16).Width = 60
            .Cell(0, 1).Text = "序号"
            .Cell(0, 2).Text = "机械名称"
            .Cell(0, 3).Text = "型号规格"
            .Cell(0, 4).Text = "折旧费"
            .Cell(0, 5).Text = "修理及替换设备费"
            .Cell(0, 6).Text = "安装拆卸费"
            .Cell(0, 7).Text = "人工"
            .Cell(0, 8).Text = "汽油"
            .Cell(0, 9).Text = "柴油"
            .Cell(0, 10).Text = "电"
            .Cell(0, 11).Text = "风"
            .Cell(0, 12).Text = "水"
            .Cell(0, 13).Text = "煤"
            .Cell(0, 14).Text = "木柴"
            .Cell(0, 15).Text = "小计"
            .Cell(0, 16).Text = "合计"
            .Row(0).Height = 30
            .Refresh()
        End With
    End Sub
End Class

' J10 导入清单 (loadexcel, QDDRGX, DRDE/DRYYXM, 擎洲水利清单), J11 独立费用 (dlf_*), J12 材料库 (CLK), J13 机械库 (JXK),
' J14 混凝土库 (HNTK, F_HNTZJ), J15 人工单价 (KSLRGK, KSDRG), J16 电价/风价/水价 (DJK, FJK, SJK), J17 费率库 (FLK).
Imports System.Windows.Forms

Public Class PriceTests
    ''' <summary>The topmost modal window (a dialog opened from another dialog comes after it).</summary>
    Private Shared Function Top() As Form
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).LastOrDefault()
    End Function

    ''' <summary>
    ''' Queues answers for the next modal windows, each given the topmost one; a message box's text is kept. The
    ''' answer runs after the harness timer's tick (Mono's timer doesn't tick again while its handler runs), so that
    ''' a window it opens in turn is answered too.
    ''' </summary>
    Private Shared Sub Reply(ParamArray acts() As Action(Of Form))
        For Each a In acts
            Dim b = a
            UI.Answers.Enqueue(Sub(f)
                                   Dim t = Top()
                                   Dim s = UI.MessageText(t)
                                   If s IsNot Nothing AndAlso Not Object.ReferenceEquals(t, f) Then UI.Messages.Add(s)
                                   t.BeginInvoke(Sub() b(t))
                               End Sub)
        Next
    End Sub

    Private Shared ReadOnly Ok As Action(Of Form) = Sub(f)
                                                        f.DialogResult = DialogResult.OK
                                                        f.Close()
                                                    End Sub

    Private Shared ReadOnly Yes As Action(Of Form) = Sub(f)
                                                         f.DialogResult = DialogResult.Yes
                                                         f.Close()
                                                     End Sub

    Private Shared ReadOnly No As Action(Of Form) = Sub(f)
                                                        f.DialogResult = DialogResult.No
                                                        f.Close()
                                                    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Raises a control's event as the user's click does (OnClick, OnNodeMouseClick ...).</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        c.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Clicks the tree node with this text, as the mouse does.</summary>
    Private Shared Sub NodeClick(ByVal tv As TreeView, ByVal text As String)
        Dim n = Nodes(tv.Nodes).First(Function(x) x.Text = text)
        Raise(tv, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 1, 0, 0))
    End Sub

    Private Shared Function Nodes(ByVal ns As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return ns.Cast(Of TreeNode)().SelectMany(Function(x) {x}.Concat(Nodes(x.Nodes)))
    End Function

    ''' <summary>Shows a price pane as the 价格 tab and its tab strip do.</summary>
    Private Shared Sub Pane(ByVal m As garvidor.FrmMAIN, ByVal b As ToolStripItem)
        m.TabControl3.SelectTab(2)
        b.PerformClick()
    End Sub

    ''' <summary>
    ''' Fills the material list the way DKGC.clk does on opening a project; each row is
    ''' 编号|名称|规格|单位|单价|含税价|税率|材料分类.
    ''' </summary>
    Private Shared Sub Clk(ParamArray rows() As String)
        With garvidor.FCLK.GRID1
            .Rows = 1
            For Each r In rows
                Dim a = r.Split("|"c)
                .AddItem(a(0) & vbTab & a(1) & vbTab & a(2) & vbTab & a(3), False)
                .Cell(.Rows - 1, 8).Text = a(4)
                .Cell(.Rows - 1, garvidor.GRID_COL("含税价")).Text = a(5)
                .Cell(.Rows - 1, garvidor.GRID_COL("税率")).Text = a(6)
                .Cell(.Rows - 1, garvidor.GRID_COL("材料分类")).Text = a(7)
            Next
        End With
    End Sub

    ''' <summary>The material list's column with this header, for each row: "a,b,c".</summary>
    Private Shared Function Col(ByVal name As String) As String
        With garvidor.FCLK.GRID1
            Dim c = If(name = "单价", 8, garvidor.GRID_COL(name))
            Return String.Join(",", Enumerable.Range(1, .Rows - 1).Select(Function(r) .Cell(r, c).Text))
        End With
    End Function

    ''' <summary>The bill as level:序号:编码:名称:单位:工程量, one row per item.</summary>
    Private Shared Function Bill() As String
        Dim s As New List(Of String)
        With garvidor.FXMQD.GridM
            For r = 1 To .Rows - 1
                s.Add(.Cell(r, 5).Tag & ":" & .Cell(r, 3).Text & ":" & .Cell(r, 5).Text & ":" & .Cell(r, 6).Text & ":" & .Cell(r, 10).Text & ":" & .Cell(r, 12).Text)
            Next
        End With
        Return String.Join(" / ", s)
    End Function

    Private Shared Function Temp(ByVal ext As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "price-" & Guid.NewGuid().ToString("N") & ext)
    End Function

    ''' <summary>Writes a one-sheet .xls whose rows are the given tab-separated lines.</summary>
    Private Shared Function Xls(ParamArray lines() As String) As String
        Dim path = Temp(".xls")
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sh = wb.CreateSheet("Sheet1")
        For r = 0 To lines.Length - 1
            Dim row = sh.CreateRow(r)
            Dim a = lines(r).Split(vbTab(0))
            For c = 0 To a.Length - 1
                row.CreateCell(c).SetCellValue(a(c))
            Next
        Next
        Using fs As New IO.FileStream(path, IO.FileMode.Create)
            wb.Write(fs)
        End Using
        Return path
    End Function

    ' ---------------------------------------------------------------- J10

    <Fact>
    Public Sub ExcelBill_ImportsTheMappedColumnsUnderTheActiveItem()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim x = Xls("序号" & vbTab & "编码" & vbTab & "名称" & vbTab & "单位" & vbTab & "工程量",
                    "4" & vbTab & "500101004001" & vbTab & "土方回填" & vbTab & "m3" & vbTab & "1200",
                    "5" & vbTab & "500103001001" & vbTab & "石方开挖" & vbTab & "m3" & vbTab & "300")
        Dim got As String = Nothing
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   garvidor.FXMQD.GridM.Cell(2, 6).SetFocus()
                   Reply(Pick(x), Sub(f)
                                      Dim le = CType(f, garvidor.loadexcel)
                                      ' The sheet's title row is deleted; 序号 编码 名称 (项目特征) 单位 工程量 map to F1 … F5.
                                      le.Grid1.Range(1, 1, 1, 1).SelectCells()
                                      le.ToolStripButton3.PerformClick()
                                      Dim map = {"F1", "F2", "F3", "", "F4", "F5"}
                                      For r = 1 To 6
                                          le.Grid2.Cell(r, 2).Text = map(r - 1)
                                      Next
                                      Reply(Ok)
                                      le.ToolStripButton2.PerformClick()
                                  End Sub)
                   m.ToolStripMenuItem1.PerformClick()
                   Assert.True(m.Enabled)
                   got = Bill()
               End Sub)
        Assert.Contains("3:3:500109001001:普通混凝土:m3:200 / 3:4:500101004001:土方回填:m3:1200 / 3:5:500103001001:石方开挖:m3:300 / 2:二:", got)
        Assert.Contains("请检查EXCEL中的工程量是否是采取了减少小数位，这样会导致数据不一致！", UI.Messages)
    End Sub

    ' ---------------------------------------------------------------- J11

    <Fact>
    Public Sub IndependentFee_WritesBaseRateAndAmountToTheRow()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim shown As String = Nothing
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD.GridM
                       .Cell(5, 12).Text = "2000000"
                       .Cell(5, 6).SetFocus()
                       Reply(Sub(f)
                                 Dim d = CType(f, garvidor.dlf_gczbf)
                                 shown = d.Text & "|" & d.Grid1.Cell(1, 1).Text & "=" & d.Grid1.Cell(1, 2).Text & "|" & d.TextBox1.Text.Split(ChrW(10))(0)
                                 d.Grid1.Cell(2, 2).Text = "0.8"
                                 Click(f, "Button1")
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem43.PerformClick()
                       Assert.Equal("独立费-工程管理经常费|计算基数(元)=2000000|工程管理经常费按建筑安装工程量的一定比例计算：", shown)
                       Assert.Equal("2000000|0.8%|16000|费[1-3]", .Cell(5, 12).Text & "|" & .Cell(5, 15).Text & "|" & .Cell(5, 17).Text & "|" & .Cell(5, 24).Text)
                   End With
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- J12

    <Fact>
    Public Sub Materials_FormulaPriceQuickTaxFloatAndRestore()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   Pane(m, m.TabStripButton1)
                   Clk("C0120|水||m3||1.2|3|水", "C0130|水泥|42.5|t||351|17|水泥", "C0131|砂|中砂|m3||103|3|砂")
                   garvidor.FCLK.GRID1.Cell(2, 8).Text = "=300*1.1"
                   Assert.Equal(",330,|,330,", Col("单价") & "|" & Col("预算价"))
                   NodeClick(garvidor.FCLK.TreeView4, "快速填充税率")
                   Assert.Equal(",17,3|1.2,300,100", Col("税率") & "|" & Col("单价"))
                   Reply(Sub(f)
                             CType(f, garvidor.CLKTZDJ).NumericUpDown1.Value = 1.1D
                             Click(f, "Button1")
                         End Sub)
                   NodeClick(garvidor.FCLK.TreeView4, "统一单价浮动")
                   Assert.Equal("1.2,386.1,113.3", Col("含税价"))
                   NodeClick(garvidor.FCLK.TreeView4, "恢复原来单价")
                   Assert.Equal("1.2,351,103", Col("含税价"))
                   garvidor.FCLK.GRID1.Cell(2, garvidor.GRID_COL("含税价")).Text = "1170"
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal("1000", garvidor.FCLK.GRID1.Cell(2, 8).Text)
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- J13

    <Fact>
    Public Sub Machines_ReloadFromTheLibraryAndEditClassOneCosts()
        UI.Messages.Clear()
        Dim m = UI.Main()
        UI.Run(Sub()
                   garvidor.XTGZMS = 1
                   garvidor.FXMQD.ComboBox1.Text = "浙江水利建筑"
                   Clk("C0001|人工||工时|8.5|||人工", "C0140|柴油|0#|kg|6.5|||柴油")
                   Pane(m, m.TabStripButton2)
                   With garvidor.FJXK.GRID1
                       .Rows = 1
                       .AddItem("J0101" & vbTab & "旧名", False)
                       .AddItem("J0301", False)
                       garvidor.FJXK.ToolStripButton1.PerformClick()
                       Assert.Equal("混凝土搅拌机|0.4m3|台班|32.5,40.2,18.6,6.1|C0001,1.3,C0140,20", .Cell(1, 2).Text & "|" & .Cell(1, 3).Text & "|" & .Cell(1, 4).Text & "|" & .Cell(1, 11).Text & "|" & .Cell(1, 12).Text)
                       Assert.Equal("离心水泵", .Cell(2, 2).Text)
                       .Cell(1, 2).SetFocus()
                       Raise(garvidor.FJXK.GRID1, "OnClick", EventArgs.Empty)
                       Dim g2 = garvidor.FJXK.Grid2
                       Assert.Equal("基本折旧费=32.5,大修理费=40.2,经常性修理费=18.6,安装拆卸费=6.1", String.Join(",", Enumerable.Range(1, g2.Rows - 1).Select(Function(r) g2.Cell(r, 1).Text & "=" & g2.Cell(r, 2).Text)))
                       g2.Cell(2, 2).Text = "45"
                       garvidor.FJXK.Grid3.Cell(2, 2).Text = "18"
                       garvidor.FJXK.Button4.PerformClick()
                       Assert.Equal("32.5,45,18.6,6.1|C0001,1.3,C0140,18", .Cell(1, 11).Text & "|" & .Cell(1, 12).Text)
                       ' Mode 4 keeps five class-one costs; all five survive a save.
                       garvidor.XTGZMS = 4
                       .Cell(1, 11).Text = "32.5,45,18.6,3.2,6.1"
                       Raise(garvidor.FJXK.GRID1, "OnClick", EventArgs.Empty)
                       garvidor.FJXK.Button4.PerformClick()
                       garvidor.XTGZMS = 1
                       Assert.Equal("32.5,45,18.6,3.2,6.1", .Cell(1, 11).Text)
                   End With
               End Sub)
        Assert.Contains("已经完成把当前机械库的数据重新从数据库重置。", UI.Messages)
        Assert.Contains("修改完毕！", UI.Messages)
    End Sub

    ' ---------------------------------------------------------------- J14

    ''' <summary>The 混凝土 pane of a 浙江水利建筑 project (XTGZMS 1) with water, cement, sand and gravel priced and no mix yet.</summary>
    Private Shared Sub MixPane(ByVal m As garvidor.FrmMAIN)
        garvidor.XTGZMS = 1
        garvidor.FXMQD.ComboBox1.Text = "浙江水利建筑"
        Clk("C0120|水||m3|1.2|||水", "C0130|水泥|42.5|t|300|||水泥", "C0131|砂|中砂|m3|100|||砂", "C0405|碎石|二级配|m3|60|||碎石")
        Pane(m, m.TabStripButton3)
        garvidor.FHNTK.BG_HNT.Rows = 1
    End Sub

    ''' <summary>In the 增加混凝土 dialog, loads 纯混凝土 C20 (42.5, 二级配) from the library; returns the dialog.</summary>
    Private Shared Function LoadC20(ByVal f As Form) As garvidor.F_HNTZJ
        Dim z = CType(f, garvidor.F_HNTZJ)
        z.Combo1.Text = "纯混凝土"
        z.Combo2.Text = "42.5"
        z.Combo3.Text = "C20"
        z.Combo4.Text = "二级配"
        z.Button1.PerformClick()
        Return z
    End Function

    <Fact>
    Public Sub Concrete_NewMixFromTheLibraryIsPricedAndSaved()
        Dim m = UI.Main()
        UI.Run(Sub()
                   MixPane(m)
                   Reply(Sub(f)
                             Dim z = LoadC20(f)
                             z.Button3.PerformClick()
                         End Sub)
                   NodeClick(garvidor.FHNTK.TreeView3, "增加混凝土")
                   With garvidor.FHNTK.BG_HNT
                       ' 碎石+粗砂 factors 1.06, 1.06, 0.98, 1.06: 0.306×300 + 0.519×100 + 0.794×60 + 0.159×1.2 = 191.53
                       Assert.Equal("H1|纯混凝土|C20|42.5|二级配|0.55|m3|191.53|0|191.53", String.Join("|", {1, 3, 4, 5, 6, 7, 8, 9, 10, 11}.Select(Function(c) .Cell(1, c).Text)))
                       Assert.Equal("C0130,0.289,1.06,C0131,0.49,1.06,C0405,0.81,0.98,C0120,0.15,1.06", .Cell(1, 12).Text)
                       ' 砾石+粗砂 in the pane resets the factors to 1 and the row is saved again.
                       .Cell(1, 2).SetFocus()
                       Raise(garvidor.FHNTK.BG_HNT, "OnClick", EventArgs.Empty)
                       garvidor.FHNTK.ComboBox1.Text = "砾石+粗砂"
                       garvidor.FHNTK.Button1.PerformClick()
                       Assert.Equal("C0130,0.289,1,C0131,0.49,1,C0405,0.81,1,C0120,0.15,1|184.48", .Cell(1, 12).Text & "|" & .Cell(1, 11).Text)
                       ' A material row of 1000 or more counts whole: 0.289 × 3500 = 1011.50.
                       garvidor.FCLK.GRID1.Cell(2, 8).Text = "3500"
                       Raise(garvidor.FHNTK.BG_HNT, "OnClick", EventArgs.Empty)
                       garvidor.FHNTK.Button1.PerformClick()
                       Assert.Equal("1109.28", .Cell(1, 11).Text)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub Concrete_AFailedLoadIsToldAndABlankRowKeepsTheMaterialsBelowIt()
        UI.Messages.Clear()
        Dim m = UI.Main()
        UI.Run(Sub()
                   MixPane(m)
                   Reply(Sub(f)
                             Dim z = LoadC20(f)
                             ' No such project file: the user is told and the loaded mix stays.
                             garvidor.FXMQD.ComboBox1.Text = "没有的工程"
                             z.Button1.PerformClick()
                             garvidor.FXMQD.ComboBox1.Text = "浙江水利建筑"
                             ' 插入行 above the water row, then save.
                             z.Grid1.Cell(4, 1).SetFocus()
                             z.插入行ToolStripMenuItem.PerformClick()
                             z.Button3.PerformClick()
                         End Sub, Ok)
                   NodeClick(garvidor.FHNTK.TreeView3, "增加混凝土")
                   Assert.Equal("C0130,0.289,1.06,C0131,0.49,1.06,C0405,0.81,0.98,C0120,0.15,1.06|191.53", garvidor.FHNTK.BG_HNT.Cell(1, 12).Text & "|" & garvidor.FHNTK.BG_HNT.Cell(1, 11).Text)
               End Sub)
        Assert.Contains("混凝土库读取失败！", UI.Messages)
    End Sub

    <Fact>
    Public Sub Concrete_PumpConcreteOffersACementGradeInModesThreeAndFour()
        Dim m = UI.Main()
        Dim got As New List(Of String)
        UI.Run(Sub()
                   Pane(m, m.TabStripButton3)
                   For Each mode In {3, 4}
                       garvidor.XTGZMS = mode
                       Reply(Sub(f)
                                 Dim z = CType(f, garvidor.F_HNTZJ)
                                 Raise(z.Combo1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                 z.Combo1.SelectedItem = "泵用纯混凝土"
                                 If z.Combo2.Items.Count > 0 Then z.Combo2.SelectedIndex = 0
                                 got.Add(garvidor.XTGZMS & ":" & z.Combo2.Text & ":" & String.Join(",", z.Combo3.Items.Cast(Of Object)()))
                                 z.Close()
                             End Sub)
                       NodeClick(garvidor.FHNTK.TreeView3, "增加混凝土")
                   Next
                   garvidor.XTGZMS = 1
               End Sub)
        Assert.Equal("3:32.5:C15,C20,C25,C30|4:32.5:C13,C18", String.Join("|", got))
    End Sub

    ' ---------------------------------------------------------------- J15

    <Fact>
    Public Sub Labour_RatesComputedInThePanesReachTheMaterialList()
        Dim m = UI.Main()
        UI.Run(Sub()
                   Clk("C0001|工长||工时||||工长", "C0002|中级工||工时||||中级工", "C0003|熟练工||工时||||熟练工", "C0004|普工||工时||||普工", "C0005|普工||工时||||普工")
                   With garvidor.FSLRG
                       .CheckBox17.Checked = True
                       For c = 3 To 6
                           .BG_RGDJJS.Cell(1, c).Text = "100"
                           .BG_RGDJJS.Cell(2, c).Text = "1"
                       Next
                       .BG_RGDJJS.Cell(1, 3).Text = "200"
                       Raise(.BG_RGDJJS, "OnClick", EventArgs.Empty)
                       ' 100×1×10×12/251×1.068 = 51.06, 夜餐 51.06×3×10/251×0.35 = 2.14, (51.06+2.14)/8 = 6.65;
                       ' 工长 200: (102.12+4.27)/8 = 13.30
                       Assert.Equal("13.3|6.65", .BG_RGDJJS.Cell(14, 3).Text & "|" & .BG_RGDJJS.Cell(14, 5).Text)
                   End With
                   With garvidor.FSDRG
                       .CheckBox1.Checked = True
                       .ComboBox1.Text = "二类区"
                       .Grid1.Cell(2, 3).Text = "10.5"
                       .Grid1.Cell(4, 3).Text = "6"
                       Assert.Equal("0.46|10.96|6.46", .Grid1.Cell(2, 4).Text & "|" & .Grid1.Cell(2, 5).Text & "|" & .Grid1.Cell(4, 5).Text)
                   End With
                   Assert.Equal("13.3,6.65,10.96,6.46,6.46", Col("单价"))
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- J16

    <Fact>
    Public Sub PowerAirWater_PricesFollowTheElectricityPrice()
        Dim m = UI.Main()
        UI.Run(Sub()
                   garvidor.XTGZMS = 1
                   Clk("C0110|电||kWh||0.5|13|电", "C0111|风||m3||0.1|13|风", "C0120|水||m3||1.2|3|水")
                   garvidor.FDJK.RadioButton1.Checked = True
                   garvidor.FDJK.ComboBox1.SelectedIndex = -1
                   garvidor.FDJK.ComboBox2.SelectedIndex = -1
                   garvidor.FDJK.ComboBox1.Text = "按照电价计算风价"
                   garvidor.FDJK.ComboBox2.Text = "按照电价计算水价"
                   Pane(m, m.TabStripButton5)
                   ' 电网 0.8/((1-6%)(1-5%))+0.03 = 0.93, no generator: all from the grid.
                   Assert.Equal("0.93|当前电价：0.93", garvidor.FDJK.BG_DJJS.Cell(31, 3).Text & "|" & garvidor.FDJK.Label1.Text)
                   Assert.Equal("0|0", garvidor.FDJK.BG_DJJS.Cell(8, 3).Text & "|" & garvidor.FDJK.BG_DJJS.Cell(20, 3).Text)   ' no generator: 0, not NaN
                   ' 风 (0.93×0.125+0.02)×1.15+0.003 = 0.160, 水 (0.93×0.7+0.04)×1.15+0.02 = 0.815
                   Assert.Equal("0.93,0.16,0.815", Col("含税价"))
                   ' A higher grid price, left with the cell, is passed on at once.
                   garvidor.FDJK.BG_DJJS.Cell(3, 3).Text = "1"
                   garvidor.FDJK.BG_DJJS.Cell(4, 3).SetFocus()
                   Assert.Equal("1.15,0.191,0.992", Col("含税价"))
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- J17

    <Fact>
    Public Sub FeeRates_LoadAStandardSetAndImportARateFile()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim flk = Temp(".flk")
        IO.File.WriteAllText(flk, "<?xml version=""1.0"" encoding=""utf-8""?><DRABENIX><费率库><费率数据><R1>土方工程|1|2|3|4|5|6|7</R1><R2>模板工程|1.5|0|0|0|0|0|0</R2></费率数据></费率库></DRABENIX>")
        UI.Run(Sub()
                   garvidor.XTGZMS = 1
                   m.TabControl3.SelectTab(1)
                   NodeClick(garvidor.FFLK.TreeView1, "载入-措施费中值")
                   With garvidor.FFLK.BG_FL
                       ' Row 2 is the sub-header, the rates follow from row 3: 措施费 column 9, 间接费 12, 利润 13, labelled so.
                       Assert.Equal("措施费|小计|间接费|小计|利润", String.Join("|", {.Cell(1, 2), .Cell(2, 9), .Cell(1, 10), .Cell(2, 12), .Cell(1, 13)}.Select(Function(c) c.Text)))
                       Assert.Equal("土方工程|2|5.5|7", String.Join("|", {1, 9, 12, 13}.Select(Function(c) .Cell(3, c).Text)))
                       Assert.Equal("混凝土工程", .Cell(4, 1).Text)
                       Reply(Pick(flk))
                       NodeClick(garvidor.FFLK.TreeView1, "导入费率数据")
                       Assert.Equal(5, .Rows)
                       .Cell(4, 2).SetFocus()
                       .Cell(3, 2).SetFocus()
                       Assert.Equal("土方工程|28|模板工程|1.5", .Cell(3, 1).Text & "|" & .Cell(3, 9).Text & "|" & .Cell(4, 1).Text & "|" & .Cell(4, 9).Text)
                       Assert.Equal(System.Drawing.Color.Red, .Cell(4, 9).ForeColor)
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' J17: the sample ships the fee rows its quotas name; after 载入-措施费高值, 重新计算 finds them from row 3 and prices
    ''' 措施费, 间接费, 利润 and 税金 into the quota row.
    ''' </summary>
    <Fact>
    Public Sub FeeRates_LoadedSetPricesTheFeesOnRecalculate()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   Assert.Equal("土方工程|混凝土工程", garvidor.FFLK.BG_FL.Cell(3, 1).Text & "|" & garvidor.FFLK.BG_FL.Cell(4, 1).Text)
                   For r = 1 To m.Grid8.Rows - 1
                       If m.Grid8.Cell(r, 1).Text = "税金" Then m.Grid8.Cell(r, 2).Text = "9"   ' GCSJ, by its label
                   Next
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       m.CheckBox1.Checked = True                   ' 套定额后自动计算: the quota's own 取费类别
                       Raise(.TreeView2, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(0), MouseButtons.Left, 2, 0, 0))
                       Assert.Equal("土方工程", .GridM.Cell(5, 24).Text)
                   End With
                   With garvidor.FCLK.GRID1
                       For r = 1 To .Rows - 1
                           If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = "85"
                       Next
                   End With
                   NodeClick(garvidor.FFLK.TreeView1, "载入-措施费高值")
                   m.ToolStripButton12.PerformClick()
                   For Each f In Application.OpenForms.OfType(Of garvidor.材料反查定额)().ToArray()
                       f.Close()
                   Next
                   Assert.DoesNotContain(UI.Messages, Function(x) x.Contains("费率名称有误"))
                   ' 人工 1428 per 100m3: 措施费 2.5%, 间接费 6%, 利润 7% of the growing base, 税金 9% (GCSJ).
                   Dim fy = garvidor.FXMQD.GridM.Cell(5, 27).Text.Split(","c)
                   Assert.Equal("35.7|87.82|108.61|149.41", String.Join("|", {5, 7, 9, 12}.Select(Function(i) fy(i))))
                   Assert.Equal("18.10", garvidor.FXMQD.GridM.Cell(4, 15).Text)
                   m.CheckBox1.Checked = False
               End Sub)
    End Sub
    ' ---------------------------------------------------------------- rules and faults the jobs rest on

    ''' <summary>Raises a grid event (ComboClick ...) to its handlers, as the grid does.</summary>
    Private Shared Sub Fire(ByVal g As FlexCell.Grid, ByVal name As String, ByVal e As EventArgs)
        Dim d = CType(GetType(FlexCell.Grid).GetField(name & "Event", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(g), [Delegate])
        d.DynamicInvoke(g, e)
    End Sub

    ''' <summary>The sample's other sections in Items(), after 建筑工程's items.</summary>
    Private Const Zy As String = " / 2:机电设备及安装工程:: / 2:金属结构设备及安装工程:: / 2:施工临时工程:: / 2:独立费用::"

    ''' <summary>The bill as level:名称:单位:工程量.</summary>
    Private Shared Function Items() As String
        With garvidor.FXMQD.GridM
            Return String.Join(" / ", Enumerable.Range(1, .Rows - 1).Select(Function(r) .Cell(r, 5).Tag & ":" & .Cell(r, 6).Text & ":" & .Cell(r, 10).Text & ":" & .Cell(r, 12).Text))
        End With
    End Function

    ''' <summary>J10: 导出擎洲水利清单 writes the items under the first row; 导入擎洲水利清单 rebuilds the bill from it, codes included.</summary>
    <Fact>
    Public Sub QzslqdBill_ExportedItemsComeBackOnImport()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim qd = Temp(".擎洲水利清单")
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   Reply(Sub(f)
                             Assert.Equal(9, CType(f, garvidor.DCHYQD).Grid1.Rows)
                             Reply(Pick(qd), Ok)
                             Click(f, "Button1")
                         End Sub)
                   m.导出擎洲水利清单ToolStripMenuItem.PerformClick()
                   Dim x As New Xml.XmlDocument
                   x.Load(qd)
                   Assert.Equal("示例工程|2:建筑工程,3:场地平整,3:一般土方开挖,3:普通混凝土,2:机电设备及安装工程,2:金属结构设备及安装工程,2:施工临时工程,2:独立费用", x.DocumentElement.GetAttribute("Name") & "|" & String.Join(",", x.DocumentElement.ChildNodes.Cast(Of Xml.XmlElement)().Select(Function(q) q.GetAttribute("LE") & ":" & q.GetAttribute("清单名称"))))
                   garvidor.FXMQD.GridM.Cell(4, 6).Text = "改名"
                   garvidor.FXMQD.GridM.Cell(5, 12).Text = "7"
                   Reply(Pick(qd))
                   m.导入擎洲水利清单ToolStripMenuItem.PerformClick()
                   Assert.Equal("1:::分类分项工程:: / 2:一::建筑工程:: / 3:1:500101001001:场地平整:m2:5000 / 3:2:500101002001:一般土方开挖:m3:1000 / 3:3:500109001001:普通混凝土:m3:200 / 2:二::机电设备及安装工程:: / 2:三::金属结构设备及安装工程:: / 2:四::施工临时工程:: / 2:五::独立费用::", Bill())
               End Sub)
        Assert.Contains("已经完成格式导出！", UI.Messages)
    End Sub

    ''' <summary>J10: a 导入擎洲水利清单 whose file dialog is cancelled leaves the bill recalculating its rows.</summary>
    <Fact>
    Public Sub QzslqdBill_CancelledImportLeavesRowsRecalculating()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   m.导入擎洲水利清单ToolStripMenuItem.PerformClick()       ' the harness cancels the file dialog
                   With garvidor.FXMQD.GridM
                       .Cell(5, 15).Text = "10"
                       .Cell(5, 12).Text = "300"
                       Assert.Equal(3000.0, .Cell(5, 17).DoubleValue)
                   End With
               End Sub)
    End Sub

    ''' <summary>J10: 从计算手稿导入清单 adds items it doesn't know and updates rows carrying the item's GUID.</summary>
    <Fact>
    Public Sub CalcSheet_NewItemsAreAddedAndKnownGuidsUpdated()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim sg = Temp(".计算手稿")
        Dim x As New Text.StringBuilder("<计算手稿><计算式 ROWS=""3"">")
        For Each it In {"4|10001|土方回填|m3|800|G-NEW", "2|10002|一般土方开挖|m3|1500|G-OLD"}
            Dim a = it.Split("|"c)
            x.Append("<R LEV=""3"" 序号=""" & a(0) & """ 定额号=""" & a(1) & """ 定额库=""浙江水利建筑"" 名称=""" & a(2) & """ 单位=""" & a(3) & """ 工程量=""" & garvidor.Safer(a(4), "YOUR_LGL") & """ 打印格式=""" & garvidor.Safer("=" & a(4), "YOUR_LGL") & """ GUID=""" & a(5) & """/>")
        Next
        IO.File.WriteAllText(sg, x.Append("</计算式></计算手稿>").ToString())
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD.GridM
                       .Cell(4, 1).Tag = "G-OLD"
                       .Cell(4, 38).Text = "old┆2┊甲┊乙"
                       .Cell(2, 6).SetFocus()
                       Reply(Sub(f)
                                 Dim q = CType(f, garvidor.QDDRGX)
                                 Reply(Pick(sg))
                                 q.ToolStripButton1.PerformClick()
                                 Assert.Equal("新增|已存", q.Grid1.Cell(1, 9).Text & "|" & q.Grid1.Cell(2, 9).Text)
                                 Reply(Ok)
                                 q.ToolStripButton3.PerformClick()
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem27.PerformClick()
                       Assert.True(m.Enabled)
                       Assert.Equal("1:分类分项工程:: / 2:建筑工程:: / 3:场地平整:m2:5000 / 3:一般土方开挖:m3:1500 / 3:普通混凝土:m3:200 / 3:土方回填:m3:800" & Zy, Items())
                       Assert.Equal("=1500┆2┊甲┊乙|G-NEW|浙江水利建筑,10001|=800┆2┊┊", .Cell(4, 38).Text & "|" & .Cell(6, 1).Tag & "|" & .Cell(6, 34).Text & "|" & .Cell(6, 38).Text)
                   End With
               End Sub)
        Assert.Contains("操作完毕，共导入1条清单，更新1条清单", UI.Messages)
    End Sub

    ''' <summary>J10: 从计算手稿导入清单 that fails on a known row (column 38 without two "┊") leaves the bill recalculating its rows.</summary>
    <Fact>
    Public Sub CalcSheet_FailedUpdateLeavesRowsRecalculating()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim sg = Temp(".计算手稿")
        IO.File.WriteAllText(sg, "<计算手稿><计算式 ROWS=""2""><R LEV=""3"" 序号=""2"" 定额号=""10002"" 定额库=""浙江水利建筑"" 名称=""一般土方开挖"" 单位=""m3"" 工程量=""" & garvidor.Safer("1500", "YOUR_LGL") & """ 打印格式=""" & garvidor.Safer("=1500", "YOUR_LGL") & """ GUID=""G-OLD""/></计算式></计算手稿>")
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD.GridM
                       .Cell(4, 1).Tag = "G-OLD"
                       .Cell(4, 38).Text = "old"
                       .Cell(2, 6).SetFocus()
                       Reply(Sub(f)
                                 Dim q = CType(f, garvidor.QDDRGX)
                                 Reply(Pick(sg))
                                 q.ToolStripButton1.PerformClick()
                                 Reply(Ok)
                                 q.ToolStripButton3.PerformClick()
                                 q.Close()
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem27.PerformClick()
                       Assert.True(m.Enabled)
                       Assert.True(.AutoRedraw)
                       .Cell(5, 15).Text = "10"
                       .Cell(5, 12).Text = "300"
                       Assert.Equal(3000.0, .Cell(5, 17).DoubleValue)
                   End With
               End Sub)
        Assert.Contains(UI.Messages, Function(s) s.Contains("IndexOutOfRangeException"))
    End Sub

    ''' <summary>
    ''' J10: 导入已存在工程定额 (DRDE) puts the other project's quotas under the items with the same 序号 and merges
    ''' its material prices; 导入已有项目 (DRYYXM) copies the ticked rows of the same 专业 section.
    ''' </summary>
    <Fact>
    Public Sub OtherProject_QuotasByNumberAndTickedItemsAreCopied()
        UI.Messages.Clear()
        Dim src = UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD.GridM
                       .InsertRow(4, 1)
                       .Cell(4, 4).Text = "10001"
                       .Cell(4, 6).Text = "人工挖一般土方"
                       .Cell(4, 10).Text = "100m3"
                       .Cell(4, 23).Text = "浙江水利建筑"
                       .Cell(4, 5).Tag = "4"
                       garvidor.XMQDJLS()
                   End With
                   Clk("C0130|水泥|42.5|t|300|339|13|水泥", "C0131|砂|中砂|m3|100|103|3|砂")
                   garvidor.CLBCGC.baocun()
               End Sub)
        UI.OpenSample()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   Clk("C0130|水泥|42.5|t|250|282.5|13|水泥")
                   Reply(Pick(src))
                   m.导入已存在工程定额ToolStripMenuItem.PerformClick()
                   Dim d = Application.OpenForms.OfType(Of garvidor.DRDE)().First()
                   Assert.Equal("300,100", Col("单价"))
                   d.ComboBox1.Text = "按清单序号匹配"
                   Reply(No, Ok)
                   d.Button3.PerformClick()
                   d.Close()
                   Assert.Equal("1:分类分项工程:: / 2:建筑工程:: / 3:场地平整:m2:5000 / 4:人工挖一般土方:100m3: / 3:一般土方开挖:m3:1000 / 3:普通混凝土:m3:200" & Zy, Items())
                   Assert.Equal("浙江水利建筑|10001", garvidor.FXMQD.GridM.Cell(4, 23).Text & "|" & garvidor.FXMQD.GridM.Cell(4, 4).Text)
               End Sub)
        UI.OpenSample()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   garvidor.FXMQD.GridM.Cell(2, 6).SetFocus()
                   Reply(Pick(src))
                   garvidor.FXMQD.ToolStripMenuItem34.PerformClick()
                   Dim d = Application.OpenForms.OfType(Of garvidor.DRYYXM)().First()
                   ' Ticking 建筑工程 ticks its rows; unticking it unticks them again.
                   For Each t As String In {"1", ""}
                       d.Grid1.Cell(2, 1).SetFocus() : d.Grid1.Cell(2, 1).Text = t
                       Raise(d.Grid1, "OnClick", EventArgs.Empty)
                       Assert.Equal(t & "|" & t, d.Grid1.Cell(3, 1).Text & "|" & d.Grid1.Cell(6, 1).Text)
                   Next
                   d.Grid1.Cell(6, 1).Text = "1"
                   Reply(Ok)
                   d.Button1.PerformClick()
                   d.Close()
                   Assert.Equal("1:分类分项工程:: / 2:建筑工程:: / 3:场地平整:m2:5000 / 3:一般土方开挖:m3:1000 / 3:普通混凝土:m3:200 / 3:普通混凝土:m3:200" & Zy, Items())
               End Sub)
        Assert.Contains("导入完成请检查！", UI.Messages)
        Assert.Contains("完成", UI.Messages)
    End Sub

    ''' <summary>
    ''' J10 between two projects made from the new-project template: DRDE puts the quota of 金属结构设备及安装工程's item
    ''' under the item with the same 序号, DRYYXM copies the ticked item into the same section.
    ''' </summary>
    <Fact>
    Public Sub OtherProject_CopiesBetweenProjectsMadeFromTheTemplate()
        Dim m = UI.Main()
        Dim src = Temp(".qzp"), dst = Temp(".qzp")
        For Each lj In {src, dst}
            IO.File.Copy(IO.Path.Combine(Application.StartupPath, "SYSTEM", "[01]浙江水利", "新建工程", "新建工程.qzp"), lj)
        Next
        Dim Item = Sub(xh As String, quota As Boolean)
                       With garvidor.FXMQD.GridM
                           m.TabControl3.SelectTab(3)
                           .Cell(4, 6).SetFocus() : m.ToolStripButton9.PerformClick()
                           .Cell(5, 3).Text = xh : .Cell(5, 6).Text = "闸门安装" : .Cell(5, 10).Text = "t" : .Cell(5, 12).Text = "10"
                           If Not quota Then Return
                           .Cell(5, 6).SetFocus() : m.ToolStripButton9.PerformClick()
                           .Cell(6, 4).Text = "10001" : .Cell(6, 6).Text = "人工挖一般土方" : .Cell(6, 10).Text = "100m3" : .Cell(6, 23).Text = "浙江水利建筑"
                       End With
                   End Sub
        UI.Run(Sub()
                   garvidor.Stpath = src : garvidor.dk.h()
                   Item("1", True)
                   garvidor.CLBCGC.baocun()
                   garvidor.Stpath = dst : garvidor.dk.h()
                   Item("1", False)
                   Reply(Pick(src))
                   m.导入已存在工程定额ToolStripMenuItem.PerformClick()
                   Dim d = Application.OpenForms.OfType(Of garvidor.DRDE)().First()
                   d.ComboBox1.Text = "按清单序号匹配"
                   Reply(No, Ok)
                   d.Button3.PerformClick()
                   d.Close()
                   garvidor.FXMQD.GridM.Cell(4, 6).SetFocus()
                   Reply(Pick(src))
                   garvidor.FXMQD.ToolStripMenuItem34.PerformClick()
                   Dim y = Application.OpenForms.OfType(Of garvidor.DRYYXM)().First()
                   y.Grid1.Cell(5, 1).Text = "1"
                   Reply(Ok)
                   y.Button1.PerformClick()
                   y.Close()
                   Assert.Equal("1:分类分项工程:: / 2:建筑工程:: / 2:机电设备及安装工程:: / 2:金属结构设备及安装工程:: / 3:闸门安装:t:10 / 4:人工挖一般土方:100m3: / 3:闸门安装:t:10 / 2:施工临时工程:: / 2:独立费用::", Items())
               End Sub)
    End Sub

    ''' <summary>J11: each fee dialog reads and writes the row it was opened on, also when opened again on another row.</summary>
    <Fact>
    Public Sub IndependentFees_EachDialogWritesTheRowItWasOpenedOn()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD.GridM
                       .Cell(5, 30).Text = "10,60000,2"
                       .Cell(5, 6).SetFocus()
                       Reply(Sub(f)
                                 Assert.Equal("10|60000|2|10×60000×2|1200000", String.Join("|", Enumerable.Range(1, 5).Select(Function(r) CType(f, garvidor.dlf_ryjcf).Grid1.Cell(r, 2).Text)))
                                 Click(f, "Button1")
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem41.PerformClick()
                       .Cell(4, 6).SetFocus()
                       Reply(Sub(f)
                                 Dim d = CType(f, garvidor.dlf_ryjcf)
                                 d.Grid1.Cell(1, 2).Text = "5"
                                 d.Grid1.Cell(2, 2).Text = "60000"
                                 d.Grid1.Cell(3, 2).Text = "3"
                                 Click(f, "Button1")
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem41.PerformClick()
                       Assert.Equal("1|1200000|费[1-2] 1|900000|费[1-2]|5,60000,3", .Cell(5, 12).Text & "|" & .Cell(5, 15).Text & "|" & .Cell(5, 24).Text & " " & .Cell(4, 12).Text & "|" & .Cell(4, 15).Text & "|" & .Cell(4, 24).Text & "|" & .Cell(4, 30).Text)
                       .Cell(3, 6).SetFocus()
                       Reply(Sub(f)
                                 Dim d = CType(f, garvidor.dlf_kbf)
                                 d.Grid1.Cell(1, 2).Text = "18000"
                                 d.Grid1.Cell(2, 2).Text = "30"
                                 Click(f, "Button1")
                             End Sub)
                       garvidor.FXMQD.ToolStripMenuItem20.PerformClick()
                       Assert.Equal("18000|30|540000|费[1-1]", .Cell(3, 12).Text & "|" & .Cell(3, 15).Text & "|" & .Cell(3, 17).Text & "|" & .Cell(3, 24).Text)
                       Reply(Sub(f)
                                 Dim d = CType(f, garvidor.dlf_jlssf)
                                 d.Grid1.Cell(1, 2).Text = "8"
                                 d.Grid1.Cell(2, 2).Text = "12000"
                                 Click(f, "Button1")
                             End Sub)
                       m.监理单位设施费ToolStripMenuItem.PerformClick()
                       Assert.Equal("8|12000|96000|费[5]", .Cell(3, 12).Text & "|" & .Cell(3, 15).Text & "|" & .Cell(3, 17).Text & "|" & .Cell(3, 24).Text)
                       Reply(Sub(f)
                                 Dim d = CType(f, garvidor.dlf_jlryjcf)
                                 d.Grid1.Cell(1, 2).Text = "3"
                                 d.Grid1.Cell(2, 2).Text = "12"
                                 d.Grid1.Cell(3, 2).Text = "2000"
                                 Click(f, "Button1")
                             End Sub)
                       m.监理人员经常费ToolStripMenuItem.PerformClick()
                       Assert.Equal("1|72000|费[6]|3,12,2000", .Cell(3, 12).Text & "|" & .Cell(3, 15).Text & "|" & .Cell(3, 24).Text & "|" & .Cell(3, 30).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>J12: 导出材料数据 writes the ticked materials; 导入材料数据 merges them back by 编号 and appends unknown ones.</summary>
    <Fact>
    Public Sub MaterialPrices_ExportedFileMergesBackByCode()
        Dim m = UI.Main()
        Dim clkf = Temp(".clk")
        UI.Run(Sub()
                   Pane(m, m.TabStripButton1)
                   Clk("C0120|水||m3|1.2|||水", "C0130|水泥|42.5|t|300|||水泥", "C0131|砂|中砂|m3|100|||砂")
                   Reply(Sub(f)
                             Dim d = CType(f, garvidor.DCCLK)
                             Assert.Equal(4, d.Grid1.Rows)
                             d.Grid1.Cell(1, 12).Text = ""
                             Reply(Pick(clkf))
                             Click(f, "Button1")
                         End Sub)
                   NodeClick(garvidor.FCLK.TreeView4, "导出材料数据")
                   With garvidor.FCLK.GRID1
                       .Cell(2, 8).Text = "1"
                       .Cell(3, 2).Text = "改"
                       .Rows = 3
                       Reply(Pick(clkf))
                       NodeClick(garvidor.FCLK.TreeView4, "导入材料数据")
                       Assert.Equal("C0120|水|1.2;C0130|水泥|300;C0131|砂|100", String.Join(";", Enumerable.Range(1, .Rows - 1).Select(Function(r) .Cell(r, 1).Text & "|" & .Cell(r, 2).Text & "|" & .Cell(r, 8).Text)))
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' J12: 新增材料 offers the code after the highest one of the list and the supplementary library (never below
    ''' 补充材料), 基础材料设置 marks the ticked materials, 反查该材料 lists the bill rows whose quota uses it.
    ''' </summary>
    <Fact>
    Public Sub MaterialTools_NewCodeBaseMarksAndReverseLookup()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim bclib = Temp(".xdh")
        IO.File.Copy(garvidor.BCDEStpath.Replace("\", "/"), bclib)
        Dim was = garvidor.BCDEStpath
        Try
            UI.Run(Sub()
                       garvidor.BCDEStpath = bclib
                       Pane(m, m.TabStripButton1)
                       Clk("C0130|水泥|42.5|t|300|||水泥", "C9500|钢模板||kg|5|||")
                       Reply(Sub(f)
                                 Dim g = CType(f, garvidor.F_CLJGXG)
                                 Assert.Equal("C9501", g.Grid1.Cell(1, 1).Text)
                                 g.Grid1.Cell(1, 2).Text = "钢筋"
                                 g.Grid1.Cell(1, 4).Text = "t"
                                 g.Grid1.Cell(1, 5).Text = "4500"
                                 Click(f, "Button2")
                             End Sub)
                       NodeClick(garvidor.FCLK.TreeView4, "新增材料")
                       Assert.Equal("C9501|钢筋|t|4500|17", String.Join("|", {"编号", "名称", "单位", "含税价", "税率"}.Select(Function(c) Col(c).Split(","c)(2))))
                       Reply(Sub(f)
                                 Dim g = CType(f, garvidor.BCCLSET)
                                 Assert.Equal(4, g.Grid1.Rows)
                                 g.Grid1.Cell(3, 1).Text = "1"
                                 Click(f, "Button1")
                             End Sub)
                       m.ToolStripMenuItem76.PerformClick()
                       Assert.Equal(",,1", Col("基础材料标识"))
                       With garvidor.FXMQD.GridM
                           .Cell(4, 23).Text = "浙江水利建筑"
                           .Cell(4, 31).Text = "C0120,0.1,0,0,0,C0130,0.3,0,0,0"
                       End With
                       garvidor.FCLK.GRID1.Cell(1, 2).SetFocus()
                       NodeClick(garvidor.FCLK.TreeView4, "反查该材料")
                       Dim fc = Application.OpenForms.OfType(Of garvidor.材料反查定额)().Last()
                       Assert.Equal("4|一般土方开挖", fc.Grid1.Cell(1, 1).Text & "|" & fc.Grid1.Cell(1, 2).Text)
                       Assert.Equal(2, fc.Grid1.Rows)
                       fc.Close()
                   End Sub)
        Finally
            garvidor.BCDEStpath = was
        End Try
    End Sub

    ''' <summary>J16: 按照机械台班计算 prices air and water from the compressor's and pump's shift cost and output.</summary>
    <Fact>
    Public Sub AirAndWater_PricedFromTheMachineShifts()
        Dim m = UI.Main()
        UI.Run(Sub()
                   garvidor.XTGZMS = 1
                   Clk("C0111|风||m3||||风", "C0120|水||m3||||水")
                   With garvidor.FJXK.GRID1
                       .Rows = 1
                       .AddItem("J0201" & vbTab & "电动空压机" & vbTab & "9m3/min", False)
                       .Cell(1, 8).Text = "480" : .Cell(1, 13).Text = "20"
                       .AddItem("J0301" & vbTab & "离心水泵" & vbTab & "22kW", False)
                       .Cell(2, 8).Text = "200" : .Cell(2, 13).Text = "40"
                   End With
                   garvidor.FDJK.ComboBox1.SelectedIndex = -1
                   garvidor.FDJK.ComboBox2.SelectedIndex = -1
                   garvidor.FDJK.ComboBox1.Text = "按照机械台班计算"
                   garvidor.FDJK.ComboBox2.Text = "按照机械台班计算"
                   Assert.True(m.TabStripButton6.Available And m.TabStripButton7.Available)
                   Pane(m, m.TabStripButton6)
                   With garvidor.FFJK.BG_FJJS
                       .Rows = 2
                       .Cell(1, 2).Text = "电动空压机9m3/min"
                       .Cell(1, 5).Text = "100"
                       .Cell(1, 3).SetFocus()
                       .Cell(1, 4).SetFocus()
                       ' 480/(20×480×1×0.8) = 0.0625, /(1-8%) = 0.0679, +0.02 = 0.088
                       Assert.Equal("0.088|0.088", .Cell(1, 4).Text & "|" & garvidor.FCLK.GRID1.Cell(1, 8).Text)
                   End With
                   Pane(m, m.TabStripButton7)
                   With garvidor.FSJK.BG_SJJS
                       .Rows = 2
                       .Cell(1, 2).Text = "离心水泵22kW"
                       .Cell(1, 5).Text = "100"
                       .Cell(1, 2).SetFocus()
                       Fire(garvidor.FSJK.BG_SJJS, "ComboClick", New FlexCell.Grid.ComboClickEventArgs)
                       .Cell(1, 4).SetFocus()
                       ' 200/(40×8×1×0.8) = 0.78125, /(1-8%) = 0.849, +0.02 = 0.869
                       Assert.Equal("0.869|0.87", .Cell(1, 4).Text & "|" & garvidor.FCLK.GRID1.Cell(2, 8).Text)
                       ' A pump typed without picking it has no shift cost: priced 0, not NaN.
                       .Rows = 3
                       .Cell(2, 2).Text = "水泵"
                       .Cell(2, 3).SetFocus()
                       .Cell(1, 4).SetFocus()
                       Assert.Equal("0|0.87", .Cell(2, 4).Text & "|" & garvidor.FCLK.GRID1.Cell(2, 8).Text)
                       ' Both pumps cleared: no water price is left, not the old 0.87.
                       .Cell(1, 2).Text = "" : .Cell(2, 2).Text = ""
                       .Cell(2, 3).SetFocus()
                       .Cell(1, 4).SetFocus()
                       Assert.Equal("0|0", garvidor.FSJK.Label42.Text & "|" & garvidor.FCLK.GRID1.Cell(2, 8).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' J16, J4: in the sample each 风价/水价 pane opens with a blank row; a user types a 空压机 (水泵) there, adds a row
    ''' (添加同级) for the second, the pane prices both, and saved and opened twice each pane has the two machines and
    ''' one blank row for the next.
    ''' </summary>
    <Fact>
    Public Sub AirAndWater_TwoMachinesEachKeptBySaveAndReopen()
        Dim m = UI.Main()
        UI.OpenSample()
        Dim names = Function(g As FlexCell.Grid) String.Join("|", Enumerable.Range(1, g.Rows - 1).Select(Function(r) g.Cell(r, 2).Text))
        UI.Run(Sub()
                   Clk("C0111|风||m3||||风", "C0120|水||m3||||水")
                   With garvidor.FJXK.GRID1
                       .Rows = 1
                       For Each r In {"电动空压机|9m3/min|480|20|F", "电动空压机|20m3/min|600|40|F", "离心水泵|22kW|200|40|S", "离心水泵|55kW|300|80|S"}
                           Dim a = r.Split("|"c)
                           .AddItem("J0" & .Rows & vbTab & a(0) & vbTab & a(1), False)
                           .Cell(.Rows - 1, 8).Text = a(2) : .Cell(.Rows - 1, 13).Text = a(3) : .Cell(.Rows - 1, 14).Text = a(4)
                       Next
                   End With
                   Pane(m, m.TabStripButton6)
                   With garvidor.FFJK.BG_FJJS
                       .Cell(1, 2).Text = "电动空压机9m3/min" : .Cell(1, 5).Text = "60"
                       .Cell(1, 2).SetFocus() : m.ToolStripMenuItem38.PerformClick()
                       .Cell(2, 2).Text = "电动空压机20m3/min" : .Cell(2, 5).Text = "40"
                       .Cell(2, 4).SetFocus()
                       ' 0.088 × 60% + 0.062 × 40% = 0.053 + 0.025
                       Assert.Equal("0.088|0.062|0.078", .Cell(1, 4).Text & "|" & .Cell(2, 4).Text & "|" & garvidor.FCLK.GRID1.Cell(1, 8).Text)
                   End With
                   Pane(m, m.TabStripButton7)
                   With garvidor.FSJK.BG_SJJS
                       .Cell(1, 2).Text = "离心水泵22kW" : .Cell(1, 5).Text = "60"
                       .Cell(1, 2).SetFocus() : Fire(garvidor.FSJK.BG_SJJS, "ComboClick", New FlexCell.Grid.ComboClickEventArgs)
                       m.ToolStripMenuItem38.PerformClick()
                       .Cell(2, 2).Text = "离心水泵55kW" : .Cell(2, 5).Text = "40"
                       .Cell(2, 2).SetFocus() : Fire(garvidor.FSJK.BG_SJJS, "ComboClick", New FlexCell.Grid.ComboClickEventArgs)
                       .Cell(2, 4).SetFocus()
                       ' 0.869 × 60% + 0.657 × 40% = 0.52 + 0.26
                       Assert.Equal("0.869|0.657|0.78", .Cell(1, 4).Text & "|" & .Cell(2, 4).Text & "|" & garvidor.FCLK.GRID1.Cell(2, 8).Text)
                   End With
                   For n As Integer = 1 To 2
                       m.保存工程ToolStripMenuItem.PerformClick()
                       garvidor.dk.h()
                   Next
                   Assert.Equal("电动空压机9m3/min|电动空压机20m3/min|", names(garvidor.FFJK.BG_FJJS))
                   Assert.Equal("离心水泵22kW|离心水泵55kW|", names(garvidor.FSJK.BG_SJJS))
               End Sub)
    End Sub

    ''' <summary>
    ''' 基础单价 roll up from the deepest rows, so a middle row's new total reaches the top row: on 重新计算 (two passes)
    ''' with four levels, and in the one pass a tender import's calculation makes, through a row with a single child.
    ''' </summary>
    <Fact>
    Public Sub BasePrices_RollUpFromTheDeepestRows()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(4)
                   With garvidor.FJCDJ.GridM
                       .Rows = 1
                       ' level|名称|数量|单价: C = 4 × 5 + 1 × 10 = 30, B = C + 20 = 50, H = its one child I = 3 × 5 = 15.
                       For Each r In {"1|A|1|", "2|B|2|", "3|C|2|", "4|D|4|5", "4|E|1|10", "3|F|1|20", "2|G|1|30", "2|H|3|", "3|I|3|5"}
                           Dim a = r.Split("|"c)
                           .AddItem("", True) : .Cell(.Rows - 1, 5).Tag = a(0) : .Cell(.Rows - 1, 6).Text = a(1)
                           .Cell(.Rows - 1, 12).Text = a(2) : .Cell(.Rows - 1, 15).Text = a(3)
                       Next
                       garvidor.JCDJTREE()
                       m.ToolStripButton12.PerformClick()
                       For Each f In Application.OpenForms.OfType(Of garvidor.材料反查定额)().ToArray()
                           f.Close()
                       Next
                       Assert.Equal("95.00|25.00|15.00", .Cell(1, 15).Text & "|" & .Cell(2, 15).Text & "|" & .Cell(3, 15).Text)
                       For Each r In {1, 2, 3, 8}
                           .Cell(r, 15).Text = ""
                       Next
                       garvidor.CLCXJS.Jsjcdj()
                       Assert.Equal("95.00|5", .Cell(1, 15).Text & "|" & .Cell(8, 15).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' The unit-price-only recalculation (djjs) prices the quota rows of 基础单价 and of the bill each from its own grid:
    ''' 人工 at 85 makes 16.8 工日/100m3 14.28 in both.
    ''' </summary>
    <Fact>
    Public Sub UnitPriceRecalc_PricesTheQuotaRowsOfEachGrid()
        ReportTests.SampleWithQuota()
        UI.Run(Sub()
                   ReportTests.BasePriceRow()
                   With garvidor.FCLK.GRID1
                       For r = 1 To .Rows - 1
                           If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = "85"
                       Next
                   End With
                   garvidor.CLCXJS.djjs()
                   Assert.Equal("14.28|14.28", garvidor.FJCDJ.GridM.Cell(1, 15).Text & "|" & garvidor.FXMQD.GridM.Cell(5, 15).Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' A resource found in no library prices at 0, and its row is listed as holding a zero price, not priced at the
    ''' resource before it: on 重新计算 in a quota, after 没有该材料 is told, and in a bill item priced from its own
    ''' resources (Jsqddj).
    ''' </summary>
    <Fact>
    Public Sub MissingResource_PricesAtZeroNotAtThePreviousOnes()
        Dim m = ReportTests.SampleWithQuota()
        UI.Run(Sub()
                   UI.Messages.Clear()
                   With garvidor.FXMQD.GridM
                       .Cell(5, 31).Text &= ",C8888,0,10,1,1"
                       ReportTests.PriceLabour(m)
                       Dim listed = Application.OpenForms.OfType(Of garvidor.材料反查定额)().Select(Function(f) f.Text & ":" & f.Grid1.Cell(1, 1).Text).ToArray()
                       For Each f In Application.OpenForms.OfType(Of garvidor.材料反查定额)().ToArray()
                           f.Close()
                       Next
                       Assert.Contains(UI.Messages, Function(x) x.Contains("没有该材料，请新增C8888"))
                       Assert.Equal({"下列行内含有单价为0的材料:5"}, listed.Distinct())
                       Assert.Equal("14.28", .Cell(4, 15).Text)
                       ' 第3行 场地平整 as a bill item of 人工 1 and the missing C8888 1, 不计费, per 1.
                       .Cell(3, 23).Text = "" : .Cell(3, 24).Text = "不计费" : .Cell(3, 25).Text = "" : .Cell(3, 28).Text = "1"
                       .Cell(3, 31).Text = "C0001,1,C8888,1"
                       garvidor.XT_CLLJ1 = ""
                       garvidor.CLCXJS.Jsqddj(1, 3)
                       Assert.Equal("85.00|,3", .Cell(3, 15).Text & "|" & garvidor.XT_CLLJ1)
                   End With
               End Sub)
    End Sub
End Class

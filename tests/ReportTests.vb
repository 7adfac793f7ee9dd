' J18 重新计算, J19 报表, J20 附表, J21 插件.
Imports System.Windows.Forms

Public Class ReportTests
    ''' <summary>Clicks a control as the user does (its Click event).</summary>
    Private Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Picks a report in one of CGXT's report trees (Grid2 成果报表 / Grid5 招投标报表): its row made active, then clicked.</summary>
    Private Shared Sub PickReport(ByVal tree As garvidor.Node, ByVal g As FlexCell.Grid, ByVal text As String, Optional ByVal parent As String = Nothing)
        For r = 1 To g.Rows - 1
            Dim nd = tree.FindNode(r + 1)
            If nd IsNot Nothing AndAlso nd.Text = text AndAlso (parent Is Nothing OrElse nd.Parent.Text = parent) Then
                g.Row(r).Visible = True
                g.Cell(r, 1).SetFocus()
                Click(g)
                Return
            End If
        Next
        Throw New Exception("no report " & text)
    End Sub

    ''' <summary>The report's rows as the user sees them, cells joined by "|".</summary>
    Private Shared Function Sheet(ByVal g As FlexCell.Grid) As List(Of String)
        Dim l As New List(Of String)
        For r = 1 To g.Rows - 1
            Dim s As New List(Of String)
            For c = 1 To g.Cols - 1
                s.Add(g.Cell(r, c).Text)
            Next
            l.Add(String.Join("|", s))
        Next
        Return l
    End Function

    ''' <summary>Opens the sample project and the 报表 tab, as the user does before picking a report.</summary>
    Private Shared Function ReportsOfSample() As garvidor.FrmMAIN
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub() m.TabControl3.SelectTab(8))
        Return m
    End Function

    ' J19: pick 投标人\03-投标报价汇总表, generate it, format it, page break, preview, print (no printer), save as .flx/.pdf/.xls.
    <Fact>
    Public Sub Report_GenerateFormatPreviewPrintAndSave()
        Dim m = ReportsOfSample()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-report-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim previews As New List(Of String)
        UI.Run(Sub()
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(0)
                   PickReport(c.m_BZTree, c.Grid5, "03-投标报价汇总表", "投标人")
                   Assert.Equal("投标报价汇总表", c.ComboBox1.Text)
                   c.Button2.PerformClick()
                   Dim rows = Sheet(c.Grid1)
                   Console.WriteLine(String.Join(vbLf, rows))
                   Assert.Contains(rows, Function(r) r.StartsWith("一|建筑工程|"))
                   Assert.DoesNotContain(rows, Function(r) r.Contains("{"))
                   ' 格式: bold the 工程名称 line; 分页: a break before the 投标总价 row.
                   c.Grid1.Cell(2, 1).SetFocus()
                   c.ToolStripButton4.PerformClick()
                   Assert.True(c.Grid1.Cell(2, 1).FontBold)
                   c.Grid1.Cell(rows.FindIndex(Function(r) r.StartsWith("|投标总价|")) + 1, 1).SetFocus()
                   c.插入分页符ToolStripMenuItem.PerformClick()
                   Assert.Equal(2, c.Grid1.TotalPages)
                   ' 打印预览 shows the pages; 打印 with no printer draws them.
                   UI.Answers.Enqueue(Sub(f)
                                          previews.Add(f.Text)
                                          f.Close()
                                      End Sub)
                   c.ToolStripButton2.PerformClick()
                   c.ToolStripButton1.PerformClick()
                   UI.Answers.Enqueue(Pick(IO.Path.Combine(dir, "汇总.flx")))
                   c.ToolStripButton24.PerformClick()
                   UI.Answers.Enqueue(Pick(IO.Path.Combine(dir, "汇总.pdf")))
                   c.ToolStripButton21.PerformClick()
                   UI.Answers.Enqueue(Pick(IO.Path.Combine(dir, "汇总.xls")))
                   c.ToolStripMenuItem333.PerformClick()
                   Dim g As New FlexCell.Grid
                   g.OpenFile(IO.Path.Combine(dir, "汇总.flx"))
                   Assert.Equal(Sheet(c.Grid1), Sheet(g))
               End Sub)
        Assert.Equal({"打印预览"}, previews)
        Assert.StartsWith("%PDF", IO.File.ReadAllText(IO.Path.Combine(dir, "汇总.pdf")))
        Assert.True(New IO.FileInfo(IO.Path.Combine(dir, "汇总.xls")).Length > 0)
    End Sub

    ' J19/J20: on the priced sample every entry of both report trees loads its template and 生成 fills it: no report
    ' variable is left and the project's figures show (the 成果报表 entries read FLEXGRID\公共报表, 浙江水利 …).
    <Fact>
    Public Sub ReportTrees_EveryEntryLoadsItsTemplateAndFills()
        Dim m = SampleWithQuota()
        Dim sheets As New Dictionary(Of String, String)
        UI.Run(Sub()
                   PriceLabour(m)
                   TakeLists()
                   garvidor.FXMQD.GridM.Cell(2, 6).SetFocus()
                   garvidor.FXMQD.ToolStripMenuItem12.PerformClick()       ' 建筑工程 a 总价项目, for 7.5
                   m.TabControl3.SelectTab(8)
                   UI.Messages.Clear()
                   Dim c = garvidor.FCGXT
                   For Each tree As Tuple(Of Integer, garvidor.Node, FlexCell.Grid) In {Tuple.Create(1, c.m_Tree, c.Grid2), Tuple.Create(0, c.m_BZTree, c.Grid5)}
                       c.TabControl3.SelectTab(tree.Item1)
                       For r As Integer = 1 To tree.Item3.Rows - 1
                           Dim nd = tree.Item2.FindNode(r + 1)
                           If nd.ChildrenCount > 0 Then Continue For
                           c.Grid1.Rows = 1
                           tree.Item3.Row(r).Visible = True
                           tree.Item3.Cell(r, 1).SetFocus()
                           Click(tree.Item3)
                           Assert.True(c.Grid1.Rows > 1, nd.Text & ": no template")
                           c.Button2.PerformClick()
                           sheets(nd.Parent.Text & "/" & nd.Text) = String.Join(vbLf, Sheet(c.Grid1))
                       Next
                   Next
               End Sub)
        Assert.Equal({"点击确定，删除清单，只保留分别。请根据需要选择"}, UI.Messages)      ' 7.4's own question, answered No
        Assert.Equal(41 + 38, sheets.Count)
        For Each kv As KeyValuePair(Of String, String) In sheets
            ' 11.4 shows the 风/水/电 prices the sample has none of.
            If kv.Key.EndsWith("11.4-风水价计算表") Then Continue For
            Assert.False(kv.Value.Contains("{") OrElse kv.Value.Contains("<"), kv.Key & vbLf & kv.Value)
        Next
        Assert.Contains("一|建筑工程|14280.00|||14280", sheets("成果表格/(2)总概算表"))
        Assert.Contains("2|一般土方开挖|m3|1000|14.28|14280.00|", sheets("成果表格/(3)概算工程量清单"))
        Assert.Contains("|合计|14280.00|", sheets("成果表格/(4)报价汇总表"))
        Assert.Contains("2|一般土方开挖|m3|14280.00|14280|", sheets("(7)组价分析/7.4-分部报价组成表"))
        Assert.Contains("一||建筑工程|||合计|14280.00|", sheets("(7)组价分析/7.5-总价项目分解表"))
        Assert.Contains("1|C0001|人工|工日|85|168|14280", sheets("(8)工料类/8.3-工料机用量统计汇总表"))
        Assert.Contains("2|一般土方开挖|168|", sheets("(8)工料类/8.5-主材用量分析表"))
        Assert.Contains("|基本电价(元/kWh)|0.8|", sheets("(11)风水电计算表/11.1-电价计算表"))
        ' 04–08: a section's sheet lists the items under the bill row whose 专业 tag names the section, and its sum.
        Assert.Contains("2|500101002001|一般土方开挖|m3|1000|14.28|14280.00|", sheets("投标人/04-建筑工程清单计价表"))
        Assert.Contains("一||建筑工程|||合计|14280.00|", sheets("投标人/04-建筑工程清单计价表"))
        Assert.Contains("工程名称：示例工程", sheets("(12)附表/12.10-造价审核表"))
    End Sub

    ' J19: 报价汇总表 in 万元 with 2 decimals: the 合计 keeps its decimals, as its rows do.
    <Fact>
    Public Sub ReportSummary_InTenThousandsKeepsTheTotalsDecimals()
        Dim m = SampleWithQuota()
        Dim shown As String = Nothing
        UI.Run(Sub()
                   PriceLabour(m)
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(1)
                   c.ComboBox8.Text = "万元"
                   PickReport(c.m_Tree, c.Grid2, "(4)报价汇总表")
                   c.Button2.PerformClick()
                   shown = String.Join(vbLf, Sheet(c.Grid1))
                   c.ComboBox8.Text = "元"
               End Sub)
        Assert.Contains("一|建筑工程|1.43|", shown)
        Assert.Contains("|合计|1.43|", shown)
    End Sub

    ' J19 in the 工作模式 部颁水利 (2) and 水电 (3): a new project from the mode's template, one quota priced, and the
    ' entries read from FLEXGRID\<专业>\ (7.3, 7.4, 10.2, (13)) load their templates and fill the mode's own fee places;
    ' the tender trees' 工程单价分析表 fill every variable, 按清单 and 按定额.
    <Fact>
    Public Sub ReportTrees_ModeEntriesFillTheModesFees()
        Dim m = UI.Main()
        Dim sheets As New Dictionary(Of String, String)
        For Each mode In {"[03]部颁水利", "[04]水电"}
            UI.NewProject(mode)
            UI.Run(Sub()
                       SetProperty(m, "GCSJ", "9")
                       m.TabControl3.SelectTab(3)
                       With garvidor.FXMQD
                           .GridM.Cell(2, 6).SetFocus() : m.ToolStripButton9.PerformClick()    ' 添加行 under 建筑工程
                           .GridM.Cell(3, 3).Text = "1" : .GridM.Cell(3, 6).Text = "一般土方开挖" : .GridM.Cell(3, 10).Text = "m3" : .GridM.Cell(3, 12).Text = "1000"
                           .GridM.Cell(3, 6).SetFocus()
                           .TextBox6.Text = "混凝土"
                           .Button1.PerformClick()
                           .CheckBox1.Checked = True : m.CheckBox1.Checked = True
                           GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(.TreeView2, {New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(0), MouseButtons.Left, 2, 0, 0)})
                           .CheckBox1.Checked = False : m.CheckBox1.Checked = False
                       End With
                       PriceLabour(m)
                       TakeLists()
                       m.TabControl3.SelectTab(8)
                       Dim c = garvidor.FCGXT
                       c.TabControl3.SelectTab(1)
                       For Each entry In {"7.3-单价费用分析汇总表", "7.4-分部报价组成表", "10.2-机械单价分析表", "(13)单价分析表"}
                           c.Grid1.Rows = 1
                           PickReport(c.m_Tree, c.Grid2, entry)
                           Assert.True(c.Grid1.Rows > 1, mode & entry & ": no template")
                           c.ComboBox5.Text = "项目清单-按定额生成"
                           c.Button2.PerformClick()
                           sheets(mode & entry) = String.Join(vbLf, Sheet(c.Grid1))
                           Assert.False(sheets(mode & entry).Contains("{") OrElse sheets(mode & entry).Contains("<"), mode & entry & vbLf & sheets(mode & entry))
                       Next
                       ' The 工程单价分析表 of each tender tree shares its template (FLEXGRID\浙江清单) with every mode.
                       c.TabControl3.SelectTab(0)
                       For Each entry In {"投标人/17-工程单价分析表", "招标人/19-工程单价分析表", "控制价/17-工程单价分析表"}
                           For Each way In {"项目清单-按清单生成", "项目清单-按定额生成"}
                               PickReport(c.m_BZTree, c.Grid5, entry.Split("/"c)(1), entry.Split("/"c)(0))
                               c.ComboBox5.Text = way
                               c.Button2.PerformClick()
                               Dim rows = Sheet(c.Grid1)
                               Assert.Contains(rows, Function(r) r.Contains("项目名称|一般土方开挖"))
                               Assert.False(rows.Any(Function(r) r.Contains("{")), mode & entry & way & vbLf & String.Join(vbLf, rows))
                           Next
                       Next
                   End Sub)
        Next
        UI.OpenSample()
        ' C20 墙 (quota 40001): 人工 128.5 工日 × 85, 搅拌机 and C20 in 机械费; 其他直接费 2.5 %, 间接费 6.5 %, 利润 7 %, 税金 9 %.
        Assert.Contains("1|一般土方开挖|m3|109.22|0.01|273.55|9.57|0|25.5|29.25|0|40.24|487.34", sheets("[03]部颁水利7.3-单价费用分析汇总表"))
        Assert.Contains("1|一般土方开挖|m3|487340.00|109220|10|273550|9570||25500|29250||40240", sheets("[03]部颁水利7.4-分部报价组成表"))
        Assert.Contains("1|J0101|混凝土搅拌机0.4m3|台班|32.5|40.2|18.6|", sheets("[03]部颁水利10.2-机械单价分析表"))
        Assert.Contains("三|现场经费||38278.00|%|0.00" & vbLf & "四|间接费||39234.95|6.5%|2550.27", sheets("[03]部颁水利(13)单价分析表"))
        Assert.Contains("|单价合计||||48734.11", sheets("[03]部颁水利(13)单价分析表"))
        Assert.Contains("1||一般土方开挖|m3|109.23|0.01|273.55|9.57|25.5|29.25||40.24|487.34", sheets("[04]水电7.3-单价费用分析汇总表"))
        Assert.Contains("1|一般土方开挖|m3|487340.00|109220|10|273550|9570|25500|29250||40240", sheets("[04]水电7.4-分部报价组成表"))
        Assert.Contains("二|其他直接费||38278.00|2.5%|956.95", sheets("[04]水电(13)单价分析表"))
    End Sub

    ' 模板编辑 lists the system variables (FLEXGRID\系统变量.flxt) and the report's own (its folder's help.flxt).
    <Fact>
    Public Sub TemplateEditor_ListsTheSystemAndReportVariables()
        Dim m = ReportsOfSample()
        Dim sys As New List(Of String), own As New List(Of String)
        UI.Run(Sub()
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(1)
                   PickReport(c.m_Tree, c.Grid2, "(5)工程量清单表(合并)")
                   UI.Answers.Enqueue(Sub(f)
                                          Dim e = CType(f, garvidor.CGMB)
                                          For r As Integer = 1 To e.Grid3.Rows - 1 : sys.Add(e.Grid3.Cell(r, 1).Text & "-" & e.Grid3.Cell(r, 2).Text) : Next
                                          For r As Integer = 1 To e.Grid1.Rows - 1 : own.Add(e.Grid1.Cell(r, 1).Text & "-" & e.Grid1.Cell(r, 2).Text) : Next
                                          f.Close()
                                      End Sub)
                   c.ToolStripButton25.PerformClick()
               End Sub)
        Assert.Contains("<GCMC>-工程名称", sys)
        Assert.Contains("{QDXH}-序号", own)
        Assert.Contains("{ZJ}-总计", own)
    End Sub

    ' J20: the 附表 tab — 编制说明, 甲供材料, 计日工 typed in, saved with the project, read back on opening, and 12.5-甲供材料 reported from it.
    <Fact>
    Public Sub AttachedTables_SavedReopenedAndReported()
        Dim path = UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(5)
                   m.TabStripButton8.PerformClick()
                   garvidor.FBZSM.RichTextBoxPrintCtrl1.Text = "本工程按浙江省水利工程计价依据编制。"
                   m.TabStripButton11.PerformClick()
                   With garvidor.FJGCL.Grid1
                       .Cell(1, 1).SetFocus()
                       m.ToolStripButton11.PerformButtonClick()
                       .Cell(1, 1).Text = "1" : .Cell(1, 2).Text = "水泥" : .Cell(1, 3).Text = "P.O42.5" : .Cell(1, 4).Text = "t" : .Cell(1, 5).Text = "420"
                   End With
                   m.TabStripButton13.PerformClick()
                   With garvidor.FJRG.Grid1
                       .Cell(1, 1).SetFocus()
                       m.ToolStripButton11.PerformButtonClick()
                       .Cell(1, 1).Text = "1" : .Cell(1, 2).Text = "普工" : .Cell(1, 4).Text = "工日" : .Cell(1, 5).Text = "150"
                   End With
                   m.保存工程ToolStripMenuItem.PerformClick()
                   garvidor.FJGCL.Grid1.Rows = 1 : garvidor.FJRG.Grid1.Rows = 1 : garvidor.FBZSM.RichTextBoxPrintCtrl1.Text = ""
                   garvidor.Stpath = path
                   garvidor.dk.h()
                   Assert.Equal("本工程按浙江省水利工程计价依据编制。", garvidor.FBZSM.RichTextBoxPrintCtrl1.Text.TrimEnd())
                   Assert.Equal("1|水泥|P.O42.5|t|420", String.Join("|", Enumerable.Range(1, 5).Select(Function(k) garvidor.FJGCL.Grid1.Cell(1, k).Text)))
                   Assert.Equal("1|普工||工日|150", String.Join("|", Enumerable.Range(1, 5).Select(Function(k) garvidor.FJRG.Grid1.Cell(1, k).Text)))
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(1)
                   PickReport(c.m_Tree, c.Grid2, "12.5-甲供材料")
                   c.Button2.PerformClick()
                   Dim rows = Sheet(c.Grid1)
                   Assert.Contains("工程名称：示例工程", rows(1))
                   Assert.Contains("1|水泥|P.O42.5|t|420|||", rows)
               End Sub)
    End Sub

    ' J20 融资利息 of a 概算 project (新建工程 from the 概算 template, 公式类别 1): 添加行 and 添加同级 put two years under
    ' 银行贷款, which take their level and show 贷款额, 计息额 and interest, summed up the levels, saved and reopened.
    <Fact>
    Public Sub FinancingInterest_TwoYearsComputedSavedAndReopened()
        Dim m = UI.Main()
        Dim path = UI.NewProject("[01]浙江水利", "概算工程.qzp")
        UI.Run(Sub()
                   m.TabControl3.SelectTab(5)
                   Assert.Equal(path & "|True", garvidor.Stpath & "|" & m.TabStripButton9.Visible)
                   m.TabStripButton9.PerformClick()
                   With m.Grid9
                       .Cell(2, 1).SetFocus()
                       m.ToolStripButton9.PerformClick()
                       .Cell(3, 1).SetFocus()
                       m.ToolStripMenuItem38.PerformClick()
                       .Cell(3, 1).Text = "第1年" : .Cell(3, 2).Text = "1000" : .Cell(3, 3).Text = "60" : .Cell(3, 6).Text = "5"
                       .Cell(4, 1).Text = "第2年" : .Cell(4, 2).Text = "2000" : .Cell(4, 3).Text = "50" : .Cell(4, 6).Text = "5"
                       Dim rows = Function() Enumerable.Range(1, .Rows - 1).Select(Function(r) String.Join("|", Enumerable.Range(1, 9).Select(Function(c) .Cell(r, c).Text))).ToArray()
                       Assert.Equal("第2年|2000|50|1000|1115|5|55.75||3", rows()(3))
                       m.保存工程ToolStripMenuItem.PerformClick()
                       .Rows = 1
                       garvidor.dk.h()
                       Assert.Equal({"建设期融资利息||||||70.75||1", "银行贷款||||||70.75||2", "第1年|1000|60|600|300|5|15||3", "第2年|2000|50|1000|1115|5|55.75||3"}, rows())
                   End With
                   ' 生成 report 12.9: the table under its own headers.
                   m.TabControl3.SelectTab(8)
                   Dim cg = garvidor.FCGXT
                   cg.TabControl3.SelectTab(1)
                   PickReport(cg.m_Tree, cg.Grid2, "12.9-融资利息计算表")
                   cg.Button2.PerformClick()
                   Assert.Equal({"项目|投资额|贷款比例(%)|贷款额|计息额|年利率(%)|利息|备注", "建设期融资利息||||||70.75|", "银行贷款||||||70.75|", "第1年|1000|60|600|300|5|15|", "第2年|2000|50|1000|1115|5|55.75|"}, Sheet(cg.Grid1).Skip(3).Take(5))
                   ' A single record is read back too.
                   m.Grid9.Rows = 2
                   m.保存工程ToolStripMenuItem.PerformClick()
                   m.Grid9.Rows = 1
                   garvidor.dk.h()
                   Assert.Equal("2|建设期融资利息", m.Grid9.Rows & "|" & m.Grid9.Cell(1, 1).Text)
               End Sub)
    End Sub

    ' J20/J19: 分年投资 — 读取项目, a 投资比例 typed for each year (the grid adds "%"), 计算年度投资 splits the item's
    ' total and sums it up the tree; report 12.8 shows the years.
    <Fact>
    Public Sub FundsByYear_TypedRatiosSplitTheTotalAndReport()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   PriceLabour(m)
                   m.TabControl3.SelectTab(5)
                   m.TabStripButton14.PerformClick()
                   With garvidor.FFNTZ
                       .ToolStripComboBox1.Text = "2" : .ToolStripComboBox3.Text = "元"
                       .ToolStripButton1.PerformClick()
                       .Grid1.Cell(4, 6).SetFocus() : .Grid1.Cell(4, 6).Text = "40"
                       .Grid1.Cell(4, 8).SetFocus() : .Grid1.Cell(4, 8).Text = "60"
                       .ToolStripButton3.PerformClick()
                   End With
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(1)
                   PickReport(c.m_Tree, c.Grid2, "12.8-分年投资计算表")
                   c.Button2.PerformClick()
                   Assert.Equal({"序号|项目名称|投资合计|第1年投资|第2年投资", "|汇总|14280|5712|8568", "一|建筑工程|14280|5712|8568", "1|场地平整|0||", "2|一般土方开挖|14280|5712|8568"}, Sheet(c.Grid1).Skip(3).Take(5))
               End Sub)
    End Sub

    ' J16/J19: 11.1 电价计算表's 电网与柴油发电合计 adds each source's weighted share, the second generator's too.
    <Fact>
    Public Sub PowerSheet_TotalAddsEverySourcesShare()
        Dim m = ReportsOfSample()
        UI.Run(Sub()
                   With garvidor.FDJK.BG_DJJS
                       .Cell(2, 3).Text = "0.8" : .Cell(2, 4).Text = "60"
                       .Cell(8, 3).Text = "1.5" : .Cell(8, 4).Text = "30"
                       .Cell(20, 3).Text = "2" : .Cell(20, 4).Text = "10"
                   End With
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(1)
                   PickReport(c.m_Tree, c.Grid2, "11.1-电价计算表")
                   c.Button2.PerformClick()
                   Assert.Contains("四|电网与柴油发电合计(元/kWh)|1.13|", String.Join(vbLf, Sheet(c.Grid1)))   ' 0.48 + 0.45 + 0.2
               End Sub)
    End Sub

    ' J21: the 辅助工具 plug-ins — 费用计算 (勘察设计费), 表格算量 (a formula naming another row), 造价审核 (读取 the bill), 档案存档 (生成数据 on the cover).
    <Fact>
    Public Sub PlugIns_ComputeAndFill()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(6)
                   m.TabStripButton15.PerformClick()
                   With garvidor.KFYJS
                       Assert.True(.Visible)
                       .ToolStripTextBox1.Text = "1500"
                       .ToolStripComboBox1.Text = "风力发电、其他水利工程"
                       .ToolStripComboBox2.Text = "Ⅱ级"
                       .ToolStripButton1.PerformClick()
                       ' 1000→38.8 and 3000→103.8 interpolate to 55.05 at 1500.
                       Assert.EndsWith("本工程勘察设计费=55.05×0.8×1×1=44.04万元", .RichTextBoxPrintCtrl1.Text)
                       .ToolStripTextBox1.Text = "20000"                 ' past the last row: 5000→163.9 and 10000→304.8 extend to 586.6
                       .ToolStripButton1.PerformClick()
                       Assert.EndsWith("本工程勘察设计费=586.6×0.8×1×1=469.28万元", .RichTextBoxPrintCtrl1.Text)
                   End With
                   m.TabStripButton10.PerformClick()
                   With garvidor.FSL.Grid1
                       .Rows = 3
                       .Cell(1, 3).Text = "底板长" : .Cell(1, 6).Text = "12.5" : .Cell(1, 8).Text = "L"
                       .Cell(2, 3).Text = "底板面积" : .Cell(2, 6).Text = "<L>*4{宽4m}"
                       .Cell(1, 6).SetFocus() : .Cell(1, 7).SetFocus()
                       .Cell(2, 6).SetFocus() : .Cell(2, 7).SetFocus()
                       Assert.Equal("12.50", .Cell(1, 7).Text)
                       Assert.Equal("50.00", .Cell(2, 7).Text)
                   End With
                   m.TabStripButton16.PerformClick()
                   garvidor.My.MyProject.Forms.KZJSH.ToolStripButton1.PerformClick()
                   Assert.Equal("场地平整", garvidor.My.MyProject.Forms.KZJSH.Grid1.Cell(5, 3).Text)
                   m.TabStripButton17.PerformClick()
                   With garvidor.FSJZX
                       .TabControl1.SelectTab(0)
                       UI.Answers.Enqueue(Pick(Application.StartupPath & "/FLEXGRID/公共报表/存档资料/标的文件/档案封面.flx"))
                       .打开OToolStripButton.PerformClick()
                       .ToolStripButton2.PerformClick()
                       Assert.Equal("示例工程", .Grid1.Cell(2, 2).Text)
                   End With
               End Sub)
    End Sub

    ' 档案存档 打印 with no printer installed draws its pages and returns.
    <Fact>
    Public Sub PlugIns_ArchivePrintsWithNoPrinter()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(6)
                   m.TabStripButton17.PerformClick()
                   With garvidor.FSJZX
                       .TabControl1.SelectTab(0)
                       UI.Answers.Enqueue(Pick(Application.StartupPath & "/FLEXGRID/公共报表/存档资料/标的文件/档案封面.flx"))
                       .打开OToolStripButton.PerformClick()
                       .ToolStripButton2.PerformClick()
                       .打印PToolStripButton.PerformClick()
                       Assert.Equal("示例工程", .Grid1.Cell(2, 2).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>The lists 重新计算 leaves open (材料反查定额), closed once read: title → "row|name|…" lines.</summary>
    Private Shared Function TakeLists() As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each f In Application.OpenForms.OfType(Of garvidor.材料反查定额)().ToArray()
            Dim l As New List(Of String)
            For r = 1 To f.Grid1.Rows - 1
                l.Add(String.Join("|", Enumerable.Range(1, f.Grid1.Cols - 1).Select(Function(k) f.Grid1.Cell(r, k).Text)))
            Next
            d(f.Text) = String.Join(";", l)
            f.Close()
        Next
        Return d
    End Function

    ''' <summary>Types a value into 工程属性 (FrmMAIN.Grid8) by its code.</summary>
    Private Shared Sub SetProperty(ByVal m As garvidor.FrmMAIN, ByVal code As String, ByVal value As String)
        For r = 1 To m.Grid8.Rows - 1
            If m.Grid8.Cell(r, 3).Text = code Then m.Grid8.Cell(r, 2).Text = value
        Next
    End Sub

    ''' <summary>Prices 人工 (C0001), at 85 unless given, in the 材料 pane and presses 重新计算; call on the UI thread.</summary>
    Friend Shared Sub PriceLabour(ByVal m As garvidor.FrmMAIN, Optional ByVal price As String = "85")
        With garvidor.FCLK.GRID1
            For r = 1 To .Rows - 1
                If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = price
            Next
        End With
        m.ToolStripButton12.PerformClick()
    End Sub

    ''' <summary>基础单价 row 1 土方基价: the bill's quota row 5 (人工 C0001) under its own name.</summary>
    Friend Shared Sub BasePriceRow()
        With garvidor.FJCDJ.GridM
            .Rows = 1 : .AddItem("", True) : .Cell(1, 5).Tag = "1"
            For c = 23 To 32 : .Cell(1, c).Text = garvidor.FXMQD.GridM.Cell(5, c).Text : Next
            .Cell(1, 6).Text = "土方基价" : .Cell(1, 12).Text = "1"
            garvidor.JCDJTREE()
        End With
    End Sub

    ''' <summary>The sample with quota 10001 (人工 C0001 16.8 工日/100m3, 不计费) applied under 一般土方开挖 (row 4 → quota row 5).</summary>
    Friend Shared Function SampleWithQuota() As garvidor.FrmMAIN
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(.TreeView2, {New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(0), MouseButtons.Left, 2, 0, 0)})
                       .GridM.Cell(5, 24).Text = "不计费"
                   End With
                   TakeLists()
               End Sub)
        Return m
    End Function

    ' J18: a 重新计算 refused for a zero 阶段系数, or for a quota row without 取费类别, leaves the bill as it was: a price
    ' typed afterwards still gets its 合价.
    <Fact>
    Public Sub Recalculate_RefusedLeavesTypedPricesTotalled()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   UI.Messages.Clear()
                   SetProperty(m, "JDXS", "0")
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal({"阶段系数为0，请检查！"}, UI.Messages.Distinct())
                   m.TabControl3.SelectTab(3)
                   garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"      ' 场地平整, 5000 m2
                   Assert.Equal("60000.00", garvidor.FXMQD.GridM.Cell(3, 17).Text)
               End Sub)
        m = SampleWithQuota()
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Cell(5, 24).Text = ""        ' the quota under 一般土方开挖, no 取费类别
                   UI.Messages.Clear()
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal({"第5行没有设置取费！请检查"}, UI.Messages.Distinct())
                   garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"
                   Assert.Equal("60000.00", garvidor.FXMQD.GridM.Cell(3, 17).Text)
               End Sub)
    End Sub

    ' J18: 重新计算 lists the rows whose quotas hold a zero-priced resource, the bill's (tab 3) and 基础单价's (tab 4) each
    ' under its own name; once priced, it prices the bill, lists the row over its 限价, and 统计分析 shows the labour total.
    <Fact>
    Public Sub Recalculate_ZeroPriceAndOverLimitListsAndStatistics()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   BasePriceRow()
                   UI.Messages.Clear()
                   m.ToolStripButton12.PerformClick()
                   Dim lists = TakeLists()
                   Assert.Equal({"下列行内含有单价为0的材料"}, lists.Keys)
                   Assert.Equal("5|人工挖一般土方 Ⅰ~Ⅱ类土|3;1|土方基价|4", lists("下列行内含有单价为0的材料"))
                   With garvidor.FCLK.GRID1
                       For r = 1 To .Rows - 1
                           If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = "85"
                       Next
                   End With
                   garvidor.FXMQD.GridM.Cell(4, 6).SetFocus()
                   Click(garvidor.FXMQD.GridM)
                   Assert.Equal("最高限价|最低限价|设备最高限价|设备最低限价", String.Join("|", Enumerable.Range(1, 4).Select(Function(r) garvidor.FXMQD.Grid8.Cell(r, 1).Text)))
                   garvidor.FXMQD.Grid8.Cell(1, 2).Text = "10"      ' 最高限价 of 一般土方开挖
                   m.ToolStripButton12.PerformClick()
                   lists = TakeLists()
                   Assert.Equal({"下列行单价超过限价"}, lists.Keys)
                   Assert.Equal("4|一般土方开挖|3|高", lists("下列行单价超过限价"))
                   With garvidor.FXMQD.GridM
                       ' 16.8 工日 × 85 = 1428 per 100m3: 14.28 per m3, 1000 m3.
                       Assert.Equal("14.28", .Cell(4, 15).Text)
                       Assert.Equal("14280.00", .Cell(4, 17).Text)
                       Assert.Equal("14280.00", .Cell(2, 17).Text)
                   End With
                   Assert.StartsWith("重新计算完成", m.ToolStripStatusLabel5.Text)
                   UI.Messages.Clear()
                   m.统计分析ToolStripMenuItem.PerformClick()
                   Assert.StartsWith("建筑/机电/金结工程各项费用统计人工费=14280" & vbLf & "材料费=0", UI.Messages.Single())
               End Sub)
    End Sub

    ' J19 unit-price analysis (SYDJFXB_ZS.ZDY): 投标人\17-工程单价分析表 gives one sheet per quota, each from the
    ' template, a page break before the second; 导出Excel carries the break into the workbook.
    <Fact>
    Public Sub UnitPriceAnalysis_OneSheetPerQuotaWithPageBreaksExportedToExcel()
        Dim m = SampleWithQuota()
        Dim xls = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-djfx-" & Guid.NewGuid().ToString("N") & ".xls")
        Dim brk As Integer
        UI.Run(Sub()
                   With garvidor.FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(.TreeView2, {New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(1), MouseButtons.Left, 2, 0, 0)})
                       .GridM.Cell(6, 24).Text = "不计费"
                   End With
                   PriceLabour(m)
                   TakeLists()
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(0)
                   PickReport(c.m_BZTree, c.Grid5, "17-工程单价分析表", "投标人")
                   c.ComboBox5.Text = "项目清单-按定额生成"
                   c.Button2.PerformClick()
                   Dim rows = Sheet(c.Grid1)
                   Assert.Equal({"定额编号|10001|定额单位|100m3||", "定额编号|10002|定额单位|100m3||"}, rows.Where(Function(r) r.StartsWith("定额编号|")))
                   Assert.Equal({"单价编号|2@1|项目名称|一般土方开挖||", "单价编号|2@2|项目名称|一般土方开挖||"}, rows.Where(Function(r) r.StartsWith("单价编号|")))
                   Assert.Equal({"C0001|人工|工日|16.8|85|1428.00", "C0001|人工|工日|25.4|85|2159.00"}, rows.Where(Function(r) r.StartsWith("C0001|")))
                   Assert.DoesNotContain(rows, Function(r) r.Contains("{"))
                   Assert.Equal(1, c.Grid1.HPageBreaks.Count)
                   Assert.Equal(2, c.Grid1.TotalPages)
                   brk = rows.FindLastIndex(Function(r) r.StartsWith("建筑安装工程单价分析表")) + 1
                   UI.Messages.Clear()
                   UI.Answers.Enqueue(Sub(f) f.Close())                   ' 分页显示 options
                   UI.Answers.Enqueue(Pick(xls))
                   c.ToolStripButton3.PerformButtonClick()
                   Assert.Equal({"导出EXCEL完成！请仔细核对。"}, UI.Messages)
               End Sub)
        Dim x As New Excel.Application
        Dim sh = x.Workbooks.Open(xls).Worksheets(1)
        Assert.Equal(-4135, sh.Rows(brk).PageBreak)
        Assert.Equal(-4142, sh.Rows(brk - 1).PageBreak)
    End Sub

    ' 17-工程单价分析表 按清单生成: the sheet is per unit of the bill item, its lines and 单价合计 alike (0.168 工日 × 85).
    <Fact>
    Public Sub UnitPriceAnalysis_ByBillItem_PerUnitOfTheItem()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   PriceLabour(m)
                   TakeLists()
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(0)
                   PickReport(c.m_BZTree, c.Grid5, "17-工程单价分析表", "投标人")
                   c.ComboBox5.Text = "项目清单-按清单生成"
                   c.Button2.PerformClick()
                   Dim rows = Sheet(c.Grid1)
                   Assert.Contains("C0001|人工|工日|0.168|85|14.28", rows)
                   Assert.Contains("|单价合计||||14.28", rows)
                   ' 按单位数量分析: a 基础单价 item's fees are scaled by its own quota's unit (10), not the bill quota's (100).
                   With garvidor.FJCDJ.GridM
                       .Rows = 1
                       For Each r In {"1|", "2|浙江水利建筑", "1|"}
                           .AddItem("", True) : .Cell(.Rows - 1, 5).Tag = r.Split("|"c)(0) : .Cell(.Rows - 1, 23).Text = r.Split("|"c)(1)
                       Next
                       .Cell(1, 6).Text = "C20混凝土" : .Cell(1, 12).Text = "1"
                       .Cell(2, 12).Text = "1" : .Cell(2, 28).Text = "10" : .Cell(2, 27).Text = "5000"
                       garvidor.JCDJTREE()
                       c.CheckBox1.Checked = True
                       garvidor.CLSJCL.qddjfxb()
                       c.CheckBox1.Checked = False
                       Assert.Equal("5000", .Cell(1, 27).Text.Split(","c)(0))
                   End With
               End Sub)
    End Sub

    ' 17-工程单价分析表 基础单价-按定额/按清单生成 after the bill's sheets: 项目名称 names the 基础单价 item 土方基价, not the
    ' bill item of the sheet built before.
    <Fact>
    Public Sub UnitPriceAnalysis_BasePriceSheetsNameTheirOwnItem()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   With garvidor.FJCDJ.GridM
                       .Rows = 1
                       .AddItem("", True) : .Cell(1, 5).Tag = "1" : .Cell(1, 6).Text = "土方基价" : .Cell(1, 12).Text = "1"
                       .AddItem("", True) : .Cell(2, 5).Tag = "2"
                       For c = 23 To 32 : .Cell(2, c).Text = garvidor.FXMQD.GridM.Cell(5, c).Text : Next
                       garvidor.JCDJTREE()
                   End With
                   PriceLabour(m)
                   TakeLists()
                   m.TabControl3.SelectTab(8)
                   garvidor.FCGXT.TabControl3.SelectTab(0)
                   For Each way In {"项目清单-按定额生成", "基础单价-按定额生成", "基础单价-按清单生成"}
                       PickReport(garvidor.FCGXT.m_BZTree, garvidor.FCGXT.Grid5, "17-工程单价分析表", "投标人")
                       garvidor.FCGXT.ComboBox5.Text = way
                       garvidor.FCGXT.Button2.PerformClick()
                       Dim names = Sheet(garvidor.FCGXT.Grid1).Where(Function(r) r.StartsWith("单价编号|")).Select(Function(r) r.Split("|"c)(3))
                       Assert.Equal({If(way.StartsWith("基础单价"), "土方基价", "一般土方开挖")}, names)
                   Next
               End Sub)
    End Sub

    ' 招标代理费 is charged band by band at the rate of the chosen kind (工程/服务/货物); up to 100万 only the first band.
    <Fact>
    Public Sub AgencyFee_ChargedBandByBandAtTheKindsRate()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(6)
                   m.TabStripButton15.PerformClick()
                   With garvidor.KFYJS
                       Dim fee = Function(kind As String, base As String) As String
                                     .RichTextBoxPrintCtrl2.Text = ""
                                     .ToolStripComboBox4.Text = kind
                                     .ToolStripTextBox2.Text = base
                                     .ToolStripButton4.PerformClick()
                                     Return .RichTextBoxPrintCtrl2.Text.Split({vbCr}, StringSplitOptions.None).Single(Function(l) l.StartsWith("本工程标准招标代理费为：")).Trim()
                                 End Function
                       Assert.Equal("本工程标准招标代理费为：  5.15", fee("服务", "600"))   ' 100×1.5% + 400×0.8% + 100×0.45%
                       Assert.Equal("本工程标准招标代理费为：  6.7", fee("货物", "600"))    ' 100×1.5% + 400×1.1% + 100×0.8%
                       Assert.Equal("本工程标准招标代理费为：  0.8", fee("工程", "80"))
                       .ToolStripComboBox5.Text = "编标的"
                       .ToolStripTextBox3.Text = "100"
                       Assert.Equal("本工程标准招标代理费为：  4.35", fee("工程", "600"))    ' 100×1% + 400×0.7% + 100×0.55%
                       Assert.EndsWith("=1.305", .RichTextBoxPrintCtrl2.Text.TrimEnd())  ' × 30% (编标的) × 100%
                   End With
               End Sub)
    End Sub

    ' 生成报表 builds nothing without the dongle: its own message, the sheet left as it was.
    <Fact>
    Public Sub Report_WithoutDongle_BuildsNothing()
        Dim m = ReportsOfSample()
        UI.Run(Sub()
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(0)
                   PickReport(c.m_BZTree, c.Grid5, "01-封面", "投标人")
                   Dim before = Sheet(c.Grid1)
                   Assert.Contains("投标总价（小写）：|{TBZBJ}|", before)
                   UI.Messages.Clear()
                   garvidor.qzhd.Present = False
                   Try
                       c.Button2.PerformClick()
                   Finally
                       garvidor.qzhd.Present = True
                   End Try
                   Assert.Equal({"当前没有检测到加密狗，请插入加密狗"}, UI.Messages)
                   Assert.Equal(before, Sheet(c.Grid1))
                   c.Button2.PerformClick()
                   Assert.Contains("投标总价（小写）：|0|", Sheet(c.Grid1))
                   Assert.Contains("（大写）：|零元整|", Sheet(c.Grid1))
               End Sub)
    End Sub

    ' 限价: a price under the lowest limit is listed 低, a limit of 0 is never checked; 统计分析 gives the same totals
    ' however often the figures are gathered again (entering 报表 gathers them).
    <Fact>
    Public Sub PriceLimitsAndStatistics_LowUnsetAndRepeated()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   With garvidor.FCLK.GRID1
                       For r = 1 To .Rows - 1
                           If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = "85"
                       Next
                   End With
                   garvidor.FXMQD.GridM.Cell(4, 6).SetFocus()
                   Click(garvidor.FXMQD.GridM)
                   garvidor.FXMQD.Grid8.Cell(1, 2).Text = "0"        ' 最高限价 unset
                   garvidor.FXMQD.Grid8.Cell(2, 2).Text = "20"       ' 最低限价 above 14.28
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal("4|一般土方开挖|3|低", TakeLists()("下列行单价超过限价"))
                   garvidor.FXMQD.GridM.Cell(4, 6).SetFocus()
                   Click(garvidor.FXMQD.GridM)
                   garvidor.FXMQD.Grid8.Cell(2, 2).Text = "0"
                   m.ToolStripButton12.PerformClick()
                   Assert.False(TakeLists().ContainsKey("下列行单价超过限价"))
                   UI.Messages.Clear()
                   m.统计分析ToolStripMenuItem.PerformClick()
                   m.TabControl3.SelectTab(8)
                   m.TabControl3.SelectTab(3)
                   m.TabControl3.SelectTab(8)
                   m.统计分析ToolStripMenuItem.PerformClick()
                   Assert.Equal(2, UI.Messages.Count)
                   Assert.Equal(UI.Messages(0), UI.Messages(1))
                   Assert.Contains("人工费=14280" & vbLf, UI.Messages(1))
               End Sub)
    End Sub

    ' 分年投资: 读取项目 takes the bill down to the chosen level, 计算年度投资 splits each row by its yearly ratios and
    ' a parent's year is the sum of its children's.
    <Fact>
    Public Sub AnnualInvestment_SplitsByRatioAndRollsUp()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   PriceLabour(m)
                   TakeLists()
                   m.TabControl3.SelectTab(5)
                   m.TabStripButton14.PerformClick()
                   With garvidor.FFNTZ
                       .ToolStripComboBox3.Text = "元"
                       .ToolStripComboBox1.Text = "2"
                       .ToolStripButton1.PerformClick()
                       Dim row = Function(name As String) Enumerable.Range(1, .Grid1.Rows - 1).Single(Function(r) .Grid1.Cell(r, 2).Text = name)
                       Assert.Equal("14280", .Grid1.Cell(row("一般土方开挖"), 3).Text)
                       .Grid1.Cell(row("一般土方开挖"), 6).Text = "0.6"
                       .Grid1.Cell(row("一般土方开挖"), 8).Text = "0.4"
                       .Grid1.Cell(row("场地平整"), 6).Text = "1"
                       .ToolStripButton3.PerformClick()
                       Assert.Equal("8568|5712", .Grid1.Cell(row("一般土方开挖"), 7).Text & "|" & .Grid1.Cell(row("一般土方开挖"), 9).Text)
                       Assert.Equal("0", .Grid1.Cell(row("场地平整"), 7).Text)
                       Assert.Equal("8568|5712", .Grid1.Cell(row("建筑工程"), 7).Text & "|" & .Grid1.Cell(row("建筑工程"), 9).Text)
                       Assert.Equal("8568|5712", .Grid1.Cell(row("汇总"), 7).Text & "|" & .Grid1.Cell(row("汇总"), 9).Text)
                   End With
               End Sub)
    End Sub

    ' 工程量清单计价表 with 汇总公式 ({QDZH}) on an item of a listed 费用类型 (415) whose quota comes before an ordinary
    ' child (计算式): the ordinary child adds nothing and the quota's part is kept, whatever the children's order.
    <Fact>
    Public Sub BillReport_CompositionFormulaKeepsQuotasBeforeAnOrdinaryChild()
        Dim m = SampleWithQuota()
        UI.Run(Sub()
                   With garvidor.FXMQD.GridM
                       .Cell(4, 21).Tag = "415"
                       .Cell(4, 6).SetFocus()
                       m.ToolStripButton9.PerformClick()                  ' a child row after the quota
                       .Cell(6, 6).Text = "计算式" : .Cell(6, 12).Text = "1" : .Cell(6, 15).Text = "100"
                   End With
                   PriceLabour(m)
                   Assert.Equal("(1)*1", garvidor.FXMQD.GridM.Cell(4, 33).Tag)   ' the calculation's formula, as the bids export it
                   TakeLists()
                   m.TabControl3.SelectTab(8)
                   Dim c = garvidor.FCGXT
                   c.TabControl3.SelectTab(0)
                   PickReport(c.m_BZTree, c.Grid5, "10-工程量清单计价表", "投标人")
                   For r = 1 To c.Grid1.Rows - 1
                       For k = 1 To c.Grid1.Cols - 1
                           If c.Grid1.Cell(r, k).Text = "{QDBZ}" Then c.Grid1.Cell(r, k).Text = "{QDZH}"   ' 备注 shows 汇总公式
                       Next
                   Next
                   c.Button2.PerformClick()
                   Assert.Contains("2|500101002001|一般土方开挖|m3|1000|14.38|14380.00|(1)*1", Sheet(c.Grid1))
               End Sub)
    End Sub
End Class

' J8 套定额 (quota library, F_TQDE and its pickers, the unit-price analysis) and J9 工程量与引用.
Imports System.Windows.Forms
Imports garvidor

Public Class QuotaTests
    ''' <summary>Double-clicks a tree node as the mouse does: the TreeView raises NodeMouseDoubleClick.</summary>
    Private Shared Sub DoubleClick(ByVal tv As TreeView, ByVal n As TreeNode)
        GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(tv, {New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 2, 0, 0)})
    End Sub

    ''' <summary>Types a unit price into the material library pane, as the user does in 材料库.</summary>
    Private Shared Sub PriceMaterial(ByVal code As String, ByVal price As String)
        With FCLK.GRID1
            For r = 1 To .Rows - 1
                If .Cell(r, 1).Text = code Then .Cell(r, 8).Text = price
            Next
        End With
    End Sub

    ''' <summary>Answers 费率选择 (F_FLXZ, asked on applying a quota without 套定额后自动计算) as the user does: ticks the category, 确定.</summary>
    Private Shared Sub PickFee(ByVal name As String)
        UI.Answers.Enqueue(Sub(f)
                               Dim d = CType(f, F_FLXZ)
                               For r = 1 To d.Grid1.Rows - 1
                                   If d.Grid1.Cell(r, 1).Text = name Then d.Grid1.Cell(r, 2).Text = "1"
                               Next
                               d.Button1.PerformClick()
                           End Sub)
    End Sub

    ''' <summary>
    ''' Answers a dialog that opens while an answer is still running (the harness timer does not tick again until its
    ''' answer returns): a timer of its own waits for the first visible modal form that matches, then acts on it.
    ''' </summary>
    Private Shared Sub WhenOpen(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso match(x))
                                If f Is Nothing Then Return
                                tm.Stop()
                                tm.Dispose()
                                act(f)
                            End Sub
        tm.Start()
    End Sub

    <Fact>
    Public Sub J8_ApplyQuotaFromLibrarySearch_AnalysisEditUpdatesRow()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(4, 6).SetFocus()                 ' 一般土方开挖
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()                      ' 查询
                       Assert.Equal({"10001→人工挖一般土方 Ⅰ～Ⅱ类土", "10002→人工挖一般土方 Ⅲ类土"}, .TreeView2.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                       .CheckBox1.Checked = True                    ' 静默模式: applies without the dialog
                       DoubleClick(.TreeView2, .TreeView2.Nodes(0))
                       Assert.Equal("一般土方开挖", .GridM.Cell(4, 6).Text)
                       Assert.Equal("10001", .GridM.Cell(5, 5).Text)
                       Assert.Equal("100m3", .GridM.Cell(5, 10).Text)
                       Assert.Equal("浙江水利建筑", .GridM.Cell(5, 23).Text)
                       Assert.Equal("普通混凝土", .GridM.Cell(6, 6).Text)
                       Assert.Equal("C0001", .Grid1.Cell(1, 1).Text)
                       Assert.Equal("16.8", .Grid1.Cell(1, 6).Text)

                       PriceMaterial("C0001", "85")
                       .Grid1.Cell(1, 6).Text = "20"                ' 人工 16.8 → 20 工日 in the analysis
                       Assert.Equal("1700.00", .Grid3.Cell(1, 6).Text)
                       Assert.StartsWith("1700,", .GridM.Cell(5, 27).Text)
                       Assert.StartsWith("C0001,16.8,20,", .GridM.Cell(5, 31).Text)
                       Assert.Equal("17.00", .GridM.Cell(5, 15).Text)   ' 1700 / 100m3 × 单价优化系数 1, before any 重新计算
                       .Grid1.Cell(1, 6).Text = "16.8"
                       Assert.StartsWith("1428,", .GridM.Cell(5, 27).Text)
                       Dim was = garvidor.XTGZMS
                       garvidor.XTGZMS = 4                           ' mode 4: each 主要材料费 row (type 26) charges its % of the direct cost
                       FCLK.GRID1.AddItem("", True)
                       FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 1).Text = "C0040"
                       FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 2).Text = "主要材料费"
                       .Grid1.AddItem("C0040", True)
                       .Grid1.AddItem("C0040", True)
                       For r = .Grid1.Rows - 2 To .Grid1.Rows - 1
                           .Grid1.Cell(r, 6).SetFocus() : .Grid1.Cell(r, 6).Text = "1"
                           .Grid1.Cell(r, 7).SetFocus() : .Grid1.Cell(r, 7).Text = "10"
                       Next
                       garvidor.XTGZMS = was
                       Assert.Equal("1713.60", .Grid3.Cell(1, 6).Text)   ' 1428 + 10% + 10%
                   End With
               End Sub)
    End Sub

    ''' <summary>J8: an applied quota reopened in 套取定额 and confirmed keeps its 章节 (column 33).</summary>
    <Fact>
    Public Sub J8_ReopenedQuotaKeepsItsChapter()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       DoubleClick(.TreeView2, .TreeView2.Nodes(0))   ' 10001
                       Assert.Equal("1-1", .GridM.Cell(5, 33).Text)
                       .GridM.Cell(5, 6).SetFocus()
                       UI.Answers.Enqueue(Sub(f) CType(f, F_TQDE).Button9.PerformClick())   ' 确定
                       m.ToolStripButton22.PerformButtonClick()          ' 套取定额 on the quota row
                       Assert.Equal("10001|1-1", .GridM.Cell(5, 5).Text & "|" & .GridM.Cell(5, 33).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' J8/J18: 40001's concrete C0201 is a material of the library (class 50, priced and counted as 机械), and its water
    ''' is priced with the project's 材料下浮: a price set in the pane reaches the bill on 重新计算.
    ''' </summary>
    <Fact>
    Public Sub J8_ConcreteQuotaAppliesAndItsMaterialsArePricedOnRecalculate()
        UI.Messages.Clear()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim shown As New List(Of String)
        UI.Run(Sub()
                   Assert.Equal("材料下浮|1", m.Label33.Text & "|" & m.TextBox20.Text)
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(5, 6).SetFocus()                 ' 普通混凝土
                       .TextBox6.Text = "混凝土"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       m.CheckBox2.Checked = True                   ' 套定额时带出工作内容: the resource pickers
                       ZJCL("C0201", "浙江水利建筑")                   ' C0201 among the project's materials, as an earlier 40001 leaves it
                       For i = 1 To 3
                           UI.Answers.Enqueue(Sub(f)
                                                  shown.Add(f.GetType().Name)
                                                  f.Close()
                                              End Sub)
                       Next
                       DoubleClick(.TreeView2, .TreeView2.Nodes(0))   ' 40001
                       m.CheckBox2.Checked = False
                       Assert.Equal({"F_FLXZ", "F_HNTSJXZ", "F_CLXZXT"}, shown)   ' 费率选择, then C0201's 混凝土 pickers
                       .GridM.Cell(6, 24).Text = "不计费"
                       Assert.Equal("C0201|混凝土C20|m3", .Grid1.Cell(2, 1).Text & "|" & .Grid1.Cell(2, 2).Text & "|" & .Grid1.Cell(2, 3).Text)
                       PriceMaterial("C0001", "85")
                       With FCLK.GRID1
                           For r = 1 To .Rows - 1
                               If .Cell(r, 1).Text = "C0120" Then .Cell(r, GRID_COL("含税价")).Text = "5.15"
                           Next
                       End With
                       m.ToolStripButton12.PerformClick()
                       For Each f In Application.OpenForms.OfType(Of 材料反查定额)().ToArray()
                           f.Close()
                       Next
                       ' Per 100m3: 人工 128.5 × 85, 材料 水 0.5 × 5, 机械 混凝土 103 × 230 + 搅拌机 18.9 × 199.6.
                       Assert.StartsWith("10922.5,2.5,27462.44,", .GridM.Cell(6, 27).Text)
                       Assert.Equal("383.87", .GridM.Cell(5, 15).Text)
                   End With
               End Sub)
        Assert.DoesNotContain(UI.Messages, Function(x) x.Contains("C0201"))
    End Sub

    ''' <summary>J8: the analysis toolbar's 增加 opens the picker on 所有材料; a material picked there joins the quota.</summary>
    <Fact>
    Public Sub J8_AnalysisAddPicksAMaterialIntoTheQuota()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim shown As String = Nothing
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       DoubleClick(.TreeView2, .TreeView2.Nodes(0))   ' 10001
                       ZJCL("C0120", "浙江水利建筑")                   ' 水 among the project's materials
                       UI.Answers.Enqueue(Sub(f)
                                              Dim c = CType(f, CLXZ)
                                              shown = c.TreeView1.SelectedNode?.Text & "|" & c.Grid1.Visible
                                              Dim r = Enumerable.Range(1, c.Grid1.Rows - 1).First(Function(x) c.Grid1.Cell(x, 1).Text = "C0120")
                                              c.Grid1.Cell(r, 2).SetFocus()
                                              c.DC(c.Grid1, EventArgs.Empty)   ' double-click
                                          End Sub)
                       Dim add = .TabStrip1.Items.Cast(Of ToolStripItem)().First(Function(x) x.Text.Trim() = "增加")
                       GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(.TabStrip1, {New ToolStripItemClickedEventArgs(add)})
                       Assert.Equal("所有材料|True", shown)
                       Assert.Contains(",C0120,", .GridM.Cell(5, 31).Text)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub J9_QuantityFormulaReferencesAnotherRow()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD.GridM
                       .Cell(5, 12).SetFocus()                      ' 普通混凝土, 200 m3
                       FXMQD.HSJSMI.PerformClick()                  ' 计算式
                       Dim sx = garvidor.My.MyProject.Forms.F_SXBDS
                       sx.TextBox1.Text = "<行4,工程量>*0.2+10"
                       Assert.Equal("210", sx.Label4.Text)
                       sx.Button1.PerformClick()                    ' 确定
                       Assert.Equal(210.0, .Cell(5, 12).DoubleValue)
                       Assert.StartsWith("<" & .Cell(4, 2).Tag & ",12>*0.2+10┆2┊", .Cell(5, 38).Text)
                       FXMQD.HSJSMI.PerformClick()                  ' the RGF keyword: the saved value is the one the preview shows
                       sx = garvidor.My.MyProject.Forms.F_SXBDS
                       sx.TextBox1.Text = "RGF*0+12"
                       Assert.Equal("12", sx.Label4.Text)
                       sx.Button1.PerformClick()
                       Assert.Equal(12.0, .Cell(5, 12).DoubleValue)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub J9_DesignExpansionFactorFallsAsQuantityGrows()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   FXMQD.GridM.Cell(5, 12).SetFocus()                ' 普通混凝土
                   Dim k As String = Nothing
                   UI.Answers.Enqueue(Sub(f)
                                          Dim g = CType(f, GSGCLBDS)
                                          g.ComboBox3.Text = "永久建筑物" : g.ComboBox1.Text = "可行性研究"
                                          g.ComboBox2.Text = "混凝土10-20万m3"
                                          g.TextBox1.Text = "120000"              ' 1.10 at 10万 down to 1.03 at 20万
                                          k = g.TextBox3.Text
                                          g.Button1.PerformClick()
                                      End Sub)
                   FXMQD.ToolStripMenuItem56.PerformClick()           ' 概算工程量数学表达式
                   Assert.Equal("1.09", k)
                   Assert.Equal(130800.0, FXMQD.GridM.Cell(5, 12).DoubleValue)
               End Sub)
    End Sub

    <Fact>
    Public Sub J8_ConcretePickerBuildsMixFromLibraryTriples()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   Dim before = FHNTK.BG_HNT.Rows
                   UI.Answers.Enqueue(Sub(f)
                                          Dim d = CType(f, F_HNTSJXZ)
                                          d.TabControl1.SelectedIndex = 1     ' 数据库内
                                          d.TreeView1.SelectedNode = d.TreeView1.Nodes(0).Nodes(0)
                                          d.Button2.PerformClick()            ' 确定: mix from 混凝土库 through F_HNTZJ
                                      End Sub)
                   garvidor.My.MyProject.Forms.F_HNTSJXZ.LX = "混凝土"       ' as DEJZCLXZ.dejzcl opens it
                   garvidor.My.MyProject.Forms.F_HNTSJXZ.ShowDialog()
                   With FHNTK.BG_HNT
                       Assert.Equal(before + 1, .Rows)
                       Assert.Equal({"纯混凝土", "C20", "42.5", "二级配"}, {.Cell(.Rows - 1, 3).Text, .Cell(.Rows - 1, 4).Text, .Cell(.Rows - 1, 5).Text, .Cell(.Rows - 1, 6).Text})
                       Dim mix = .Cell(.Rows - 1, 12).Text.Split(","c)
                       Assert.Equal(12, mix.Length)                        ' code, quantity, coefficient × 4
                       Assert.Equal({"C0130", "0.289", "C0131", "0.49", "C0120", "0.15"}, {mix(0), mix(1), mix(3), mix(4), mix(9), mix(10)})
                   End With
               End Sub)
    End Sub

    ''' <summary>J8: 确定 in the machine picker (F_JXBZ, as DEJZCLXZ.dejzcl opens it) with nothing ticked keeps the quota's row.</summary>
    <Fact>
    Public Sub J8_MachinePickerWithNothingTickedKeepsTheRow()
        UI.OpenSample()
        UI.Main()
        UI.Run(Sub()
                   Dim tq = garvidor.My.MyProject.Forms.F_TQDE
                   tq.Grid1.Rows = 1
                   tq.Grid1.AddItem("C0001", True)
                   tq.Grid1.AddItem("J1001", True)
                   tq.Grid1.Cell(2, 1).SetFocus()
                   UI.Answers.Enqueue(Sub(f) CType(f, F_JXBZ).Button2.PerformClick())   ' 确定
                   garvidor.My.MyProject.Forms.F_JXBZ.LX = "拖轮"
                   garvidor.My.MyProject.Forms.F_JXBZ.de = "浙江水利建筑"
                   garvidor.My.MyProject.Forms.F_JXBZ.ShowDialog()
                   Dim rows = tq.Grid1.Rows & "|" & tq.Grid1.Cell(2, 1).Text
                   tq.Dispose()
                   Assert.Equal("3|J1001", rows)
               End Sub)
    End Sub

    <Fact>
    Public Sub J8_InterpolatedQuotaThroughTheQuotaDialog()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim seen As New List(Of String)
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   FXMQD.GridM.Cell(5, 6).SetFocus()                ' 普通混凝土, no quota yet
                   UI.Answers.Enqueue(Sub(f)
                                          Dim tq = CType(f, F_TQDE)
                                          WhenOpen(Function(x) TypeOf x Is F_DEXZ, Sub(x) PickTwoForInterpolation(CType(x, F_DEXZ), seen))
                                          tq.Button2.PerformClick()                ' 选择定额
                                          seen.Add(tq.TextBox1.Text)
                                          tq.Button9.PerformClick()                ' 确定
                                      End Sub)
                   m.ToolStripButton22.PerformButtonClick()          ' 套取定额
                   Assert.Equal({"请查看abc值输入是否正确", "C0001=21.1", "C0010=5", "10001调"}, seen)
                   With FXMQD.GridM
                       Assert.Equal("普通混凝土", .Cell(5, 6).Text)
                       Assert.Equal("10001", .Cell(6, 5).Text)
                       Assert.StartsWith("C0001,,21.1,1,1,C0010,,5,1,1", .Cell(6, 31).Text)
                   End With
               End Sub)
    End Sub

    ''' <summary>In 选择定额: finds 土方, takes both quotas, 内插 between them (b = 1, c = 2, a = 1.5), 确定.</summary>
    Private Shared Sub PickTwoForInterpolation(ByVal dx As F_DEXZ, ByVal seen As List(Of String))
        dx.TextBox1.Text = "土方"
        dx.Button1.PerformClick()                                  ' 查询
        For Each n As TreeNode In dx.TreeView1.Nodes(0).Nodes
            DoubleClick(dx.TreeView1, n)
        Next
        WhenOpen(Function(y) TypeOf y Is F_DENC, Sub(y)
                                                     Dim nc = CType(y, F_DENC)
                                                     WhenOpen(Function(z) UI.MessageText(z) IsNot Nothing, Sub(z)
                                                                                                               seen.Add(UI.MessageText(z))
                                                                                                               z.Close()
                                                                                                           End Sub)
                                                     nc.Button2.PerformClick()      ' 计算 before a, b, c are given
                                                     nc.TextBox1.Text = "1.5" : nc.TextBox2.Text = "1" : nc.TextBox3.Text = "2"
                                                     nc.Button2.PerformClick()
                                                     For r = 1 To nc.Grid1.Rows - 1
                                                         If nc.Grid1.Cell(r, 0).Text <> "" Then seen.Add(nc.Grid1.Cell(r, 0).Text & "=" & nc.Grid1.Cell(r, 5).Text)
                                                     Next
                                                     nc.Button1.PerformClick()      ' 确定
                                                 End Sub)
        dx.Button3.PerformClick()                                  ' 内插
    End Sub

    <Fact>
    Public Sub J9_ReferencedUnitPrice_BlocksQuotaUntilCancelled()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD.GridM
                       .Cell(3, 15).Text = "12.5"                    ' 场地平整 单价
                       .Cell(5, 6).SetFocus()
                       FXMQD.ToolStripMenuItemyy.PerformClick()      ' 引用单价
                       Dim yy = garvidor.My.MyProject.Forms.YYDJCT
                       Dim src = Enumerable.Range(1, yy.Grid1.Rows - 1).First(Function(r) yy.Grid1.Cell(r, 0).Text = "3")
                       Assert.Equal("12.5", yy.Grid1.Cell(src, 5).Text)
                       yy.Grid1.Cell(src, 2).SetFocus()
                       yy.Button1.PerformClick()                     ' 引用
                       Assert.Equal({"引用单价", "12.5", .Cell(3, 2).Tag}, {.Cell(5, 23).Text, .Cell(5, 15).Text, .Cell(5, 15).Tag})

                       UI.Messages.Clear()
                       m.ToolStripButton22.PerformButtonClick()       ' 套取定额 is refused on it
                       .Cell(2, 6).SetFocus()
                       FXMQD.ToolStripMenuItemyy.PerformClick()      ' a row with children may not reference
                       Assert.Equal({"当前行引用了单价，不能套定额。请取消引用后再套取。", "当前清单包含子节点，不允许引用单价"}, UI.Messages)
                       Assert.Equal(10, .Rows)

                       .Cell(5, 6).SetFocus()
                       FXMQD.ToolStripMenuItemqxyy.PerformClick()    ' 取消引用
                       Assert.Equal({"", ""}, {.Cell(5, 23).Text, .Cell(5, 15).Text})
                   End With
               End Sub)
    End Sub

    ''' <summary>
    ''' J9 takeoff links: a quantity made in 表格算量 is linked into a bill row (从算量插件引用工程量) and shows ticked when
    ''' that quantity is double-clicked; 从算量插件导入 brings it in under 建筑工程 as a row with its name.
    ''' </summary>
    <Fact>
    Public Sub J9_TakeoffQuantityLinksIntoTheBill()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim ticked = ""
        UI.Run(Sub()
                   m.TabControl3.SelectTab(6)
                   m.TabStripButton10.PerformClick()              ' 表格算量
                   m.ToolStripButton9.PerformClick()              ' 添加行
                   Dim g = FSL.Grid1
                   Dim col = Function(h As String) Enumerable.Range(1, g.Cols - 1).First(Function(c) g.Cell(0, c).Text = h)
                   g.Cell(1, col("名称")).Text = "基坑开挖" : g.Cell(1, col("单位")).Text = "m3" : g.Cell(1, col("计算式")).Text = "10*5*2"
                   g.Cell(1, col("计算式")).SetFocus() : g.Cell(1, col("结果")).SetFocus()
                   m.TabControl3.SelectTab(3)
                   FXMQD.GridM.Cell(4, 12).SetFocus()              ' 一般土方开挖
               End Sub)
        UI.Answers.Enqueue(Sub(f)
                               CType(f, F_SLCJYY).Grid1.Cell(1, 6).Text = "1"
                               CType(f, F_SLCJYY).Button1.PerformClick()
                           End Sub)
        UI.Run(Sub() FXMQD.从算量插件引用工程量ToolStripMenuItem.PerformClick())
        UI.Answers.Enqueue(Sub(f)
                               CType(f, LOADSLCJ).Grid1.Cell(1, 1).Text = "1"
                               CType(f, LOADSLCJ).Button1.PerformClick()
                           End Sub)
        UI.Run(Sub()
                   FXMQD.GridM.Cell(2, 6).SetFocus()               ' 建筑工程
                   FXMQD.ToolStripMenuItem5.PerformClick()        ' 从算量插件导入
               End Sub)
        UI.Answers.Enqueue(Sub(f)
                               If TypeOf f Is F_SLCJYY Then ticked = CType(f, F_SLCJYY).Grid1.Cell(1, 2).Text & ":" & CType(f, F_SLCJYY).Grid1.Cell(1, 6).Text
                               f.Close()
                           End Sub)
        UI.Run(Sub()
                   FXMQD.GridM.Cell(4, 12).SetFocus()
                   GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(FXMQD.GridM, {EventArgs.Empty})
               End Sub)
        UI.Answers.Clear()
        Assert.True(m.Enabled)
        With FXMQD.GridM
            Assert.Equal({"100", ",1"}, {.Cell(4, 12).Text, .Cell(4, 34).Tag})
            Assert.Equal("基坑开挖:1", ticked)
            Assert.Equal({"3", "基坑开挖", "m3", "100.00", ",1"}, {.Cell(6, 5).Tag, .Cell(6, 6).Text, .Cell(6, 10).Text, .Cell(6, 12).Text, .Cell(6, 34).Tag})
        End With
        UI.Run(Sub()
                   FXMQD.GridM.Cell(4, 12).SetFocus()
                   FXMQD.取消工程量引用ToolStripMenuItem.PerformClick()
                   Assert.Equal({"", ""}, {FXMQD.GridM.Cell(4, 12).Text, FXMQD.GridM.Cell(4, 34).Tag})
               End Sub)
    End Sub

    <Fact>
    Public Sub J9_PumpHeightAndDepthFactorsReachTheQuota()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       DoubleClick(.TreeView2, .TreeView2.Nodes(0))   ' 10001 under 一般土方开挖
                       Assert.Equal("10001", .GridM.Cell(5, 5).Text)
                       UI.Answers.Enqueue(Sub(f)
                                              Dim pg = CType(f, FPGWS)
                                              pg.Grid1.Cell(1, 2).Text = "10" : pg.Grid1.Cell(1, 3).Text = "1.02" : pg.Grid1.Cell(2, 2).Text = "15"
                                              pg.Grid2.Cell(1, 2).Text = "5" : pg.Grid2.Cell(1, 3).Text = "0.01" : pg.Grid2.Cell(2, 2).Text = "7"
                                              pg.Button1.PerformClick()           ' 1.02^5 + 0.01 × 2
                                          End Sub)
                       .ToolStripButton12.PerformClick()              ' 排高挖深
                       Assert.Equal("1.124", .Grid4.Cell(3, 2).Text)
                       Assert.EndsWith("─10,1.02,15─5,0.01,7", .GridM.Cell(5, 34).Text)
                       Assert.StartsWith("1,1.124,1.124,1.124,", .GridM.Cell(5, 26).Text)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub J8_QuotaFactorChosenOnApplyScalesLabour()
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.TabControl3.SelectTab(3)
                   With FXMQD
                       .GridM.Cell(4, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True
                       PickFee("土方工程")
                       UI.Answers.Enqueue(Sub(f)
                                              Dim xs = CType(f, DEXSSZ)                   ' 定额系数, from the library's DEH10002/A
                                              Assert.Equal({"含水率大于25%", "RG,*,1.1"}, {xs.Grid1.Cell(1, 4).Text, xs.Grid1.Cell(1, 3).Text})
                                              xs.Grid1.Cell(1, 1).Text = "1"
                                              xs.Button1.PerformClick()
                                          End Sub)
                       DoubleClick(.TreeView2, .TreeView2.Nodes(1))   ' 10002
                       Assert.Equal("10002|土方工程", .GridM.Cell(5, 5).Text & "|" & .GridM.Cell(5, 24).Text)
                       Assert.StartsWith("1,1.1,1,1,", .GridM.Cell(5, 26).Text)
                       Assert.StartsWith("1│含水率大于25%│RG,*,1.1─", .GridM.Cell(5, 34).Text)
                       Assert.Equal("1.1", .Grid4.Cell(3, 2).Text)    ' 人工系数 in the analysis
                       PriceMaterial("C0001", "85")
                       .Grid1.Cell(1, 6).Text = "20"
                       Assert.StartsWith("1870,", .GridM.Cell(5, 27).Text)   ' 85 × 20 × 1.1
                       .Grid7.Cell(1, 1).Text = "0"                  ' the factor unticked in the analysis
                       Assert.Equal("1", .Grid4.Cell(3, 2).Text)
                       Assert.StartsWith("1700,", .GridM.Cell(5, 27).Text)
                   End With
               End Sub)
    End Sub
End Class

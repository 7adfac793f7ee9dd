' J6 Edit the bill tree (FXMQD.GridM), J7 bill-item library.
Imports System.Drawing
Imports System.Windows.Forms

Public Class BillTests
    ''' <summary>Opens a fresh copy of the sample project and shows the 项目清单 tab.</summary>
    Private Shared Function OpenBill() As garvidor.FrmMAIN
        UI.OpenSample()
        Dim m = UI.Main()
        UI.Run(Sub() m.TabControl3.SelectTab(3))
        UI.Messages.Clear()
        Return m
    End Function

    ''' <summary>
    ''' The bill as the user sees it: tree level:名称 per row, hidden rows marked, and the level tag (what is saved)
    ''' where it differs from the tree.
    ''' </summary>
    Private Shared Function Shown() As String
        Dim s As New List(Of String)
        With garvidor.FXMQD.GridM
            For i = 1 To .Rows - 1
                Dim n = garvidor.m_Root.FindNode(i + 1)
                Dim lv = If(n Is Nothing, "-", CStr(n.Level))
                s.Add(lv & ":" & .Cell(i, 6).Text & If(.Row(i).Visible, "", "(hidden)") & If(.Cell(i, 5).Tag = lv, "", "!" & .Cell(i, 5).Tag))
            Next
        End With
        Return String.Join(",", s)
    End Function

    Private Shared Sub Focus(ByVal row As Integer)
        garvidor.FXMQD.GridM.Cell(row, 6).SetFocus()
    End Sub

    Private Shared Sub Answer(ByVal r As DialogResult)
        UI.Answers.Enqueue(Sub(f)
                               f.DialogResult = r
                               f.Close()
                           End Sub)
    End Sub

    ''' <summary>Answers a file dialog with a path typed into its file-name box.</summary>
    Private Shared Sub PickFile(ByVal path As String)
        UI.Answers.Enqueue(Sub(f)
                               f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = path
                               f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                           End Sub)
    End Sub

    ''' <summary>Raises a control's event as the user's click does (OnNodeMouseClick, OnClick ...).</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        c.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The sample's other sections, after 建筑工程's items.</summary>
    Private Const Zy As String = ",2:机电设备及安装工程,2:金属结构设备及安装工程,2:施工临时工程,2:独立费用"
    Private Const Sample As String = "1:分类分项工程,2:建筑工程,3:场地平整,3:一般土方开挖,3:普通混凝土" & Zy

    <Fact>
    Public Sub J6_ToolbarEditsTheBillTree()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Assert.Equal(Sample, Shown())
                   garvidor.FXMQD.GridM.Cell(3, 6).Tag = "计日工项目"
                   Focus(2) : m.ToolStripButton9.PerformClick()         ' 添加行: a child at the end of 建筑工程
                   garvidor.FXMQD.GridM.Cell(6, 6).Text = "钢筋制作"
                   Focus(6) : m.ToolStripButton15.PerformClick()        ' 上移
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整,3:一般土方开挖,3:钢筋制作,3:普通混凝土" & Zy, Shown())
                   Focus(4) : m.ToolStripButton26.PerformClick()        ' 降级
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整,4:一般土方开挖,3:钢筋制作,3:普通混凝土" & Zy, Shown())
                   Focus(3) : m.ToolStripButton24.PerformClick()        ' 升级 carries its child past the later siblings
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:钢筋制作,3:普通混凝土,2:场地平整,3:一般土方开挖" & Zy, Shown())
                   Focus(3) : m.ToolStripMenuItem37.PerformClick()      ' 插入行 above 钢筋制作
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:,3:钢筋制作,3:普通混凝土,2:场地平整,3:一般土方开挖" & Zy, Shown())
                   Focus(4) : Answer(DialogResult.Yes) : m.ToolStripButton10.PerformClick()   ' 删除行
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:,3:普通混凝土,2:场地平整,3:一般土方开挖" & Zy, Shown())
                   Assert.Contains("确认要删除当前行吗?", UI.Messages)
                   m.ToolStripButton40.PerformClick()                   ' 后退
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:,3:钢筋制作,3:普通混凝土,2:场地平整,3:一般土方开挖" & Zy, Shown())
                   Assert.Equal("计日工项目", garvidor.FXMQD.GridM.Cell(6, 6).Tag)   ' the undone grid keeps its column 6 tags
                   m.ToolStripButton41.PerformClick()                   ' 前进
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:,3:普通混凝土,2:场地平整,3:一般土方开挖" & Zy, Shown())
                   ' A node whose children were reordered keeps their order when it is moved itself.
                   Focus(5) : m.ToolStripButton9.PerformClick()
                   garvidor.FXMQD.GridM.Cell(7, 6).Text = "钢筋"
                   Focus(7) : m.ToolStripButton15.PerformClick()
                   Focus(7) : m.ToolStripButton9.PerformClick()
                   Focus(5) : m.ToolStripButton15.PerformClick()
                   Assert.Equal("1:分类分项工程,2:场地平整,3:钢筋,3:一般土方开挖,4:,2:建筑工程,3:,3:普通混凝土" & Zy, Shown())
                   ' 基础单价: 插入行 of 2 rows on a level-3 row puts both under its parent.
                   m.TabControl3.SelectTab(4)
                   With garvidor.FJCDJ.GridM
                       .Rows = 1
                       For Each lv In {"1", "2", "3"} : .AddItem("", True) : .Cell(.Rows - 1, 5).Tag = lv : Next
                       garvidor.JCDJTREE()
                       .Cell(3, 6).SetFocus()
                       UI.Answers.Enqueue(Sub(f)
                                              f.Controls.OfType(Of TextBox)().First().Text = "2"
                                              f.AcceptButton.PerformClick()
                                          End Sub)
                       m.irToolStripMenuItem.PerformClick()
                       Assert.Equal("1,2,3,3,3", String.Join(",", Enumerable.Range(1, .Rows - 1).Select(Function(r) garvidor.m_Tree2.FindNode(r + 1).Level)))
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub J7_LibraryItemGoesIntoTheBillAndSuggestsItsQuotas()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim k = garvidor.FXMQD
                   Focus(2) : m.ToolStripButton9.PerformClick()
                   k.ComboBox3.SelectedItem = "浙江水利建筑"
                   Assert.Equal({"土方开挖工程", "混凝土工程"}, k.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                   Dim item = k.TreeView1.Nodes(1).Nodes(0)
                   Raise(k.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 1, 0, 0))
                   Assert.Equal("500109001", k.Grid2.Cell(1, 3).Text)
                   For r = 1 To 6 : k.Grid2.Cell(r, 2).Text = "1" : Next      ' 选用: every part
                   Focus(6)
                   Raise(k.TreeView1, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 2, 0, 0))
                   ' 500109001001 is already in the bill, so the new item is numbered 002.
                   Assert.Equal("500109001002|普通混凝土|m3", k.GridM.Cell(6, 5).Text & "|" & k.GridM.Cell(6, 6).Text & "|" & k.GridM.Cell(6, 10).Text)
                   Assert.StartsWith("1.部位及类型", k.GridM.Cell(6, 7).Text)

                   Focus(4) : Raise(k.GridM, "OnClick", EventArgs.Empty)   ' 一般土方开挖 500101002001
                   Assert.Equal({"10001→人工挖一般土方 Ⅰ～Ⅱ类土", "10002→人工挖一般土方 Ⅲ类土"}, k.TreeView4.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                   Raise(k.TreeView4, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(k.TreeView4.Nodes(0), MouseButtons.Left, 2, 0, 0))
                   Assert.Equal("4:10001|浙江水利建筑", k.GridM.Cell(5, 5).Tag & ":" & k.GridM.Cell(5, 5).Text & "|" & k.GridM.Cell(5, 23).Text)
               End Sub)
    End Sub

    ''' <summary>J7: each library the 清单库 combo offers shows its headings and items; a shipped item's bill row suggests its quotas.</summary>
    <Fact>
    Public Sub J7_EachLibraryShowsItsItems()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim k = garvidor.FXMQD
                   Dim seen As New List(Of String)
                   For Each qdk As String In k.ComboBox3.Items.Cast(Of String).ToArray()
                       k.ComboBox3.SelectedItem = qdk
                       seen.Add(qdk & ":" & String.Join(",", k.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & "[" & String.Join("/", n.Nodes.Cast(Of TreeNode).Select(Function(c) c.Text)) & "]")))
                   Next
                   Assert.Equal({"浙江水利建筑:土方开挖工程[场地平整/一般土方开挖],混凝土工程[普通混凝土]",
                                 "浙江水利安装:机电设备安装工程[水轮机设备安装],金属结构设备安装工程[闸门设备安装]",
                                 "部颁水利建筑:土方开挖工程[沟槽土方开挖],混凝土工程[普通混凝土]",
                                 "部颁水利安装:机电设备安装工程[发电机设备安装],金属结构设备安装工程[卷扬式启闭机设备安装]"}, seen)
                   Focus(5) : Raise(k.GridM, "OnClick", EventArgs.Empty)   ' 普通混凝土 500109001001
                   Assert.Equal({"40001→C20混凝土 墙"}, k.TreeView4.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                   ' An install item's suggestion applies its quota from the 浙江水利安装 quota library.
                   k.ComboBox3.SelectedItem = "浙江水利安装"
                   Focus(2) : m.ToolStripButton9.PerformClick()
                   Dim item = k.TreeView1.Nodes(0).Nodes(0)                 ' 水轮机设备安装
                   Raise(k.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 1, 0, 0))
                   Focus(6) : Raise(k.TreeView1, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 2, 0, 0))
                   Focus(6) : Raise(k.GridM, "OnClick", EventArgs.Empty)
                   Raise(k.TreeView4, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(k.TreeView4.Nodes(0), MouseButtons.Left, 2, 0, 0))
                   Assert.Equal("01001|混流式水轮机安装 转轮直径≤1m|台|浙江水利安装", String.Join("|", {5, 6, 10, 23}.Select(Function(c) k.GridM.Cell(7, c).Text)))
               End Sub)
    End Sub

    ''' <summary>查找 goes from hit to hit and starts again at the top after the last row, also when the last row was a hit.</summary>
    <Fact>
    Public Sub Find_WrapsAroundAfterAHitOnTheLastRow()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim hits As New List(Of Integer)
                   Focus(9) : m.ToolStripButton9.PerformClick()
                   garvidor.FXMQD.GridM.Cell(10, 6).Text = "土方回填"
                   m.ToolStripTextBox1.PerformClick()
                   m.ToolStripTextBox1.Text = "土"
                   For t = 1 To 3
                       m.ToolStripButton1.PerformClick()
                       hits.Add(garvidor.FXMQD.GridM.ActiveCell.Row)
                   Next
                   m.查找清单ToolStripMenuItem.PerformClick()
                   Dim f = garvidor.My.MyProject.Forms.F_QDCZ
                   f.TextBox1.Text = "土"
                   For t = 1 To 3
                       f.Button1.PerformClick()
                       hits.Add(garvidor.FXMQD.GridM.ActiveCell.Row)
                   Next
                   f.Close()
                   Assert.Equal({4, 5, 10, 4, 5, 10}, hits)
               End Sub)
    End Sub

    ''' <summary>The tree edits leave quota rows, price-referencing rows, system rows and the top rows as they are.</summary>
    <Fact>
    Public Sub TreeEdits_RefuseWhatTheRulesForbid()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   g.Cell(4, 23).Text = "浙江水利建筑"
                   Focus(4) : m.ToolStripButton9.PerformClick()
                   g.Cell(4, 23).Text = "引用单价"
                   Focus(4) : m.ToolStripButton9.PerformClick()
                   g.Cell(5, 22).Tag = "1"
                   Focus(5) : Answer(DialogResult.Yes) : m.ToolStripButton10.PerformClick()
                   Focus(3) : Answer(DialogResult.No) : m.ToolStripButton10.PerformClick()
                   Focus(2) : m.ToolStripButton24.PerformClick()      ' 升级 stops at level 2
                   Focus(3) : m.ToolStripButton15.PerformClick()      ' first child: nothing above it
                   Focus(3) : m.ToolStripButton26.PerformClick()      ' first child: no sibling to go under
                   Focus(1) : m.ToolStripMenuItem37.PerformClick()    ' nothing beside the top row
                   Focus(5) : m.ToolStripButton15.PerformClick()      ' a system row is not moved
                   Assert.Equal(Sample, Shown())
                   Assert.Equal({"当前行为定额行，不能插入子级行！", "当前行引用了单价，不能插入子级行！或者取消引用后再插入子节点。",
                                 "确认要删除当前行吗?", "当前节点为系统节点，不允许删除！", "确认要删除当前行吗?"}, UI.Messages)
               End Sub)
    End Sub

    ''' <summary>删除行 on the root 分类分项工程, a system row, keeps the whole bill.</summary>
    <Fact>
    Public Sub TreeEdits_TheRootRowIsNotDeleted()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Focus(1) : Answer(DialogResult.Yes) : m.ToolStripButton10.PerformClick()
                   Assert.Equal(Sample, Shown())
                   Assert.Contains("当前节点为系统节点，不允许删除！", UI.Messages)
               End Sub)
    End Sub

    ''' <summary>视图 folds the tree to a level and back, 配色方案 colours by level, and 显示列 hides columns.</summary>
    <Fact>
    Public Sub Views_FoldColourAndHideColumns()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   Focus(4) : m.ToolStripButton9.PerformClick()
                   g.Cell(5, 23).Text = "浙江水利建筑"
                   m.显示分部以上清单ToolStripMenuItem.PerformClick()
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整(hidden),3:一般土方开挖(hidden),4:(hidden),3:普通混凝土(hidden)" & Zy, Shown())
                   m.显示清单ToolStripMenuItem.PerformClick()
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整,3:一般土方开挖,4:(hidden),3:普通混凝土" & Zy, Shown())
                   m.只显示定额ToolStripMenuItem.PerformClick()
                   Assert.Equal("1:分类分项工程,2:建筑工程(hidden),3:场地平整(hidden),3:一般土方开挖(hidden),4:,3:普通混凝土(hidden),2:机电设备及安装工程(hidden),2:金属结构设备及安装工程(hidden),2:施工临时工程(hidden),2:独立费用(hidden)", Shown())
                   m.显示全部ToolStripMenuItem.PerformClick()
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整,3:一般土方开挖,4:,3:普通混凝土" & Zy, Shown())

                   m.ToolStripMenuItem26.PerformClick()                ' 分级方案: L1 for level 2, L2 for a level-3 row with children
                   Assert.Equal({-3355393, -1120086, Color.White.ToArgb()}, {g.Cell(2, 6).BackColor.ToArgb(), g.Cell(4, 6).BackColor.ToArgb(), g.Cell(5, 6).BackColor.ToArgb()})
                   m.ToolStripMenuItem24.PerformClick()                ' 经典方案 clears them
                   Assert.Equal("经典方案", garvidor.PSFA)
                   Assert.Equal(g.BackColor, g.Cell(2, 6).BackColor)

                   m.CheckedListBox1.SelectedIndex = 1
                   m.CheckedListBox1.SetItemChecked(0, False)
                   m.CheckedListBox1.SelectedIndex = 0                 ' 项目特征 off
                   Assert.False(g.Column(7).Visible)
                   m.CheckedListBox1.SetItemChecked(0, True)
                   m.CheckedListBox1.SelectedIndex = 1
                   Assert.True(g.Column(7).Visible)
               End Sub)
    End Sub

    ''' <summary>重排流水号 numbers the codes per 9-digit item, 填充序号 numbers the siblings from the first.</summary>
    <Fact>
    Public Sub Renumber_CodesAndSerials()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   g.Cell(3, 5).Text = "500101001001"
                   g.Cell(4, 5).Text = "500101001001"
                   g.Cell(5, 5).Text = "500109001007"
                   m.ToolStripMenuItem79.PerformClick()                   ' 重排流水号
                   Assert.Equal({"500101001001", "500101001002", "500109001001"}, {g.Cell(3, 5).Text, g.Cell(4, 5).Text, g.Cell(5, 5).Text})
                   g.Cell(3, 3).Text = "1.3" : g.Cell(4, 3).Text = "" : g.Cell(5, 3).Text = "9"
                   Focus(3) : garvidor.FXMQD.ToolStripMenuItem51.PerformClick()
                   Assert.Equal({"1.3", "1.4", "1.5"}, {g.Cell(3, 3).Text, g.Cell(4, 3).Text, g.Cell(5, 3).Text})
                   g.Cell(3, 3).Text = "(2)"
                   Focus(4) : garvidor.FXMQD.ToolStripMenuItem51.PerformClick()
                   Assert.Equal({"(2)", "(3)", "(4)"}, {g.Cell(3, 3).Text, g.Cell(4, 3).Text, g.Cell(5, 3).Text})
               End Sub)
    End Sub

    ''' <summary>标记 on a serial puts the star before it and still shows the serial.</summary>
    <Fact>
    Public Sub Mark_ShowsTheStarAndTheSerial()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   g.Cell(3, 3).Text = "1.3"
                   g.Cell(3, 3).SetFocus() : garvidor.FXMQD.ToolStripMenuItem6.PerformClick()
                   Focus(4)
                   Dim rc = CType(g.GetType().GetMethod("CellRect", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {3, 3}), Rectangle)
                   Using bmp As New Bitmap(g.Width, g.Height), gr = Graphics.FromImage(bmp)
                       Raise(g, "OnPaint", New PaintEventArgs(gr, New Rectangle(0, 0, g.Width, g.Height)))
                       Dim ink = 0
                       For x = rc.Left + 18 To rc.Right - 2
                           For y = rc.Top + 1 To rc.Bottom - 2
                               If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then ink += 1
                           Next
                       Next
                       Assert.True(ink > 0)
                   End Using
               End Sub)
    End Sub

    ''' <summary>块导出 writes a node with its subtree; 块导入 puts it back at a blank row with its levels.</summary>
    <Fact>
    Public Sub BlockFile_ExportThenImport()
        Dim m = OpenBill()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-" & Guid.NewGuid().ToString("N") & ".擎洲水利智能块")
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   g.Range(2, 6, 2, 6).SelectCells()
                   PickFile(file) : garvidor.FXMQD.ToolStripMenuItem22.PerformClick()
                   Assert.True(IO.File.Exists(file))
                   Focus(2) : m.ToolStripMenuItem38.PerformClick()     ' 添加同级: a blank level-2 row after 建筑工程
                   Focus(6) : PickFile(file) : garvidor.FXMQD.ToolStripMenuItem25.PerformClick()
                   Assert.Equal("1:分类分项工程,2:建筑工程,3:场地平整,3:一般土方开挖,3:普通混凝土,2:建筑工程,3:场地平整,3:一般土方开挖,3:普通混凝土" & Zy, Shown())
                   Assert.Equal("500109001001|200", g.Cell(9, 5).Text & "|" & g.Cell(9, 12).Text)
               End Sub)
        IO.File.Delete(file)
    End Sub

    ''' <summary>锁定单元格 locks the selection and records its row's code; 解锁单元格 undoes both.</summary>
    <Fact>
    Public Sub LockCells_LockAndUnlock()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim g = garvidor.FXMQD.GridM
                   g.Cell(4, 25).Text = "A01"
                   g.Range(4, 12, 4, 12).SelectCells()
                   m.ToolStripMenuItem12.PerformClick()
                   m.ToolStripMenuItem12.PerformClick()
                   Assert.True(g.Cell(4, 12).Locked)
                   Dim entries = Function() Enumerable.Range(1, m.Grid5.Rows - 1).Count(Function(r) m.Grid5.Cell(r, 1).Text = "(A01,12)")
                   Assert.Equal(1, entries())
                   m.ToolStripMenuItem20.PerformClick()
                   Assert.False(g.Cell(4, 12).Locked)
                   Assert.Equal(0, entries())
               End Sub)
    End Sub
    ''' <summary>Only the ticked (选用) parts of a library item are written; on 基础单价 the item goes in as code, name with features, unit.</summary>
    <Fact>
    Public Sub LibraryItem_FollowsTheTicksAndTheTab()
        Dim m = OpenBill()
        UI.Run(Sub()
                   Dim k = garvidor.FXMQD
                   Focus(2) : m.ToolStripButton9.PerformClick()
                   k.ComboBox3.SelectedItem = "浙江水利建筑"
                   Dim item = k.TreeView1.Nodes(0).Nodes(0)
                   Raise(k.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 1, 0, 0))
                   k.Grid2.Cell(3, 2).Text = "" : k.Grid2.Cell(4, 2).Text = ""
                   Focus(6) : Raise(k.TreeView1, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 2, 0, 0))
                   Assert.Equal("500101001002|场地平整||", String.Join("|", {5, 6, 7, 10}.Select(Function(c) k.GridM.Cell(6, c).Text)))
                   k.Grid2.Cell(3, 2).Text = "1" : k.Grid2.Cell(4, 2).Text = "1"

                   ' 基础单价 (FJCDJ, tab 4) with one row, its tree built as a project's is.
                   m.TabControl3.SelectTab(4)
                   Dim j = garvidor.FJCDJ
                   j.GridM.Rows = 1 : j.GridM.AddItem("", True) : j.GridM.Cell(1, 5).Tag = "1" : garvidor.JCDJTREE()
                   j.ComboBox3.SelectedItem = "浙江水利建筑"
                   item = j.TreeView1.Nodes(1).Nodes(0)
                   Raise(j.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 1, 0, 0))
                   j.GridM.Cell(1, 6).SetFocus()
                   Raise(j.TreeView1, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(item, MouseButtons.Left, 2, 0, 0))
                   Assert.Equal("500109001001|普通混凝土" & vbLf & "1.部位及类型" & vbLf & "2.强度等级|m3", String.Join("|", {5, 6, 10}.Select(Function(c) j.GridM.Cell(1, c).Text)))
               End Sub)
    End Sub
End Class

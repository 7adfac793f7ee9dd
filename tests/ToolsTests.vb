' J29 库的编辑: 定额库维护 (F_DEBJXT, F_DEBJCLJX), 机械库维护 (F_JXSJBJXT), 编辑换算库 (ZDEHSK), 报表模板 (CGMB), each on a
' copy of the shipped library. J30 工具和设置: 人民币大小写 (F_DXXZH through DX.DaXie), 土石方状态转换系数表, Excel合并,
' 软件地区, 风格, 主窗体显示列设置, 开发设置, 关于, 软件注册 (always refuses), the update check (更新=0: nothing goes out).
Imports System.Windows.Forms

Public Class ToolsTests
    <Fact>
    Public Sub DaXie_WritesYuanJiaoFenInCapitals()
        Dim dx As New DX()
        Assert.Equal("壹仟贰佰叁拾肆元伍角整", dx.DaXie(1234.5))
        Assert.Equal("壹仟贰佰叁拾肆元整", dx.DaXie(1234))
        Assert.Equal("叁元零伍分", dx.DaXie(3.05))
        Assert.Equal("零元整", dx.DaXie(0))
    End Sub

    ''' <summary>J29: 定额库维护 on a copy: 10001 gets 水泥 found through 查找材料/机械, 修改保存, and reads back so.</summary>
    <Fact>
    Public Sub DEBJXT_SavesAQuotaWithAPickedMaterialToTheLibraryCopy()
        Dim m = UI.Main()
        Dim ship = IO.File.ReadAllBytes(IO.Path.Combine(Application.StartupPath, "定额库", "浙江水利建筑.xdh"))
        Dim seen = "", after = ""
        Using k As New LibCopy()
            Dlg(Of F_DEBJXT)(Sub() m.定额库维护ToolStripMenuItem.PerformClick(),
                             Sub(d)
                                 d.ComboBox1.Text = "浙江水利建筑"
                                 d.ComboBox2.Text = "10001"
                                 seen = d.TextBox1.Text & ":" & Rows(d.Grid1)
                                 d.Grid1.Cell(3, 1).SetFocus()
                                 d.Button6.PerformClick()
                                 Dim c = garvidor.My.MyProject.Forms.F_DEBJCLJX
                                 c.ComboBox1.Text = "浙江水利建筑"
                                 c.TextBox1.Text = "水泥"
                                 c.Button1.PerformClick()
                                 c.Grid1.Cell(1, 1).SetFocus()
                                 Raise(c.Grid1, "OnDoubleClick", EventArgs.Empty)
                                 Raise(d.Grid1, "OnClick", EventArgs.Empty)
                                 d.Grid1.Cell(3, 4).Text = "0.3"
                                 d.TextBox1.Text = "人工挖一般土方 加水泥"
                                 UI.Answers.Enqueue(AddressOf Ok)
                                 d.Button4.PerformClick()
                                 d.ComboBox2.Text = "10002"
                                 d.ComboBox2.Text = "10001"
                                 after = d.TextBox1.Text & ":" & Rows(d.Grid1)
                                 d.Button5.PerformClick()
                             End Sub)
        End Using
        Assert.Equal("人工挖一般土方 Ⅰ～Ⅱ类土:C0001|人工|工日|16.8;C0010|||5;|||", seen)
        Assert.Equal("人工挖一般土方 加水泥:C0001|人工|工日|16.8;C0010|||5;C0130|水泥42.5|t|0.3;|||", after)
        Assert.Contains("修改保存完毕", UI.Messages)
        Assert.Equal(ship, IO.File.ReadAllBytes(IO.Path.Combine(Application.StartupPath, "定额库", "浙江水利建筑.xdh")))
    End Sub

    ''' <summary>J29: 机械库维护 on a copy: 混凝土搅拌机's 基本折旧费 saved and read back; the other machine keeps its own.</summary>
    <Fact>
    Public Sub JXSJBJXT_SavesAMachinesCostsToTheLibraryCopy()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim seen = "", after = "", other = ""
        Using k As New LibCopy()
            Dlg(Of F_JXSJBJXT)(Sub() m.机械库维护ToolStripMenuItem.PerformClick(),
                               Sub(d)
                                   d.ComboBox2.Text = "浙江水利建筑"
                                   d.ComboBox1.SelectedIndex = 0
                                   seen = d.ComboBox1.Text & ":" & Values(d.Grid1)
                                   d.Grid1.Cell(4, 3).Text = "33.5"
                                   UI.Answers.Enqueue(AddressOf Ok)
                                   d.Button2.PerformClick()
                                   d.ComboBox1.SelectedIndex = 2
                                   other = Values(d.Grid1)
                                   d.ComboBox1.SelectedIndex = 0
                                   after = Values(d.Grid1)
                                   d.Button4.PerformClick()
                               End Sub)
        End Using
        Assert.Equal("J0101-混凝土搅拌机-0.4m3:混凝土搅拌机|0.4m3|台班|32.5|40.2|18.6|6.1|C0001=1.3|C0140=20", seen)
        Assert.Equal("混凝土搅拌机|0.4m3|台班|33.5|40.2|18.6|6.1|C0001=1.3|C0140=20", after)
        Assert.StartsWith("离心水泵|22kW|台班|", other)
        Assert.DoesNotContain("33.5", other)
    End Sub

    ''' <summary>J29: 机械库维护's 修改保存 and 删除 on a library that cannot be opened say so, not that they were done; such a rate book lists no machines.</summary>
    <Fact>
    Public Sub JXSJBJXT_SaysSoWhenTheLibraryCannotBeWritten()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim listed = -1
        Using k As New LibCopy()
            Dlg(Of F_JXSJBJXT)(Sub() m.机械库维护ToolStripMenuItem.PerformClick(),
                               Sub(d)
                                   d.ComboBox2.Text = "浙江水利建筑"
                                   d.ComboBox1.SelectedIndex = 0
                                   garvidor.DEStpath = k.Dir & "\gone\"           ' the library file is no longer there
                                   UI.Messages.Clear()
                                   UI.Answers.Enqueue(AddressOf Ok)
                                   d.Button2.PerformClick()
                                   UI.Answers.Enqueue(AddressOf Ok)
                                   d.Button5.PerformClick()
                                   d.ComboBox2.Text = "补充定额"                        ' a rate book that can't be opened lists nothing
                                   listed = d.ComboBox1.Items.Count
                                   d.Button4.PerformClick()
                               End Sub)
        End Using
        Assert.Equal({"修改保存失败！", "删除失败！"}, UI.Messages.Distinct())
        Assert.Equal(0, listed)
    End Sub

    ''' <summary>J29: 编辑换算库 on a copy of 浙江水利建筑.xml: a conversion added to 10002 is saved and shown again.</summary>
    <Fact>
    Public Sub ZDEHSK_SavesAConversionOfAQuota()
        Dim m = UI.Main()
        Dim xml = IO.Path.Combine(IO.Path.GetTempPath(), "tools-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "定额库", "浙江水利建筑", "浙江水利建筑.xml"), xml)
        Dim codes = "", had = "", after = "", again = ""
        Try
            Dlg(Of ZDEHSK)(Sub() m.编辑换算库ToolStripMenuItem.PerformClick(),
                           Sub(z)
                               UI.Answers.Enqueue(Pick(xml))
                               z.Button1.PerformClick()
                               codes = Rows(z.Grid1)
                               UI.Answers.Enqueue(Pick(xml))                          ' opened again: the list is not doubled
                               z.Button1.PerformClick()
                               again = Rows(z.Grid1)
                               z.Grid1.Cell(2, 1).SetFocus()
                               Raise(z.Grid1, "OnClick", EventArgs.Empty)
                               had = Rows(z.Grid2)                                   ' 10002 already has a conversion in the data
                               z.增加行ToolStripMenuItem.PerformClick()
                               Dim r = z.Grid2.Rows - 1
                               z.Grid2.Cell(r, 1).Text = "冻土"
                               z.Grid2.Cell(r, 2).Text = "1"
                               z.Grid2.Cell(r, 3).Text = "DE,*,1.2"
                               UI.Answers.Enqueue(AddressOf Ok)
                               z.Button2.PerformClick()
                               z.Grid1.Cell(1, 1).SetFocus()
                               Raise(z.Grid1, "OnClick", EventArgs.Empty)
                               z.Grid1.Cell(2, 1).SetFocus()
                               Raise(z.Grid1, "OnClick", EventArgs.Empty)
                               after = Rows(z.Grid2)
                               z.Close()
                           End Sub)
        Finally
            IO.File.Delete(xml)
        End Try
        Assert.Equal("DEH10001|||;DEH10002|||;DEH40001|||", codes)
        Assert.Equal(codes, again)
        Assert.Equal("含水率大于25%||RG,*,1.1|", had)
        Assert.Equal(had & ";冻土|1|DE,*,1.2|", after)
        Assert.Contains("保存完成！", UI.Messages)
    End Sub

    ''' <summary>J29: 报表模板编辑 (CGMB from the report pane) saves the edited template back to the file it opened.</summary>
    <Fact>
    Public Sub CGMB_SavesTheEditedReportTemplate()
        UI.Main()
        Dim lj = IO.Path.Combine(IO.Path.GetTempPath(), "tools-" & Guid.NewGuid().ToString("N") & ".flx")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "FLEXGRID", "浙江水利", "费率表.flx"), lj)
        Dim was = garvidor.MBLJ
        Try
            garvidor.MBLJ = lj
            Dlg(Of CGMB)(Sub() garvidor.FCGXT.ToolStripButton25.PerformClick(),
                         Sub(b)
                             b.Grid2.Cell(1, 1).SetFocus()
                             b.Grid2.Cell(1, 1).Text = "{XMMC}"
                             b.ToolStripButton6.PerformClick()
                             UI.Answers.Enqueue(AddressOf Ok)
                             b.保存SToolStripButton.PerformClick()
                             ' 新建 then 保存 asks for a path (cancelled here) instead of overwriting the opened file.
                             b.新建NToolStripButton.PerformClick()
                             UI.Answers.Enqueue(Sub(f) Top().Close())
                             b.保存SToolStripButton.PerformClick()
                             b.Close()
                         End Sub)
            Dim g As New FlexCell.Grid
            g.OpenFile(lj)
            Assert.Equal("{XMMC}", g.Cell(1, 1).Text)
            Assert.True(g.Cell(1, 1).Font.Bold)
            Assert.Equal("取费类别", g.Cell(0, 1).Text)
        Finally
            garvidor.MBLJ = was
            IO.File.Delete(lj)
        End Try
    End Sub

    ''' <summary>J30: 人民币大小写 as the menu opens it: the amount typed is written in capitals on key-up.</summary>
    <Fact>
    Public Sub DXXZH_WritesTheTypedAmountInCapitals()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.人民币大小写转换系数ToolStripMenuItem.PerformClick()
                   Dim d = garvidor.My.MyProject.Forms.F_DXXZH
                   Try
                       Assert.True(d.Visible)
                       d.TextBox1.Text = "20000.02"
                       Raise(d.TextBox1, "OnKeyUp", New KeyEventArgs(Keys.D2))
                       Assert.Equal("贰万元零贰分", d.TextBox2.Text)
                       d.TextBox1.Text = ""
                       Raise(d.TextBox1, "OnKeyUp", New KeyEventArgs(Keys.Back))
                       Assert.Equal("", d.TextBox2.Text)
                   Finally
                       d.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>J30: 土石方状态转换系数表, 关于, 软件注册 (refuses; the build stays as it was) and the update check (更新=0: only its status).</summary>
    <Fact>
    Public Sub SmallTools_TableAboutRegistrationAndUpdateCheck()
        Dim m = UI.Main()
        UI.Run(Sub()
                   m.土石方状态转换系数表ToolStripMenuItem.PerformClick()
                   Dim t = Application.OpenForms.OfType(Of F_TSFXSB)().Last()
                   Try
                       Assert.Equal("项目|自然方|松方|实方|码方", Line(t.Grid1, 0))
                       Assert.Equal("土方|1|1.33|0.85|", Line(t.Grid1, 1))
                       Assert.Equal("块石|1|1.75|1.43|1.67", Line(t.Grid1, 5))
                   Finally
                       t.Close()
                   End Try
                   Assert.Equal("没有设置检测更新", m.ToolStripStatusLabel9.Text)
               End Sub)
        Assert.Equal("0", New CLASS_DUINI().GetINI("软件设置", "更新", "", Application.StartupPath & "\软件设置.TXT"))
        Dim about = ""
        Dlg(Of AboutBox1)(Sub() m.关于本软件ToolStripMenuItem.PerformClick(),
                          Sub(a)
                              about = a.Text & "|" & a.LabelVersion.Text
                              a.OKButton.PerformClick()
                          End Sub)
        Assert.Matches("^关于 .+\|版本 \d+\.\d+\.\d+\.\d+$", about)
        Dim zcms = garvidor.ZCMS
        UI.Messages.Clear()
        Dlg(Of F_ZHUCHE)(Sub() m.软件注册ToolStripMenuItem.PerformClick(),
                         Sub(z)
                             UI.Answers.Enqueue(AddressOf Ok)
                             z.Button1.PerformClick()
                             z.Button2.PerformClick()
                         End Sub)
        Assert.Equal({"无法连接注册服务器，注册没有成功。"}, UI.Messages)
        Assert.Equal(zcms, garvidor.ZCMS)
    End Sub

    ''' <summary>J30: Excel合并 puts every sheet of the chosen workbooks, in order, into the one saved.</summary>
    <Fact>
    Public Sub EXCELJOIN_PutsTheSheetsOfTheChosenWorkbooksIntoOne()
        Dim m = UI.Main()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "tools-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim a = IO.Path.Combine(dir, "甲.xls"), b = IO.Path.Combine(dir, "乙.xls"), hb = IO.Path.Combine(dir, "合并.xls")
            Book(a, "清单", "土方开挖", 12.5)
            Book(b, "清单", "混凝土", 300)
            Dlg(Of EXCELJOIN)(Sub() m.ToolStripMenuItem29.PerformClick(),
                              Sub(j)
                                  UI.Answers.Enqueue(Pick(a))
                                  j.Button1.PerformClick()
                                  UI.Answers.Enqueue(Pick(b))
                                  j.Button1.PerformClick()
                                  UI.Answers.Enqueue(Pick(hb))
                                  UI.Answers.Enqueue(AddressOf Ok)
                                  j.Button3.PerformClick()
                                  j.Button4.PerformClick()
                              End Sub)
            Assert.Contains("合并完成！", UI.Messages)
            Using fs As New IO.FileStream(hb, IO.FileMode.Open, IO.FileAccess.Read)
                Dim wb = NPOI.SS.UserModel.WorkbookFactory.Create(fs)
                Assert.Equal(2, wb.NumberOfSheets)
                Assert.Equal("甲-清单", wb.GetSheetAt(0).SheetName)
                Assert.Equal("乙-清单", wb.GetSheetAt(1).SheetName)
                Assert.Equal("混凝土", wb.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue)
                Assert.Equal(300.0, wb.GetSheetAt(1).GetRow(0).GetCell(1).NumericCellValue)
                Assert.Equal("B1*2", wb.GetSheetAt(0).GetRow(0).GetCell(2).CellFormula)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>J30: 主窗体显示列设置 and 软件设置 show the settings tab, whose column list hides and shows the bill's columns;
    ''' 开发设置 writes the bill row's type tag; 软件地区 (offered in a 概算 project, GSYS = 1) sets the region.</summary>
    <Fact>
    Public Sub Settings_ColumnsDevelopmentTagAndRegion()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim rjdq = garvidor.RJDQ
        Dim mc = ""
        UI.Run(Sub()
                   m.TabControl3.SelectTab(0)
                   m.主窗体显示列设置ToolStripMenuItem.PerformClick()
                   Assert.Equal(7, m.TabControl3.SelectedIndex)
                   m.TabControl3.SelectTab(0)
                   m.软件设置ToolStripMenuItem.PerformClick()
                   Assert.Equal("软件设置", m.TabControl3.SelectedTab.Text)
                   With m.CheckedListBox1
                       Dim xs = .GetItemChecked(0)
                       For Each v In {Not xs, xs}
                           .SelectedIndex = 1
                           .SetItemChecked(0, v)
                           .SelectedIndex = 0
                           Assert.Equal(v, garvidor.FXMQD.GridM.Column(7).Visible)
                       Next
                   End With
                   m.TabControl3.SelectTab(3)
                   mc = garvidor.FXMQD.GridM.Cell(2, 6).Text
                   garvidor.FXMQD.GridM.Cell(2, 6).SetFocus()
               End Sub)
        Dim shown = ""
        Dlg(Of KFCDSZ)(Sub() garvidor.FXMQD.ToolStripMenuItem23.PerformClick(),
                       Sub(k)
                           shown = k.Label2.Text
                           k.TextBox1.Text = " 9 "
                           k.Button1.PerformClick()
                       End Sub)
        Assert.Equal("第2行：" & mc, shown)
        Assert.NotEqual("", mc)
        Assert.Equal("9", garvidor.FXMQD.GridM.Cell(2, 21).Tag)
        Try
            OpenBudget()
            garvidor.RJDQ = "通用"
            Dim was = ""
            Dlg(Of FRJDQ)(Sub() m.ToolStripMenuItem41.PerformClick(),
                          Sub(q)
                              was = q.RadioButton1.Checked & "|" & q.SplitContainer1.Panel2Collapsed
                              q.RadioButton2.Checked = True
                              q.Button2.PerformClick()
                          End Sub)
            Assert.Equal("True|True", was)
            Assert.Equal("义乌", garvidor.RJDQ)
        Finally
            garvidor.RJDQ = rjdq
            UI.OpenSample()
        End Try
    End Sub

    ''' <summary>J30: 软件地区 shown again after a showing in a GSYS = 0 project (the sample) shows a 概算 project's region
    ''' choices (one panel each time).</summary>
    <Fact>
    Public Sub Settings_RegionShownAgainAfterAGsys0Project()
        Dim m = UI.Main()
        Dim seen As New List(Of String)
        For Each open As Action In {Sub() UI.OpenSample(), AddressOf OpenBudget}
            open()
            Dlg(Of FRJDQ)(Sub() m.ToolStripMenuItem41.PerformClick(),
                          Sub(q)
                              seen.Add(q.SplitContainer1.Panel1Collapsed & "|" & q.SplitContainer1.Panel2Collapsed)
                              q.Button1.PerformClick()
                          End Sub)
        Next
        UI.OpenSample()
        Assert.Equal({"True|False", "False|True"}, seen)
    End Sub

    ''' <summary>A new project from the 概算 template (公式类别 1), copied as 新建工程 copies it and opened as 打开工程 opens it.</summary>
    Private Shared Sub OpenBudget()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-" & Guid.NewGuid().ToString("N") & ".qzp")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "SYSTEM", "[01]浙江水利", "新建工程", "概算工程.qzp"), path)
        UI.Run(Sub()
                   garvidor.Stpath = path
                   garvidor.dk.h()
               End Sub)
    End Sub

    ''' <summary>J30: 风格: a level's colour chosen in the colour dialog is saved to the scheme, which becomes the default.</summary>
    <Fact>
    Public Sub FGSZ_SavesTheChosenColourToTheScheme()
        Dim m = UI.Main()
        Dim fa = IO.Path.Combine(Application.StartupPath, "SETTING", "SYSTEM", "配色方案", "方案列表", "分级方案.xml")
        Dim mr = IO.Path.Combine(Application.StartupPath, "风格方案.TXT")
        Dim keep = {IO.File.ReadAllBytes(fa), IO.File.ReadAllBytes(mr)}
        Try
            Dim seen = ""
            Dlg(Of F_FGSZ)(Sub() m.ToolStripMenuItem87.PerformClick(),
                           Sub(g)
                               seen = g.ComboBox1.Text & "|" & Line(g.Grid1, 2) & "|" & g.Grid1.Cell(2, 4).BackColor.ToArgb
                               g.ColorDialog1.Color = Drawing.Color.FromArgb(255, 10, 20, 30)
                               UI.Answers.Enqueue(Sub(f) Top().DialogResult = DialogResult.OK)
                               ClickButton(g.Grid1, 2, 4)
                               g.Button2.PerformClick()
                               g.Button1.PerformClick()
                               g.Button3.PerformClick()
                           End Sub)
            Assert.Equal("分级方案|子分部|1|土方开挖工程||10|-1120086", seen)
            Dim x As New Xml.XmlDocument
            x.Load(fa)
            Assert.Equal(Drawing.Color.FromArgb(255, 10, 20, 30).ToArgb.ToString, x.DocumentElement.SelectSingleNode("L2").InnerText)
            Assert.Equal("-3355393", x.DocumentElement.SelectSingleNode("L1").InnerText)
            Assert.Equal("分级方案", New CLASS_DUINI().GetINI("选定的方案", "MC", "", mr))
        Finally
            IO.File.WriteAllBytes(fa, keep(0))
            IO.File.WriteAllBytes(mr, keep(1))
        End Try
    End Sub

    ''' <summary>
    ''' 机械库维护 (浙江, eight second-class pairs on rows 8 to 15): a machine shown after one with all eight pairs shows
    ''' only its own, so 修改保存 cannot write the other machine's eighth pair into it.
    ''' </summary>
    <Fact>
    Public Sub JXSJBJXT_ShowsNoPairLeftFromTheMachineBefore()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim seen = ""
        Using k As New LibCopy()
            Dlg(Of F_JXSJBJXT)(Sub() m.机械库维护ToolStripMenuItem.PerformClick(),
                               Sub(d)
                                   d.ComboBox2.Text = "浙江水利建筑"
                                   d.ComboBox1.SelectedIndex = 0
                                   For i = 0 To 7
                                       d.Grid1.Cell(8 + i, 2).Text = "C000" & (i + 1)
                                       d.Grid1.Cell(8 + i, 3).Text = CStr(i + 1)
                                   Next
                                   UI.Answers.Enqueue(AddressOf Ok)
                                   d.Button2.PerformClick()
                                   d.ComboBox1.SelectedIndex = 1
                                   UI.Answers.Enqueue(AddressOf Ok)
                                   d.Button2.PerformClick()
                                   d.ComboBox1.SelectedIndex = 0
                                   d.ComboBox1.SelectedIndex = 1
                                   seen = Values(d.Grid1)
                                   d.Button4.PerformClick()
                               End Sub)
        End Using
        Assert.Matches("^电动空压机\|9m3/min\|台班\|[^=]*\|C0001=1\|C0140=280$", seen)
    End Sub

    ''' <summary>风格: cancelling the colour dialog leaves the level's colour as it was.</summary>
    <Fact>
    Public Sub FGSZ_CancelledColourDialogChangesNothing()
        Dim m = UI.Main()
        Dim was = 0, now = 0
        Dlg(Of F_FGSZ)(Sub() m.ToolStripMenuItem87.PerformClick(),
                       Sub(g)
                           was = g.Grid1.Cell(3, 4).BackColor.ToArgb
                           g.ColorDialog1.Color = Drawing.Color.Black
                           UI.Answers.Enqueue(Sub(f) Top().DialogResult = DialogResult.Cancel)
                           ClickButton(g.Grid1, 3, 4)
                           now = g.Grid1.Cell(3, 4).BackColor.ToArgb
                           g.Close()
                       End Sub)
        Assert.Equal(-2167080, was)
        Assert.Equal(was, now)
    End Sub

    ''' <summary>Row r of the grid from column 1 on, joined by "|".</summary>
    Private Shared Function Line(ByVal g As FlexCell.Grid, ByVal r As Integer) As String
        Return String.Join("|", Enumerable.Range(1, g.Cols - 1).Select(Function(c) g.Cell(r, c).Text))
    End Function

    ''' <summary>Clicks the button of cell (r, c) as the mouse does.</summary>
    Private Shared Sub ClickButton(ByVal g As FlexCell.Grid, ByVal r As Integer, ByVal c As Integer)
        Dim rc = g.Cell(r, c).Bounds
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, rc.Right - 5, rc.Top + 5, 0))
        Raise(g, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, rc.Right - 5, rc.Top + 5, 0))
    End Sub

    ''' <summary>Writes a one-sheet workbook: name, value and a formula on its first row.</summary>
    Private Shared Sub Book(ByVal lj As String, ByVal sheet As String, ByVal mc As String, ByVal v As Double)
        Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim r = wb.CreateSheet(sheet).CreateRow(0)
        r.CreateCell(0).SetCellValue(mc)
        r.CreateCell(1).SetCellValue(v)
        r.CreateCell(2).SetCellFormula("B1*2")
        Using fs As New IO.FileStream(lj, IO.FileMode.Create)
            wb.Write(fs)
        End Using
    End Sub

    ''' <summary>The grid's rows from row 1 as code|name|unit|quantity.</summary>
    Private Shared Function Rows(ByVal g As FlexCell.Grid) As String
        Dim s As New List(Of String)
        For i = 1 To g.Rows - 1
            s.Add(g.Cell(i, 1).Text & "|" & g.Cell(i, 2).Text & "|" & g.Cell(i, 3).Text & "|" & If(g.Cols > 4, g.Cell(i, 4).Text, ""))
        Next
        Return String.Join(";", s)
    End Function

    ''' <summary>The machine editor's values (column 3), with the second-class codes (column 2) before theirs.</summary>
    Private Shared Function Values(ByVal g As FlexCell.Grid) As String
        Dim s As New List(Of String)
        For i = 1 To g.Rows - 1
            If g.Cell(i, 2).Text <> "" Then s.Add(g.Cell(i, 2).Text & "=" & g.Cell(i, 3).Text) Else If g.Cell(i, 3).Text <> "" Then s.Add(g.Cell(i, 3).Text)
        Next
        Return String.Join("|", s)
    End Function

    ''' <summary>
    ''' Opens a dialog through open (a menu item or button) and runs steps on it once it shows, inside its modal loop,
    ''' where the message boxes it opens can be answered; what the steps throw closes it and is thrown here.
    ''' </summary>
    Private Shared Sub Dlg(Of T As Form)(ByVal open As Action, ByVal steps As Action(Of T))
        Dim fault As Exception = Nothing
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Try
                                                        steps(DirectCast(f, T))
                                                    Catch ex As Exception
                                                        fault = ex
                                                        If Not f.IsDisposed Then f.Close()
                                                    End Try
                                                End Sub))
        UI.Run(open)
        If fault IsNot Nothing Then Throw New Exception(fault.Message, fault)
    End Sub

    ''' <summary>Raises a control's event as the user's action does (hm: its protected On… method).</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal hm As String, ByVal e As EventArgs)
        c.GetType().GetMethod(hm, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>The newest visible modal window (the harness hands an answer the first one, the dialog under it).</summary>
    Private Shared Function Top() As Form
        Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
    End Function

    ''' <summary>Answers OK to the message box a dialog opened over itself.</summary>
    Private Shared Sub Ok(ByVal f As Form)
        Dim g = Top()
        Dim t = If(g Is Nothing, Nothing, UI.MessageText(g))
        If t Is Nothing Then UI.Answers.Enqueue(AddressOf Ok) : Return
        UI.Messages.Add(t)
        g.DialogResult = DialogResult.OK
        g.Close()
    End Sub

    ''' <summary>Points DEStpath at a copy of the shipped quota libraries for the test's time.</summary>
    Private Class LibCopy
        Implements IDisposable
        Public ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tools-" & Guid.NewGuid().ToString("N"))
        Private ReadOnly was As String = garvidor.DEStpath
        Public Sub New()
            IO.Directory.CreateDirectory(Dir)
            For Each f In IO.Directory.GetFiles(IO.Path.Combine(Application.StartupPath, "定额库"), "*.xdh")
                IO.File.Copy(f, IO.Path.Combine(Dir, IO.Path.GetFileName(f)))
            Next
            garvidor.DEStpath = Dir & "\"
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            garvidor.DEStpath = was
            IO.Directory.Delete(Dir, True)
        End Sub
    End Class
End Class

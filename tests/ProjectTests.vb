' J2 新建工程 (F_KSCK), J3 打开工程 (DKGC, XMLupdate), J4 保存工程/另存/另存为模板/关闭时保存 (BCGC.baocun),
' J5 工程加密 (MMCT), 工程解锁 (UNLOCKED), 绑定加密狗号 (BDSH).
Imports System.Windows.Forms

Public Class ProjectTests
    Private Shared ReadOnly Module01 As String = IO.Path.Combine(Application.StartupPath, "SYSTEM", "[01]浙江水利")

    <Fact>
    Public Sub NewProject_CopiesTheTemplateAndOpensIt()
        Dim m = UI.Main()
        Dim path = UI.NewProject("[01]浙江水利", "新建工程.qzp")
        UI.Run(Sub()
                   Assert.Equal(path, garvidor.Stpath)
                   Assert.Equal(7, garvidor.FXMQD.GridM.Rows)
                   Assert.Equal("分类分项工程", garvidor.FXMQD.GridM.Cell(1, 6).Text)
                   Assert.Equal("garvidor-" & path, m.Text)
               End Sub)
        ' The new file is the template with its own 项目ID.
        Assert.NotEqual("", Node(path, "文件保存说明/项目ID").InnerText)
        Assert.Equal("", Node(IO.Path.Combine(Module01, "新建工程", "新建工程.qzp"), "文件保存说明/项目ID").InnerText)
    End Sub

    ''' <summary>
    ''' J2 in the 部颁水利 工作模式 (XTGZMS 2): its template opens with the mode's 费率表 and fee rows, a quota under a new
    ''' item is priced by 重新计算 (its quota dialog laid out for this mode, not the 浙江水利 project's opened before), and
    ''' 载入-措施费高值 loads the mode's set into the columns the calculation reads.
    ''' </summary>
    <Fact>
    Public Sub NewProject_Mode2TemplateRecalculatesWithItsFeeRates()
        Dim m = UI.Main()
        Dim path = UI.NewProject("[03]部颁水利")
        UI.Run(Sub()
                   Assert.Equal(path & "|2", garvidor.Stpath & "|" & garvidor.XTGZMS)
                   ' 其他直接费 2-5 (合计 6), 现场经费 7, 间接费 8, 利润 9.
                   With garvidor.FFLK.BG_FL
                       Assert.Equal("现场经费|土方工程|2|5.5|7", .Cell(1, 7).Text & "|" & .Cell(3, 1).Text & "|" & .Cell(3, 6).Text & "|" & .Cell(3, 8).Text & "|" & .Cell(3, 9).Text)
                   End With
                   For r = 1 To m.Grid8.Rows - 1
                       If m.Grid8.Cell(r, 3).Text = "GCSJ" Then m.Grid8.Cell(r, 2).Text = "9"
                   Next
                   m.TabControl3.SelectTab(3)
                   With garvidor.FXMQD
                       .GridM.Cell(2, 6).SetFocus() : m.ToolStripButton9.PerformClick()   ' 添加行 under 建筑工程
                       .GridM.Cell(3, 3).Text = "1" : .GridM.Cell(3, 6).Text = "一般土方开挖" : .GridM.Cell(3, 10).Text = "m3" : .GridM.Cell(3, 12).Text = "1000"
                       .GridM.Cell(3, 6).SetFocus()
                       .TextBox6.Text = "土方"
                       .Button1.PerformClick()
                       .CheckBox1.Checked = True                    ' 静默模式
                       m.CheckBox1.Checked = True                   ' 套定额后自动计算: the quota's own 取费类别
                       Raise(.TreeView2, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(0), MouseButtons.Left, 2, 0, 0))
                       .CheckBox1.Checked = False
                       m.CheckBox1.Checked = False
                       Assert.Equal("10001|土方工程", .GridM.Cell(4, 5).Text & "|" & .GridM.Cell(4, 24).Text)
                   End With
                   With garvidor.FCLK.GRID1
                       For r = 1 To .Rows - 1
                           If .Cell(r, 1).Text = "C0001" Then .Cell(r, 8).Text = "85"
                       Next
                   End With
                   ' 人工 1428 per 100m3: 其他直接费 2%, 间接费 5.5%, 利润 7% of the growing base, 税金 9% (GCSJ).
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal("17.92", garvidor.FXMQD.GridM.Cell(3, 15).Text)
                   Dim tv = garvidor.FFLK.TreeView1
                   Dim gz = tv.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = "载入-措施费高值")
                   Raise(tv, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(gz, MouseButtons.Left, 1, 0, 0))
                   m.ToolStripButton12.PerformClick()
                   ' 2.5%, 6%, 7%, 9%.
                   Assert.Equal("2.5|6|18.10", garvidor.FFLK.BG_FL.Cell(3, 6).Text & "|" & garvidor.FFLK.BG_FL.Cell(3, 8).Text & "|" & garvidor.FXMQD.GridM.Cell(3, 15).Text)
               End Sub)
        UI.OpenSample()
    End Sub

    <Fact>
    Public Sub Sample_OpensFromTheSampleTab()
        Dim m = UI.Main()
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim k = DirectCast(f, F_KSCK)
                                                    k.TabControl1.SelectedTab = k.TabPage5
                                                    k.TreeView2.SelectedNode = k.TreeView2.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "[01]浙江水利")
                                                    k.Grid3.Cell(1, 1).SetFocus()
                                                    k.Button6.PerformClick()
                                                End Sub))
        UI.Run(Sub() m.新建工程ToolStripMenuItem.PerformClick())
        UI.Run(Sub()
                   Assert.EndsWith("\示例工程\示例工程.qzp", garvidor.Stpath)
                   Assert.Equal(10, garvidor.FXMQD.GridM.Rows)
                   Assert.Equal("普通混凝土", garvidor.FXMQD.GridM.Cell(5, 6).Text)
               End Sub)
        ' Leave no later save pointed at the shipped sample.
        UI.OpenSample()
    End Sub

    <Fact>
    Public Sub Open_ReadsTheChosenFileAndListsItFirst()
        Dim m = UI.Main()
        UI.OpenSample()
        Dim path = NewPath()
        IO.File.Copy(IO.Path.Combine(Module01, "新建工程", "新建工程.qzp"), path)
        UI.Messages.Clear()
        UI.Answers.Enqueue(AddressOf No)
        UI.Answers.Enqueue(Pick(path))
        UI.Run(Sub() m.打开工程ToolStripMenuItem.PerformClick())
        UI.Run(Sub()
                   Assert.Equal(path, garvidor.Stpath)
                   Assert.Equal(7, garvidor.FXMQD.GridM.Rows)
                   Assert.Equal(path, m.ToolStripMenuItem6.Text)
               End Sub)
        ' The first recent file opens it again.
        UI.OpenSample()
        UI.Answers.Enqueue(AddressOf No)
        UI.Run(Sub()
                   m.ToolStripMenuItem6.PerformClick()
                   Assert.Equal(path, garvidor.Stpath)
                   Assert.Equal(7, garvidor.FXMQD.GridM.Rows)
               End Sub)
        Assert.Equal({"当前有工程文件,需要保存吗?", "当前有工程文件,需要保存吗?"}, UI.Messages)
    End Sub

    <Fact>
    Public Sub Open_UpgradesOlderFilesAndRefusesANewerOne()
        Dim m = UI.Main()
        Dim v240 = SampleCopy(AddressOf Version240)
        Dim v239 = SampleCopy(Sub(d)
                                  Version240(d)
                                  d.SelectSingleNode("文件保存说明/软件版本").InnerText = "239"
                              End Sub)
        Dim v242 = SampleCopy(Sub(d) d.SelectSingleNode("文件保存说明/软件版本").InnerText = "242")
        UI.Messages.Clear()
        UI.Run(Sub()
                   garvidor.Stpath = v240
                   garvidor.dk.h()
                   Assert.True(garvidor.XMQDmovel)
                   garvidor.Stpath = v242
                   garvidor.dk.h()
                   Assert.False(garvidor.XMQDmovel)
                   ' The upgraded file is what gets loaded (A240to241 gives it 营业税), and a refused file blocks no other.
                   m.ComboBox2.Text = "增值税"
                   garvidor.Stpath = v239
                   garvidor.dk.h()
                   Assert.True(garvidor.XMQDmovel)
                   Assert.Equal("营业税", m.ComboBox2.Text)
                   Assert.Equal(10, garvidor.FXMQD.GridM.Rows)
               End Sub)
        Assert.Equal({"当前打开的工程文件版本太高，请升级擎洲水利造价软件后再打开。"}, UI.Messages)
        Assert.Equal("241", Node(v240, "文件保存说明/软件版本").InnerText)
        Assert.Equal("241", Node(v239, "文件保存说明/软件版本").InnerText)
        Assert.Equal("240", Node(IO.Path.Combine(Application.StartupPath, "备份", IO.Path.GetFileName(v240)), "文件保存说明/软件版本").InnerText)
    End Sub

    ''' <summary>A 240 file: no 计税规则 yet.</summary>
    Private Shared Sub Version240(ByVal d As Xml.XmlElement)
        d.SelectSingleNode("文件保存说明/软件版本").InnerText = "240"
        Dim gc = d.SelectSingleNode("一般模式/工程设置")
        gc.RemoveChild(gc.SelectSingleNode("计税规则"))
    End Sub

    <Fact>
    Public Sub Save_ReopensUnchanged()
        Dim m = UI.Main()
        Dim path = UI.OpenSample()
        Dim before As String = Nothing, saved As String = Nothing
        ' The 风价/水价 rows and the 编制说明 as the file holds them.
        Dim kept = Function() String.Join("|", {"风价数据", "水价数据", "编制说明/数据"}.Select(Function(x) Node(path, ".//" & x).OuterXml))
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Cell(4, 12).Text = "1234"
                   m.TextBox1.Text = "工作笔记"
                   before = Bill()
                   m.保存工程ToolStripMenuItem.PerformClick()
                   saved = kept()
                   garvidor.FXMQD.GridM.Rows = 1
                   garvidor.dk.h()
                   Assert.Equal(before, Bill())
                   Assert.Equal("1234", garvidor.FXMQD.GridM.Cell(4, 12).Text)
                   Assert.Equal("工作笔记", m.TextBox1.Text)
                   ' Saved again, the file gains no blank 风价/水价 row and no \par.
                   m.保存工程ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal(saved, kept())
        Assert.True(IO.File.Exists(path & ".擎洲水利备份"))
    End Sub

    ' J4: a project named with an upper-case extension (.QZP) is saved in place, its backup beside it.
    <Fact>
    Public Sub Save_KeepsAProjectWithAnUpperCaseExtension()
        Dim path = UI.OpenSample()
        Dim upper = IO.Path.ChangeExtension(path, ".QZP")
        IO.File.Move(path, upper)
        UI.Run(Sub()
                   garvidor.Stpath = upper
                   UI.Main().保存工程ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal("241", Node(upper, "文件保存说明/软件版本").InnerText)
        Assert.True(IO.File.Exists(upper & ".擎洲水利备份"))
    End Sub

    ' 工程属性: the 工程等级 combo offers the classes; picking 二类工程 offers the batch update of the bill's 取费类别.
    <Fact>
    Public Sub ProjectClass_PickedInItsComboUpdatesTheBillsFeeClass()
        Dim m = UI.Main()
        UI.OpenSample()
        UI.Messages.Clear()
        UI.Answers.Enqueue(Sub(f)
                               f.DialogResult = DialogResult.Yes
                               f.Close()
                           End Sub)
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Cell(4, 24).Text = "一类土方工程"
                   m.Grid8.Cell(garvidor.GetPRowbyCode("GCDJ"), 2).SetFocus()
                   Raise(m.Grid8, "OnKeyDown", New KeyEventArgs(Keys.F2))
                   Dim cb = m.Grid8.Controls.OfType(Of ComboBox)().Single()
                   Assert.Equal("一类工程|二类工程|三类工程", String.Join("|", cb.Items.Cast(Of String)()))
                   cb.SelectedIndex = 1
                   Raise(cb, "OnSelectionChangeCommitted", EventArgs.Empty)
               End Sub)
        Assert.Equal({"要批量更新项目清单中定额取费类别吗 ?"}, UI.Messages)
        UI.Run(Sub() Assert.Equal("二类工程|二类土方工程", garvidor.GetPValuebyCode("GCDJ") & "|" & garvidor.FXMQD.GridM.Cell(4, 24).Text))
    End Sub

    ' 工程属性: a full-width number typed into 阶段系数 is read as the number.
    <Fact>
    Public Sub ProjectProperty_FullWidthNumberIsReadAsTheNumber()
        Dim m = UI.Main()
        UI.OpenSample()
        UI.Run(Sub()
                   m.Grid8.Cell(garvidor.GetPRowbyCode("JDXS"), 2).SetFocus()
                   Raise(m.Grid8, "OnKeyPress", New KeyPressEventArgs("１"c))
                   Dim t = m.Grid8.Controls.OfType(Of TextBox)().Single()
                   t.AppendText("．０５")
                   Raise(t, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                   Assert.Equal("1.05", garvidor.GetPValuebyCode("JDXS"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAs_TakesTheEditsAndSaveAsTemplateTakesTheSavedFile()
        Dim m = UI.Main()
        Dim path = UI.OpenSample()
        Dim copy = NewPath()
        Dim template = NewPath()
        UI.Run(Sub() garvidor.FXMQD.GridM.Cell(4, 12).Text = "777")
        UI.Answers.Enqueue(Pick(copy))
        UI.Run(Sub() m.另存工程ToolStripMenuItem.PerformClick())
        UI.Run(Sub() garvidor.FXMQD.GridM.Cell(4, 12).Text = "888")
        UI.Answers.Enqueue(Pick(template))
        UI.Run(Sub() m.ToolStripMenuItem47.PerformClick())
        UI.Run(Sub()
                   Assert.Equal(copy, garvidor.Stpath)
                   garvidor.Stpath = path
                   garvidor.dk.h()
                   Assert.Equal("1000", garvidor.FXMQD.GridM.Cell(4, 12).Text)
                   garvidor.Stpath = copy
                   garvidor.dk.h()
                   Assert.Equal("777", garvidor.FXMQD.GridM.Cell(4, 12).Text)
               End Sub)
        Assert.Equal(IO.File.ReadAllText(copy), IO.File.ReadAllText(template))
    End Sub

    <Fact>
    Public Sub Close_SavesOnlyWhenAsked()
        Dim m = UI.Main()
        Dim path = UI.OpenSample()
        Dim keepOpen As FormClosingEventHandler = Sub(s, e) e.Cancel = True
        AddHandler m.FormClosing, keepOpen
        Try
            UI.Run(Sub() garvidor.FXMQD.GridM.Cell(4, 12).Text = "555")
            ' 取消 leaves the file as it was; 保存 saves it before closing.
            UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub() DirectCast(f, F_GBDHK).Button1.PerformClick()))
            UI.Run(Sub() m.退出系统ToolStripMenuItem.PerformClick())
            UI.Run(Sub()
                       garvidor.dk.h()
                       Assert.Equal("1000", garvidor.FXMQD.GridM.Cell(4, 12).Text)
                       garvidor.FXMQD.GridM.Cell(4, 12).Text = "555"
                   End Sub)
            UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub() DirectCast(f, F_GBDHK).GBBBC.PerformClick()))
            UI.Run(Sub() m.退出系统ToolStripMenuItem.PerformClick())
            UI.Run(Sub()
                       garvidor.FXMQD.GridM.Rows = 1
                       garvidor.dk.h()
                       Assert.Equal("555", garvidor.FXMQD.GridM.Cell(4, 12).Text)
                   End Sub)
        Finally
            RemoveHandler m.FormClosing, keepOpen
            garvidor.GBLX = 0
        End Try
    End Sub

    <Fact>
    Public Sub Lock_AsksForThePasswordAndUnlockClearsIt()
        Dim m = UI.Main()
        Dim path = UI.OpenSample()
        UI.Messages.Clear()
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, MMCT)
                                                    d.TextBox1.Text = "abcd1234"
                                                    d.TextBox2.Text = "abcd1234"
                                                    d.Button1.PerformClick()
                                                End Sub))
        UI.Run(Sub()
                   m.ToolStripMenuItem58.PerformClick()
                   m.保存工程ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.NotEqual("", Node(path, "文件保存说明/密码").InnerText)
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, Dialogmm)
                                                    d.TextBox1.Text = "abcd1234"
                                                    d.OK_Button.PerformClick()
                                                End Sub))
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Rows = 1
                   garvidor.dk.h()
                   Assert.Equal("普通混凝土", garvidor.FXMQD.GridM.Cell(5, 6).Text)
               End Sub)
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, UNLOCKED)
                                                    d.TextBox1.Text = "abcd1234"
                                                    d.Button1.PerformClick()
                                                End Sub))
        UI.Run(Sub() m.ToolStripMenuItem68.PerformClick())
        Assert.Equal("", Node(path, "文件保存说明/密码").InnerText)
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Rows = 1
                   garvidor.dk.h()
                   Assert.Equal("普通混凝土", garvidor.FXMQD.GridM.Cell(5, 6).Text)
               End Sub)
        Assert.Equal({"工程已经解锁。"}, UI.Messages)
    End Sub

    <Fact>
    Public Sub Password_ShortMismatchedOrWrongIsRefused()
        Dim m = UI.Main()
        Dim path = UI.OpenSample()
        Dim refused As String = Nothing
        UI.Messages.Clear()
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, MMCT)
                                                    d.TextBox1.Text = "abc"
                                                    d.TextBox2.Text = "abc"
                                                    UI.Answers.Enqueue(AddressOf Ok)
                                                    d.Button1.PerformClick()
                                                    d.TextBox1.Text = "abcd1234"
                                                    d.TextBox2.Text = "abcd9999"
                                                    UI.Answers.Enqueue(AddressOf Ok)
                                                    d.Button1.PerformClick()
                                                    refused = m.RJCSGRID.Cell(8, 2).Text
                                                    d.TextBox2.Text = "abcd1234"
                                                    d.Button1.PerformClick()
                                                End Sub))
        UI.Run(Sub()
                   m.ToolStripMenuItem58.PerformClick()
                   m.保存工程ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal("", refused)
        ' A wrong password is refused and the dialog stays; 取消 then leaves the file unopened.
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, Dialogmm)
                                                    d.TextBox1.Text = "abcd0000"
                                                    UI.Answers.Enqueue(AddressOf Ok)
                                                    d.OK_Button.PerformClick()
                                                    d.Cancel_Button.PerformClick()
                                                End Sub))
        UI.Run(Sub()
                   garvidor.FXMQD.GridM.Rows = 1
                   garvidor.dk.h()
                   Assert.False(garvidor.XMQDmovel)
                   Assert.Equal(1, garvidor.FXMQD.GridM.Rows)
               End Sub)
        UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                    Dim d = DirectCast(f, UNLOCKED)
                                                    d.TextBox1.Text = "abcd0000"
                                                    d.Button1.PerformClick()
                                                End Sub))
        UI.Run(Sub() m.ToolStripMenuItem68.PerformClick())
        Assert.NotEqual("", Node(path, "文件保存说明/密码").InnerText)
        Assert.Equal({"对不起，密码需要8位", "您输入的2次密码不对。请重新输入。", "密码不对，请重新输入。", "密码不对，不能解锁。"}, UI.Messages)
    End Sub

    <Fact>
    Public Sub BindDongle_WritesTheDongleNumberItReads()
        Dim m = UI.Main()
        Dim setting = IO.Path.Combine(Application.StartupPath, "SETTING", "SYSTEM", "设置.xml")
        Dim before = IO.File.ReadAllText(setting)
        Dim shown As String = Nothing, read As String = Nothing
        Try
            UI.Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                        Dim d = DirectCast(f, BDSH)
                                                        shown = d.TextBox1.Text
                                                        d.Button2.PerformClick()
                                                        read = d.TextBox1.Text
                                                        d.Button1.PerformClick()
                                                    End Sub))
            UI.Run(Sub() m.ToolStripMenuItem39.PerformClick())
            ' The stand-in dongle has no number: nothing was bound, and nothing is read.
            Assert.Equal("", shown)
            Assert.Equal("", read)
            Assert.Equal("", Node(setting, "锁号").InnerText)
        Finally
            IO.File.WriteAllText(setting, before)
        End Try
    End Sub

    Private Shared Function Bill() As String
        Dim g = garvidor.FXMQD.GridM
        Dim sb As New Text.StringBuilder
        For r = 1 To g.Rows - 1
            For c = 1 To g.Cols - 1
                sb.Append(g.Cell(r, c).Text).Append("|")
            Next
            sb.Append(g.Cell(r, 5).Tag).Append(vbLf)
        Next
        Return sb.ToString()
    End Function

    Private Shared Function SampleCopy(ByVal change As Action(Of Xml.XmlElement)) As String
        Dim path = NewPath()
        Dim doc As New Xml.XmlDocument
        doc.Load(IO.Path.Combine(Module01, "示例工程", "示例工程.qzp"))
        change(doc.DocumentElement)
        doc.Save(path)
        Return path
    End Function

    Private Shared Function NewPath() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-" & Guid.NewGuid().ToString("N") & ".qzp")
    End Function

    Private Shared Function Node(ByVal path As String, ByVal xpath As String) As Xml.XmlNode
        Dim doc As New Xml.XmlDocument
        doc.Load(path)
        Return doc.DocumentElement.SelectSingleNode(xpath)
    End Function

    ''' <summary>Raises a control's event as the user's key or pick does (OnKeyDown, OnSelectionChangeCommitted ...).</summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        c.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Answers the message box shown over another dialog with OK and records its text.</summary>
    Private Shared Sub Ok(ByVal outer As Form)
        Dim f = Application.OpenForms.Cast(Of Form)().Last(Function(x) x.Modal AndAlso x.Visible)
        UI.Messages.Add(UI.MessageText(f))
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub

    Private Shared Sub No(ByVal f As Form)
        f.DialogResult = DialogResult.No
        f.Close()
    End Sub
End Class

' J22–J28 Electronic tender and bid files: Check, Tenderfrm/UpdateTenderfrm and ModuleZTcontrol.LoadPlugform, the 安吉
' XML files with ANCHECK, and the other exchanges (DATA_OUT, DZBS_OUT_PM, DZBS_OUT_QZ, PMzbjk, SLSJData).
Imports System.Windows.Forms

Public Class TenderTests
    Private Shared ReadOnly Dqlj As String = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-招投标")
    ''' <summary>What an answer threw (answers run outside UI.Run).</summary>
    Private Shared ReadOnly Faults As New List(Of Exception)

    ''' <summary>The topmost modal window: a dialog opened from another dialog comes after it.</summary>
    Private Shared Function Top() As Form
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).LastOrDefault()
    End Function

    ''' <summary>Queues answers for the next modal windows, each given the topmost one; a message box's text is kept.</summary>
    Private Shared Sub Reply(ByVal ParamArray acts() As Action(Of Form))
        For Each a In acts
            Dim b = a
            UI.Answers.Enqueue(Sub(f)
                                   Dim t = Top()
                                   Dim s = UI.MessageText(t)
                                   If s IsNot Nothing AndAlso Not Object.ReferenceEquals(t, f) Then UI.Messages.Add(s)
                                   ' The harness's timer ticks again only after this returns: what opens another
                                   ' dialog runs after it.
                                   t.BeginInvoke(Sub()
                                                     Try
                                                         b(t)
                                                     Catch ex As Exception
                                                         Faults.Add(ex)
                                                     End Try
                                                 End Sub)
                               End Sub)
        Next
    End Sub

    ''' <summary>The result box of each Tenderfrm that Ok closed.</summary>
    Private Shared ReadOnly Kept As New List(Of String)
    ''' <summary>What Ok does with ANCHECK when it opens (else it closes it).</summary>
    Private Shared AnCheck As Action(Of garvidor.ANCHECK)

    ''' <summary>
    ''' OK to a message box; in 单位工程选择 (DWGCXZ) ticks the first unit and confirms; keeps Tenderfrm's result box and
    ''' closes it when it stays open after its work; hands ANCHECK to AnCheck.
    ''' </summary>
    Private Shared ReadOnly Ok As Action(Of Form) = Sub(f)
                                                        If TypeOf f Is garvidor.DWGCXZ Then
                                                            CType(f, garvidor.DWGCXZ).Grid1.Cell(1, 3).Text = "1"
                                                            Click(f, "Button1")
                                                        ElseIf TypeOf f Is garvidor.Tenderfrm Then
                                                            Kept.Add(CType(f, garvidor.Tenderfrm).TextBox2.Text)
                                                            f.Close()
                                                        ElseIf TypeOf f Is garvidor.ANCHECK AndAlso AnCheck IsNot Nothing Then
                                                            AnCheck(CType(f, garvidor.ANCHECK))
                                                        Else
                                                            f.DialogResult = DialogResult.OK
                                                            f.Close()
                                                        End If
                                                    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    Private Shared Sub Type(ByVal f As Form, ByVal name As String, ByVal text As String)
        f.Controls.Find(name, True)(0).Text = text
    End Sub

    ''' <summary>Runs the steps on the UI thread with fresh answers and messages; returns the messages shown.</summary>
    Private Shared Function Doing(ByVal steps As Action) As List(Of String)
        UI.Answers.Clear()
        UI.Messages.Clear()
        Faults.Clear()
        Kept.Clear()
        AnCheck = Nothing
        Try
            UI.Run(steps)
        Finally
            UI.Answers.Clear()
        End Try
        If Faults.Count > 0 Then Throw New Exception(Faults(0).Message, Faults(0))
        Return UI.Messages.ToList()
    End Function

    ''' <summary>A new file path under the test folder (the name given, kept apart per call).</summary>
    Private Shared Function Wj(ByVal name As String) As String
        Dim ml = Dqlj & "/" & Guid.NewGuid().ToString("N")
        IO.Directory.CreateDirectory(ml)
        Return ml & "/" & name
    End Function

    ''' <summary>
    ''' A new project from the region's template of the given type (2 招标, 3 投标; 1 with no region: 新建工程.qzp, not
    ''' the 概算 template) under 新建工程, copied as 新建工程 (F_KSCK) copies it and opened the way 打开工程 opens it
    ''' (Stpath, dk.h); returns its path.
    ''' </summary>
    Private Shared Function OpenAs(ByVal ptype As Integer, ByVal area As String) As String
        UI.Main()
        Dim path = Wj("工程.qzp")
        Dim x As New Xml.XmlDocument
        x.Load(IO.Directory.GetFiles(IO.Path.Combine(Application.StartupPath, "SYSTEM", "[01]浙江水利", "新建工程")).Single(Function(f) Not f.EndsWith("概算工程.qzp") AndAlso IO.File.ReadAllText(f).Contains("AreaID=""" & area & """ PType=""" & ptype & """")))
        x.Save(path)
        UI.Run(Sub()
                   garvidor.Stpath = path
                   garvidor.dk.h()
                   If Not garvidor.XMQDmovel Then Throw New Exception("project did not open: " & String.Join(" / ", UI.Messages))
               End Sub)
        Return path
    End Function

    ''' <summary>
    ''' A tender bill as the user builds it on a region's template: its sections (专业 tags 1, 2, 11 (安吉 3), 4, 5) with
    ''' numbered bill items, 暂列金额 (tag 53) under 其他项目; and the 编制时间 and 招标人 of 工程属性.
    ''' </summary>
    Private Shared Sub TenderBill(Optional ByVal jj As String = "11")
        Dim rows = {"1|||分类分项工程||||", "2|1|一||建筑工程|||", "3||1|500101001001|场地平整|m2|5000|", "3||2|500101002001|一般土方开挖|m3|1000|",
                    "2|2|二||机电设备及安装工程|||", "2|" & jj & "|三||金属结构设备及安装工程|||", "2|4|四||施工临时工程|||", "3||1|500201001001|施工导流|项|1|",
                    "2|5|五||其他项目|||", "3|53|1||暂列金额|项||50000"}
        With garvidor.FXMQD.GridM
            .Rows = 1
            For i = 0 To rows.Length - 1
                Dim a = rows(i).Split("|"c)
                .AddItem("", False)
                .Cell(i + 1, 2).Tag = CStr(i + 1)
                .Cell(i + 1, 5).Tag = a(0)
                .Cell(i + 1, 21).Tag = a(1)
                .Cell(i + 1, 3).Text = a(2)
                .Cell(i + 1, 5).Text = a(3)
                .Cell(i + 1, 6).Text = a(4)
                .Cell(i + 1, 10).Text = a(5)
                .Cell(i + 1, 12).Text = a(6)
                .Cell(i + 1, 17).Text = a(7)
            Next
            garvidor.XMQDJLS()
        End With
        SetInfo("BZSJ", "2024-05-01")
        SetInfo("ZBRMC", "某水利局")
    End Sub

    Private Shared Sub SetInfo(ByVal code As String, ByVal value As String)
        garvidor.My.MyProject.Forms.FrmMAIN.Grid8.Cell(garvidor.GetPRowbyCode(code), 2).Text = value
    End Sub

    ''' <summary>导出招标清单: 检查 (its message about 序号 answered), then 生成招标清单 and Tenderfrm's 开始导出 to the path.</summary>
    Private Shared Sub ExportTender(ByVal lj As String)
        Reply(Sub(f)
                  Click(f, "Button2")
                  Click(f, "Button1")
              End Sub, Ok,
              Sub(f)
                  Type(f, "TextBox1", lj)
                  Click(f, "Button2")
              End Sub, Ok, Ok, Ok)
        garvidor.My.MyProject.Forms.FrmMAIN.OutZBMenuItem.PerformClick()
        UI.Answers.Clear()
    End Sub

    ''' <summary>导出组价文件: 检查, then 生成组价文件 and Tenderfrm's 开始导出 to the path; its messages answered.</summary>
    Private Shared Sub ExportBid(ByVal tb As String)
        Reply(Sub(f)
                  Click(f, "Button2")
                  Click(f, "Button1")
              End Sub,
              Sub(f)
                  Type(f, "TextBox1", tb)
                  Click(f, "Button2")
              End Sub, Ok, Ok, Ok, Ok, Ok)
        garvidor.My.MyProject.Forms.FrmMAIN.OutZJMenuItem.PerformClick()
    End Sub

    ''' <summary>导入招标文件: Tenderfrm's path and 开始导入; its messages answered.</summary>
    Private Shared Sub ImportTender(ByVal lj As String)
        Reply(Sub(f)
                  Type(f, "TextBox1", lj)
                  Click(f, "Button2")
              End Sub, Ok, Ok, Ok, Ok, Ok)
        garvidor.My.MyProject.Forms.FrmMAIN.ImportZBMenuItem.PerformClick()
        UI.Answers.Clear()
    End Sub

    ''' <summary>A tender file of the area exported from a new tender project, as the 招标人 sends it.</summary>
    Private Shared Function TenderFile(ByVal area As String, ByVal name As String) As String
        OpenAs(2, area)
        Dim lj = Wj(name)
        Doing(Sub()
                  TenderBill()
                  ExportTender(lj)
              End Sub)
        Assert.True(IO.File.Exists(lj))
        Return lj
    End Function

    ''' <summary>The rows of a query on a tender or bid file, fields joined by "|".</summary>
    Private Shared Function Rows(ByVal lj As String, ByVal sql As String) As List(Of String)
        Dim l As New List(Of String)
        Dim c As New ADODB.Connection
        c.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & lj)
        Dim r As New ADODB.Recordset
        r.Open(sql, c, 3, 1)
        Do While Not r.EOF
            Dim v As New List(Of String)
            For i = 0 To r.Fields.Count - 1
                v.Add(r.Fields(i).Value.ToString())
            Next
            l.Add(String.Join("|", v))
            r.MoveNext()
        Loop
        r.Close()
        c.Close()
        Return l
    End Function

    ''' <summary>The bill as the user sees it: 序号, 名称 and 工程量 of each row.</summary>
    Private Shared Function Shown() As List(Of String)
        Dim l As New List(Of String)
        With garvidor.FXMQD.GridM
            For i = 1 To .Rows - 1
                l.Add(.Cell(i, 3).Text & ":" & .Cell(i, 6).Text & ":" & .Cell(i, 12).Text)
            Next
        End With
        Return l
    End Function

    ' J22: 检查 lists what keeps the tender bill from export; 生成招标清单 is offered only once nothing blocks it.
    <Fact>
    Public Sub Check_ListsASectionWithoutNumberAndOffersExportWhenClean()
        OpenAs(2, "33")
        Dim listed As New List(Of String)
        Dim offered As New List(Of Boolean)
        Dim ms = Doing(Sub()
                           TenderBill()
                           garvidor.FXMQD.GridM.Cell(5, 3).Text = ""
                           Reply(Sub(f)
                                     Dim g = CType(f.Controls.Find("Grid1", True)(0), FlexCell.Grid)
                                     Dim b1 = f.Controls.Find("Button1", True)(0)
                                     Click(f, "Button2")
                                     For i = 1 To g.Rows - 1
                                         listed.Add(g.Cell(i, 2).Text & ":" & g.Cell(i, 4).Text)
                                     Next
                                     offered.Add(b1.Visible)
                                     ' The results tab is shown now: back to the options tab to check again.
                                     garvidor.FXMQD.GridM.Cell(5, 3).Text = "二"
                                     CType(f, garvidor.Check).TabControl1.SelectTab(1)
                                     Click(f, "Button2")
                                     offered.Add(b1.Visible)
                                     listed.Add(b1.Text)
                                     f.Close()
                                 End Sub, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.OutZBMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("招标清单必须在分部和清单前面填写序号，否则清单将不导出。可以填写第一个序号然后使用右键：填充序号。", ms)
        Assert.Contains(":分部没有填写序号", listed)
        Assert.Contains("5:机电设备及安装工程", listed)
        Assert.Equal({False, True}, offered)
        Assert.Equal("生成招标清单", listed.Last())
    End Sub

    ' J23: 生成招标清单 (绍兴诸暨, ZT_ZJTender) writes the project, the sections and the bill into a copy of DZJK\SXZJTender.mdb.
    <Fact>
    Public Sub ExportTender_WritesTheBillIntoTheTenderFile()
        OpenAs(2, "33")
        Dim lj = Wj("诸暨.招标清单")
        Dim ms = Doing(Sub()
                           TenderBill()
                           SetInfo("GCMC", "示例工程")
                           garvidor.FXMQD.GridM.Cell(4, 6).Text = "一般土方开挖(含'弃土')"
                           ExportTender(lj)
                       End Sub)
        Assert.Contains("导出成功！", ms)
        Assert.Equal({"示例工程|2024-05-01|某水利局"}, Rows(lj, "select proj_Name,proj_WriteDate,proj_Investor from td_Project"))
        Assert.Equal({"33"}, Rows(lj, "select vein_AreaID from td_VerInfo"))
        Assert.Equal({"建筑工程|1", "机电设备及安装工程|2", "金属结构设备及安装工程|11"}, Rows(lj, "select mano_Name,mano_SpecType from td_ManageNode where mano_Type=2 order by mano_IdxCode"))
        Assert.Equal({"001|一|建筑工程|1", "001001|1|场地平整|5000", "001002|2|一般土方开挖(含'弃土')|1000"},
                     Rows(lj, "select buno_IdxCode,buno_Idx,buno_Name,buno_Amount from td_BudgetNode b join td_ManageNode m on b.buno_ManageNodeID=m.mano_ManageNodeID where m.mano_SpecType=1 order by buno_IdxCode"))
        Assert.Equal({"施工临时工程", "施工导流"}, Rows(lj, "select meno_Name from td_MeasuresNode order by meno_IdxCode"))
        Assert.Contains("暂列金额|50000", Rows(lj, "select otno_Name,otno_Total from td_OtherNode"))
    End Sub

    ' J24: 导入招标文件 fills the bid project's bill from the tender file, locks what came from it and marks the file imported.
    <Fact>
    Public Sub ImportTender_FillsTheBidBillAndLocksIt()
        OpenAs(2, "33")
        Dim zb = Wj("诸暨.招标清单")
        Doing(Sub()
                  TenderBill()
                  With garvidor.FCLK.GRID1                          ' a material the tender fixes the price of (设定为暂定价)
                      .AddItem("", True)
                      .Cell(.Rows - 1, 1).Text = "C9901"
                      .Cell(.Rows - 1, 2).Text = "闸门"
                      .Cell(.Rows - 1, 8).Text = "5000"
                      .Cell(.Rows - 1, garvidor.GRID_COL("用量")).Text = "2"
                      .Cell(.Rows - 1, 1).SetFocus()
                  End With
                  garvidor.FCLK.ZT_SetZDPrieMenuItem.PerformClick()
                  ExportTender(zb)
              End Sub)
        OpenAs(3, "33")
        Dim m = UI.Main()
        Assert.True(m.ImportZBMenuItem.Enabled)
        Dim ms = Doing(Sub() ImportTender(zb))
        Assert.Contains("导入成功！", ms)
        UI.Run(Sub()
                   Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:5000", "2:一般土方开挖:1000", "二:机电设备及安装工程:", "三:金属结构设备及安装工程:",
                                 "四:施工临时工程:", "1:施工导流:1", "五:其他项目:", "1:暂列金额:1"}, Shown())
                   With garvidor.FXMQD.GridM
                       Assert.Equal("500101001001", .Cell(3, 5).Text)
                       Assert.True(.Cell(3, 12).Locked)
                       Assert.True(.Cell(3, 6).Locked)
                       Assert.Equal("50000", .Cell(10, 15).Text)
                   End With
                   Assert.Equal("1.0", garvidor.ZT_ZBVersion)
                   Assert.False(m.ImportZBMenuItem.Enabled)
                   Assert.Equal("某水利局", m.Grid8.Cell(garvidor.GetPRowbyCode("ZBRMC"), 2).Text)
                   ' The provisional-price material the bid lacked is added as a main material (主材).
                   With garvidor.FCLK.GRID1
                       Dim r = Enumerable.Range(1, .Rows - 1).Single(Function(i) .Cell(i, 1).Text = "C9901")
                       Assert.Equal("暂定价材料|1", .Cell(r, garvidor.GRID_COL("暂定材料")).Text & "|" & .Cell(r, garvidor.GRID_COL("主材")).Text)
                   End With
               End Sub)
    End Sub

    ' J25: 招标文件更新 saves the bid under a new name, takes the new tender file's quantities and keeps the rows the bidder added
    ' (诸暨 33 and 温州 116).
    <Theory>
    <InlineData("33")>
    <InlineData("116")>
    Public Sub UpdateTender_TakesTheNewQuantitiesAndKeepsTheBiddersRows(ByVal area As String)
        OpenAs(2, area)
        Dim zb = Wj("诸暨.招标清单")
        Dim zb2 = Wj("诸暨(更新).招标清单")
        Doing(Sub()
                  TenderBill()
                  ExportTender(zb)
                  garvidor.FXMQD.GridM.Cell(3, 12).Text = "6000"
                  garvidor.FXMQD.GridM.Cell(10, 17).Text = "60000"
                  With garvidor.FXMQD.GridM                         ' and a new item, 土方回填
                      .InsertRow(5, 1)
                      .Cell(5, 2).Tag = "11"
                      .Cell(5, 5).Tag = 3
                      .Cell(5, 3).Text = "3"
                      .Cell(5, 5).Text = "500101003001"
                      .Cell(5, 6).Text = "土方回填"
                      .Cell(5, 10).Text = "m3"
                      .Cell(5, 12).Text = "800"
                      garvidor.XMQDJLS()
                  End With
                  ExportTender(zb2)
              End Sub)
        Dim bid = OpenAs(3, area)
        Dim xin = Wj("投标(更新).qzp")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           With garvidor.FXMQD.GridM
                               .InsertRow(4, 1)
                               .Cell(4, 5).Tag = 4
                               .Cell(4, 5).Text = "10001"
                               .Cell(4, 6).Text = "人工场地平整"
                               .Cell(4, 12).Text = "5000"
                               garvidor.XMQDJLS()
                               .Cell(5, 15).Text = "12"
                               garvidor.My.MyProject.Forms.FrmMAIN.TabControl3.SelectTab(3)           ' 工程量清单
                               .Cell(9, 6).SetFocus()
                               garvidor.FXMQD.ToolStripMenuItemyy.PerformClick()      ' 施工导流 引用 一般土方开挖's 单价
                               Dim yy = garvidor.My.MyProject.Forms.YYDJCT
                               yy.Grid1.Cell(Enumerable.Range(1, yy.Grid1.Rows - 1).First(Function(r) yy.Grid1.Cell(r, 0).Text = "5"), 2).SetFocus()
                               yy.Button1.PerformClick()
                           End With
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb2)
                                     Type(f, "TextBox2", xin)
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"更新成功！"}, ms)
        UI.Run(Sub()
                   Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:6000", ":人工场地平整:5000", "2:一般土方开挖:1000", "3:土方回填:800"}, Shown().Take(6))
                   ' The price the bidder typed on an item stays, so does the 单价 an item references; the 暂列金额 the
                   ' tender gives is the new one.
                   Assert.Equal({"12", "60000"}, {garvidor.FXMQD.GridM.Cell(5, 15).Text, garvidor.FXMQD.GridM.Cell(12, 15).Text})
                   Assert.Equal({"施工导流", "引用单价", garvidor.FXMQD.GridM.Cell(5, 2).Tag}, {garvidor.FXMQD.GridM.Cell(10, 6).Text, garvidor.FXMQD.GridM.Cell(10, 23).Text, garvidor.FXMQD.GridM.Cell(10, 15).Tag})
                   Assert.Equal(xin, garvidor.Stpath)
               End Sub)
        Assert.True(IO.File.Exists(xin))
        Assert.True(IO.File.Exists(bid))
    End Sub

    ' J26: 导出组价文件: 检查 in the bid project offers 生成组价文件, which writes the priced bill and the bidder into DZJK\SXZJBid.mdb's copy.
    <Fact>
    Public Sub ExportBid_WritesTheBillAndTheBidderIntoTheBidFile()
        Dim zb = TenderFile("33", "诸暨.招标清单")
        OpenAs(3, "33")
        Dim tb = Wj("诸暨.组价文件")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           SetInfo("BZSJ", "2024-06-01")
                           SetInfo("TBRMC", "某建设公司")
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Click(f, "Button2")
                                     Assert.True(f.Controls.Find("Button1", True)(0).Visible)
                                     Click(f, "Button1")
                                 End Sub,
                                 Sub(f)
                                     Type(f, "TextBox1", tb)
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.OutZJMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("导出成功！", ms)
        Assert.Equal({"某建设公司|2024-06-01|50000"}, Rows(tb, "select biin_Name,biin_WriteDate,biin_Total from td_BidInfo"))
        Assert.Equal({"场地平整|5000|500101001001", "一般土方开挖|1000|500101002001"}, Rows(tb, "select buno_Name,buno_Amount,buno_Code from td_BudgetNode_Bid where buno_Type=2 order by buno_IdxCode"))
        Assert.Contains("暂列金额|50000", Rows(tb, "select otno_Name,otno_Total from td_OtherNode_Bid"))
    End Sub

    ' J24–J26 杭州桐庐 (91) and BELBENIX (92): the import keeps the measures and other items that their export writes
    ' under the all-zero node, and the bid file carries them and the bidder's name; so does 杭州富阳 (57).
    <Theory>
    <InlineData("91")>
    <InlineData("92")>
    <InlineData("57")>
    <InlineData("118")>
    <InlineData("54")>
    <InlineData("108")>
    Public Sub TenderAndBid_KeepMeasuresOtherItemsAndBidder(ByVal area As String)
        Dim zb = TenderFile(area, "招标清单")
        OpenAs(3, area)
        Dim tb = Wj("组价文件")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           Assert.Equal({"四:施工临时工程:", "1:施工导流:1", "五:其他项目:", "1:暂列金额:1"}, Shown().Skip(6))
                           SetInfo("BZSJ", "2024-06-01")
                           SetInfo("TBRMC", "某建设公司")
                           ExportBid(tb)
                       End Sub)
        Assert.Contains("导出成功！", ms)
        Assert.Equal({"某建设公司"}, Rows(tb, "select biin_Name from td_BidInfo"))
        Assert.Contains("施工导流", Rows(tb, "select meno_Name from td_MeasuresNode_Bid"))
        Assert.Contains("暂列金额", Rows(tb, "select otno_Name from td_OtherNode_Bid"))
        ' The tender and the bid file carry the cost summary (工程造价汇总表) their export announces; its 整体工程 is the bid's total.
        Assert.Contains("整体工程", Rows(zb, "select cosu_Name from td_CostSum"))
        Assert.Equal(Rows(tb, "select biin_Total from td_BidInfo"), Rows(tb, "select cosu_Total from td_CostSum_Bid where cosu_Name='整体工程'"))
    End Sub

    ' J27: 安吉 XML: the tender file and its 控制价 file pass DZJK\hzaj.xsd, the bid project imports the tender file,
    ' and the bid file it writes opens ANCHECK, which finds it matches the tender file.
    <Fact>
    Public Sub Anji_XmlFilesPassTheSchemaImportAndMatchInANCHECK()
        OpenAs(2, "71")
        Dim zb = Wj("安吉.ajzb")
        Dim ms = Doing(Sub()
                           TenderBill("3")
                           Reply(Sub(f)
                                     Click(f, "Button2")
                                     Click(f, "Button1")
                                 End Sub, Ok,
                                 Sub(f)
                                     Type(f, "TextBox1", zb)
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.OutZBMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("招标XML生成完成", ms)
        Assert.Contains("投标XML生成完成,请进入招标清单检查！", ms)
        Assert.True(IO.File.Exists(zb.Replace(".ajzb", "(控制价).ajtb")))
        Assert.True(Kept.Count = 1, String.Join(",", ms))
        Assert.Equal(2, Split(Kept.Single(), "***检测通过！***").Length - 1)

        OpenAs(3, "71")
        Dim tb = Wj("安吉.ajtb")
        Dim compared As Integer
        ms = Doing(Sub()
                       ImportTender(zb)
                       Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:5000", "2:一般土方开挖:1000"}, Shown().Take(4))
                       SetInfo("TBRMC", "某建设公司")
                       AnCheck = Sub(f)
                                     UI.Answers.Clear()
                                     Reply(Pick(zb), Pick(tb), Ok, Ok, Ok)
                                     f.ToolStripButton1.PerformClick()
                                     f.ToolStripButton2.PerformClick()
                                     f.ToolStripButton3.PerformClick()
                                     compared = f.Grid2.Rows
                                     f.Close()
                                 End Sub
                       Reply(Sub(f)
                                 Click(f, "Button2")
                                 Click(f, "Button1")
                             End Sub,
                             Sub(f)
                                 Type(f, "TextBox1", tb)
                                 Click(f, "Button2")
                             End Sub, Ok, Ok, Ok, Ok, Ok, Ok)
                       garvidor.My.MyProject.Forms.FrmMAIN.OutZJMenuItem.PerformClick()
                   End Sub)
        Assert.Contains("导入成功！", ms)
        Assert.Contains("投标XML生成完成,请进入招标清单检查！", ms)
        Assert.Contains("完成清单对比，发现0处和招标有差异！", ms)
        Assert.True(compared > 1)
        Assert.Contains("***检测通过！***", Kept.Single())
    End Sub

    ' J25 安吉: 更新 from a new tender XML takes its quantities and keeps the unit price the bidder typed on a bill item.
    <Fact>
    Public Sub Anji_UpdateKeepsTheBiddersPrice()
        OpenAs(2, "71")
        Dim zb = Wj("安吉.ajzb")
        Dim zb2 = Wj("安吉(更新).ajzb")
        Doing(Sub()
                  TenderBill("3")
                  For Each lj In {zb, zb2}
                      Dim p = lj
                      Reply(Sub(f)
                                Click(f, "Button2")
                                Click(f, "Button1")
                            End Sub, Ok,
                            Sub(f)
                                Type(f, "TextBox1", p)
                                Click(f, "Button2")
                            End Sub, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok, Ok)
                      garvidor.My.MyProject.Forms.FrmMAIN.OutZBMenuItem.PerformClick()
                      UI.Answers.Clear()
                      garvidor.FXMQD.GridM.Cell(3, 12).Text = "6000"
                  Next
              End Sub)
        OpenAs(3, "71")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb2)
                                     Type(f, "TextBox2", Wj("投标(更新).qzp"))
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("更新成功！", ms)
        UI.Run(Sub()
                   Assert.Equal("1:场地平整:6000", Shown()(2))
                   Assert.Equal("12", garvidor.FXMQD.GridM.Cell(3, 15).Text)
               End Sub)
        ' A summary without category 3 leaves its title unnamed (not named after 合计); a copy that cannot be written
        ' stops the update and the project keeps its path.
        Dim x As New Xml.XmlDocument
        x.Load(zb2)
        Dim g = x.DocumentElement.SelectSingleNode("Gcxx/Gclqdhzb")
        g.RemoveChild(g.SelectSingleNode("GclqdhzbMx[@Xmlb='3']"))
        x.Save(zb2)
        Dim was = ""
        For Each tb In {Wj("投标(更新).qzp"), Dqlj & "/无此目录/投标.qzp"}
            Dim p = tb
            was = garvidor.Stpath
            ms = Doing(Sub()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb2)
                                     Type(f, "TextBox2", p)
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Next
        UI.Run(Sub() Assert.Equal("*::", Shown()(5)))
        Assert.DoesNotContain("更新成功！", ms)
        Assert.Equal(was, garvidor.Stpath)
    End Sub

    ' J28: the other exchanges write the bill of the open bid project: 杭州 XML (DATA_OUT), PM 组价文件 (PMzbjk) and 水利审价数据
    ' (SLSJData); DATA_OUT's 数据导入 reads the 杭州 XML back into the bill.
    <Fact>
    Public Sub Exchanges_WriteTheBillAndDataOutReadsItBack()
        Dim zb = TenderFile("33", "诸暨.招标清单")
        OpenAs(3, "33")
        Dim m = UI.Main()
        Dim hz = Wj("杭州.xml")
        Dim pm = Wj("PM.组价文件")
        Dim sj = Wj("审价.xml")
        Dim Hangzhou As Action(Of Form) = Sub(f)
                                              CType(f.Controls.Find("ComboBox1", True)(0), ComboBox).Text = "浙江"
                                              CType(f.Controls.Find("ComboBox2", True)(0), ComboBox).Text = "杭州"
                                              CType(f.Controls.Find("RadioButton1", True)(0), RadioButton).Checked = True
                                              Click(f, "Button1")
                                          End Sub
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           Reply(Hangzhou, Pick(hz), Ok)
                           m.ToolStripMenuItem80.PerformClick()
                           Assert.True(m.Enabled)                         ' the closed dialog gives the main window back
                           UI.Answers.Clear()
                           Reply(Sub(f) Click(f, "Button1"), Pick(pm), Sub(f) Click(f, "Button2"), Ok)
                           m.导出PM组价文件ToolStripMenuItem.PerformClick()
                           UI.Answers.Clear()
                           Reply(Sub(f) Click(f, "Button1"), Pick(sj), Sub(f) Click(f, "Button2"), Ok)
                           m.生成水利审价数据ToolStripMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("OK", ms)
        Assert.Contains("导出完成！", ms)
        Dim Items = Function(lj As String, xpath As String) As List(Of String)
                        Dim x As New Xml.XmlDocument
                        x.Load(lj)
                        Return x.SelectNodes(xpath).Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("Name") & ":" & e.GetAttribute("Quantity")).ToList()
                    End Function
        Assert.Equal({"场地平整:5000", "一般土方开挖:1000", "施工导流:1", "暂列金额:1"}, Items(hz, "//BQItem"))
        Dim hzx As New Xml.XmlDocument
        hzx.Load(hz)
        Assert.NotNull(hzx.SelectSingleNode("//SpecStruct[@SpecID='" & hzx.SelectSingleNode("//SpecList/@SpecID").Value & "']"))   ' the bill names a declared spec
        Assert.Contains("场地平整:5000", Items(pm, "//ConstructList"))
        Assert.Contains("暂列金额:", Items(pm, "//OtherProjectsItem"))
        Assert.Equal({"场地平整:5000", "一般土方开挖:1000"}, Items(sj, "//ConstructBill"))

        ' 数据导入 replaces the bill by the file's sections and items.
        Doing(Sub()
                  garvidor.FXMQD.GridM.Rows = 2
                  Reply(Hangzhou, Pick(hz), Ok)
                  m.ToolStripMenuItem81.PerformClick()
                  Assert.True(m.Enabled)
              End Sub)
        UI.Run(Sub() Assert.Equal({":分类分项工程:", "一:建筑工程:", ":场地平整:5000", ":一般土方开挖:1000", "二:机电设备及安装工程:"}, Shown().Take(5)))
    End Sub

    ''' <summary>Puts quota 10001 from the library's tree under the bill item of the row, with the quota's own 取费类别 (套定额后自动计算).</summary>
    Private Shared Sub Quota10001(ByVal m As garvidor.FrmMAIN, ByVal row As Integer)
        m.TabControl3.SelectTab(3)
        With garvidor.FXMQD
            .GridM.Cell(row, 6).SetFocus()
            .CheckBox1.Checked = True
            m.CheckBox1.Checked = True
            GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(.TreeView2, {New TreeNodeMouseClickEventArgs(.TreeView2.Nodes(0).Nodes(0).Nodes(0), MouseButtons.Left, 2, 0, 0)})
            m.CheckBox1.Checked = False
        End With
    End Sub

    ' J28: 导出PM组价文件 (PMzbjk) lists under each quota its resources, with their codes and quantities.
    <Fact>
    Public Sub PmExport_ListsEachQuotasResources()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim pm = Wj("PM.组价文件")
        Doing(Sub()
                  Quota10001(m, 4)                                    ' under 一般土方开挖
                  ReportTests.PriceLabour(m)
                  Reply(Sub(f) Click(f, "Button1"), Pick(pm), Sub(f) Click(f, "Button2"), Ok)
                  m.导出PM组价文件ToolStripMenuItem.PerformClick()
              End Sub)
        Dim x As New Xml.XmlDocument
        x.Load(pm)
        Assert.Contains("C0001:16.8", x.SelectNodes("//NormResourceItem").Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("Code") & ":" & e.GetAttribute("Quantity")))
    End Sub

    ' J28: 导出电子投标文件 (DZBS_OUT_PM) writes each bill row's name, unit, quantity and price, and under a quota row
    ' its resources.
    <Fact>
    Public Sub DzbsOutPm_WritesTheBillRowsAndTheQuotasResources()
        Dim m = ReportTests.SampleWithQuota()
        Dim lj = Wj("电子投标.xml")
        Doing(Sub()
                  ReportTests.PriceLabour(m)
                  Reply(Pick(lj))
                  m.导出电子投标文件ToolStripMenuItem.PerformClick()
              End Sub)
        Dim x As New Xml.XmlDocument
        x.Load(lj)
        Dim Rows = x.SelectNodes("//清单").Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("项目名称") & ":" & e.GetAttribute("单位") & ":" & e.GetAttribute("工程量") & ":" & e.GetAttribute("建安单价")).ToList()
        Assert.Equal({"一般土方开挖:m3:1000:14.28", "人工挖一般土方 Ⅰ~Ⅱ类土:100m3:1000:14.28"}, Rows.Skip(3).Take(2))
        Assert.Equal({"C0001:85"}, x.SelectNodes("//清单/定额/工料机").Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("电算号") & ":" & e.GetAttribute("单价")))
    End Sub

    ' J28: 导出电子投标文件 writes a resource's 合计 to the cent, also when it runs to hundreds of thousands.
    <Fact>
    Public Sub DzbsOutPm_WritesLargeResourceTotalsToTheCent()
        Dim m = ReportTests.SampleWithQuota()
        Dim lj = Wj("电子投标.xml")
        Doing(Sub()
                  ReportTests.PriceLabour(m, "12345.67")
                  Reply(Pick(lj))
                  m.导出电子投标文件ToolStripMenuItem.PerformClick()
              End Sub)
        Dim x As New Xml.XmlDocument
        x.Load(lj)
        Assert.Equal({"C0001:16.8:207407.26"}, x.SelectNodes("//清单/定额/工料机").Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("电算号") & ":" & e.GetAttribute("消耗量") & ":" & e.GetAttribute("合计")))
    End Sub

    ''' <summary>导出电子招标 of a bid project imported from the 诸暨 tender file, 场地平整 priced 12; returns the file.</summary>
    Private Shared Function QzFile() As String
        Dim zb = TenderFile("33", "诸暨.招标清单")
        OpenAs(3, "33")
        Dim lj = Wj("工程.电子招标")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"
                           UI.Messages.Clear()
                           Reply(Pick(lj), Ok, Ok, Sub(f) f.Close())
                           garvidor.My.MyProject.Forms.FrmMAIN.导出电子招标ToolStripMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"项目汇总表已经生成", "项目清单表已经生成"}, ms)
        Return lj
    End Function

    ' J28: 导出电子招标 (DZBS_OUT_QZ) writes the sections and, under each, its items' names, units, quantities and prices,
    ' in the bill's order, all under one project.
    <Fact>
    Public Sub DzbsOutQz_WritesEachItemUnderItsSection()
        Dim lj = QzFile()
        Assert.Equal({"一|建筑工程", "二|机电设备及安装工程", "三|金属结构设备及安装工程", "四|施工临时工程", "五|其他项目"},
                     Rows(lj, "select mano_Code,mano_Name from td_ManageNode where mano_Type=2 order by mano_IdxCode"))
        Assert.Equal({"建筑工程|建筑工程|||", "建筑工程|场地平整|m2|5000|12", "建筑工程|一般土方开挖|m3|1000|", "机电设备及安装工程|机电设备及安装工程|||",
                      "金属结构设备及安装工程|金属结构设备及安装工程|||", "施工临时工程|施工临时工程|||", "施工临时工程|施工导流|项|1|",
                      "其他项目|其他项目|||", "其他项目|暂列金额|项|1|50000"},
                     Rows(lj, "select mano_Name,buno_Name,buno_Unit,buno_Amount,buno_Price from td_BudgetNode join td_ManageNode on buno_ManageNodeID=mano_ManageNodeID and buno_ProjectID=mano_ProjectID order by buno_IdxCode"))
    End Sub

    ' J28: 导出电子招标 of a project whose file lacks its 项目ID tells of the summary table's failure too, not only the list's.
    <Fact>
    Public Sub DzbsOutQz_TellsWhenTheSummaryFails()
        OpenAs(1, "")
        Dim was = garvidor.Stpath
        Dim bare = Wj("工程.qzp")
        IO.File.WriteAllText(bare, "<工程/>")
        Dim ms = Doing(Sub()
                           garvidor.Stpath = bare
                           Reply(Pick(Wj("工程.电子招标")), Ok, Ok, Sub(f) f.Close())
                           garvidor.My.MyProject.Forms.FrmMAIN.导出电子招标ToolStripMenuItem.PerformClick()
                           garvidor.Stpath = was
                       End Sub)
        Assert.Contains(ms, Function(s) s.Contains("xmhzb"))
    End Sub

    ''' <summary>打开电子招标 of the file lj, then 导入清单 with the given button of its second tab.</summary>
    Private Shared Sub OpenQzList(ByVal lj As String, ByVal b As String)
        Reply(Pick(lj), Sub(f)
                            CType(f, garvidor.DZBS_OUT_QZ).TabControl1.SelectTab(1)
                            Click(f, b)
                            f.Close()
                        End Sub)
        garvidor.My.MyProject.Forms.FrmMAIN.打开电子招标ToolStripMenuItem.PerformClick()
    End Sub

    ' J28: 打开电子招标 → 导入清单, with either button, rebuilds the bill from the file: its tree, units and quantities.
    <Fact>
    Public Sub DzbsOpen_ImportRebuildsTheBillsTreeWithUnits()
        Dim lj = QzFile()
        UI.Main()
        For Each b In {"Button3", "Button1"}
            Dim ms = Doing(Sub()
                               garvidor.FXMQD.GridM.Rows = 2
                               OpenQzList(lj, b)
                           End Sub)
            Assert.Empty(ms)
            UI.Run(Sub()
                       Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:5000", "2:一般土方开挖:1000", "二:机电设备及安装工程:", "三:金属结构设备及安装工程:",
                                     "四:施工临时工程:", "1:施工导流:1", "五:其他项目:", "1:暂列金额:1"}, Shown())
                       With garvidor.FXMQD.GridM
                           Assert.Equal("m2|3|500101001001", .Cell(3, 10).Text & "|" & CStr(.Cell(3, 5).Tag) & "|" & .Cell(3, 5).Text)
                       End With
                   End Sub)
        Next
    End Sub

    ' J28: 打开电子招标 → 导入清单 of a file without sections (the empty template) leaves an empty bill that computes again.
    <Fact>
    Public Sub DzbsOpen_FileWithoutSectionsLeavesTheBillComputing()
        OpenAs(1, "")
        Dim lj = Wj("空.电子招标")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "电子招标", "招标文件", "a.mdb"), lj)
        Dim ms = Doing(Sub() OpenQzList(lj, "Button1"))
        Assert.Empty(ms)
        UI.Run(Sub()
                   Assert.True(garvidor.YNCX)
                   Assert.True(garvidor.FXMQD.GridM.AutoRedraw)
                   Assert.Equal(2, garvidor.FXMQD.GridM.Rows)
               End Sub)
    End Sub

    ' J9: 细部结构工程量 lists the bill's items with unit and quantity; 确定 writes the sum of the ticked ones as the active
    ' row's quantity, and 重新计算 sums them again.
    <Fact>
    Public Sub XBJGGCL_WritesTheTickedItemsSumAsTheRowsQuantity()
        UI.OpenSample()
        Dim m = UI.Main()
        Dim listed As New List(Of String)
        Doing(Sub()
                  garvidor.FXMQD.GridM.Cell(5, 6).SetFocus()
                  Reply(Sub(f)
                            With CType(f, garvidor.XBJGGCL).BG_XZJS
                                For r = 1 To .Rows - 1
                                    listed.Add(.Cell(r, 1).Text & ":" & .Cell(r, 2).Text & ":" & .Cell(r, 3).Text & ":" & .Cell(r, 4).Text)
                                Next
                                .Cell(2, 6).Text = "1"
                                .Cell(3, 6).Text = "1"
                                .Cell(3, 6).SetFocus()
                            End With
                            Click(f, "Button1")
                        End Sub)
                  m.细部结构工程量ToolStripMenuItem.PerformClick()
              End Sub)
        Assert.Equal({"一:建筑工程::", "1:场地平整:m2:5000", "2:一般土方开挖:m3:1000", "3:普通混凝土:m3:200"}, listed.Take(4))
        UI.Run(Sub()
                   Assert.Equal("3:普通混凝土:6000", Shown()(4))
                   garvidor.FXMQD.GridM.Cell(3, 12).Text = "4000"
                   m.ToolStripButton12.PerformClick()
                   Assert.Equal("3:普通混凝土:5000", Shown()(4))
               End Sub)
    End Sub

    ''' <summary>
    ''' A small PM 招标文件 as 导入PM招标文件 reads it: 工程属性 by position, 建筑 (two items, one under a title), an empty
    ''' 机电, 金结 with 闸门安装, 施工临时工程 with 施工导流 and 其他项目 with 暂列金额; with titles, 建筑's items sit under
    ''' that many nested titles more.
    ''' </summary>
    Private Shared Function PmTender(Optional ByVal titles As Integer = 0) As String
        Dim lj = Wj("PM招标.xml")
        Dim Item = Function(tag As String, name As String, unit As String, q As String, type As String) _
                       "<" & tag & " OrdCode=""1"" Code=""50010100100" & q.Length & """ Name=""" & name & """ Remark="""" Variable=""V" & name.Length & q & """ Type=""" & type & """ Unit=""" & unit & """ Quantity=""" & q & """ Formulas=""" & q & """/>"
        Dim Head = Function(tag As String, idx As String, name As String) "<" & tag & " OrdCode=""" & idx & """ Code="""" Name=""" & name & """ Remark="""" Variable=""T" & idx & """>"
        IO.File.WriteAllText(lj, "<?xml version=""1.0"" encoding=""utf-8""?><Project><BasicInforTable>" &
            String.Concat(Enumerable.Range(0, 27).Select(Function(i) "<BasicInforItem Content=""" & If(i = 1, "PM工程", If(i = 18, "招标人甲", If(i = 26, "代理人乙", ""))) & """/>")) & "</BasicInforTable>" &
            "<ConstructionTable><ConstrucTable>" & Head("ConstrucTitle", "一", "建筑工程") & String.Concat(Enumerable.Repeat(Head("ConstrucTitle", "1", "土石方"), titles)) &
            Item("ConstructList", "土方开挖", "m3", "1000", "8") & Item("ConstructList", "石方开挖", "m3", "500", "8") & String.Concat(Enumerable.Repeat("</ConstrucTitle>", titles)) & "</ConstrucTitle></ConstrucTable>" &
            "<ElectromechanicaTable>" & Head("ElectromechanicalTitle", "二", "机电设备及安装工程") & "</ElectromechanicalTitle></ElectromechanicaTable>" &
            "<MetalTable>" & Head("MetalTitle", "三", "金属结构设备及安装工程") & Item("ConstructList", "闸门安装", "t", "20", "8") & "</MetalTitle></MetalTable></ConstructionTable>" &
            "<MeasureProjectTable>" & Head("MeasureProjectTitle", "四", "施工临时工程") & Item("MeasureProjectList", "施工导流", "项", "1", "9") & "</MeasureProjectTitle></MeasureProjectTable>" &
            "<OtherProjectTable>" & Head("OtherProjectsItem", "五", "其他项目") & Item("OtherProjectsItem", "暂列金额", "项", "1", "") & "</OtherProjectsItem></OtherProjectTable></Project>")
        Return lj
    End Function

    ''' <summary>导入PM招标文件: 选择 the file, 导入, OK.</summary>
    Private Shared Sub ImportPm(ByVal lj As String)
        Reply(Sub(f) Click(f, "Button1"), Pick(lj), Sub(f) Click(f, "Button2"), Ok)
        garvidor.My.MyProject.Forms.FrmMAIN.导入PM招标文件ToolStripMenuItem.PerformClick()
    End Sub

    ' J28: 导入PM招标文件 fills the bill from the PM file, and 重新计算 keeps its quantities (the PM formula stays a tag).
    <Fact>
    Public Sub PmTender_ImportedQuantitiesSurviveRecalculation()
        Dim pm = PmTender()
        OpenAs(1, "")
        Dim ms = Doing(Sub()
                           ImportPm(pm)
                           garvidor.My.MyProject.Forms.FrmMAIN.ToolStripButton12.PerformClick()
                       End Sub)
        UI.Run(Sub() Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:土方开挖:1000", "1:石方开挖:500", "二:机电设备及安装工程:", "三:金属结构设备及安装工程:",
                                   "1:闸门安装:20", "四:施工临时工程:", "1:施工导流:1", "五:其他项目:", "1:暂列金额:1"}, Shown()))
    End Sub

    ' J28: 导入PM招标文件 fills 工程属性 from the file's basic items by position: 招标人名称 from item 18, 代理人名称 from 26.
    <Fact>
    Public Sub PmTender_ImportFillsTheTenderersAndAgentsNames()
        Dim pm = PmTender()
        OpenAs(1, "")
        Doing(Sub() ImportPm(pm))
        UI.Run(Sub() Assert.Equal("PM工程|招标人甲|代理人乙", String.Join("|", {"GCMC", "ZBRMC", "DLRMC"}.Select(Function(c) garvidor.GetPValuebyCode(c)))))
    End Sub

    ' J28: 导出PM组价文件 writes every section's items with quantity and total: the PM-imported bill, and the quantities
    ' of an ordinary bill's items.
    <Fact>
    Public Sub PmBidFile_HoldsEverySectionsItemsWithQuantityAndTotal()
        Dim pm = PmTender()
        OpenAs(1, "")
        Dim zj = ""
        Dim Export = Sub()
                         zj = Wj("PM.组价文件")
                         UI.Answers.Clear()
                         Reply(Sub(f) Click(f, "Button1"), Pick(zj), Sub(f) Click(f, "Button2"), Ok)
                         garvidor.My.MyProject.Forms.FrmMAIN.导出PM组价文件ToolStripMenuItem.PerformClick()
                     End Sub
        Dim Items = Function(xpath As String) As List(Of String)
                        Dim x As New Xml.XmlDocument
                        x.Load(zj)
                        Return x.SelectNodes(xpath).Cast(Of Xml.XmlElement)().Select(Function(e) e.GetAttribute("Name") & ":" & e.GetAttribute("Unit") & ":" & e.GetAttribute("Quantity") & ":" & e.GetAttribute("Total")).ToList()
                    End Function
        Doing(Sub()
                  ImportPm(pm)
                  garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"
                  garvidor.My.MyProject.Forms.FrmMAIN.ToolStripButton12.PerformClick()
                  Export()
              End Sub)
        Assert.Equal({"土方开挖:m3:1000:12000.00", "石方开挖:m3:500:"}, Items("//ConstrucTitle/ConstructList"))
        Assert.Equal({"闸门安装:t:20:"}, Items("//MetalTitle/ConstructList"))
        Assert.Equal({"施工导流:::"}, Items("//MeasureProjectTitle/MeasureProjectList"))

        Doing(Sub()
                  TenderBill()
                  Export()
              End Sub)
        Assert.Equal({"场地平整:m2:5000:", "一般土方开挖:m3:1000:"}, Items("//ConstrucTitle/ConstructList"))
        Assert.Equal({"施工导流:::"}, Items("//MeasureProjectTitle/MeasureProjectList"))
    End Sub

    ' J28: 导出PM组价文件 writes an item under two titles with its fee in Fees and Overhead empty, as at the levels above.
    <Fact>
    Public Sub PmBidFile_WritesTheFeesOfAnItemUnderTwoTitles()
        Dim pm = PmTender(2)
        OpenAs(1, "")
        Dim m = UI.Main()
        Dim zj = Wj("PM.组价文件")
        Doing(Sub()
                  ImportPm(pm)
                  Quota10001(m, 5)                                    ' under 土方开挖
                  ReportTests.PriceLabour(m)
                  Reply(Sub(f) Click(f, "Button1"), Pick(zj), Sub(f) Click(f, "Button2"), Ok)
                  m.导出PM组价文件ToolStripMenuItem.PerformClick()
              End Sub)
        Dim x As New Xml.XmlDocument
        x.Load(zj)
        Dim e = CType(x.SelectSingleNode("//ConstrucTitle/ConstrucTitle/ConstrucTitle/ConstructList[@Name='土方开挖']"), Xml.XmlElement)
        Assert.Equal("0.29::0.8:1.08", String.Join(":", {"Measures", "Overhead", "Fees", "Profit"}.Select(Function(a) e.GetAttribute(a))))
    End Sub

    ' J28: 生成水利审价数据 writes a bill whose 金结 section carries 安吉's tag 3 under MetalTitle.
    <Fact>
    Public Sub SLSJData_WritesTheMetalSectionTaggedThree()
        OpenAs(2, "71")
        Dim sj = Wj("审价.xml")
        Dim ms = Doing(Sub()
                           TenderBill("3")
                           Reply(Sub(f) Click(f, "Button1"), Pick(sj), Sub(f) Click(f, "Button2"), Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.生成水利审价数据ToolStripMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("导出完成！", ms)
        Dim x As New Xml.XmlDocument
        x.Load(sj)
        Assert.Equal("金属结构设备及安装工程", x.SelectSingleNode("//MetalTitle").Attributes("Name").Value)
    End Sub

    ' J28: SLSJData's duxmxx reads the same basic items as 导入PM招标文件: 招标人名称 from item 18, 代理人名称 from 26.
    <Fact>
    Public Sub SLSJData_ReadsTheTenderersAndAgentsNames()
        Dim pm = PmTender()
        OpenAs(1, "")
        UI.Run(Sub()
                   Using f As New garvidor.SLSJData
                       f.xmldoc.Load(pm)
                       f.duxmxx()
                   End Using
                   Assert.Equal("PM工程|招标人甲|代理人乙", String.Join("|", {"GCMC", "ZBRMC", "DLRMC"}.Select(Function(c) garvidor.GetPValuebyCode(c))))
               End Sub)
    End Sub

    ' 导入 checks the tender file's area against the project's: a file of another area is refused, 导入招标文件 stays offered.
    <Fact>
    Public Sub ImportTender_RefusesAFileOfAnotherArea()
        Dim zb = TenderFile("33", "诸暨.招标清单")
        OpenAs(3, "49")
        Dim bill As List(Of String) = Nothing
        UI.Run(Sub() bill = Shown())
        Dim ms = Doing(Sub() ImportTender(zb))
        Assert.Contains("模板与招标文件地区不一致！（模板地区ID:49;招标文件地区ID:33）", ms)
        Assert.DoesNotContain("导入成功！", ms)
        UI.Run(Sub() Assert.Equal(bill, Shown()))                      ' the refused file leaves the bill as it was
        UI.Run(Sub() Assert.True(garvidor.My.MyProject.Forms.FrmMAIN.ImportZBMenuItem.Enabled))
    End Sub

    ' 更新 takes only a tender file of the same tender (project GUID): another one is refused and the bid bill is kept.
    <Fact>
    Public Sub UpdateTender_RefusesAFileOfAnotherTender()
        Dim zb = TenderFile("33", "诸暨.招标清单")
        Dim other = TenderFile("33", "另一标.招标清单")
        OpenAs(3, "33")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", other)
                                     Type(f, "TextBox2", Wj("更新.qzp"))
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"标底文件并非出自同一标底，请重新导入组价！"}, ms)
        UI.Run(Sub() Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:5000"}, Shown().Take(3)))
    End Sub

    ' 杭州桐庐 (91) and BELBENIX (92) 更新: closing 单位工程选择 without choosing a unit fails the update.
    <Theory>
    <InlineData("91")>
    <InlineData("92")>
    Public Sub UpdateTender_UnitNotChosenFails(ByVal area As String)
        Dim zb = TenderFile(area, "招标清单")
        OpenAs(3, area)
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb)
                                     Type(f, "TextBox2", Wj("更新.qzp"))
                                     Click(f, "Button2")
                                 End Sub, Sub(f) f.Close(), Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"更新失败！"}, ms)
    End Sub

    ' J25 台州 (69), 仙居 (74), 诸暨 (33), 丽水庆元 (96), 丽水青田 (29) and 杭州余杭 (66): a tender file of another tender
    ' is refused and leaves the bid bill computing (a price typed then gives the item's total); 更新 from the tender
    ' file keeps every provisional-price material it marks.
    <Theory>
    <InlineData("69")>
    <InlineData("74")>
    <InlineData("33")>
    <InlineData("96")>
    <InlineData("29")>
    <InlineData("66")>
    Public Sub TZUpdate_RefusalLeavesTheBillComputingAndEveryProvisionalMaterialStays(ByVal area As String)
        Dim other = TenderFile(area, "另一标.招标清单")
        OpenAs(2, area)
        Dim zb = Wj("招标清单")
        Doing(Sub()
                  TenderBill()
                  With garvidor.FCLK.GRID1
                      For Each c In {"C0030", "C0031"}
                          .AddItem("", True)
                          .Cell(.Rows - 1, 1).Text = c
                          .Cell(.Rows - 1, garvidor.GRID_COL("暂定材料")).Text = "暂定价材料"
                      Next
                  End With
                  ExportTender(zb)
              End Sub)
        OpenAs(3, area)
        Dim Update = Sub(lj As String, output As String)
                         UI.Messages.Clear()
                         Reply(Sub(f)
                                   Type(f, "TextBox1", lj)
                                   Type(f, "TextBox2", output)
                                   Click(f, "Button2")
                               End Sub, Ok, Ok, Ok)
                         garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                         UI.Answers.Clear()
                     End Sub
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           Update(other, Wj("更新.qzp"))
                           garvidor.FXMQD.GridM.Cell(3, 15).Text = "12"
                       End Sub)
        Assert.Equal({"标底文件并非出自同一标底，请重新导入组价！"}, ms)
        UI.Run(Sub() Assert.Equal(60000, garvidor.FXMQD.GridM.Cell(3, 17).DoubleValue))
        ms = Doing(Sub() Update(zb, Wj("更新.qzp")))
        Assert.Contains("更新成功！", ms)
        UI.Run(Sub()
                   With garvidor.FCLK.GRID1
                       Assert.Equal(2, Enumerable.Range(1, .Rows - 1).Count(Function(r) .Cell(r, garvidor.GRID_COL("暂定材料")).Text = "暂定价材料"))
                   End With
               End Sub)
        ' A copy that cannot be written (its folder is missing) stops the update and the project keeps its path.
        Dim was = garvidor.Stpath
        ms = Doing(Sub() Update(zb, Dqlj & "/无此目录/更新.qzp"))
        Assert.DoesNotContain("更新成功！", ms)
        Assert.Equal(was, garvidor.Stpath)
    End Sub

    ' The 招投标 menus follow the project type and whether a tender file has been imported (UpdateZTMenuItem).
    <Fact>
    Public Sub Menus_FollowTheProjectTypeAndTheImport()
        Dim State = Function() As String
                        Dim m = UI.Main()
                        Dim s = ""
                        UI.Run(Sub() s = String.Join(",", New Boolean() {m.OutZBMenuItem.Enabled, m.ImportZBMenuItem.Enabled, m.UpdateZBMenuItem.Enabled, m.OutZJMenuItem.Enabled}.Select(Function(b) b.ToString())))
                        Return s
                    End Function
        Dim zb = TenderFile("33", "诸暨.招标清单")
        Assert.Equal("True,False,False,False", State())
        OpenAs(3, "33")
        Assert.Equal("False,True,False,False", State())
        Doing(Sub() ImportTender(zb))
        Assert.Equal("False,False,True,True", State())
        OpenAs(1, "")
        Assert.Equal("False,False,False,False", State())
    End Sub

    ' 新建工程 offers each region's 招标 and 投标 templates; a project made from one is that region's 招标 or 投标 project.
    <Fact>
    Public Sub Menus_NewProjectFromARegionsTemplate()
        Dim m = UI.Main()
        For Each lx In {"招标", "投标"}
            Dim lj = Wj("工程.qzp")
            Doing(Sub()
                      Reply(Sub(f)
                                Dim k = CType(f, garvidor.F_KSCK)
                                k.TreeView1.SelectedNode = k.TreeView1.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "[01]浙江水利")
                                k.Grid1.Cell(Enumerable.Range(1, k.Grid1.Rows - 1).First(Function(r) k.Grid1.Cell(r, 1).Text = "绍兴诸暨-" & lx & "工程.qzp"), 1).SetFocus()
                                Reply(Pick(lj))
                                k.Button2.PerformClick()
                            End Sub)
                      m.新建工程ToolStripMenuItem.PerformClick()
                  End Sub)
            Assert.Equal(lj & "|33|" & (lx = "招标") & "|" & (lx = "投标"), garvidor.Stpath & "|" & garvidor.ZT_AreaID & "|" & m.OutZBMenuItem.Enabled & "|" & m.ImportZBMenuItem.Enabled)
        Next
    End Sub

    ' J23/J24: a project made with 新建工程 from a region's 招标 template has the 暂列金额 row its export reads by tag (杭州富阳
    ' and 杭州建德: tag 53 under 独立费用; 丽水青田: the tag-6 row after it, which its export writes as the 暂列); the amount
    ' typed on it goes into the tender file, and the bid project imports it.
    <Fact>
    Public Sub NewTenderProject_ProvisionalSumReachesTheBid()
        Dim m = UI.Main()
        For Each dq In {"杭州富阳|57", "丽水青田|29", "杭州建德|86"}
            Dim a = dq.Split("|"c)
            Dim lj = Wj("工程.qzp")
            Dim zb = Wj("招标清单")
            Dim ms = Doing(Sub()
                               Reply(Sub(f)
                                         Dim k = CType(f, garvidor.F_KSCK)
                                         k.TreeView1.SelectedNode = k.TreeView1.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "[01]浙江水利")
                                         k.Grid1.Cell(Enumerable.Range(1, k.Grid1.Rows - 1).First(Function(r) k.Grid1.Cell(r, 1).Text = a(0) & "-招标工程.qzp"), 1).SetFocus()
                                         Reply(Pick(lj))
                                         k.Button2.PerformClick()
                                     End Sub)
                               m.新建工程ToolStripMenuItem.PerformClick()
                               UI.Answers.Clear()
                               With garvidor.FXMQD.GridM
                                   .Cell(Enumerable.Range(1, .Rows - 1).First(Function(r) .Cell(r, 6).Text = "暂列金额"), 15).Text = "50000"
                               End With
                               SetInfo("BZSJ", "2024-05-01")
                               SetInfo("ZBRMC", "某水利局")
                               m.ToolStripButton12.PerformClick()                  ' 重新计算
                               ExportTender(zb)
                           End Sub)
            Assert.True(ms.Contains("导出成功！"), a(1) & ": " & String.Join(" / ", ms))
            ' 杭州建德's cost summary: the whole project's total holds the 暂列金额 too.
            If a(1) = "86" Then Assert.Equal({"整体工程|50000"}, Rows(zb, "select cosu_Name,cosu_Total from td_CostSum where cosu_Name='整体工程'"))
            OpenAs(3, a(1))
            ms = Doing(Sub() ImportTender(zb))
            Assert.Contains("导入成功！", ms)
            UI.Run(Sub()
                       With garvidor.FXMQD.GridM
                           Assert.Contains(a(1) & ":暂列金额:50000", Enumerable.Range(1, .Rows - 1).Select(Function(r) a(1) & ":" & .Cell(r, 6).Text & ":" & Val(.Cell(r, 17).Text)))
                       End With
                   End Sub)
        Next
    End Sub

    ' 台州玉环 (55) packs its tender file as a zip of the database; its import unpacks it and refuses a file that is not one.
    <Fact>
    Public Sub ZippedTenderFile_ImportsAndAPlainFileIsRefused()
        Dim zb = TenderFile("55", "玉环.招标清单")
        ' A file that cannot be packed (its folder is gone) fails the export.
        Dim ms = Doing(Sub() ExportTender(zb & ".无/玉环.招标清单"))
        Assert.Equal({"压缩失败！", "导出失败！"}, ms.Where(Function(t) t.StartsWith("压缩") OrElse t.StartsWith("导出")))
        Dim plain = TenderFile("33", "诸暨.招标清单")
        Assert.Equal("PK", IO.File.ReadAllText(zb).Substring(0, 2))
        OpenAs(3, "55")
        ms = Doing(Sub() ImportTender(plain))
        Assert.Contains("解压失败！", ms)
        Assert.Equal("", garvidor.ZT_ZBVersion)
        ms = Doing(Sub() ImportTender(zb))
        Assert.Contains("导入成功！", ms)
        UI.Run(Sub() Assert.Equal({":分类分项工程:", "一:建筑工程:", "1:场地平整:5000"}, Shown().Take(3)))
        ' A 引用单价 bill whose referenced bill is gone does not stop the bid file.
        Dim tb = Wj("玉环.组价文件")
        ms = Doing(Sub()
                       garvidor.FXMQD.GridM.Cell(4, 23).Text = "引用单价"
                       garvidor.FXMQD.GridM.Cell(4, 15).Tag = "99"
                       SetInfo("BZSJ", "2024-06-01")
                       SetInfo("TBRMC", "某建设公司")
                       ExportBid(tb)
                   End Sub)
        Assert.Contains("导出成功！", ms)
    End Sub

    ' 丽水庆元 (96) reports a missing section node only when the tender file lacks it.
    <Fact>
    Public Sub LSQYImport_ReportsOnlyTheSectionsTheFileLacks()
        Dim zb = TenderFile("96", "庆元.招标清单")
        OpenAs(2, "96")
        Dim zb2 = Wj("庆元(无金结).招标清单")
        Doing(Sub()
                  TenderBill()
                  garvidor.FXMQD.GridM.Cell(6, 21).Tag = ""
                  ExportTender(zb2)
              End Sub)
        OpenAs(3, "96")
        Dim ms = Doing(Sub() ImportTender(zb))
        Assert.Contains("导入成功！", ms)
        Assert.DoesNotContain(ms, Function(t) t.Contains("管理节点不存在"))
        OpenAs(3, "96")
        ms = Doing(Sub() ImportTender(zb2))
        Assert.Equal({"金属结构设备及安装工程管理节点不存在！", "导入失败！"}, ms.Where(Function(t) t.Contains("节点") OrElse t.StartsWith("导入")))
    End Sub

    ' 杭州建德 (86) asks which 单位工程 of the tender file to import (DWGCXZ) and imports its bill.
    <Fact>
    Public Sub HZJDImport_AsksForTheUnitProject()
        Dim zb = TenderFile("86", "建德.招标清单")
        OpenAs(3, "86")
        Dim units As New List(Of String)
        Dim ms = Doing(Sub()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb)
                                     Click(f, "Button2")
                                 End Sub,
                                 Sub(f)
                                     Dim g = CType(f, garvidor.DWGCXZ).Grid1
                                     For i = 1 To g.Rows - 1
                                         units.Add(g.Cell(i, 1).Text)
                                     Next
                                     Ok(f)
                                 End Sub, Ok, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.ImportZBMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"单位工程"}, units)
        Assert.Contains("导入成功！", ms)
        UI.Run(Sub() Assert.Equal({"一:建筑工程:", "1:场地平整:5000"}, Shown().Skip(1).Take(2)))
    End Sub

    ' Tenderfrm's XML 检查 (安吉) checks the named file against DZJK\hzaj.xsd and says when there is no file.
    <Fact>
    Public Sub XmlCheck_ReportsNoFileAndChecksAgainstTheSchema()
        OpenAs(2, "71")
        Dim good = Wj("好.ajzb")
        Dim bad = Wj("坏.ajzb")
        IO.File.WriteAllText(good, "<?xml version=""1.0"" encoding=""utf-8""?><JingJiBiao Gcmc=""x""><ZhaoBiaoXx Zbr=""y""/></JingJiBiao>")
        IO.File.WriteAllText(bad, "<?xml version=""1.0"" encoding=""utf-8""?><JingJiBiao><Foo/></JingJiBiao>")
        Dim boxes As New List(Of String)
        Dim ms = Doing(Sub()
                           TenderBill("3")
                           Reply(Sub(f)
                                     Click(f, "Button2")
                                     Click(f, "Button1")
                                 End Sub, Ok,
                                 Sub(f)
                                     Dim t As garvidor.Tenderfrm = f
                                     For Each lj In {"", good & ".无", bad, good}
                                         t.TextBox1.Text = lj
                                         t.TextBox2.Text = ""
                                         t.Button3.PerformClick()
                                         boxes.Add(t.TextBox2.Text)
                                     Next
                                     f.Close()
                                 End Sub, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.OutZBMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("文件还未生成！", ms)
        Assert.Contains("文件不存在！", ms)
        Assert.Contains("***检测错误***", boxes(2))
        Assert.Contains("***检测通过！***", boxes(3))
    End Sub

    ' 杭州临安 (78) writes the 编制人 as the tender file's writer and the 招标人 as its investor.
    <Fact>
    Public Sub HZLATender_WritesTheWriterAndTheInvestor()
        OpenAs(2, "78")
        Dim lj = Wj("临安.招标清单")
        Doing(Sub()
                  TenderBill()
                  SetInfo("BZRY", "张三")
                  ExportTender(lj)
              End Sub)
        Assert.Equal({"张三|某水利局"}, Rows(lj, "select Proj_Writer,proj_Investor from td_Project"))
    End Sub

    ' 杭州建德 (86) 更新: a row the bidder added under the bill's last item stays under it, after it.
    <Fact>
    Public Sub HZJDUpdate_KeepsARowAddedUnderTheLastItem()
        Dim zb = TenderFile("86", "建德.招标清单")
        OpenAs(3, "86")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           With garvidor.FXMQD.GridM
                               .AddItem("", True)
                               .Cell(.Rows - 1, 5).Tag = 4
                               .Cell(.Rows - 1, 6).Text = "暂列明细"
                               garvidor.XMQDJLS()
                           End With
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb)
                                     Type(f, "TextBox2", Wj("更新.qzp"))
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Contains("更新成功！", ms)
        UI.Run(Sub() Assert.Equal({"1:暂列金额:1", ":暂列明细:"}, Shown().Skip(Shown().Count - 2)))
    End Sub

    ' J26/J25 嘉兴桐乡 (102) and 温州文成 (108): the bid file's 整体工程 cost is the whole bid's total, and 更新 keeps the
    ' row the bidder added under the bill's last item, after it.
    <Theory>
    <InlineData("102")>
    <InlineData("108")>
    Public Sub BidAndUpdate_WholeCostAndARowUnderTheLastItem(ByVal area As String)
        OpenAs(2, area)
        Dim zb = Wj("招标清单")
        Dim zb2 = Wj("招标清单(更新)")
        Doing(Sub()
                  TenderBill()
                  ExportTender(zb)
                  garvidor.FXMQD.GridM.Cell(3, 12).Text = "6000"
                  ExportTender(zb2)
              End Sub)
        OpenAs(3, area)
        Dim tb = Wj("组价文件")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           ExportBid(tb)
                           UI.Answers.Clear()
                           With garvidor.FXMQD.GridM                         ' a quota under 暂列金额, the last row
                               .AddItem("", True)
                               .Cell(.Rows - 1, 5).Tag = 4
                               .Cell(.Rows - 1, 5).Text = "10001"
                               .Cell(.Rows - 1, 6).Text = "人工挖土"
                               .Cell(.Rows - 1, 12).Text = "2"
                               garvidor.XMQDJLS()
                           End With
                           UI.Messages.Clear()
                           Reply(Sub(f)
                                     Type(f, "TextBox1", zb2)
                                     Type(f, "TextBox2", Wj("更新.qzp"))
                                     Click(f, "Button2")
                                 End Sub, Ok, Ok)
                           garvidor.My.MyProject.Forms.FrmMAIN.UpdateZBMenuItem.PerformClick()
                       End Sub)
        Assert.Equal({"50000"}, Rows(tb, "select cosu_Total from td_CostSum_Bid where cosu_Name='整体工程'"))
        Assert.Equal({"更新成功！"}, ms)
        UI.Run(Sub() Assert.Equal({":分类分项工程:", "1:场地平整:6000", "1:暂列金额:1", ":人工挖土:2"}, Shown().Where(Function(r, i) i = 0 OrElse i = 2 OrElse i >= 9)))
    End Sub

    ' J23/J26 台州 (69), 三门 (49), 临海 (56), 天台 (79), 温州 (116): the bid file carries the cost summary, whose
    ' 整体工程 is the whole bill's total (其他项目 included); the tender file of all but 台州 carries one too.
    <Theory>
    <InlineData("69")>
    <InlineData("49")>
    <InlineData("56")>
    <InlineData("79")>
    <InlineData("116")>
    Public Sub TZBidFile_CarriesTheCostSummary(ByVal area As String)
        Dim zb = TenderFile(area, "招标清单")
        If area <> "69" Then Assert.Contains("整体工程", Rows(zb, "select cosu_Name from td_CostSum"))
        OpenAs(3, area)
        Dim tb = Wj("组价文件")
        Dim ms = Doing(Sub()
                           ImportTender(zb)
                           SetInfo("BZSJ", "2024-06-01")
                           SetInfo("TBRMC", "某建设公司")
                           ExportBid(tb)
                       End Sub)
        Assert.Contains("导出成功！", ms)
        Assert.Equal({"50000"}, Rows(tb, "select cosu_Total from td_CostSum_Bid where cosu_Name='整体工程'"))
    End Sub
End Class

' Lets the user pick a report from one of two node trees drawn in FlexCell grids, Grid2 over
' m_Tree and Grid5 over m_BZTree, and prepares Grid1 and the option controls for that report. A
' click first checks whether it landed on the small expand box in the tree column, and if so shows
' or hides the rows of that node's children. It then maps the active grid row to a node (grid row
' r is node r + 1) and branches on the node's exact text. Each branch either opens a fixed .flx
' layout into Grid1 and locks it, or writes a template folder into Label5.Text and calls hqqdb,
' sometimes followed by sjhx. Each branch also enables only the ComboBox1–3, NumericUpDown2 and
' ToolStripButton25 options that the report uses, and ComboBox2 lists rows of FXMQD.GridM as
' "row-text" entries.
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text of the node last clicked in either tree; Grid2_Click and Grid5_Click both set it before
    ''' they branch, including for Grid5 nodes above level 3 that build no report.
    ''' </summary>
    Private jdmc_str As String

    ''' <summary>
    ''' The report grid: branches load a .flx layout into it with OpenFile, or leave it to hqqdb;
    ''' NumericUpDown4 sets its first printed page number.
    ''' </summary>
    Friend WithEvents Grid1 As FlexCell.Grid

    Private Sub Grid2_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.Click
        ' Any failing statement is skipped and the handler continues with the next one, so a bad
        ' cell tag or an empty ComboBox2 list does not stop the rest of the setup.
        On Error Resume Next
        Dim pt As System.Drawing.Point, c As FlexCell.Cell
        Dim nd As Node
        Dim k As Integer
        ' Click carries no coordinates, so the cursor's screen position is converted into Grid2
        ' client coordinates for HitTest and for the expand-box test below.
        pt = Grid2.PointToClient(Cursor.Position)

        c = Grid2.HitTest(pt.X, pt.Y)
        If Not c Is Nothing Then
            ' Row 0 is the header and has no node; only a click in the tree column m_Col can hit
            ' an expand box.
            If c.Row > 0 And c.Col = m_Col Then

                ' Tree nodes are numbered one ahead of grid rows, so grid row 3 is node 4; the
                ' same +1 mapping is used for the active row below and in Grid5_Click.
                nd = m_Tree.FindNode(c.Row + 1)

                If Not nd Is Nothing Then
                    ' The 8x8 box is indented 10 pixels per level below 1 and centred vertically;
                    ' for a level-2 node in a cell at Left 100, Top 40, Height 21 it spans x
                    ' 112–119 and y 46–53.
                    Dim rcExpand As New System.Drawing.Rectangle(c.Bounds.Left + 2 + (nd.Level - 1) * 10, c.Bounds.Top + (c.Bounds.Height - 9) / 2, 8, 8)
                    If rcExpand.Contains(pt) Then
                        If nd.Expanded Then
                            nd.Collapse()
                            Grid2.AutoRedraw = False
                            ' Collapsing hides the ChildrenCount grid rows directly under the
                            ' clicked row; redraw is off during the loop so the grid repaints once
                            ' at the end.
                            For k = 1 To nd.ChildrenCount
                                Grid2.Row(c.Row + k).Visible = False
                            Next k
                            Grid2.AutoRedraw = True
                            Grid2.Refresh()
                        Else
                            nd.Expand()
                            Grid2.AutoRedraw = False
                            For k = 1 To nd.ChildrenCount
                                ' Expanding shows a child row only when that child node reports
                                ' itself visible, so rows hidden under a still-collapsed
                                ' sub-branch stay hidden.
                                If nd.FindNode(k + 1).Visible = True Then
                                    Grid2.Row(c.Row + k).Visible = True
                                End If
                            Next k
                            Grid2.AutoRedraw = True
                            Grid2.Refresh()

                        End If
                    End If
                End If
            End If
        End If
        Dim dfg As Integer = 0
        Dim n As Node
        ' This part runs on every click, hit or not, and uses the active cell rather than the hit
        ' cell, so a click on the expand box also selects that row's report.
        n = m_Tree.FindNode(Grid2.ActiveCell.Row + 1)
        jdmc_str = n.Text
        Dim XMMC, JDMC, FBMC1 As String
        XMMC = n.Text
        ' JDMC, the parent's text, is only tested by the 9.1 and 9.2 branches, where the same
        ' report name must sit under "(9)混凝土砂浆类".
        JDMC = n.Parent.Text
        If n.Level > 2 Then
            FBMC1 = n.Parent.Parent.Text
        End If
        ' Matching is on the full node text, prefix included; a text that matches no branch leaves
        ' Grid1 and every option control as the previous selection left them.
        If XMMC = "(1)封面" Then
            Label5.Text = "公共报表\封面"
            ' Branches of this kind name the template folder in Label5.Text before calling hqqdb,
            ' as Grid5_Click does with its 浙江清单 folders.
            hqqdb()
            ComboBox3.Enabled = False
            ComboBox2.Enabled = False
            ComboBox1.Enabled = True
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "(2)总概算表" Then
            Label5.Text = "总概算表"
            ' Fixed-layout branches open a .flx file under the program's FLEXGRID folder and lock
            ' Grid1 so the opened layout cannot be edited.
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\概算表格\总概算表.flx")
            Grid1.Locked = True
            ToolStripButton25.Enabled = False
            ComboBox2.Enabled = False
            ComboBox1.Enabled = True
            ComboBox3.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "(3)概算工程量清单" Then
            Label5.Text = "公共报表\概算表格\概算清单"
            ' Setting Rows to 1 first discards every row after the first, so the following 20 rows
            ' start empty instead of keeping the previous report's cells.
            Grid1.Rows = 1
            Grid1.Rows = 20
            ComboBox1.Enabled = False
            ComboBox2.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = True
            ' The level limit is fixed at 3 here; only rows whose column-5 tag is at most this
            ' value enter ComboBox2.
            NumericUpDown2.Value = 3
            ComboBox2.Items.Clear()
            With FXMQD.GridM

                    ' Rows from 2 to the last are scanned; each kept entry is the row number, a
                    ' dash and the column-6 text, so its number can be split off later.
                    For i = 2 To .Rows - 1
                        If CDbl(.Cell(i, 5).Tag) <= NumericUpDown2.Value Then
                            ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)
                        End If
                    Next i
            End With
            ' Selects the first listed entry; when no row passed the filter, Items(0) fails and
            ' the line is skipped, leaving ComboBox2's text unchanged.
            ComboBox2.Text = ComboBox2.Items(0).ToString
        ElseIf XMMC = "(4)报价汇总表" Then
            Label5.Text = "公共报表\报价汇总表"
            hqqdb()
            ComboBox2.Enabled = False
            ComboBox1.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            NumericUpDown2.Value = 2
        ElseIf XMMC = "(5)工程量清单表(合并)" Then
            Label5.Text = "公共报表\清单合并"
            hqqdb()
            ComboBox2.Enabled = False
            ComboBox1.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "(6)工程量清单表(按分部)" Then
            Dim remeberthings As Node

            Label5.Text = "公共报表\清单分组"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True

            NumericUpDown2.Enabled = True
            ' With DFA set to "YES", the list is limited to the branch chosen in ComboBox4;
            ' otherwise every row of FXMQD.GridM is scanned with limit GSYS + 2.
            If DFA = "YES" Then
                NumericUpDown2.Value = 3
                ' The number before the first dash in ComboBox4, plus one, gives that row's node
                ' in m_Root, using the same row-to-node offset as the trees.
                remeberthings = m_Root.FindNode(Val((ComboBox4.Text.Split("-").GetValue(0))) + 1)
                ComboBox2.Items.Clear()
                With FXMQD.GridM
                    ' The string part is converted to a number, so "12" with a node of 5 children
                    ' scans rows 12 to 17: the chosen row and the rows after it.
                    For i = ComboBox4.Text.Split("-").GetValue(0) To ComboBox4.Text.Split("-").GetValue(0) + remeberthings.ChildrenCount
                        If CDbl(.Cell(i, 5).Tag) <= NumericUpDown2.Value Then
                            ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)
                        End If
                    Next i
                End With
            Else
                NumericUpDown2.Value = GSYS + 2
                ComboBox2.Items.Clear()
                With FXMQD.GridM
                    For i = 2 To .Rows - 1
                        If CDbl(.Cell(i, 5).Tag) <= NumericUpDown2.Value Then
                            ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)
                        End If
                    Next i
                End With
            End If
            ComboBox2.Text = ComboBox2.Items(0).ToString
        ElseIf XMMC = "7.1-套价分析表" Then
            Label5.Text = "公共报表\套价分析表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "7.2-定额单价汇总表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\定额汇总表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "7.3-单价费用分析汇总表" Then
            ' The folder root is read from cell (10, 2) of FrmMAIN.RJCSGRID instead of the fixed
            ' "公共报表"; 7.4, 10.2 and (13) build their paths the same way.
            Label5.Text = FrmMAIN.RJCSGRID.Cell(10, 2).Text & "\单价费用分析"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "7.4-分部报价组成表" Then
            Label5.Text = FrmMAIN.RJCSGRID.Cell(10, 2).Text & "\分部报价组成表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "7.5-总价项目分解表" Then
            Dim remeberthings As Node
            ComboBox1.Enabled = True
            ComboBox2.Enabled = True
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            Label5.Text = "公共报表\总价项目分解表"
            hqqdb()
            ' A placeholder text is set before the list is rebuilt; it remains only if the
            ' Items(0) line at the end fails because no row qualified.
            ComboBox2.Text = "请下拉选择"
            ComboBox2.Items.Clear()
            If DFA = "YES" Then
                remeberthings = m_Root.FindNode(Val((ComboBox4.Text.Split("-").GetValue(0))) + 1)
                With FXMQD.GridM
                    For i = ComboBox4.Text.Split("-").GetValue(0) To ComboBox4.Text.Split("-").GetValue(0) + remeberthings.ChildrenCount
                        ' Here rows are chosen by their column-23 text rather than by level, so
                        ' only rows marked "总价项目" are offered.
                        If .Cell(i, 23).Text = "总价项目" Then ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)

                    Next i
                End With
            Else
                With FXMQD.GridM
                    For i = 2 To .Rows - 1
                        If .Cell(i, 23).Text = "总价项目" Then ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)

                    Next i
                End With
            End If
            ComboBox2.Text = ComboBox2.Items(0).ToString
        ElseIf XMMC = "7.5.1-总价项目汇总表" Then
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            Label5.Text = "公共报表\总价项目汇总表"
            hqqdb()
            ComboBox2.Text = "请下拉选择"
        ElseIf XMMC = "7.6-暂定价项目汇总表" Then
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            Label5.Text = "公共报表\暂定项目汇总表"
            hqqdb()
        ElseIf XMMC = "8.1-人工费单价汇总表" Then
            Label5.Text = "公共报表\材料表格\人工费单价汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            sjhx("工料数据")
        ElseIf XMMC = "8.2-工料单价汇总表" Then
            Label5.Text = "公共报表\材料表格\工料单价汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            sjhx("工料数据")
        ElseIf XMMC = "8.3-工料机用量统计汇总表" Then
            Label5.Text = "公共报表\材料表格\工料机用量汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = True
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            ' The text is set before the item list is rebuilt, so the Select below always runs
            ' sjhx with "工料机数据"; choosing "主要材料" later goes through
            ' ComboBox3_SelectedValueChanged.
            ComboBox3.Text = "全部材料"
            ComboBox3.Items.Clear()
            ComboBox3.Items.Add("全部材料")
            ComboBox3.Items.Add("主要材料")
            Select Case (ComboBox3.Text)
                Case "全部材料"
                    sjhx("工料机数据")
                Case "主要材料"
                    sjhx("主材")
            End Select
        ElseIf XMMC = "8.4-主材预算价格计算汇总表" Then
            Label5.Text = "公共报表\材料表格\主材预算价格表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            sjhx("主材")
        ElseIf XMMC = "8.5-主材用量分析表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\材料表格\主要材料用量分析表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
        ElseIf XMMC = "8.6-暂定价材料汇总" Then
            Label5.Text = "公共报表\材料表格\暂定材料汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            sjhx("暂定价材料")
        ElseIf XMMC = "9.1-级配分析表" And JDMC = "(9)混凝土砂浆类" Then
            Label5.Text = "公共报表\混凝土表格\级配分析表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = True
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            sjhx("混凝土数据")
            ' Unlike 8.3, sjhx runs before ComboBox3 is reset, and both of this report's options
            ' lead to the same sjhx argument.
            ComboBox3.Text = "仅输出用到项"
            ComboBox3.Items.Clear()
            ComboBox3.Items.Add("仅输出用到项")
            ComboBox3.Items.Add("全部输出")
        ElseIf XMMC = "9.2-级配明细表" And JDMC = "(9)混凝土砂浆类" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\混凝土表格\混凝土砂浆级配明细表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "10.1-机械单价汇总表" Then
            Label5.Text = "公共报表\机械表格\单价汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "10.2-机械单价分析表" Then
            Label5.Text = FrmMAIN.RJCSGRID.Cell(10, 2).Text & "\机械表格\单价分析表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "10.3-机械用量统计表" Then
            Label5.Text = "公共报表\机械表格\用量统计表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "11.1-电价计算表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\风水电报表\电价计算表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "11.2-风价计算表" Then
            Label5.Text = "公共报表\风水电报表\风"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "11.3-水价计算表" Then
            Label5.Text = "公共报表\风水电报表\水"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "11.4-风水价计算表" Then
            Label5.Text = "公共报表\风水电报表\风水价"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.0-人工单价计算表" Then
            Label5.Text = "人工单价计算表"
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\部颁水利\人工单价计算表.flx")
            Grid1.Locked = True
            ToolStripButton25.Enabled = False
            ComboBox2.Enabled = False
            ComboBox1.Enabled = True
            ComboBox3.Enabled = False
            NumericUpDown2.Enabled = False

        ElseIf XMMC = "12.1-费率表" Then
            ' XTGZMS picks the template folder: 1 or 4 uses 浙江水利, 2 or 5 uses 部颁水利, 3 uses 04水电;
            ' any other value opens nothing and only locks whatever Grid1 already holds.
            Select Case XTGZMS

                Case 1, 4
                    Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\浙江水利\费率明细表.flx")
                Case 2, 5
                    Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\部颁水利\费率明细表.flx")
                Case 3
                    Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\04水电\费率明细表.flx")
            End Select
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False

        ElseIf XMMC = "12.1.1-费率表" Then
            ' This variant opens a result layout for XTGZMS 1 and the plain fee files for 2 and 3;
            ' for 4 or 5 no file is opened.
            If XTGZMS = 1 Then
                Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\浙江水利\费率明细表结果.flx")
            ElseIf XTGZMS = 2 Then
                Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\部颁水利\费率明细表.flx")
            ElseIf XTGZMS = 3 Then
                Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\04水电\费率明细表.flx")
            End If
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False

        ElseIf XMMC = "12.2-基础单价汇总表" Then
            Label5.Text = "公共报表\基础单价汇总表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.3-基础单价分析表" Then
            Label5.Text = "公共报表\基础单价分析表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.4-工程量计算汇总表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\工程量算量清单.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.4.1-清单工程量计算书" Then
            Label5.Text = "公共报表\清单工程量计算书"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.5-甲供材料" Then
            Label5.Text = "公共报表\甲供材料"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.6-甲供机械" Then
            Label5.Text = "公共报表\甲供机械"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.7-计日工" Then
            Label5.Text = "公共报表\计日工"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.8-分年投资计算表" Then
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
            With Grid1

                ' The layout is opened unlocked, then widened to one column per investment year
                ' before the heading rows are filled.
                .OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\分年投资.flx")
                .AutoRedraw = False
                Dim j As Int16
                ' The year count comes from FFNTZ's first toolbar combo; one fewer column is
                ' inserted because the layout already has a year column at index 4.
                j = CDbl(FFNTZ.ToolStripComboBox1.Text) - 1
                ' If the layout ends at column 4, a count of 5 inserts 4 columns, giving columns 4
                ' to 8, which the loop labels "第1年投资" to "第5年投资".
                .InsertCol(4, j)
                For i = 4 To .Cols - 1
                    .Cell(4, i).Text = "第" & i - 3 & "年投资"
                Next i
                ' Row 3 is filled only after the insert, so the unit cell's merge from column 4 to
                ' the last column spans all the year columns just added.
                .Cell(3, 1).Text = "工程名称：" & ModuleZTcontrol.GetPValuebyCode("GCMC")
                .Range(3, 1, 3, 3).Merge()
                .Cell(3, 4).Text = "单位：" & FFNTZ.ToolStripComboBox3.Text
                .Cell(3, 4).Alignment = FlexCell.AlignmentEnum.RightCenter
                .Range(3, 4, 3, .Cols - 1).Merge()
                .AutoRedraw = True
                .Refresh()
            End With
        ElseIf XMMC = "12.9-融资利息计算表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\融资利息表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "12.10-造价审核表" Then
            Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\公共报表\造价审核表.flx")
            Grid1.Locked = True
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = False
            NumericUpDown2.Enabled = False
        ElseIf XMMC = "(13)单价分析表" Then
            Label5.Text = FrmMAIN.RJCSGRID.Cell(10, 2).Text & "\单价分析表"
            hqqdb()
            ComboBox1.Enabled = True
            ComboBox2.Enabled = False
            ComboBox3.Enabled = False
            ToolStripButton25.Enabled = True
            NumericUpDown2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The tender report tree (m_BZTree), as Grid2_Click does for m_Tree: the expand box opens or
    ''' closes a branch; a report node lists the templates of its folder FLEXGRID\浙江清单\parent\node.
    ''' </summary>
    Private Sub Grid5_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid5.Click
        On Error Resume Next
        Dim pt As System.Drawing.Point = Grid5.PointToClient(Cursor.Position)
        Dim c As FlexCell.Cell = Grid5.HitTest(pt.X, pt.Y)
        Dim nd As Node, k As Integer
        ' Same hit test as Grid2_Click, applied to m_BZTree; the click again carries no position,
        ' so the cursor is mapped into Grid5.
        If Not c Is Nothing AndAlso c.Row > 0 And c.Col = m_Col Then
            nd = m_BZTree.FindNode(c.Row + 1)
            ' AndAlso stops the box test when no node exists for the row; the 8x8 rectangle uses
            ' the same level indent and centring as in Grid2_Click.
            If Not nd Is Nothing AndAlso New System.Drawing.Rectangle(c.Bounds.Left + 2 + (nd.Level - 1) * 10, c.Bounds.Top + (c.Bounds.Height - 9) / 2, 8, 8).Contains(pt) Then
                If nd.Expanded Then nd.Collapse() Else nd.Expand()
                Grid5.AutoRedraw = False
                For k = 1 To nd.ChildrenCount
                    ' Both directions share one loop: after a collapse every child row is hidden,
                    ' after an expand a child row shows only if its node is visible.
                    Grid5.Row(c.Row + k).Visible = nd.Expanded And nd.FindNode(k + 1).Visible
                Next k
                Grid5.AutoRedraw = True
                Grid5.Refresh()
            End If
        End If
        ' As in Grid2_Click, the active row plus one gives the node, so this runs for every click,
        ' whether or not a box was hit.
        nd = m_BZTree.FindNode(Grid5.ActiveCell.Row + 1)
        jdmc_str = nd.Text
        ' Levels 1 and 2 are the group nodes above the reports; only a level-3 or deeper node
        ' builds a report.
        If nd.Level < 3 Then Exit Sub
        Label5.Text = "浙江清单\" & nd.Parent.Text & "\" & nd.Text
        hqqdb()
        ComboBox1.Enabled = True
        ComboBox3.Enabled = False
        ToolStripButton25.Enabled = True
        ' 分项报价 (18 under the tender, 16 under the bid) is built for the division chosen in ComboBox2.
        NumericUpDown2.Enabled = (nd.Parent.Text = ZT_TenderMan And nd.Text.Substring(0, 2) = "18") Or (nd.Parent.Text = ZT_BidMan And nd.Text.Substring(0, 2) = "16")
        ComboBox2.Enabled = NumericUpDown2.Enabled
        ' Changing Enabled raises no ValueChanged, so the handler is called directly, with Nothing
        ' for both arguments, to rebuild ComboBox2 for the chosen report.
        If ComboBox2.Enabled Then NumericUpDown2_ValueChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A new choice in ComboBox3 reads the report's candidate items again, as the report's own branch does.
    ''' </summary>
    Private Sub ComboBox3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedValueChanged
        ' The four options map onto three sjhx arguments; the two options added by the 9.1 branch
        ' both pass "混凝土数据".
        Select Case ComboBox3.Text
            Case "全部材料" : sjhx("工料机数据")
            Case "主要材料" : sjhx("主材")
            Case "仅输出用到项", "全部输出" : sjhx("混凝土数据")
        End Select
    End Sub

    ''' <summary>
    ''' Another branch: the summary data (qddjfxb, run while hc is 0) is read again for it.
    ''' </summary>
    Private Sub ComboBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.TextChanged
        hc = 0
    End Sub

    ''' <summary>
    ''' Applies to Grid1's page setup as soon as the value changes, so the page number carries over
    ''' to whichever report Grid1 holds next.
    ''' </summary>
    Private Sub NumericUpDown4_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown4.ValueChanged
        Grid1.PageSetup.FirstPageNumber = NumericUpDown4.Value
    End Sub

    ''' <summary>
    ''' Branches that call hqqdb enable this button, as does 12.8; most fixed-layout branches
    ''' disable it.
    ''' </summary>
    Private Sub ToolStripButton25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton25.Click
        ' CGMB edits the template MBLJ that the report was built from.
        Dim mb As New CGMB
        ' ShowDialog is modal, so this handler does not return until the CGMB window is closed.
        mb.ShowDialog()
    End Sub

End Class

' Drives the main form's tabbed pages. It owner-draws tree connector lines and plus/minus boxes in
' Grid9 and toggles rows when a box is clicked, and Grid8 gets the same click handling. On tab
' changes it enables menu commands and starts recalculations, and the TabStrip items each show one
' panel. The Grid9 drawing and click code share one geometry: grid row r is node r+1, and the box
' sits at Left+2+(Level-1)*10, 8 pixels square. A change to one must be copied to the other. A
' "save as" command rewrites attributes and encoded price-library lines from the current file on
' disk into a new file, then updates the recent-files list.
Imports System.Drawing.Printing
Imports System.Xml
Imports FlexCell
Imports TabStrips
Imports System.Drawing.Drawing2D
Imports ADODB
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws only the tree column m9_Col. Each indent column x (0..iL) gets a vertical segment at
    ''' Left+6+10*x, plus a horizontal tick to the node, an expand box and the text. For a node of
    ''' Level 3 (iL=2): column 0 checks an ancestor, column 1 draws the elbow, and column 2 draws
    ''' the stub down to visible children.
    ''' </summary>
    Private Sub Grid9_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid9.OwnerDrawCell
        On Error Resume Next
        ' Header row 0 and other columns return before e.Handled is set, so the grid draws them
        ' itself.
        If e.Row = 0 Or e.Col <> m9_Col Then Exit Sub
        Dim nNode As Node, x As Integer, iL As Integer
        Dim j As Integer, bHasNext As Boolean
        ' Grid row r maps to tree node r+1. Grid9_Click uses the same offset, so rows and nodes
        ' stay aligned.
        nNode = m_Tree9.FindNode(e.Row + 1)
        If Not nNode Is Nothing Then
            ' iL is the zero-based indent, so a level-1 node has iL=0 and draws only in column 0.
            iL = nNode.Level - 1
            Dim myPen As New Pen(Color.Gray, 1)
            myPen.DashStyle = Drawing2D.DashStyle.Solid
            ' The pen is created gray but recolored here, so every connector line is navy.
            myPen.Color = System.Drawing.Color.Navy
            For x = 0 To iL
                ' For ancestor columns it climbs iL-1-x parents. With Level 4 (iL=3) and x=0, it
                ' climbs two parents to the level-2 ancestor. The vertical line passes through
                ' only if that ancestor has a next sibling.
                If x < iL - 1 Then
                    bHasNext = True
                    Dim p As Node = nNode
                    For j = x To iL - 2
                        p = p.Parent
                    Next
                    If p.NextNode Is Nothing Then bHasNext = False
                    If bHasNext Then e.Graphics.DrawLine(myPen, e.Bounds.Left + 6 + 10 * x, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * x, e.Bounds.Bottom + 1)
                ElseIf x = iL - 1 Then
                    ' The elbow column always draws from the top to the middle of the cell. It
                    ' continues to the bottom only when this node has a next sibling.
                    e.Graphics.DrawLine(myPen, e.Bounds.Left + 6 + 10 * x, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * x, e.Bounds.Top + e.Bounds.Height \ 2)
                    If Not nNode.NextNode Is Nothing Then
                        e.Graphics.DrawLine(myPen, e.Bounds.Left + 6 + 10 * x, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * x, e.Bounds.Bottom + 1)
                    End If
                ElseIf x = iL Then
                    ' In the node's own column, a stub goes down from the middle when more than
                    ' one node is visible under it, joining the lines of its children below.
                    If nNode.VisibleNodesCount > 1 Then
                        e.Graphics.DrawLine(myPen, e.Bounds.Left + 6 + 10 * x, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * x, e.Bounds.Bottom + 1)
                    End If
                End If
                If iL > 0 Then
                    ' A horizontal tick runs at mid-height from Left-4+10*iL to Left+6+10*iL; for
                    ' iL=2 that is Left+16 to Left+26. Top-level nodes (iL=0) get none.
                    e.Graphics.DrawLine(myPen, e.Bounds.Left - 4 + 10 * iL, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * iL, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
            Next
            myPen.Dispose()
            If nNode.ChildrenCount > 0 Then
                ' The 8x8 box is placed at Left+2+10*iL and centered vertically. The same
                ' rectangle is hit-tested in Grid9_Click.
                Dim rc As New Rectangle(e.Bounds.Left + 2 + iL * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                e.Graphics.FillRectangle(Brushes.White, rc)
                e.Graphics.DrawRectangle(Pens.Black, rc)
                ' An expanded node shows a minus only. A collapsed node adds the vertical bar to
                ' make a plus.
                If nNode.Expanded = True Then '展开的
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                Else
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 4, rc.Top + 2, rc.Left + 4, rc.Bottom - 2)
                End If
            End If
            Dim drawCell As FlexCell.Cell
            drawCell = Grid9.Cell(e.Row, e.Col)

            ' The text starts at Left+10*iL+12, just right of the box. It is centered using the
            ' measured text height plus one pixel.
            e.Graphics.DrawString(drawCell.Text, drawCell.Font, Brushes.Navy, e.Bounds.Left + 10 * iL + 12, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(drawCell.Text, drawCell.Font).Height) / 2 + 1)
            drawCell = Nothing
            ' Marking the event handled stops the grid from painting the default text over the
            ' custom drawing.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Hit-tests at the current cursor position, not at event data. Only a click inside the expand
    ''' box of a tree-column cell toggles the node. Rows directly below the clicked row,
    ''' ChildrenCount of them, are then hidden or shown.
    ''' </summary>
    Private Sub Grid9_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid9.Click
        On Error Resume Next
        Dim p As Point, hitCell As FlexCell.Cell, rc As Rectangle
        Dim nNode As Node, i As Integer
        p = Grid9.PointToClient(Cursor.Position)
        hitCell = Grid9.HitTest(p.X, p.Y)
        If Not hitCell Is Nothing Then
            If hitCell.Row > 0 And hitCell.Col = m9_Col Then
                nNode = m_Tree9.FindNode(hitCell.Row + 1)
                If Not nNode Is Nothing Then
                    rc = New Rectangle(hitCell.Bounds.Left + 2 + (nNode.Level - 1) * 10, hitCell.Bounds.Top + (hitCell.Bounds.Height - 9) / 2, 8, 8)
                    If rc.Contains(p) = True Then   '点中展开框
                        If nNode.Expanded = True Then  '展开的
                            nNode.Collapse()
                            ' Turning AutoRedraw off batches the row-visibility changes into the
                            ' single Refresh after the loop.
                            Grid9.AutoRedraw = False
                            For i = 1 To nNode.ChildrenCount
                                Grid9.Row(hitCell.Row + i).Visible = False
                            Next
                            Grid9.AutoRedraw = True : Grid9.Refresh()
                        Else
                            nNode.ExpandAll()
                            Grid9.AutoRedraw = False
                            For i = 1 To nNode.ChildrenCount
                                Grid9.Row(hitCell.Row + i).Visible = True
                            Next
                            Grid9.AutoRedraw = True : Grid9.Refresh()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs work tied to the tab just clicked, picked by SelectedIndex. Tabs 1, 3 and 8 do
    ''' something; the other indexes fall through.
    ''' </summary>
    Private Sub TabControl3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl3.Click
        Try
            Dim treeNode As Node
            Dim xmldoc As XmlDocument
            Dim xNode As XmlNode = Nothing
            xmldoc = New XmlDocument
            Dim REG_PATH As String = Application.StartupPath + "\SETTING\SYSTEM\REG.xml"
            Dim QGVALUE As String = "" '全工序
            Dim LOGVALUE As String = "" '原价
            Select Case TabControl3.SelectedIndex
                Case 0 '文件
                Case 1 '工程量
                    FFLK.fljs()
                Case 2 '单项
                Case 3 '取费
                    Dim c6 As FlexCell.Column
                    ' Widening column 4 by 2 and then narrowing it by 2 leaves its width as it
                    ' was.
                    c6 = FXMQD.GridM.Column(4)
                    c6.Width = c6.Width + 2
                    c6 = FXMQD.GridM.Column(4)
                    c6.Width = c6.Width - 2
                Case 4 '甲供量
                Case 5
                Case 6 '分部分项取费
                Case 7
                Case 8 '费用计算-
                    ' The panel is collapsed first and reopened only when DFA is "YES". The combo
                    ' box is rebuilt each time.
                    FCGXT.SplitContainer5.Panel1Collapsed = True
                    If DFA = "YES" Then
                        FCGXT.SplitContainer5.Panel1Collapsed = False
                        FCGXT.ComboBox4.Items.Clear()
                        With FXMQD.GridM
                            For i = 1 To .Rows - 1
                                ' Grid row i maps to node i+1. Only level-2 rows are listed, as
                                ' "row-text", for example "3-" plus the text in column 6 of row 3.
                                treeNode = m_Root.FindNode(i + 1)
                                Select Case treeNode.Level
                                    Case "2"
                                        FCGXT.ComboBox4.Items.Add(i & "-" & .Cell(i, 6).Text)
                                End Select
                            Next
                        End With
                        ' With no level-2 row, the combo box text is left unset.
                        If FCGXT.ComboBox4.Items.Count > 0 Then FCGXT.ComboBox4.Text = FCGXT.ComboBox4.Items(0)
                    Else
                        FCGXT.SplitContainer5.Panel1Collapsed = True
                    End If
                    '---------------------
                    If CheckBox4.Checked = True Then
                        With FXMQD.GridM
                            For i = 1 To .Rows - 1
                                ' Replaces the literal "m2" first, then "m3", in column 10 with
                                ' the texts of Grid4 cells (1,1) and (2,1).
                                .Cell(i, 10).Text = Replace(Replace(.Cell(i, 10).Text, "m2", Grid4.Cell(1, 1).Text), "m3", Grid4.Cell(2, 1).Text)
                            Next
                        End With
                    End If
                    '选择机械台班
                    Select Case RJCSGRID.Cell(9, 2).Text
                        Case 1 '同浙江
                        Case 2
                    End Select
                    ' PerformClick runs ToolStripButton12's click handler at once, before this
                    ' handler returns.
                    ToolStripButton12.PerformClick() '触发01和07
                Case 9
            End Select
        Catch ex As Exception
            ' Any error in the chosen case stops the rest of the case and is shown with the full
            ' exception text.
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets which editing commands are enabled for the newly selected tab. Tabs 0, 1, 2 and 6
    ''' disable all of them. Tabs 3 and 4 enable all and run FFLK.fljs(). Tabs 5 and 7 enable all
    ''' except ToolStripButton22. Other indexes leave the enabled states as they were.
    ''' </summary>
    Private Sub TabControl3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl3.SelectedIndexChanged
        On Error Resume Next
        Dim xmldoc As XmlDocument, xNode As XmlNode = Nothing
        xmldoc = New XmlDocument
        Dim REG_PATH As String = Application.StartupPath & "\SETTING\SYSTEM\REG.xml"
        Dim QGVALUE As String = "" '全工序
        Dim LOGVALUE As String = "" '原价
        Select Case TabControl3.SelectedIndex
            Case 0, 1, 2, 6 '文件-
                ToolStripButton22.Enabled = False
                编辑EToolStripMenuItem.Enabled = False
                套取定额单个ToolStripMenuItem.Enabled = False
                导入已存在工程定额ToolStripMenuItem.Enabled = False
                引用单价ToolStripMenuItem1.Enabled = False
                选择基数ToolStripMenuItem.Enabled = False
            Case 3, 4 '工程量
                ToolStripButton22.Enabled = True
                编辑EToolStripMenuItem.Enabled = True
                套取定额单个ToolStripMenuItem.Enabled = True
                导入已存在工程定额ToolStripMenuItem.Enabled = True
                引用单价ToolStripMenuItem1.Enabled = True
                选择基数ToolStripMenuItem.Enabled = True
                FFLK.fljs()
            Case 5, 7
                ToolStripButton22.Enabled = False
                编辑EToolStripMenuItem.Enabled = True
                套取定额单个ToolStripMenuItem.Enabled = True
                导入已存在工程定额ToolStripMenuItem.Enabled = True
                引用单价ToolStripMenuItem1.Enabled = True
                选择基数ToolStripMenuItem.Enabled = True
            Case 8
                ' On tab 8 CLSJCL.p() runs first. FCGXT then switches to its second tab when GSYS
                ' is 1 or Mod_QDMS is not "1".
                CLSJCL.p()
                If GSYS = 1 Or Not Mod_QDMS = "1" Then
                    FCGXT.TabControl3.SelectTab(1)
                    ' CheckBox2 is set only for this one RJDQ value and is never cleared here.
                    If RJDQ = "义乌" Then FCGXT.CheckBox2.Checked = True
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rewrites the active cell of the sender grid through ToDBC. The member access is late-bound,
    ''' so any sender exposing ActiveCell works.
    ''' </summary>
    Private Sub qjzbj(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs)
        On Error Resume Next
        With Sender
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub
    ''' <summary>
    ''' Shows exactly one of seven panels, chosen by the trimmed item text. An unknown text changes
    ''' nothing.
    ''' </summary>
    Private Sub TabStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip1.ItemClicked
        On Error Resume Next
        Select Case Trim(e.ClickedItem.Text)
            Case "材料库"
                FCLK.Visible = True : FJXK.Visible = False : FHNTK.Visible = False : Panel1.Visible = False : FDJK.Visible = False : FFJK.Visible = False : FSJK.Visible = False
            Case "机械库"
                ' Before the machinery library is shown, its display filter is set to the shown
                ' text, then Jsjx runs.
                FJXK.ToolStripComboBox1.Text = "显示用到项"
                FCLK.Visible = False : FJXK.Visible = True : FHNTK.Visible = False : Panel1.Visible = False : FDJK.Visible = False : FFJK.Visible = False : FSJK.Visible = False
                CLCXJS.Jsjx()
            Case "混凝土库"
                FCLK.Visible = False : FJXK.Visible = False : FHNTK.Visible = True : Panel1.Visible = False : FDJK.Visible = False : FFJK.Visible = False : FSJK.Visible = False
                CLCXJS.Jsjx()
            Case "人工单价"
                FCLK.Visible = False : FJXK.Visible = False : FHNTK.Visible = False : Panel1.Visible = True : FDJK.Visible = False : FFJK.Visible = False : FSJK.Visible = False
            Case "电价"
                FCLK.Visible = False : FJXK.Visible = False : FHNTK.Visible = False : Panel1.Visible = False : FDJK.Visible = True : FFJK.Visible = False : FSJK.Visible = False
                ' Jsjx runs on both sides of dfsjxjg, so values it derives are computed again
                ' after the utility prices are recalculated.
                CLCXJS.Jsjx()
                dfsjxjg()
                CLCXJS.Jsjx()
            Case "风价"
                FCLK.Visible = False : FJXK.Visible = False : FHNTK.Visible = False : Panel1.Visible = False : FDJK.Visible = False : FFJK.Visible = True : FSJK.Visible = False
                CLCXJS.Jsjx()
                dfsjxjg()
                CLCXJS.Jsjx()
            Case "水价"
                FCLK.Visible = False : FJXK.Visible = False : FHNTK.Visible = False : Panel1.Visible = False : FDJK.Visible = False : FFJK.Visible = False : FSJK.Visible = True
                CLCXJS.Jsjx()
                dfsjxjg()
                CLCXJS.Jsjx()
        End Select
    End Sub
    ''' <summary>
    ''' Shows exactly one of six panels by the trimmed item text. An unmatched text leaves
    ''' visibility unchanged.
    ''' </summary>
    Private Sub TabStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip2.ItemClicked
        On Error Resume Next
        Select Case Trim(e.ClickedItem.Text)
            Case "编制说明"
                FBZSM.Visible = True : FJGCL.Visible = False : FJGJX.Visible = False : FJRG.Visible = False : Panel9.Visible = False : FFNTZ.Visible = False
            Case "融资利息"
                FBZSM.Visible = False : FJGCL.Visible = False : FJGJX.Visible = False : FJRG.Visible = False : Panel9.Visible = True : FFNTZ.Visible = False
            Case "甲供材料"
                FBZSM.Visible = False : FJGJX.Visible = False : FJGCL.Visible = True : FJRG.Visible = False : Panel9.Visible = False : FFNTZ.Visible = False
            Case "甲供机械"
                FBZSM.Visible = False : FJGJX.Visible = True : FJGCL.Visible = False : FJRG.Visible = False : Panel9.Visible = False : FFNTZ.Visible = False
            Case "计日工"
                FBZSM.Visible = False : FJGJX.Visible = False : FJGCL.Visible = False : FJRG.Visible = True : Panel9.Visible = False : FFNTZ.Visible = False
            Case "分年投资"
                FBZSM.Visible = False : FJGJX.Visible = False : FJGCL.Visible = False : FJRG.Visible = False : Panel9.Visible = False : FFNTZ.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Shows exactly one of four panels by the trimmed item text.
    ''' </summary>
    Private Sub TabStrip3_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip3.ItemClicked
        On Error Resume Next
        Select Case Trim(e.ClickedItem.Text)
            Case "表格算量"
                FSL.Visible = True : KFYJS.Visible = False : KZJSH.Visible = False : FSJZX.Visible = False
            Case "费用计算"
                FSL.Visible = False : KFYJS.Visible = True : KZJSH.Visible = False : FSJZX.Visible = False
            Case "造价审核"
                FSL.Visible = False : KFYJS.Visible = False : KZJSH.Visible = True : FSJZX.Visible = False
            Case "档案存档"
                FSL.Visible = False : KFYJS.Visible = False : KZJSH.Visible = False : FSJZX.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Refills the machinery grid from the database named by FXMQD.ComboBox1. Each row with a code
    ''' in column 1 is looked up by 电算号, and name, spec, unit and the two decoded fee-data columns
    ''' are written into it. If a code finds no record, the field reads fail and, under On Error
    ''' Resume Next, those cells keep their old text.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        On Error Resume Next
        ' State 1 means open. The shared connection is closed first so Open can point it at the
        ' chosen .xdh file.
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & FXMQD.ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text <> "" Then
                    strSQL = "select * from  机械库   where   电算号=?"
                    ' RST is a shared recordset, so it is closed before being opened again for
                    ' each row.
                    If RST.State = 1 Then RST.Close()
                    Dim cmd As New ADODB.Command
                    cmd.ActiveConnection = CNN
                    cmd.CommandText = strSQL
                    ' The code travels as a parameter for the ? placeholder rather than being
                    ' joined into the SQL text.
                    cmd.Parameters.Append(cmd.CreateParameter("电算号", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, .Cell(i, 1).Text))
                    RST.Open(cmd)
                    FJXK.GRID1.Cell(i, 2).Text = RST.Fields("名称").Value
                    FJXK.GRID1.Cell(i, 3).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                    FJXK.GRID1.Cell(i, 4).Text = RST.Fields("单位").Value
                    ' Columns 11 and 12 hold text decoded by Lglp with the key from
                    ' mGetString_JXKMM. A DBNull field gives an empty string.
                    FJXK.GRID1.Cell(i, 11).Text = IIf(IsDBNull(RST.Fields("一类费用数据").Value), "", Lglp(RST.Fields("一类费用数据").Value, mGetString_JXKMM()))
                    FJXK.GRID1.Cell(i, 12).Text = IIf(IsDBNull(RST.Fields("二类费用数据").Value), "", Lglp(RST.Fields("二类费用数据").Value, mGetString_JXKMM()))
                    RST.Close()
                End If
            Next
        End With
        ' The connection is closed on exit, so later code cannot rely on CNN staying open.
        CNN.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        RJCSGRID.Cell(11, 2).Text = "1"
    End Sub
    Private Sub ToolStripComboBox1_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' "Save as": reads the current file from disk, resets version attributes and item markers,
    ''' blanks two fields in each material line, and saves to the chosen path. Stpath is set back to
    ''' the old path on cancel, on an empty name or when the load yields no root element.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        On Error Resume Next
        Dim listNode As XmlNode
        Dim i As Integer, j As Integer, myTextLine As String, c As String(), ht As Double
        Dim BJ As Boolean

        Dim xmldoc As New XmlDocument
        ' Stpath1 keeps the current path so it can be restored, and so the content is loaded from
        ' it while Stpath already names the target.
        Stpath1 = Stpath
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        sfd.Title = "选择另存路径" '指定选择对话框的名称 
        sfd.InitialDirectory = Application.StartupPath & "\" '指定打开位置 
        sfd.Filter = "浙江水利(*.qzp)|*.qzp|all files(*.*)|*.*"
        sfd.FilterIndex = 1   '指定第几个指定类型为默认 
        sfd.OverwritePrompt = True '询问是否覆盖同名文件 
        sfd.DefaultExt = "qzp"
        If sfd.ShowDialog() = DialogResult.OK Then
            Stpath = sfd.FileName
            If Len(Stpath) > 0 Then
                ' The source is the file on disk, so only what was last saved there is carried
                ' over.
                xmldoc.Load(Stpath1)
                If xmldoc.DocumentElement Is Nothing Then
                    Stpath = Stpath1
                    Exit Sub
                End If
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("AreaID").Value = ""
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("AreaID").Value = ""
                ' PType becomes 1 and QDMS becomes "1". AreaID, PGuid and ZBVersion are emptied.
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("PType").Value = 1
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("PGuid").Value = ""
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("ZBVersion").Value = ""
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("QDMS").Value = "1"    '清单定额模式
                '删除清单文件定额
                listNode = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("项目清单")
                ' Each item under 项目清单 has its Origin, PType and Lock attributes cleared. If an
                ' item lacks one, the error skips only that statement.
                For i = 1 To listNode.ChildNodes.Count
                    listNode.ChildNodes.Item(i - 1).Attributes("Origin").Value = ""
                    listNode.ChildNodes.Item(i - 1).Attributes("PType").Value = ""
                    listNode.ChildNodes.Item(i - 1).Attributes("Lock").Value = ""
                Next
                '删除价格库定额-----------------------------------------------------
                listNode = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库").SelectSingleNode("材料库")
                For i = 1 To listNode.ChildNodes.Count
                    ' Each material line is decoded with Lglp, split on "|", has fields 19 and 20
                    ' emptied, and is re-encoded with Safer. A 22-field line stays 22 fields with
                    ' its 20th and 21st blank.
                    myTextLine = listNode.ChildNodes.Item(i - 1).InnerText.ToString
                    myTextLine = Lglp(myTextLine, mGetString_SAVE)
                    c = myTextLine.Split("|")
                    c(19) = ""
                    c(20) = ""
                    myTextLine = ""
                    ' Rejoins the fields with "|" in their original order, the same result as
                    ' String.Join.
                    For j = 0 To c.Length - 1
                        If j = 0 Then
                            myTextLine = c(0)
                        Else
                            myTextLine = myTextLine & "|" & c(j)
                        End If
                    Next
                    listNode.ChildNodes.Item(i - 1).InnerText = Safer(myTextLine, mGetString_SAVE)
                Next

                '-------------------------------------------------------------------
                xmldoc.Save(Stpath)
                dk.h()
                ' When ht is above 5, the recent list is reread and checked against its five LSJL
                ' entries. A match updates the list, otherwise the path is written as new. When ht
                ' is 5 or less, it is passed straight to UpdateRecentFiles.
                ht = InRecentFiles(Stpath)
                If ht > 5 Then
                    ReadRecentFiles()
                    For i = 0 To 4
                        If Stpath = LSJL(i) Then BJ = True
                    Next
                    If BJ = True Then
                        UpdateRecentFiles(ht)
                    Else
                        WriteRecentFiles(Stpath)
                    End If
                Else
                    UpdateRecentFiles(ht)
                End If
                ' After saving, the view returns to the first tab.
                TabControl3.SelectTab(0)
            Else
                Stpath = Stpath1
            End If
        End If
    End Sub

    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        Check.Show()
    End Sub

    Private Sub ToolStripMenuItem39_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem39.Click
        BDSH.ShowDialog()
    End Sub

    '电价、风价、水价重新计算
    Public Sub dfsjxjg()
        ' jsdj runs before fsj. The TabStrip1 handler wraps this routine in two Jsjx calls.
        FDJK.jsdj()
        FDJK.fsj()
    End Sub

    '材料下浮
    Private Sub TextBox20_TextChanged(sender As Object, e As EventArgs) Handles TextBox20.TextChanged
        ' Val returns 0 for non-numeric text, so a bad entry sets TYXS_CL to 0 rather than raising
        ' an error.
        TYXS_CL = Val(TextBox20.Text)
    End Sub

    '定额库排序：添加定额库
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ofg As New OpenFileDialog()
        ofg.InitialDirectory = DEStpath
        ofg.Filter = "定额库(*.xdh)|*.xdh"
        ' Only the bare file name is stored. ToolStripButton4 rebuilds paths as DEStpath & name &
        ' ".xdh", so chosen files are expected in that folder.
        If ofg.ShowDialog = DialogResult.OK Then Grid3.AddItem(IO.Path.GetFileNameWithoutExtension(ofg.FileName), True)
    End Sub

    '清单名称自动换行
    Private Sub CheckBox19_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox19.CheckedChanged
        On Error Resume Next
        With FXMQD.GridM
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                ' Rows whose column-30 tag is "True" keep their layout. For the others, checking
                ' wraps column 4 and sizes the row with FXMQD.hghh, and unchecking resets the
                ' height to DefaultRowHeight.
                If .Cell(i, 30).Tag <> "True" Then
                    .Cell(i, 4).WrapText = CheckBox19.Checked
                    If CheckBox19.Checked Then FXMQD.hghh(i) Else .Row(i).Height = .DefaultRowHeight
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    '主窗体显示列设置
    Private Sub CheckedListBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedValueChanged
        On Error Resume Next
        With FXMQD.GridM
            ' Item 1 controls columns 16 and 18, and item 8 controls columns 43 and 44.
            .Column(7).Visible = CheckedListBox1.GetItemChecked(0)
            .Column(16).Visible = CheckedListBox1.GetItemChecked(1)
            .Column(18).Visible = CheckedListBox1.GetItemChecked(1)
            .Column(19).Visible = CheckedListBox1.GetItemChecked(2)
            .Column(20).Visible = CheckedListBox1.GetItemChecked(3)
            .Column(21).Visible = CheckedListBox1.GetItemChecked(4)
            .Column(23).Visible = CheckedListBox1.GetItemChecked(5)
            .Column(24).Visible = CheckedListBox1.GetItemChecked(6)
            .Column(42).Visible = CheckedListBox1.GetItemChecked(7)
            .Column(43).Visible = CheckedListBox1.GetItemChecked(8)
            .Column(44).Visible = CheckedListBox1.GetItemChecked(8)
            ' Column 45 multiplies two Booleans. True*True is (-1)*(-1)=1, which converts to True,
            ' and any False gives 0, so the column shows only when items 8 and 1 are both checked.
            .Column(45).Visible = CheckedListBox1.GetItemChecked(8) * CheckedListBox1.GetItemChecked(1)
            .Refresh()
        End With
    End Sub

    '工程属性树的展开与折叠
    Private Sub Grid8_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid8.Click
        ' Unlike Grid9, Grid8 maps row r straight to node r and ignores rows below 2. After
        ' toggling, rows are shown or hidden to match the node's new Expanded state.
        On Error Resume Next
        Dim p As Point, hitCell As FlexCell.Cell, rc As Rectangle
        Dim nNode As Node, i As Integer
        p = Grid8.PointToClient(Cursor.Position)
        hitCell = Grid8.HitTest(p.X, p.Y)
        If hitCell Is Nothing OrElse hitCell.Row < 2 OrElse hitCell.Col <> m8_Col Then Exit Sub
        nNode = m8_Tree.FindNode(hitCell.Row)
        If nNode Is Nothing Then Exit Sub
        rc = New Rectangle(hitCell.Bounds.Left + 2 + (nNode.Level - 1) * 10, hitCell.Bounds.Top + (hitCell.Bounds.Height - 9) / 2, 8, 8)
        If rc.Contains(p) = False Then Exit Sub
        If nNode.Expanded Then nNode.Collapse() Else nNode.ExpandAll()
        Grid8.AutoRedraw = False
        For i = 1 To nNode.ChildrenCount
            Grid8.Row(hitCell.Row + i).Visible = nNode.Expanded
        Next
        Grid8.AutoRedraw = True : Grid8.Refresh()
    End Sub

    '融资利息表：全角转半角后重新计算
    Private Sub Grid9_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid9.CellChange
        ' YNCX guards against re-entry. It stays False while qjzbj rewrites the cell, which would
        ' raise CellChange again, and while jsrzlx recalculates, and is set back afterwards.
        If YNCX = False Then Exit Sub
        YNCX = False
        qjzbj(Sender, e)
        jsrzlx()
        YNCX = True
    End Sub

    '工作笔记：插入时间
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Appends the current date and time in the current culture's format, followed by a line
        ' break.
        TextBox1.AppendText(Now.ToString & vbCrLf)
    End Sub

    Private Sub 导入PM招标文件ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导入PM招标文件ToolStripMenuItem.Click
        Dim f As New PMzbjk
        ' The same form imports when QDLX is 1 and exports when it is 2.
        f.QDLX = 1
        f.ShowDialog()
    End Sub

    Private Sub 导出PM组价文件ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出PM组价文件ToolStripMenuItem.Click
        Dim f As New PMzbjk
        f.QDLX = 2
        f.ShowDialog()
    End Sub

    Private Sub 生成水利审价数据ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 生成水利审价数据ToolStripMenuItem.Click
        Dim f As New SLSJData
        f.ShowDialog()
    End Sub

    Private Sub 安吉投标文件检查ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 安吉投标文件检查ToolStripMenuItem.Click
        Dim f As New ANCHECK
        f.ShowDialog()
    End Sub

    '项目特征(第7列)写到备注(第20列)
    Private Sub 开发项目特征到备注ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 开发项目特征到备注ToolStripMenuItem.Click
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Rows with an empty column 7 keep whatever column 20 already holds.
                If .Cell(i, 7).Text <> "" Then .Cell(i, 20).Text = .Cell(i, 7).Text
            Next
        End With
    End Sub

    Private Sub 细部结构工程量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 细部结构工程量ToolStripMenuItem.Click
        Dim f As New XBJGGCL
        f.ShowDialog()
    End Sub

    Private Sub 编辑换算库ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 编辑换算库ToolStripMenuItem.Click
        Dim f As New ZDEHSK
        f.ShowDialog()
    End Sub

    Private Sub 监理单位设施费ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 监理单位设施费ToolStripMenuItem.Click
        Dim f As New dlf_jlssf
        f.ShowDialog()
    End Sub

    Private Sub 监理人员经常费ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 监理人员经常费ToolStripMenuItem.Click
        Dim f As New dlf_jlryjcf
        f.ShowDialog()
    End Sub
End Class

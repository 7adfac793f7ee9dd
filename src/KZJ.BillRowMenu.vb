' Fills a picker grid (Grid2) from a clicked tree entry and pushes its values into the active row
' of another form's grid. It also runs the right-click menu of GridM. Clicking a level-1 node
' reads that record into Grid2's column 3. Double-clicking writes the chosen values into the
' target grid and builds a new code from Grid2's code plus a three-digit sequence. The menu
' handlers copy, paste, insert subtotal rows, renumber serials and codes, mark rows and serialise
' rows to XML in copydata, and several only forward to FrmMAIN's items. Most grid edits set YNCX
' False first and set it back to True before ffcx, and rows map to tree nodes through FindNode(row
' + 1).
Imports System.Xml

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    '独立编制添加清单定额
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Under On Error Resume Next, a failing read such as a field on an empty recordset is
        ' skipped, and the handler still reaches Rs.Close.
        On Error Resume Next
        Dim Rs As New ADODB.Recordset
        Dim strr As String = ""
        ' Backticks are stripped from the table name and single quotes in the node text are
        ' doubled, so the text stays inside the SQL literal.
        strr = "select * from `" + ComboBox3.Text.Replace("`", "") + "` where 名称 = '" + e.Node.Text.Replace("'", "''") + "'"
        Rs.Open(strr, CNNQD)
        ' Only level-1 nodes fill Grid2; rows 1 to 6 of column 3 take 编码, 名称, 单位, 项目特征, 工作内容 and
        ' 计算规则, and null values become empty strings.
        If e.Node.Level = 1 Then
            With Grid2
                .Cell(1, 3).Text = Rs.Fields("编码").Value
                .Cell(2, 3).Text = Rs.Fields("名称").Value
                .Cell(3, 3).Text = IIf(IsDBNull(Rs.Fields("单位").Value), "", Rs.Fields("单位").Value)
                .Cell(4, 3).Text = IIf(IsDBNull(Rs.Fields("项目特征").Value), "", Rs.Fields("项目特征").Value)
                ' Replace is applied once and does not overlap, so three line feeds in a row
                ' become two, not one.
                .Cell(4, 3).Text = .Cell(4, 3).Text.Replace(Chr(10) & Chr(10), Chr(10))
                .Cell(5, 3).Text = IIf(IsDBNull(Rs.Fields("工作内容").Value), "", Rs.Fields("工作内容").Value)
                .Cell(6, 3).Text = IIf(IsDBNull(Rs.Fields("计算规则").Value), "", Rs.Fields("计算规则").Value)
                For i = 1 To 6
                    .Row(i).AutoFit()
                Next
            End With
        End If


        Rs.Close()

    End Sub
    Private Sub TreeView1_NodeMouseDoubleClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        On Error Resume Next
        Dim NEWCOde As Double = 0
        ' The target grid depends on FrmMAIN.TabControl3: index 3 writes to FXMQD.GridM, index 4
        ' to FJCDJ.GridM, and any other tab does nothing.
        Select Case FrmMAIN.TabControl3.SelectedIndex
            Case 3 '分部分项表
                With FXMQD.GridM
                    Dim curRow As Short = .ActiveCell.Row
                    Dim xszjd As Node
                    ' With DFA "YES" the sequence is counted only inside the level-2 group above
                    ' the active row; otherwise it is counted over the whole grid.
                    Select Case DFA
                        Case "YES"
                            '根据分部的向下的编码
                            Dim lfbh As Short
                            ' Walks upward to the nearest row whose node is level 2; if none is
                            ' found down to row 2, the loop ends with lfbh = 1, so row 1's node is
                            ' used.
                            For lfbh = curRow To 2 Step -1
                                xszjd = m_Root.FindNode(lfbh + 1)
                                If xszjd.Level = 2 Then
                                    lfbh = lfbh
                                    Exit For
                                End If
                            Next
                            xszjd = m_Root.FindNode(lfbh + 1)
                            '根据分部下几行数据判断编码
                            For k = lfbh To lfbh + xszjd.ChildrenCount
                                If Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 9) = Grid2.Cell(1, 3).Text Then
                                    NEWCOde += 1
                                End If
                            Next
                        Case Else
                            '根据整张表数据判断编码
                            For k = 2 To .Rows - 1
                                If Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 9) = Grid2.Cell(1, 3).Text Then
                                    NEWCOde += 1
                                End If
                            Next
                    End Select
                    If curRow > 0 Then
                        YNCX = False
                        ' Format pads the sequence to three digits, so a 9-character code becomes
                        ' 12 characters: with no earlier match it gets "001".
                        .Cell(curRow, 5).Text = Grid2.Cell(1, 3).Text & Format(NEWCOde + 1, "000")

                        ' gl counts how many of Grid2's rows 2, 4, 5 and 6 are ticked ("1" in
                        ' column 2), and gn joins their texts with a bracketed heading before
                        ' every part after the first; e.g. rows 2 and 5 ticked give name, line
                        ' feed, "[工作内容]", line feed, content.
                        Dim gl As Double, gn As String
                        '单位
                        If Grid2.Cell(2, 2).Text = "1" Then
                            gl += 1
                            gn = Grid2.Cell(2, 3).Text
                        End If

                        If Grid2.Cell(4, 2).Text = "1" Then
                            gl += 1
                            If gl = 1 Then
                                gn = Grid2.Cell(4, 3).Text
                            Else
                                gn += Chr(10) & "[项目特征]" & Chr(10) & Grid2.Cell(4, 3).Text
                            End If
                        End If

                        If Grid2.Cell(5, 2).Text = "1" Then
                            gl += 1
                            If gl = 1 Then
                                gn = Grid2.Cell(5, 3).Text
                            Else
                                gn += Chr(10) & "[工作内容]" & Chr(10) & Grid2.Cell(5, 3).Text
                            End If
                        End If
                        If Grid2.Cell(6, 2).Text = "1" Then
                            gl += 1
                            If gl = 1 Then
                                gn = Grid2.Cell(6, 3).Text
                            Else
                                gn += Chr(10) & "[计算规则]" & Chr(10) & Grid2.Cell(6, 3).Text
                            End If
                        End If

                        ' Columns 6 and 7 receive Grid2's row-2 and row-4 texts only if each row
                        ' is ticked; wrapping and AutoFit run whenever any of the four rows is
                        ' ticked.
                        If gl > 0 Then
                            If Grid2.Cell(2, 2).Text = "1" Then
                                .Cell(curRow, 6).Text = Grid2.Cell(2, 3).Text
                            End If
                            If Grid2.Cell(4, 2).Text = "1" Then
                                .Cell(curRow, 7).Text = Grid2.Cell(4, 3).Text
                            End If

                            .Cell(curRow, 7).WrapText = True '单元格换行
                            .Cell(curRow, 6).WrapText = True '单元格换行
                            .Row(curRow).AutoFit()
                        End If

                        '工程量
                        If Grid2.Cell(3, 2).Text = "1" Then
                            ' Grid2's row 3, filled from 单位, is copied to column 10 only when its
                            ' own tick is set.
                            .Cell(curRow, 10).Text = Grid2.Cell(3, 3).Text
                        End If
                        ' YNCX is restored before ffcx; when CheckBox19 is checked, FXMQD.hghh
                        ' then runs for the edited row.
                        YNCX = True
                        ffcx()
                        '显示更新合价
                        If FrmMAIN.CheckBox19.Checked Then FXMQD.hghh(curRow)
                    End If

                End With
            Case 4

                With FJCDJ.GridM
                    ' Codes are counted across the whole FJCDJ grid, whatever DFA is. Grid2's values
                    ' are in column 3, as in the case above; column 2 holds the 选用 ticks.
                    For i = 2 To .Rows - 1
                        '整个工程查找编码
                        If Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 9) = Grid2.Cell(1, 3).Text Then NEWCOde += 1
                    Next
                    Dim curRow As Short = .ActiveCell.Row
                    If curRow > 0 Then
                        YNCX = False
                        ' This branch ignores the ticks: column 6 always gets 名称 and 项目特征 joined
                        ' by a line feed, and column 10 always gets row 3.
                        .Cell(curRow, 5).Text = Grid2.Cell(1, 3).Text & Format(NEWCOde + 1, "000")

                        .Cell(curRow, 6).Text = Grid2.Cell(2, 3).Text & Chr(10) & Grid2.Cell(4, 3).Text
                        .Cell(curRow, 6).WrapText = True '单元格换行
                        .Cell(curRow, 10).Text = Grid2.Cell(3, 3).Text
                        YNCX = True
                        ffcx()

                    End If
                End With


        End Select

    End Sub
    '添加清单定额
    Private Sub ToolStripMenuItem31_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem31.Click
        With FXMQD.GridM
            ' Column 34 of the active FXMQD row supplies the comma-separated text that tde splits.
            tde(.Cell(.ActiveCell.Row, 34).Text)
        End With
    End Sub

    ''' <summary>
    ''' desj needs at least two comma-separated parts; with fewer, Readstr(1) throws, and the empty
    ''' Catch ends the handler silently.
    ''' </summary>
    Private Sub tde(ByVal desj As String)
        Try
            Dim Readstr() As String = desj.Split(",")
            With FXMQD.Gridm
                ' kth is the tree node of the active row; AbsIndex - 1 below converts a node back
                ' to its grid row, the reverse of FindNode(row + 1).
                Dim kth As Node = m_Root.FindNode(.ActiveCell.Row + 1)
                '进入定额编制窗口
                TQDEMS = 2
                F_TQDE.ComboBox1.Text = Readstr(0)
                F_TQDE.TextBox1.Text = Readstr(1)
                F_TQDE.Visible = False
                cljd(1, 0)

                .Cell(kth.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()

                ' TQDErow is the row of kth's last visible child, and dibude is then given that
                ' same row.
                TQDErow = kth.FindLastVisibleChildNode.AbsIndex - 1
                F_TQDE.dejz()
                F_TQDE.jsdj()
                F_TQDE.baocun()
                '使清单编辑器自动选中刚刚添加完的定额
                dibude(TQDErow)
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        supercopy() '复制
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 粘贴ToolStripMenuItem.Click
        ' The paste runs with YNCX False, so ffcx runs once after it finishes instead of during
        ' it.
        YNCX = False
        SUPERPAST() '粘贴
        YNCX = True
        ffcx()
    End Sub
   
    Private Sub ToolStripMenuItem71_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem71.Click
        ' These menu items only click FrmMAIN's matching items, so they run exactly what those
        ' items run; ToolStripMenuItem74 and ToolStripMenuItem4 both trigger ToolStripMenuItem1.
        FrmMAIN.ToolStripMenuItem38.PerformClick()
    End Sub

    Private Sub 插入行ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 插入行ToolStripMenuItem.Click
        FrmMAIN.ToolStripMenuItem37.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem59_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem59.Click
        FrmMAIN.ToolStripButton9.PerformClick()
    End Sub

    Private Sub 删除行ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 删除行ToolStripMenuItem.Click
        FrmMAIN.ToolStripButton10.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem74_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem74.Click
        FrmMAIN.ToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem4.Click
        FrmMAIN.ToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' LOADSLCJ.jz runs before the form is shown modally.
        LOADSLCJ.jz()
        LOADSLCJ.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem27.Click
        Dim qddrgs As QDDRGX = New QDDRGX
        qddrgs.ShowDialog()
    End Sub

    '下方插入
    Private Sub ToolStripMenuItem85_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem85.Click
        On Error Resume Next
        With GridM
            Dim hhs As Integer = .ActiveCell.Row
            If .ActiveCell.Row > 0 Then
                YNCX = False
                ' A child node is added first, so ChildrenCount already includes it when the grid
                ' row position is computed.
                Dim kth As Node = m_Root.FindNode(hhs + 1)
                If kth Is Nothing Then Exit Sub


                .AutoRedraw = False
                kth.Nodes.Add()
                ' The new child's row is hhs + ChildrenCount; e.g. active row 5 with 3 children
                ' including the new one gives row 8, and if .Rows is 8 (rows 0 to 7) that row does
                ' not yet exist, so it is appended.
                If hhs + kth.ChildrenCount = .Rows Then

                    .AddItem("", True)
                    ' The new row is marked "*", "小计" and "小计行" in columns 3, 6 and 23; only an
                    ' appended row is hidden when the parent is collapsed.
                    .Cell(.Rows - 1, 3).Text = "*"
                    .Cell(.Rows - 1, 6).Text = "小计"
                    .Cell(.Rows - 1, 23).Text = "小计行"
                    If kth.Expanded = False Then
                        '检查是否为展开，如收起则隐藏行
                        .Row(.Rows - 1).Visible = False
                    End If
                Else

                    .InsertRow(hhs + kth.ChildrenCount, 1)
                    .Cell(hhs + kth.ChildrenCount, 3).Text = "*"
                    .Cell(hhs + kth.ChildrenCount, 6).Text = "小计"
                    .Cell(hhs + kth.ChildrenCount, 23).Text = "小计行"
                End If


                ' Jllevel runs before YNCX is restored and ffcx is called, and drawing resumes
                ' only after all of them.
                Jllevel()
                YNCX = True
                ffcx()
                .AutoRedraw = True
                .Refresh()
            End If
        End With
    End Sub
    '子目序号
    Private Sub ToolStripMenuItem51_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem51.Click
        On Error Resume Next
        YNCX = False
        With GridM
            .AutoRedraw = False
            XMQDJLS()
            ' Renumbers column 3 of every sibling of the active row's node, counting up from the
            ' first sibling's value.
            Dim kth As Node = m_Root.FindNode(.ActiveCell.Row + 1)
            Dim qyljc As Node = kth.Parent
            '目前暂时支持数字编号的子目
            Dim strBH As String
            Dim SAA() As String
            Dim STEMP As String
            '如果带小数点
            If InStr(1, .Cell(qyljc.Nodes.Item(1).AbsIndex - 1, 3).Text, ".") <> 0 Then

                SAA = .Cell(qyljc.Nodes.Item(1).AbsIndex - 1, 3).Text.Split(".")
                ' STEMP joins every part except the last, so "1.2.3" yields "1.2".
                For j = 0 To SAA.Length - 2

                    If j = 0 Then
                        STEMP = SAA(0)
                    Else
                        STEMP = STEMP & "." & SAA(j)
                    End If

                Next

                For i = 2 To qyljc.Nodes.Count
                    .Cell(qyljc.Nodes.Item(i).AbsIndex - 1, 3).Text = STEMP & "." & CStr(Val(SAA(SAA.Length - 1)) + i - 1)
                Next
            ElseIf InStr(1, .Cell(qyljc.Nodes.Item(1).AbsIndex - 1, 3).Text, "(") <> 0 Then
                For i = 2 To qyljc.Nodes.Count
                    .Cell(qyljc.Nodes.Item(i).AbsIndex - 1, 3).Text = "(" & CStr(Val(.Cell(qyljc.Nodes.Item(1).AbsIndex - 1, 3).Text.Replace("(", "").Replace(")", "")) + i - 1) & ")"
                Next
            Else
                For i = 2 To qyljc.Nodes.Count
                    .Cell(qyljc.Nodes.Item(i).AbsIndex - 1, 3).Text = .Cell(qyljc.Nodes.Item(1).AbsIndex - 1, 3).DoubleValue + i - 1
                Next
            End If

            ' After renumbering, all nodes are expanded and rows 2 onward shown. Walking
            ' bottom-up, each row whose column-10 Tag is "False" then has its node collapsed and
            ' its child rows hidden.
            m_Root.ExpandAll()
            '刷新模板
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            For k = .Rows - 1 To 1 Step -1
                If .Cell(k, 10).Tag = "False" Then
                    m_Root.FindNode(k + 1).Collapse()
                    For j = k + 1 To k + m_Root.FindNode(k + 1).ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next

            YNCX = True

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

  
    '序与勿扣
    Private Sub ToolStripMenuItem36_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem36.Click
        ' For visible rows in the selection, a blank column 3 is set to "*" only where DEMC on
        ' column 23 returns False.
        With Me.GridM
            .AutoRedraw = False
            YNCX = False
            For i = .Selection.FirstRow To .Selection.LastRow
                If Me.GridM.Row(i).Visible = True Then

                    '序与勿扣
                    If DEMC(.Cell(i, 23).Text) Then
                    Else
                        If .Cell(i, 3).Text = "" Then
                            .Cell(i, 3).Text = "*"
                        End If
                    End If
                End If
            Next
            YNCX = True
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    Private Sub ToolStripMenuItem77_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem77.Click
        On Error Resume Next
        ' YNsrdeh is False while codes are rewritten and is set back to True at the end.
        YNsrdeh = False

        Dim szjd As Node, k As Short, NEWCOde As Double, BH As String
        Select Case DFA
            Case "YES"
                With GridM
                    For i = 1 To .Rows - 1
                        szjd = m_Root.FindNode(i + 1)
                        If szjd.Level = 2 Then
                            ' With DFA "YES", each level-2 row and its ChildrenCount rows form a
                            ' group, and numbering never looks above the group's first row.
                            For k = i To i + szjd.ChildrenCount
                                ' The prefix is the first two characters for "Ab"/"Bb" codes, or
                                ' the first 9 of a 12-character code; any other code is skipped.
                                If Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 2) = "Ab" Or Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 2) = "Bb" Then
                                    BH = Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 2)
                                ElseIf .Cell(k, 5).Text.Length = 12 Then
                                    BH = Microsoft.VisualBasic.Left(.Cell(k, 5).Text, 9)
                                Else
                                    Continue For
                                End If

                                '循环查找项目中的序号
                                NEWCOde = 0
                                ' Searches upward for the nearest row with the same prefix and
                                ' takes its last three digits. Rows are rewritten top-down, so
                                ' three rows sharing a prefix become 001, 002 and 003.
                                For j = k - 1 To i Step -1
                                    If BH.Length >= 9 And Microsoft.VisualBasic.Left(.Cell(j, 5).Text, 9) = BH Then

                                        NEWCOde = Microsoft.VisualBasic.Right(.Cell(j, 5).Text, 3)
                                        Exit For
                                    ElseIf BH.Length < 9 And Microsoft.VisualBasic.Left(.Cell(j, 5).Text, 2) = BH Then
                                        '分部分项
                                        NEWCOde = Microsoft.VisualBasic.Right(.Cell(j, 5).Text, 3)
                                        Exit For
                                    End If

                                Next


                                .Cell(k, 5).Text = BH & Format(NEWCOde + 1, "000")
                            Next
                        End If


                    Next
                End With
            Case Else
                With GridM
                    ' Without DFA "YES", the whole grid is numbered as one run; the upper-case
                    ' "AB"/"BB" prefixes are also accepted here.
                    For i = 1 To .Rows - 1
                        '非分部分项, 与上行相同 编码 累加
                        If Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 2) = "Ab" Or Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 2) = "Bb" Or Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 2) = "AB" Or Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 2) = "BB" Then
                            BH = Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 2)
                        ElseIf .Cell(i, 5).Text.Length = 12 Then
                            BH = Microsoft.VisualBasic.Left(.Cell(i, 5).Text, 9)
                        Else
                            Continue For
                        End If

                        '循环查找项目中的序号
                        NEWCOde = 0
                        For j = i - 1 To 1 Step -1
                            If BH.Length >= 9 And Microsoft.VisualBasic.Left(.Cell(j, 5).Text, 9) = BH Then

                                NEWCOde = Microsoft.VisualBasic.Right(.Cell(j, 5).Text, 3)
                                Exit For
                            ElseIf BH.Length < 9 And Microsoft.VisualBasic.Left(.Cell(j, 5).Text, 2) = BH Then
                                '分部分项
                                NEWCOde = Microsoft.VisualBasic.Right(.Cell(j, 5).Text, 3)
                                Exit For
                            End If

                        Next


                        .Cell(i, 5).Text = BH & Format(NEWCOde + 1, "000")
                    Next
                End With
        End Select
        YNsrdeh = True
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem6.Click
        ' Column 31's Tag holds the row mark: "true" sets it and ToolStripMenuItem7 clears it; the
        ' XML copy exports it as the Mark attribute.
        GridM.Cell(GridM.ActiveCell.Row, 31).Tag = "true"
        GridM.Refresh()
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem7.Click
        GridM.Cell(GridM.ActiveCell.Row, 31).Tag = ""
        GridM.Refresh()
    End Sub
    
    Private Sub ToolStripMenuItem8_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Try
            Dim tszjd As Node
            '复制到剪贴板 KEY1
            Dim setts As XmlWriterSettings = New XmlWriterSettings()
            setts.OmitXmlDeclaration = True

            Dim rowstr As String = ""

            Dim xmldoc As XmlDocument = New XmlDocument()
            Dim sw As System.IO.StringWriter = New System.IO.StringWriter()

            Dim eleues As System.Xml.XmlElement

            With GridM

                ' LX selects which tree maps rows to nodes; any value other than 1 or 2 leaves
                ' tszjd Nothing, and the resulting exception reaches the MsgBox.
                Select Case LX

                    Case 1
                        tszjd = m_Root.FindNode(.Selection.FirstRow + 1)
                    Case 2
                        tszjd = m_Tree2.FindNode(.Selection.FirstRow + 1)
                End Select

                Dim bbihj As Short
                ' The copy ends at the later of LastRow and FirstRow + ChildrenCount, so a
                ' selected parent brings all its children; e.g. FirstRow 4 with 3 children and
                ' LastRow 5 copies rows 4 to 7.
                If tszjd.ChildrenCount + .Selection.FirstRow > .Selection.LastRow Then
                    bbihj = tszjd.ChildrenCount + .Selection.FirstRow
                Else
                    bbihj = .Selection.LastRow
                End If

                Dim xmlwtr As XmlWriter = XmlWriter.Create(sw, setts)
                xmlwtr.WriteStartElement("KEY1")
                ' Each row becomes an element named ROW plus its row number. Its text is columns 1
                ' to Cols-1 joined by "|", and six cell Tags become attributes.
                For i = .Selection.FirstRow To bbihj
                    For j = 1 To .Cols - 1
                        If j = 1 Then
                            rowstr = .Cell(i, j).Text
                        Else
                            rowstr = rowstr & "|" & .Cell(i, j).Text
                        End If

                    Next
                    ' xmldoc only creates the elements; each one is written straight into the KEY1
                    ' writer and never added to the document.
                    eleues = xmldoc.CreateElement("ROW" & i)
                    eleues.InnerText = rowstr
                    eleues.SetAttribute("GUID", .Cell(i, 1).Tag)
                    eleues.SetAttribute("Mark", .Cell(i, 31).Tag)
                    eleues.SetAttribute("LINK", .Cell(i, 15).Tag)
                    eleues.SetAttribute("Level", .Cell(i, 5).Tag)
                    eleues.SetAttribute("SLYY", .Cell(i, 34).Tag)
                    eleues.SetAttribute("PType", .Cell(i, 21).Tag)
                    eleues.WriteTo(xmlwtr)
                Next
                xmlwtr.WriteEndElement()

                xmlwtr.Flush()
                xmlwtr.Close()
                ' The XML, with no declaration, is kept in copydata instead of the system
                ' clipboard.
                copydata = sw.ToString()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
   
    Private Sub ToolStripMenuItem9_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem9.Click
        ' Pastqd is called with 1 and an empty string.
        Pastqd(1, "")
    End Sub
End Class

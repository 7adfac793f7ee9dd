' Edits in the KZJ form's side panels are copied into the main grids, and the chosen library is
' browsed. Grid6 changes apply rule strings from its third column to cells (3,2) to (5,2) of Grid4
' and to matching rows of Grid1, then call save. The text boxes, Grid8 and CheckBox2 write into
' fixed columns or tags of GridM at row dqrow. Most of these writes happen only while xg is True.
' Splitter moves store panel sizes in the XML file at setpath. ComboBox1 picks a library, jzdetm
' fills TreeView2 from it, and node clicks show chapter notes or call Deglj, with drsslx choosing
' the mode.
Option Strict Off

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

#Region "定义消耗量表格变量"
#End Region

#Region "消耗量最下面的信息文本框数据互换"
    ''' <summary>
    ''' Runs after any Grid6 edit. Each data row is checked in turn: column 3 holds rules separated
    ''' by ┆, and each rule is "target,operator,operand". For each rule the code builds the string
    ''' current value &amp; operator &amp; operand and passes it to SimpleRPN.ComputeRPN. For
    ''' example, target RG with cell text "100" and rule "RG,*,1.1" gives "100*1.1". The result is
    ''' rounded to two decimals through FormatNumber and then written back into the target cell.
    ''' </summary>
    Private Sub Grid6_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid6.CellChange

        ' With Resume Next a bad rule does not stop the loops. For example, a rule with fewer than
        ' three comma parts fails at the fxarray1(2) index, sets Err, and the Err.Number check
        ' then leaves its target unchanged.
        On Error Resume Next

        Dim fxarray(), fxarray1() As String
        Dim dqnum As Double
        Dim brchrow As String
        brchrow = ""
        ' xsbd stays False while Grid4 and Grid1 are rewritten below, and it is set back to True
        ' just before save is called.
        xsbd = False
        With Grid6
            If xg = True Then
                ' sj becomes the column 1 texts of rows 1 to Rows-1, joined with commas. For
                ' example, rows holding "0", "1" and "0" give "0,1,0".
                For k = 1 To .Rows - 1
                    If k = 1 Then
                        sj = .Cell(k, 1).Text
                    Else
                        sj = sj & "," & .Cell(k, 1).Text
                    End If
                Next k

                For k = 1 To .Rows - 1
                    ' A row is used only when columns 1 and 2 differ, one holding 0 and the other
                    ' 1. Rows where both are 0 or both are 1 are skipped. In this branch the
                    ' operator is passed through XFHS before the string is built.
                    If .Cell(k, 1).DoubleValue = 0 And .Cell(k, 2).DoubleValue = 1 Then
                        fxarray = .Cell(k, 3).Text.Split("┆"c)
                        For j = 0 To fxarray.Length - 1
                            fxarray1 = fxarray(j).Split(","c)
                            Select Case fxarray1(0)
                                ' DE changes all three cells (3,2), (4,2) and (5,2) of Grid4 with
                                ' the same operator and operand. RG, CL and JX each change only
                                ' one of those cells.
                                Case "DE"
                                    ' Err is cleared before each computation, so the check after
                                    ' it sees only a failure of this one computation.
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    ' Writing only when Err.Number is 0 keeps the old cell text if
                                    ' the computation or the formatting failed.
                                    If Err.Number = 0 Then Grid4.Cell(3, 2).Text = dqnum

                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(4, 2).Text = dqnum

                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(5, 2).Text = dqnum

                                Case "RG"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(3, 2).Text = dqnum

                                Case "CL"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(4, 2).Text = dqnum

                                Case "JX"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(5, 2).Text = dqnum

                                Case Else
                                    ' Any other target is matched against column 1 of Grid1, and
                                    ' every row that matches is changed. The operator picks the
                                    ' column: "*" acts on column 7 and "+" acts on column 6.
                                    For l = 1 To Grid1.Rows - 1
                                        If Grid1.Cell(l, 1).Text = fxarray1(0) Then
                                            Select Case fxarray1(1)
                                                Case "*"
                                                    Err.Clear()
                                                    dqnum = SimpleRPN.ComputeRPN(Grid1.Cell(l, 7).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                                    If Err.Number = 0 Then Grid1.Cell(l, 7).Text = dqnum
                                                Case "+"
                                                    Err.Clear()
                                                    dqnum = SimpleRPN.ComputeRPN(Grid1.Cell(l, 6).Text & XFHS(fxarray1(1)) & fxarray1(2))
                                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                                    If Err.Number = 0 Then Grid1.Cell(l, 6).Text = dqnum
                                                Case "="
                                                    ' In this branch "=" ignores the operand and copies
                                                    ' Grid1 column 5 into column 6 of the matched row.
                                                    Grid1.Cell(l, 6).Text = Grid1.Cell(l, 5).Text

                                            End Select
                                        End If
                                    Next l

                            End Select
                        Next j
                    ' Rows with the flags reversed run the same targets, but the operator is used
                    ' as it stands, without XFHS.
                    ElseIf .Cell(k, 1).DoubleValue = 1 And .Cell(k, 2).DoubleValue = 0 Then

                        brchrow = .Cell(k, 3).Text

                        fxarray = brchrow.Split("┆"c)
                        For m = 0 To fxarray.Length - 1
                            fxarray1 = fxarray(m).Split(","c)
                            Select Case fxarray1(0)
                                Case "DE"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(3, 2).Text = dqnum

                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(4, 2).Text = dqnum

                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(5, 2).Text = dqnum

                                Case "RG"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(3, 2).Text = dqnum

                                Case "CL"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(4, 2).Text = dqnum

                                Case "JX"
                                    Err.Clear()
                                    dqnum = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & fxarray1(1) & fxarray1(2))
                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                    If Err.Number = 0 Then Grid4.Cell(5, 2).Text = dqnum


                                Case Else
                                    For l = 1 To Grid1.Rows - 1
                                        If Grid1.Cell(l, 1).Text = fxarray1(0) Then
                                            Select Case fxarray1(1)
                                                Case "*"
                                                    Err.Clear()
                                                    dqnum = SimpleRPN.ComputeRPN(Grid1.Cell(l, 7).Text & fxarray1(1) & fxarray1(2))
                                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                                    If Err.Number = 0 Then Grid1.Cell(l, 7).Text = dqnum
                                                Case "+"
                                                    Err.Clear()
                                                    dqnum = SimpleRPN.ComputeRPN(Grid1.Cell(l, 6).Text & fxarray1(1) & fxarray1(2))
                                                    dqnum = FormatNumber(dqnum, 2, TriState.True, TriState.False, TriState.False)
                                                    If Err.Number = 0 Then Grid1.Cell(l, 6).Text = dqnum
                                                Case "="
                                                    ' Here "=" writes the rule's operand itself into
                                                    ' column 6, unlike the other branch, which copies
                                                    ' column 5.
                                                    Grid1.Cell(l, 6).Text = fxarray1(2)

                                            End Select
                                        End If
                                    Next l

                            End Select
                        Next m
                    End If

                Next k
            End If
        End With
        xsbd = True
        If xg = True Then
            ' save gets Grid1's top row and active cell position. The parentheses around the first
            ' two arguments make VB pass them by value.
            save((Grid1.TopRow), (Grid1.ActiveCell.Row), Grid1.ActiveCell.Col)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The text is copied into GridM column 7 of row dqrow only while xg is True, so changes made
    ''' while xg is False never reach GridM.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If xg = True Then

            GridM.Cell(dqrow, 7).Text = TextBox4.Text
        End If
    End Sub


    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If xg = True Then
            GridM.Cell(dqrow, 20).Text = TextBox5.Text
        End If
    End Sub


    ''' <summary>
    ''' The column 21 tag of GridM is written only when DeveloperSign is set. The radio button
    ''' handler later reads this same tag through Val.
    ''' </summary>
    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        If DeveloperSign Then
            GridM.Cell(dqrow, 21).Tag = TextBox7.Text
        End If
    End Sub


    Private Sub Grid8_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid8.CellChange
        If xg = True Then
            ' The four values from column 2 of Grid8 are joined with commas into the column 17
            ' tag. An empty cell keeps its place, so "a", "b", "" and "d" give "a,b,,d".
            GridM.Cell(dqrow, 17).Tag = Grid8.Cell(1, 2).Text & "," & Grid8.Cell(2, 2).Text & "," & Grid8.Cell(3, 2).Text & "," & Grid8.Cell(4, 2).Text

        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If xg = True Then
            ' CStr of a Boolean stores the text "True" or "False" in the tag.
            GridM.Cell(dqrow, 32).Tag = CStr(CheckBox2.Checked)
        End If

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        On Error Resume Next
        ' The size is saved only when XMQDmovel is True and the left panel is wider than 9. The
        ' file is reloaded before the edit so that other settings already in it are kept. A
        ' missing file or node is skipped silently because of Resume Next.
        If XMQDmovel = True And SplitContainer1.SplitterDistance > 9 Then
            xmldoc.Load(setpath)
            xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("左").InnerText = CStr(SplitContainer1.SplitterDistance)
            xmldoc.Save(setpath)
        End If
    End Sub
    Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        On Error Resume Next
        ' The bottom panel size is stored as Height minus SplitterDistance. For example, a height
        ' of 600 and a distance of 450 store "150", which must be more than 9 to be saved.
        If XMQDmovel = True And SplitContainer2.Height - SplitContainer2.SplitterDistance > 9 Then
            xmldoc.Load(setpath)
            xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("底").InnerText = CStr(SplitContainer2.Height - SplitContainer2.SplitterDistance)
            xmldoc.Save(setpath)
        End If

    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ' PerformClick raises the Click event of the FrmMAIN menu item, so whatever that item does
        ' runs from this button.
        FrmMAIN.引用单价ToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        ToolStripMenuItemqxyy.PerformClick()
        ' Rows = 3 keeps rows 0 to 2, and column 2 of rows 1 and 2 is then cleared.
        With Grid9
            .Rows = 3
            .Cell(1, 2).Text = ""
            .Cell(2, 2).Text = ""
        End With
    End Sub

    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click

        FrmMAIN.选择基数ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        取消基数ToolStripMenuItem.PerformClick()
        ' Setting Rows to 1 removes every row after row 0.
        Grid10.Rows = 1
    End Sub

    ''' <summary>
    ''' Runs on Click of each of the seven radio buttons and sets the column 23 text of GridM's
    ''' active row from whichever button is checked.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click _
            , RadioButton2.Click _
            , RadioButton3.Click _
            , RadioButton4.Click _
            , RadioButton5.Click _
            , RadioButton6.Click _
            , RadioButton7.Click

        With GridM
            ' For rows whose column 21 tag is 51, 521 or 522, RadioButton2 sets 暂定价项目 before the
            ' lock check below, so this applies even to a locked row.
            Select Case Val(.Cell(GridM.ActiveCell.Row, 21).Tag)
                Case 51, 521, 522
                    If RadioButton2.Checked = True Then
                        .Cell(GridM.ActiveCell.Row, 23).Text = "暂定价项目"
                    End If
            End Select
            ' A column 22 tag of 1 stops the handler here, so no other button changes column 23
            ' for that row.
            If .Cell(GridM.ActiveCell.Row, 22).Tag IsNot Nothing And Val(.Cell(GridM.ActiveCell.Row, 22).Tag) = 1 Then
                Exit Sub
            End If
            If RadioButton1.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "总价项目"
            ElseIf RadioButton2.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "暂定价项目"

            ElseIf RadioButton3.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "备用金"
            ElseIf RadioButton4.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "暂列金额"
            ElseIf RadioButton5.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "小计行"
            ElseIf RadioButton6.Checked = True Then
                ' RadioButton6 clears the column 23 text.
                .Cell(GridM.ActiveCell.Row, 23).Text = ""
            ElseIf RadioButton7.Checked = True Then
                .Cell(GridM.ActiveCell.Row, 23).Text = "备选项目"

            End If
        End With
    End Sub

    Private Sub ComboBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Click
        On Error Resume Next

        ' The list is rebuilt on every click from column 1 of FrmMAIN.Grid3, rows 1 onward, so it
        ' always matches that grid.
        ComboBox1.Items.Clear()

        With FrmMAIN.Grid3
            For i = 1 To .Rows - 1
                ComboBox1.Items.Add(.Cell(i, 1).Text)
            Next i
        End With
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The tree is rebuilt both when an item is picked and when the text changes, so typing
        ' reloads it after each change.
        jzdetm()
    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        jzdetm()
    End Sub

    ''' <summary>
    ''' Rebuilds TreeView2 from the name in ComboBox1. 补充定额 is read from a database, and every other
    ''' name is read from an XML file. Errors are ignored, which can leave the tree empty or only
    ''' partly filled.
    ''' </summary>
    Public Sub jzdetm()
        On Error Resume Next
        Dim adors As New ADODB.Recordset
        Dim nd4 As TreeNode
        Dim nd5 As TreeNode
        Dim scr As TreeNode
        TreeView2.Nodes.Clear()
        ' For 补充定额 the tree has three levels. The root carries the combo text. It has one child
        ' for each Grid3 name other than 补充定额, and under each child one grandchild "电算号→名称" for
        ' each 定额库 row of that chapter. TreeView2_NodeMouseClick later splits these node texts on
        ' →.
        If ComboBox1.Text = "补充定额" Then
            scr = TreeView2.Nodes.Add(ComboBox1.Text)
            ' Any open connection is closed first so it can be reopened on the file DEStpath &
            ' name & ".xdh".
            If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
            With FrmMAIN.Grid3
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text <> "补充定额" Then
                        nd4 = scr.Nodes.Add(.Cell(i, 1).Text)
                        ' Single quotes in the chapter name are doubled so the name stays one SQL
                        ' literal. For example, A'B becomes A''B.
                        strSQL = "Select 电算号,名称 from 定额库 where 章节='" & Replace(.Cell(i, 1).Text, "'", "''") & "'"
                        If adors.State = ADODB.ObjectStateEnum.adStateOpen Then adors.Close()
                        adors.Open(strSQL, CNN)
                        ' The State check ends the loop at once if Open failed under Resume Next.
                        ' Otherwise the loop runs until EOF.
                        Do While adors.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not adors.EOF = True
                            nd5 = nd4.Nodes.Add(adors.Fields("电算号").Value & "→" & adors.Fields("名称").Value)
                            adors.MoveNext()
                        Loop
                        adors.Close()
                    End If
                Next i
            End With
            CNN.Close()
            TreeView2.ExpandAll()

        Else
            ' Other names load the file StartupPath\定额库\data\<name>TreeView.xml into the tree.
            TreeViewDataAccess.LoadTreeViewData(TreeView2, (System.Windows.Forms.Application.StartupPath & "\定额库\data\" & ComboBox1.Text & "TreeView.xml"))
        End If
        ' drsslx is reset after every reload, so node clicks use the level-based handling below
        ' until it is set True again.
        drsslx = False
    End Sub

    Private Sub TreeView2_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView2.NodeMouseClick
        On Error Resume Next
        Dim fxarray() As Object
        Dim fxarray1() As String

        Dim adors As New ADODB.Recordset

        ' A node click always shows TabControl2 and hides TabControl1 and TabControl3.
        TabControl1.Visible = False
        TabControl2.Visible = True
        TabControl3.Visible = False

        If ComboBox1.Text = "补充定额" Then
            ' In 补充定额 only level-2 nodes respond. The code before → and the parent's chapter text
            ' go to Deglj with an empty third argument.
            Select Case e.Node.Level
                Case 2
                    fxarray = e.Node.Text.Split("→"c)
                    Deglj(Trim(fxarray(0)), e.Node.Parent.Text, "")
                    TabControl2.SelectTab(0)
            End Select
            Exit Sub
        End If

        If drsslx = False Then
            Select Case e.Node.Level

                Case 0
                    ' At level 0 the node text names two RTF files, one under 章说明 and one under
                    ' 工程量计算规则, in the library folder. A missing file is skipped, and the box keeps
                    ' its earlier content.
                    RichTextBox1.LoadFile(Application.StartupPath & "\定额库\" + ComboBox1.Text & "\章说明\" & e.Node.Text & ".rtf", RichTextBoxStreamType.RichText)
                    RichTextBox2.LoadFile(Application.StartupPath & "\定额库\" + ComboBox1.Text & "\工程量计算规则\" & e.Node.Text & ".rtf", RichTextBoxStreamType.RichText)
                    TabControl2.SelectTab(1)

                Case 1
                    ' The chapter key is the text before 、. For example, "3、X" gives "3", and that
                    ' key is looked up in 章节说明.
                    fxarray = e.Node.Text.Split("、"c)
                    strSQL = "select 备注 from 章节说明 where 章节='" & Replace(fxarray(0), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
                    If adors.State = ADODB.ObjectStateEnum.adStateOpen Then adors.Close()
                    adors.Open(strSQL, CNN)
                    ' If no 章节说明 row matches, reading the field fails and the box shows
                    ' 该节没有说明.
                    RichTextBox3.Text = "该节没有说明"
                    RichTextBox3.Text = IIf(IsDBNull(adors.Fields("备注").Value), "该节没有说明", adors.Fields("备注").Value)
                    TabControl2.SelectTab(2)
                    adors.Close()
                    CNN.Close()
                Case 2
                    ' At level 2 the code comes from before → and the chapter key from the parent
                    ' before 、. Deglj gets the code, the library name and the chapter. The chapter
                    ' note is refreshed too, but tab 0 stays selected.
                    fxarray = e.Node.Text.Split("→"c)
                    fxarray1 = e.Node.Parent.Text.Split("、"c)
                    Deglj(Trim(fxarray(0)), ComboBox1.Text, fxarray1(0))
                    TabControl2.SelectTab(0)

                    strSQL = "select 备注 from 章节说明 where 章节='" & Replace(fxarray1(0), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
                    If adors.State = ADODB.ObjectStateEnum.adStateOpen Then adors.Close()
                    adors.Open(strSQL, CNN)
                    RichTextBox3.Text = "该节没有说明"
                    RichTextBox3.Text = IIf(IsDBNull(adors.Fields("备注").Value), "该节没有说明", adors.Fields("备注").Value)
                    adors.Close()
                    CNN.Close()
            End Select
        Else
            ' When drsslx is True every node is handled as a code node at any level, and Deglj
            ' gets an empty chapter.
            If drsslx = True Then
                fxarray = e.Node.Text.Split("→"c)
                Deglj(Trim(fxarray(0)), ComboBox1.Text, "")
                TabControl2.SelectTab(0)
            End If
        End If

    End Sub

End Class

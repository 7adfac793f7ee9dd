' Handles single and double clicks on the KZJ form's GridM grid. A single click picks the side
' tabs and, for column 6, expands or collapses a tree row when the small box is hit: it uses
' m_Root when LX is 1 and m_Tree2 when LX is 2. It then rebuilds the context menu for the clicked
' column and row, shows the sum of the visible selected cells, and fills side panels for columns
' 10, 15 and 12. When BDSEXCEL is set, a click instead adds a "<tag,col>" reference to F_SXBDS's
' formula box, and a reference that would loop is refused. Every click that reaches its end calls
' LoadBillandRation, and a double-click opens a dialog chosen by column and by the row's column-23
' text.
Imports SPDB
Imports SPSK
Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ApplicationServices
Imports FlexCell
Imports FlexCell.Grid
Imports FlexCell.Range
Imports SPLIT
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every single click. Later steps read the shared TQDErow and the DataItem2 node set
    ''' here, and the label "l0" near the end lets column-12 and formula cases skip straight to
    ''' loading the bill tree.
    ''' </summary>
    Private Sub GridM_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GridM.Click
        ' Any runtime error moves on to the next statement, so a missing node or a bad array index
        ' skips only that step and the rest of the menu and status setup still runs.
        On Error Resume Next
        With GridM
            ' Clicking column 12 brings up the second page of TabControl3 and the fourth of
            ' TabControl1; any other column returns both to their first page.
            If .ActiveCell.Col = 12 Then
                TabControl3.SelectTab(1)
                TabControl1.SelectTab(3)
            Else
                TabControl3.SelectTab(0)
                TabControl1.SelectTab(0)
            End If
            .Focus()
            Dim MyPoint As Point, MyCell As Cell, rect As Rectangle
            ' LX selects which tree backs the grid rows. Only values 1 and 2 get expand/collapse
            ' handling.
            Select Case LX
                Case 1
                    ' The hit test uses the current cursor position, not the active cell, so the
                    ' toggle reacts only when the pointer is really over a cell.
                    MyPoint = .PointToClient(Cursor.Position)
                    MyCell = .HitTest(MyPoint.X, MyPoint.Y)
                    If MyCell Is Nothing Then Exit Select
                    If MyCell.Row > 0 And MyCell.Col = 6 Then
                        ' A grid row maps to the tree node whose index is one higher, so grid row
                        ' 4 is node 5. The node's children are taken to fill the next
                        ' ChildrenCount grid rows.
                        Dim DataItem As Node = m_Root.FindNode(MyCell.Row + 1)
                        If DataItem Is Nothing Then Exit Select
                        ' The 8x8 toggle box sits 2 pixels in from the cell's left edge and is
                        ' indented 10 pixels per level below 1, centred vertically. For example,
                        ' left 100, level 3, top 40 and height 21 give a box at x 122, y 46.
                        rect = New Rectangle(MyCell.Bounds.Left + 2 + (DataItem.Level - 1) * 10, _
                        MyCell.Bounds.Top + (MyCell.Bounds.Height - 9) / 2, 8, 8)
                        If rect.Contains(MyPoint) Then
                            If DataItem.Expanded Then
                                DataItem.Collapse()
                                ' Redraw is turned off while rows are hidden one by one and turned
                                ' back on before a single Refresh, so the grid repaints only once.
                                .AutoRedraw = False
                                Dim i As Integer
                                ' Collapsing hides every row from MyCell.Row + 1 through
                                ' MyCell.Row + ChildrenCount. With 5 children under row 4, rows 5
                                ' to 9 are hidden.
                                For i = 1 To DataItem.ChildrenCount
                                    .Row(MyCell.Row + i).Visible = False
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            Else
                                DataItem.Expand()
                                .AutoRedraw = False
                                Dim i As Integer
                                For i = 1 To DataItem.ChildrenCount

                                    ' On expand, a row is shown again only if its node reports
                                    ' Visible. Rows whose node is not Visible stay hidden.
                                    If DataItem.FindNode(i + 1).Visible Then
                                        .Row(MyCell.Row + i).Visible = True
                                    End If
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            End If
                        End If
                        ' The node's new expanded state is stored on column 10's tag of the same
                        ' row, so the grid keeps a copy of it.
                        .Cell(MyCell.Row, 10).Tag = DataItem.Expanded
                    End If
                Case 2
                    MyPoint = .PointToClient(Cursor.Position)
                    MyCell = .HitTest(MyPoint.X, MyPoint.Y)
                    If MyCell Is Nothing Then Exit Select
                    If MyCell.Row > 0 And MyCell.Col = 6 Then
                        Dim DataItem As Node = m_Tree2.FindNode(MyCell.Row + 1)
                        If DataItem Is Nothing Then Exit Select
                        ' Same toggle as the LX 1 case, but it reads m_Tree2 and starts the box 12
                        ' pixels in from the left edge instead of 2.
                        rect = New Rectangle(MyCell.Bounds.Left + 12 + (DataItem.Level - 1) * 10, _
                        MyCell.Bounds.Top + (MyCell.Bounds.Height - 9) / 2, 8, 8)
                        If rect.Contains(MyPoint) Then
                            If DataItem.Expanded Then
                                DataItem.Collapse()
                                .AutoRedraw = False
                                Dim i2 As Integer
                                For i2 = 1 To DataItem.ChildrenCount
                                    .Row(MyCell.Row + i2).Visible = False
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            Else
                                DataItem.Expand()
                                .AutoRedraw = False
                                Dim i2 As Integer

                                For i2 = 1 To DataItem.ChildrenCount
                                    If DataItem.FindNode(i2 + 1).Visible Then
                                        .Row(MyCell.Row + i2).Visible = True
                                    End If
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            End If
                        End If

                        .Cell(MyCell.Row, 10).Tag = DataItem.Expanded
                    End If
                Case Else
            End Select
            ' TQDErow keeps the clicked row for the menu checks below, for gljsj and for the
            ' double-click handler.
            TQDErow = .ActiveCell.Row
            ' Columns 23 and 24 get their own menus. Every other column uses ContextMenuStrip2,
            ' and its items are then shown or hidden by the blocks below.
            Select Case .ActiveCell.Col
                Case 23
                    .ContextMenuStrip = ContextMenuStrip3
                Case 24
                    .ContextMenuStrip = ContextMenuStrip10


                Case Else
                    Dim ContextMenuStrip1 As New ContextMenuStrip
                    ContextMenuStrip1 = ContextMenuStrip2
                    .ContextMenuStrip = ContextMenuStrip1
                    If .ActiveCell.Col = 19 Then
                        ToolStripMenuItem24.Visible = True
                    Else
                        ToolStripMenuItem24.Visible = False
                    End If

                    If ZT_PType = 2 Or ZT_PType = 3 Then
                        Select Case .Cell(TQDErow, 21).Tag
                            Case "51", "521"
                                ToolStripMenuItem13.Visible = True
                            Case Else
                                ToolStripMenuItem13.Visible = False
                        End Select
                    End If
                    ' For project type 3, items 34 and 24 are hidden whatever the column-19 check
                    ' above set.
                    If ZT_PType = 3 Then
                        ToolStripMenuItem34.Visible = False
                        ToolStripMenuItem24.Visible = False
                        ' ToolStripMenuItem38 appears only when ZT_AreaID is "71" and the row's
                        ' column-21 tag is "53".
                        If ZT_AreaID = "71" And .Cell(TQDErow, 21).Tag = "53" Then
                            ToolStripMenuItem38.Visible = True
                        Else
                            ToolStripMenuItem38.Visible = False
                        End If
                    Else
                        ' Rows tagged 415 show ToolStripMenuItem13; outside project types 2 and 3
                        ' other rows hide it.
                        If .Cell(TQDErow, 21).Tag = "415" Then
                            ToolStripMenuItem13.Visible = True
                        ElseIf ZT_PType <> 2 Then
                            ToolStripMenuItem13.Visible = False
                        End If
                    End If
                    ' The column blocks below run in sequence, and a later block can undo an
                    ' earlier one. On column 3, item 77 is first shown here but then hidden again
                    ' by the column-5 block.
                    If .ActiveCell.Col = 3 Then
                        ToolStripMenuItem51.Visible = True
                        ToolStripMenuItem77.Visible = True


                        ToolStripMenuItem6.Visible = True
                        ToolStripMenuItem7.Visible = True
                        ToolStripMenuItem36.Visible = True
                        ToolStripMenuItem13001.Visible = True

                        ToolStripSeparator11001.Visible = True

                    Else
                        ToolStripMenuItem51.Visible = False
                        ToolStripMenuItem77.Visible = False

                        ToolStripMenuItem6.Visible = False
                        ToolStripMenuItem7.Visible = False
                        ToolStripMenuItem36.Visible = False

                        ToolStripSeparator11001.Visible = False

                    End If

                    ' This block runs after the column-3 block, so its setting of
                    ' ToolStripSeparator11001 replaces the one made there. The later column-3 and
                    ' column-6 blocks below set it again.
                    If .ActiveCell.Col = 7 And GridMIsBill(.ActiveCell.Row) And (ZT_PType <> 3) Then
                        ToolStripMenuItem_xmtz.Visible = True

                        ToolStripSeparator11001.Visible = True
                    Else
                        ToolStripMenuItem_xmtz.Visible = False

                        ToolStripSeparator11001.Visible = False

                    End If

                    ' On column 5, ToolStripMenuItem15 follows DEMC of the row's column-23 text.
                    If .ActiveCell.Col = 5 Then
                        If DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                            ToolStripMenuItem15.Visible = True
                        Else
                            ToolStripMenuItem15.Visible = False
                        End If
                        ToolStripMenuItem19001.Visible = True
                        ToolStripMenuItem77.Visible = True

                    Else
                        ToolStripMenuItem15.Visible = False
                        ToolStripMenuItem19001.Visible = False
                        ToolStripMenuItem77.Visible = False

                    End If

                    ' Row insert and delete items appear only on column 6.
                    If .ActiveCell.Col = 6 Then
                        ToolStripMenuItem73001.Visible = True
                        ToolStripMenuItem74.Visible = True

                        ToolStripMenuItem71.Visible = True
                        插入行ToolStripMenuItem.Visible = True
                        ToolStripMenuItem59.Visible = True
                        ToolStripMenuItem85.Visible = True
                        ToolStripMenuItem30.Visible = True
                        删除行ToolStripMenuItem.Visible = True

                    Else
                        ToolStripMenuItem73001.Visible = False
                        ToolStripMenuItem74.Visible = False

                        ToolStripMenuItem71.Visible = False
                        插入行ToolStripMenuItem.Visible = False
                        ToolStripMenuItem59.Visible = False
                        ToolStripMenuItem85.Visible = False
                        ToolStripMenuItem30.Visible = False
                        删除行ToolStripMenuItem.Visible = False

                    End If

                    If .ActiveCell.Col = 6 Then

                        ' On column 6, items 10001 and 18 are shown only below the first row. On
                        ' row 1 they keep whatever visibility they had before.
                        If .ActiveCell.Row > 1 Then
                            ToolStripMenuItem10001.Visible = True
                            ToolStripMenuItem18.Visible = True

                        End If


                    Else
                        ToolStripMenuItem10001.Visible = False
                        ToolStripMenuItem18.Visible = False

                    End If

                    ' These last two column checks run after all the general blocks, so on columns
                    ' 3 and 6 their settings are the final ones.
                    If .ActiveCell.Col = 3 Then
                        ToolStripSeparator11001.Visible = True
                        ToolStripMenuItem24001.Visible = False
                        ToolStripMenuItem73001.Visible = False

                        ToolStripMenuItem10001.Visible = False
                        ToolStripMenuItem19001.Visible = False
                        ToolStripMenuItem34001.Visible = False
                        ToolStripMenuItem78001.Visible = False

                    End If
                    If .ActiveCell.Col = 6 Then
                        ToolStripMenuItem34001.Visible = False
                        ToolStripMenuItem78001.Visible = False
                        ToolStripSeparator11001.Visible = False

                        ToolStripMenuItem19001.Visible = False

                        ToolStripMenuItem24001.Visible = True
                        ToolStripMenuItem73001.Visible = True

                    End If
                    ' Items 31 and 32 appear only when column 23 is empty and column 34 has text.
                    If .Cell(.ActiveCell.Row, 23).Text = "" And .Cell(.ActiveCell.Row, 34).Text <> "" Then
                        ToolStripMenuItem31.Visible = True
                        ToolStripMenuItem32.Visible = True
                    Else
                        ToolStripMenuItem31.Visible = False
                        ToolStripMenuItem32.Visible = False
                    End If

            End Select
            ' Project type 3 removes the menu from columns 23 and 24 after it was assigned above.
            If ZT_PType = 3 And (.ActiveCell.Col = 23 Or .ActiveCell.Col = 24) Then
                .ContextMenuStrip = Nothing

            End If
            Dim s As Selection = .Selection
            Dim h As Double = 0
            ' Adds up DoubleValue for every cell in the selection and skips hidden rows. Over rows
            ' 2 to 4 of one column with values 10, 7 and 5, where row 3 is hidden, the total is
            ' 15.
            For i = s.FirstRow To s.LastRow
                If GridM.Row(i).Visible Then
                    For j = s.FirstCol To s.LastCol
                        h += .Cell(i, j).DoubleValue
                    Next
                End If
            Next
            FrmMAIN.ToolStripStatusLabel3.Text = "求和＝" & CStr(h)
            s = Nothing

            ' DataItem2 is the tree node for the active row, taken from whichever tree LX selects.
            ' It is read by the column 15 and 12 cases.
            Dim DataItem2 As Node = m_Root.FindNode(.ActiveCell.Row + 1)
            If LX = 2 Then DataItem2 = m_Tree2.FindNode(.ActiveCell.Row + 1)
            ' The status hint, the "其他" tab caption and the hidden SplitContainer21 are reset on
            ' each click, so only the cases below bring them back.
            FrmMAIN.ToolStripStatusLabel6.Text = ""
            TabPage14.Text = "其他"
            SplitContainer21.Visible = False
            Select Case .ActiveCell.Col
                Case 10
                    FrmMAIN.ToolStripStatusLabel6.Text = "双击可以下拉选择单位"
                    If FrmMAIN.CheckBox12.Checked Then
                        FrmMAIN.ToolTip1.SetToolTip(GridM, "1.你可以双击下拉选择单位")

                    End If
                Case 15
                    ' Rows whose column 23 is "引用基数", or whose column 15 is locked, cannot use the
                    ' two reference items of ContextMenuStrip5.
                    If .Cell(.ActiveCell.Row, 23).Text = "引用基数" Or .Cell(.ActiveCell.Row, 15).Locked Then
                        ToolStripMenuItemyy.Enabled = False
                        ToolStripMenuItemqxyy.Enabled = False
                    Else
                        ToolStripMenuItemyy.Enabled = True
                        ToolStripMenuItemqxyy.Enabled = True

                    End If
                    .ContextMenuStrip = ContextMenuStrip5
                    ' Rows with children never show the reference panel. For leaf rows, the
                    ' column-23 text chooses which panel is filled.
                    If DataItem2.ChildrenCount > 0 Then
                        TabPage14.Text = "其他"
                        SplitContainer21.Visible = False

                    ElseIf DataItem2.ChildrenCount = 0 Then
                        FrmMAIN.ToolStripStatusLabel6.Text = "你可以通过右键菜单来引用单价"
                        If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                            disyydj(.ActiveCell.Row)

                        ElseIf .Cell(.ActiveCell.Row, 23).Text = "引用基数" Then
                            disyyjs(.ActiveCell.Row)

                        ' A row with no reference yet gets an empty "引用单价" panel. Column 2 of
                        ' Grid9 is cleared, the grid is cut to 3 rows, and only panel 1 of the
                        ' split stays open.
                        ElseIf .Cell(.ActiveCell.Row, 23).Text = "" Then
                            TabPage14.Text = "引用单价"
                            Grid9.Range(1, 2, Grid9.Rows - 1, 2).ClearText()

                            SplitContainer21.Visible = True
                            SplitContainer21.Panel2Collapsed = True
                            SplitContainer21.Refresh()
                            Grid9.Rows = 3


                        End If
                        If DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                            FrmMAIN.ToolStripStatusLabel6.Text = "当前项目为定额，你可以通过双击来查看定额。"
                        End If


                    End If


                Case 12
                    ' Column 38 holds "┊"-separated parts. A non-empty first part means the row
                    ' already has a reference, and the tab is then switched to page 1.
                    Dim YYARRAY() As String = Split(.Cell(.ActiveCell.Row, 38).Text, "┊")
                    ' A locked column 12 gets no menu and jumps to l0. That skips the rest of this
                    ' handler except LoadBillandRation.
                    If .Cell(.ActiveCell.Row, 12).Locked Then
                        .ContextMenuStrip = Nothing
                        GoTo l0

                    Else
                        ' ToolStripMenuItem35 is shown only when column 34 has a tag. The same tag
                        ' is used below to build the tooltip.
                        If .Cell(.ActiveCell.Row, 34).Tag <> "" Then
                            ToolStripMenuItem35.Visible = True

                        Else
                            ToolStripMenuItem35.Visible = False


                        End If


                        .ContextMenuStrip = ContextMenuStrip4
                        If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                            选择ToolStripMenuItem.Enabled = False
                            取消基数ToolStripMenuItem.Enabled = False
                        Else
                            选择ToolStripMenuItem.Enabled = True
                            取消基数ToolStripMenuItem.Enabled = True
                        End If
                        If YYARRAY(0) <> "" Then
                            If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                                disyydj(.ActiveCell.Row)


                            End If

                            TabControl3.SelectTab(1)

                        Else
                            If DataItem2.ChildrenCount > 0 Then
                                TabPage14.Text = "其他"
                                SplitContainer21.Visible = False
                            ElseIf DataItem2.ChildrenCount = 0 Then
                                If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                                    disyydj(.ActiveCell.Row)

                                ElseIf .Cell(.ActiveCell.Row, 23).Text = "引用基数" Then

                                    disyyjs(.ActiveCell.Row)
                                ' A leaf row with no column-23 text gets an empty "引用基数" panel.
                                ' Only panel 2 is kept and Grid10 is cut to its single header row.
                                ElseIf .Cell(.ActiveCell.Row, 23).Text = "" Then

                                    TabPage14.Text = "引用基数"
                                    SplitContainer21.Visible = True


                                    SplitContainer21.Panel1Collapsed = True
                                    SplitContainer21.Refresh()

                                    Grid10.Rows = 1


                                End If

                                End If
                            End If
                    End If
                    If YYARRAY(0) <> "" Then
                        TabControl3.SelectTab(1)


                    End If
                    If .Cell(.ActiveCell.Row, 34).Tag <> "" Then
                        Dim ci As Int16
                        ' The tag's first character is dropped and the rest is split on commas.
                        ' Each value is matched against column 10 of FSL.Grid1. For example, tag
                        ' "#12,15" gives "12" and "15", and if they sit in rows 4 and 9, cjhnum
                        ' becomes "4,9".
                        ci = .Cell(.ActiveCell.Row, 34).Tag.Length
                        Dim c As String = Microsoft.VisualBasic.Right(.Cell(.ActiveCell.Row, 34).Tag, ci - 1)

                        Dim cjarray() As String = c.Split(",")
                        Dim cjhnum As String = ""
                        For y5 As Int16 = 0 To cjarray.Length - 1
                            For xj As Int16 = 1 To FSL.Grid1.Rows - 1
                                If FSL.Grid1.Cell(xj, 10).Text = cjarray(y5) Then
                                    If cjhnum = "" Then
                                        cjhnum = xj
                                    Else
                                        cjhnum = cjhnum & "," & xj
                                    End If
                                End If

                            Next
                        Next
                        ' The tooltip lists the FSL.Grid1 row numbers found. Ids that match no row
                        ' add nothing.
                        FrmMAIN.ToolTip1.SetToolTip(GridM, "当前引用了算量插件第" + cjhnum + "行")

                    End If
            End Select
            ' dqdemc keeps the last column-23 text for which DEMC was true. Rows where DEMC is
            ' false leave it unchanged.
            If DEMC(.Cell(.ActiveCell.Row, 23).Text) = True Then
                dqdemc = .Cell(.ActiveCell.Row, 23).Text
            End If
            ' In project type 3, a locked column 12 turns off TabStrip2 and the paste/edit items.
            ' The Else branch turns them back on, but it does not show items 18 and 74 again.
            If ZT_PType = 3 And .Cell(.ActiveCell.Row, 12).Locked Then
                TabStrip2.Enabled = False
                粘贴ToolStripMenuItem.Enabled = False
                ToolStripMenuItem70.Enabled = False
                ToolStripMenuItem28.Enabled = False
                ToolStripMenuItem77.Enabled = False
                ToolStripMenuItem18.Visible = False
                ToolStripMenuItem74.Visible = False
            Else
                TabStrip2.Enabled = True
                粘贴ToolStripMenuItem.Enabled = True
                ToolStripMenuItem70.Enabled = True
                ToolStripMenuItem28.Enabled = True
                ToolStripMenuItem77.Enabled = True
            End If

            ' In normal mode the click ends with gljsj on the clicked row. In formula mode it
            ' instead builds a cell reference.
            If BDSEXCEL = False Then
                gljsj(TQDErow)
                .Focus()
            ElseIf BDSEXCEL = True Then

                ' References take the form "<column-2 tag,column>". bdstext11 is the reference
                ' being edited (column 12 of KROW), and bdstext2 is the clicked cell.
                Dim bdstext11 As String = "<" & .Cell(KROW, 2).Tag & ",12>"
                Dim bdstext2 As String
                bdstext2 = "<" & .Cell(.ActiveCell.Row, 2).Tag & "," & .ActiveCell.Col & ">"
                Dim xhbdsX As Boolean = False
                ' When column 38 of dqrow is empty, it is filled with the empty "┊┊" layout.
                If .Cell(dqrow, 38).Text = "" Then
                    .Cell(dqrow, 38).Text = "┊┊"
                End If
                ' The first "┊" part of column 38 is split again on "┆". If it already contains
                ' the edited cell's reference, picking this cell would make a loop, so it is
                ' refused.
                Dim YYARRAY() As String = .Cell(.ActiveCell.Row, 38).Text.Split("┊")(0).Split("┆")
                If YYARRAY(0) <> "" Then
                    If InStr(1, YYARRAY(0), bdstext11) Then
                        xhbdsX = True
                        MsgBox("当前单元格链接编辑的单元格，将造成循环错误，不能选该单元格。")

                    End If

                End If
                ' Clicking the edited cell itself, or a looping cell, adds nothing.
                If bdstext11 <> bdstext2 And xhbdsX = False Then
                    If BDSEXCELLX = 1 Then
                        If TabControl1.Visible Then
                            GoTo l0

                        ElseIf TabControl3.Visible Then
                        End If

                    ElseIf BDSEXCELLX = 2 Then
                        Dim bdslx As Int16

                        ' For mode 2, EXCELDQ's form of the reference is inserted at the caret.
                        ' The caret then moves to bdslx + bdstext2.Length + 1, so with the caret
                        ' at 10 and a 7-character reference it lands at 18.
                        bdslx = F_SXBDS.TextBox1.SelectionStart
                        F_SXBDS.TextBox1.Text = F_SXBDS.TextBox1.Text.Insert(bdslx, EXCELDQ(bdstext2, "FY"))

                        F_SXBDS.TextBox1.Focus()
                        F_SXBDS.TextBox1.SelectionStart = bdslx + bdstext2.Length + 1
                        F_SXBDS.TextBox1.SelectionLength = 0

                    End If


                End If
            End If
l0:


            ' Reached by every path through the handler, including the jumps from the column-12
            ' lock and from formula mode 1.
            LoadBillandRation(.ActiveCell.Row)
        End With
    End Sub
    ''' <summary>
    ''' Fills TreeView4 from the bill-library XML file named after the first 9 characters of the
    ''' row's column-5 code. TreeView4.Tag holds the loaded prefix, and the file is reloaded only
    ''' when the prefix changes.
    ''' </summary>
    Private Sub LoadBillandRation(ByVal ARow As Integer)

        With GridM

            If .Cell(ARow, 5).Text <> "" Then

                Dim strPath As String = Application.StartupPath + "\清单库\浙江清单\"
                For Each item As String In My.Computer.FileSystem.GetFiles(strPath)
                    Dim itemxmlfilename As String = IO.Path.GetFileName(item)
                    ' A code of "010101001001" gives prefix "010101001", so the file looked for is
                    ' "010101001.xml" under the startup folder's 清单库\浙江清单 directory. If that
                    ' prefix is already loaded, nothing is reloaded.
                    If itemxmlfilename = Microsoft.VisualBasic.Left(.Cell(ARow, 5).Text, 9) + ".xml" And Microsoft.VisualBasic.Left(.Cell(ARow, 5).Text, 9) <> TreeView4.Tag Then


                        TreeView4.Nodes.Clear()
                        TreeView4.Tag = Microsoft.VisualBasic.Left(.Cell(ARow, 5).Text, 9)
                        TreeViewDataAccess.LoadTreeViewData(TreeView4, Application.StartupPath + "\清单库\浙江清单\" + itemxmlfilename)

                        Exit For
                    End If
                Next
            End If
            ' When the prefix still differs from the tag (no matching file was found), the tree
            ' and its tag are cleared, so no stale bill tree is left showing.
            If Microsoft.VisualBasic.Left(.Cell(ARow, 5).Text, 9) <> TreeView4.Tag Then
                TreeView4.Tag = ""
                TreeView4.Nodes.Clear()

            End If
        End With
    End Sub
    ''' <summary>
    ''' Opens a dialog chosen by the double-clicked column, and errors are skipped as in the
    ''' single-click handler. Any open tooltips are removed first.
    ''' </summary>
    Private Sub GridM_DoubleClick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GridM.DoubleClick
        On Error Resume Next
        FrmMAIN.ToolTip1.RemoveAll()

        With GridM

            TQDErow = .ActiveCell.Row

            ' Column 7 opens QZ_BillInd only for rows with codes in columns 5 and 6, where DEMC of
            ' column 23 is false, and outside project type 3.
            If .ActiveCell.Col = 7 And TQDErow > 0 And .Cell(TQDErow, 5).Text <> "" And .Cell(TQDErow, 6).Text <> "" And DEMC(.Cell(TQDErow, 23).Text) = False And ZT_PType <> 3 Then

                QZ_BillInd.ShowDialog()

            ElseIf .ActiveCell.Col = 15 Then

                ' A "引用单价" row reloads its reference from the name in column 6.
                If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then

                    FrmMAIN.loadyydj(.Cell(.ActiveCell.Row, 6).Text)
                Else
                    ' Before F_TQDE is shown, TQDEMS is set to 1. For DEMC rows, every column of
                    ' the row (1 to Cols - 1) is first copied into ROWCELL so the dialog can show
                    ' it through chakan.
                    TQDEMS = 1
                    If DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                        For i = 1 To .Cols - 1
                            ROWCELL(i) = .Cell(.ActiveCell.Row, i).Text

                        Next
                        F_TQDE.chakan()
                        F_TQDE.ShowDialog()
                    Else
                        ' F_TQDE also opens for a new row whose columns 23 and 6 are both empty.
                        ' Other rows get no dialog.
                        If .Cell(.ActiveCell.Row, 23).Text = "" And .Cell(.ActiveCell.Row, 6).Text = "" Then
                            F_TQDE.ShowDialog()
                        End If
                    End If
                End If

            ElseIf .ActiveCell.Col = 12 Then

                If .Cell(.ActiveCell.Row, 23).Text = "引用基数" Then
                    If DFA = "YES" Then
                        ' With DFA "YES", the choice is limited to the active item's level-2
                        ' ancestor and its children. The node is looked up from FXMQD's grid row.
                        Dim DataItem As Node = m_Root.FindNode(FXMQD.GridM.ActiveCell.Row + 1)

                        Dim xmlevel As Int16 = DataItem.Level
                        Dim nextxmh As Int16
                        Dim lastxmhh As Int16
                        ' Walks up one parent per step until a level-2 node is reached. Its
                        ' AbsIndex minus 1 gives the grid row, by the same row-plus-one mapping
                        ' used for clicks.
                        For i = xmlevel To 2 Step -1
                            DataItem = DataItem.Parent

                            If DataItem.Level = 2 Then
                                nextxmh = DataItem.AbsIndex - 1
                                Exit For

                            End If
                        Next

                        ' If the ancestor sits at grid row 7 and has 12 children, loadxzjs gets
                        ' rows 7 to 19.
                        lastxmhh = m_Root.FindNode(nextxmh + 1).ChildrenCount


                        FrmMAIN.loadxzjs(nextxmh, nextxmh + lastxmhh)
                    Else
                        ' Without DFA "YES", every data row of FXMQD's grid, from 1 to Rows - 1,
                        ' is offered.
                        FrmMAIN.loadxzjs(1, FXMQD.GridM.Rows - 1)
                    End If

                ElseIf .Cell(.ActiveCell.Row, 23).Text = "细部结构" Then

                Else

                    ' A takeoff link (column 34's tag) opens a new reference dialog on each double-click.
                    If .Cell(.ActiveCell.Row, 34).Tag <> "" Then
                        Dim FXMREF As New F_SLCJYY
                        FXMREF.jz()
                        FXMREF.ShowDialog()
                        FXMREF.Dispose()
                    End If

                End If

            End If

        End With



    End Sub


End Class

''' <summary>
''' Lets the user copy a unit price from one bill row to other rows. Both grids are filled from
''' FXMQD.GridM: Grid1 is the source list and Grid2 is the target list, and each grid row keeps its
''' GridM row number in column 0. Column 1 holds a "1" mark. Clicking Grid1 leaves at most one
''' marked row there, while the toolbar match buttons mark the Grid2 rows whose code prefix, name,
''' or name plus column 4 equal the marked source row. Button1 writes the source price into every
''' marked GridM target row and tags each one "引用单价", which makes Loadyydj leave it out on the next
''' load. CheckBox2 rebuilds plyy_tree1 and plyy_tree2 from the hidden level column so the
''' OwnerDrawCell and Click handlers can draw and fold the hierarchy, and CZ3 is a search cursor
''' shared by the three locate buttons.
''' </summary>
Public Class PLYYDJ

    ''' <summary>
    ''' Both grids load the same FLX layout, so their columns mean the same thing. This lets the
    ''' match, locate and copy handlers compare Grid1 and Grid2 column by column.
    ''' </summary>
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            ' Redraw stays off while the layout file is opened and styled, and is turned back on
            ' with an explicit Refresh, so the grid paints once instead of after each change.
            .AutoRedraw = False
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\批量引用单价.FLX")
            ' The fixed row and column style is switched to style 2 only when RunOnVista is set;
            ' otherwise the style from the layout file is kept.
            If RunOnVista Then
                .FixedRowColStyle = CType(2, FlexCell.FixedRowColStyleEnum)
            End If
            .AutoRedraw = True
            .Refresh()
        End With
        With Grid2
            .AutoRedraw = False
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\批量引用单价.FLX")
            If RunOnVista Then
                .FixedRowColStyle = CType(2, FlexCell.FixedRowColStyleEnum)
            End If
            ' Only Grid2 starts in extended mode. Grid1 switches to it when CheckBox2 is ticked,
            ' which also builds the trees that the owner-draw handlers look up.
            .DrawMode = CType(1, FlexCell.DrawModeEnum) '设置成扩展模式
            .AutoRedraw = True
            .Refresh()
        End With
        ' The grids are filled only after both layouts are loaded, because Loadyydj relies on the
        ' column count and the hidden column 7 that it sets on each grid.
        Call Loadyydj()

    End Sub
    ''' <summary>
    ''' Rebuilds both grids from FXMQD.GridM. A GridM row is a candidate when DEMC rejects its
    ''' column 23, column 23 is not already "引用单价", and column 3 is not empty. Grid1 takes every
    ''' candidate. Grid2 takes only candidates that pass a further test. Both grids copy GridM
    ''' columns 5, 6, 7, 10 and 15 into grid columns 2 to 6.
    ''' </summary>
    Public Sub Loadyydj()
        ' Any failing statement, such as CDbl on a tag that is not numeric, is skipped and the
        ' loop continues. A row can therefore be added with some of its cells left unfilled.
        On Error Resume Next
        JBM()
        Dim r As Integer
        With Grid1
            .AutoRedraw = False
            .Refresh()
            ' Setting Rows to 1 drops every data row and keeps only the header, so calling this
            ' method again does not duplicate rows.
            .Rows = 1
            k = 1
            .Cols = 8
            ' Column 7 stays hidden and holds the row's level. CheckBox2_CheckedChanged reads it
            ' to rebuild the tree.
            .Column(7).Visible = False
            ' GridM is scanned from its row 2, and k is the next free grid row. The GridM row
            ' number j goes into column 0, so Button1 can write back to the right GridM row after
            ' rows are deleted or reordered here.
            For j = 2 To FXMQD.GridM.Rows - 1
                If DEMC(FXMQD.GridM.Cell(j, 23).Text) = False And FXMQD.GridM.Cell(j, 23).Text <> "引用单价" And FXMQD.GridM.Cell(j, 3).Text <> "" Then
                    .AddItem("", True)
                    .Cell(k, 0).Text = CStr(j)
                    .Cell(k, 1).Text = ""
                    .Cell(k, 2).Text = FXMQD.GridM.Cell(j, 5).Text
                    .Cell(k, 3).Text = FXMQD.GridM.Cell(j, 6).Text
                    .Cell(k, 4).Text = FXMQD.GridM.Cell(j, 7).Text
                    .Cell(k, 5).Text = FXMQD.GridM.Cell(j, 10).Text
                    .Cell(k, 6).Text = FXMQD.GridM.Cell(j, 15).Text
                    ' The level is the GridM column 5 tag minus 1. For example, a tag of 2 stores
                    ' level 1, which makes the row a top-level node in the tree.
                    .Cell(k, 7).Text = CDbl(FXMQD.GridM.Cell(j, 5).Tag) - 1
                    ' A source row whose price is zero gets its mark cell locked, so it cannot be
                    ' chosen as the price to copy.
                    If FXMQD.GridM.Cell(j, 15).DoubleValue = 0 Then
                        .Cell(k, 1).Locked = True
                    End If
                    k = k + 1
                End If
            Next
            ' Grid1 is coloured only in columns 1 to 6, because column 0 holds the GridM row
            ' number and column 7 is hidden.
            For r = 1 To .Rows - 1
                .Range(r, 1, r, 6).ForeColor = Color.Navy
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        With Grid2
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            .Cols = 8
            .Column(7).Visible = False
            k = 1
            Dim u As Node
            For j = 2 To FXMQD.GridM.Rows - 1
                ' The m_Root node for GridM row j is found at index j+1, the same row-to-node
                ' offset the trees on this form use.
                u = m_Root.FindNode(j + 1)
                If DEMC(FXMQD.GridM.Cell(j, 23).Text) = False And FXMQD.GridM.Cell(j, 23).Text <> "引用单价" And FXMQD.GridM.Cell(j, 3).Text <> "" Then
                    ' A candidate reaches Grid2 only if it has a column 12 value and its m_Root
                    ' node has no children, or if it has a column 6 value but an empty column 10.
                    ' In short, leaf rows with data in column 12, or rows with column 6 filled and
                    ' column 10 blank.
                    If (FXMQD.GridM.Cell(j, 12).Text <> "" And u.ChildrenCount = 0) Or (FXMQD.GridM.Cell(j, 6).Text <> "" And FXMQD.GridM.Cell(j, 10).Text = "") Then
                        .AddItem("", True)
                        .Cell(k, 0).Text = CStr(j)
                        .Cell(k, 1).Text = ""
                        .Cell(k, 2).Text = FXMQD.GridM.Cell(j, 5).Text
                        .Cell(k, 3).Text = FXMQD.GridM.Cell(j, 6).Text
                        .Cell(k, 4).Text = FXMQD.GridM.Cell(j, 7).Text
                        .Cell(k, 5).Text = FXMQD.GridM.Cell(j, 10).Text
                        .Cell(k, 6).Text = FXMQD.GridM.Cell(j, 15).Text
                        .Cell(k, 7).Text = CDbl(FXMQD.GridM.Cell(j, 5).Tag) - 1
                        ' Target rows whose price is zero, or whose grid column 5 (GridM column
                        ' 10) is empty, cannot be marked. The second case covers every row
                        ' admitted only by the column 6 branch of the earlier filter.
                        If FXMQD.GridM.Cell(j, 15).DoubleValue = 0 Or .Cell(k, 5).Text = "" Then
                            .Cell(k, 1).Locked = True
                        End If
                        k = k + 1
                    End If
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Paints column 3 of Grid1 as a tree. Connector lines, a fold box and the indented text are
    ''' placed by the node's depth, and each depth level shifts the drawing 10 pixels right.
    ''' </summary>
    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        If e.Row = 0 Or e.Col <> 3 Then
            Exit Sub
        End If
        Dim visibleNext As Boolean
        Dim r As Node
        Dim level As Integer
        ' Data row N maps to tree node N+1, matching the offset used when CheckBox2 builds the
        ' tree. If no node exists, for example before the tree is built, the grid draws the cell
        ' itself.
        r = plyy_tree1.FindNode(e.Row + 1)
        If r Is Nothing Then
            Exit Sub
        End If
        Dim pen As New Pen(Color.DarkSlateGray, 1) '画枝节点的线条
        pen.DashStyle = Drawing2D.DashStyle.Solid
        ' For a node with Level 2, level is 1. Its own connector runs at Left+16, the box covers
        ' Left+22 to Left+30, and the text starts at Left+32.
        level = r.Level - 1
        ' Columns left of the node draw a full-height guide only when the ancestor at that depth
        ' has a later sibling. The node's own column draws its top half and, if a sibling follows,
        ' its bottom half. The column one step right draws a lower half-line down to the children
        ' when the node has more than one visible node.
        For j As Integer = 0 To level + 1
            ' The inner loop climbs from the node up to the ancestor at depth j. That ancestor
            ' decides whether the guide in this column continues down past the row.
            If j < level Then
                visibleNext = True
                Dim n As Node = r
                For i As Integer = j To level - 1
                    n = n.Parent
                Next
                If n.NextNode Is Nothing Then
                    visibleNext = False
                End If
                If visibleNext Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            ElseIf j = level Then
                ' Row 1 has nothing above it, so the upward half of its connector is not drawn.
                If e.Row > 1 Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
                If r.NextNode IsNot Nothing Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            ElseIf j = level + 1 Then
                If r.VisibleNodesCount > 1 Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            End If
            ' The horizontal stub from the node's vertical line to its box is the same on every
            ' pass, so it is simply redrawn each time through the loop.
            e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2)
        Next
        pen.Dispose()
        If r.ChildrenCount > 0 Then
            ' The 8-pixel fold box is placed where Grid1_Click tests for hits. The drawing and the
            ' click handler must use the same rectangle formula, or clicks stop matching the drawn
            ' box.
            Dim rect As Rectangle = New Rectangle(e.Bounds.Left + 12 + level * 10, CInt(e.Bounds.Top + (e.Bounds.Height - 9) / 2), 8, 8)
            e.Graphics.FillRectangle(Brushes.White, rect)
            e.Graphics.DrawRectangle(Pens.Black, rect)
            ' The horizontal bar is drawn in both states. A collapsed node also gets the vertical
            ' bar, which turns the minus into a plus.
            If r.Expanded Then
                e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)

            Else
                e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)
                e.Graphics.DrawLine(Pens.Black, rect.Left + 4, rect.Top + 2, rect.Left + 4, rect.Bottom - 2)
            End If
        End If
        With Me.Grid1.Cell(e.Row, e.Col)
            ' The text is shifted past the tree drawing and centred vertically by its measured
            ' height, because the default painting is suppressed below.
            e.Graphics.DrawString(.Text, .Font, Brushes.Navy, e.Bounds.Left + 10 * level + 22, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(.Text, .Font).Height) / 2 + 1)
        End With
        ' Marking the event handled stops the grid from also painting its own text over the tree
        ' drawing.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Handles two things. A click inside a fold box in column 3 collapses or expands that node and
    ''' hides or shows its rows. A click in column 1 clears the mark in every other row, so Grid1
    ''' ends with at most one source row.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click

        With Grid1
            Dim u As Node, levelRect As Rectangle
            ' The cursor position is turned into grid coordinates, so the hit test and the box
            ' test use the same space as the painted cell bounds.
            Dim pt As Point = .PointToClient(Cursor.Position)
            Dim c As FlexCell.Cell = .HitTest(pt.X, pt.Y)
            If Not c Is Nothing Then
                If c.Row > 0 And c.Col = 3 Then
                    u = plyy_tree1.FindNode(c.Row + 1)
                    If u IsNot Nothing Then
                        ' The box is rebuilt with the same offsets as Grid1_OwnerDrawCell, with
                        ' u.Level - 1 as the depth, so only clicks inside the drawn box fold the
                        ' node.
                        levelRect = New Rectangle(c.Bounds.Left + 12 + (u.Level - 1) * 10, CInt(c.Bounds.Top + (c.Bounds.Height - 9) / 2), 8, 8)
                        If levelRect.Contains(pt) Then
                            If u.Expanded = True Then
                                u.Collapse()
                                .AutoRedraw = False
                                ' After folding, the ChildrenCount rows directly below the clicked
                                ' row are hidden. This relies on a node's children occupying the
                                ' rows right after it.
                                For i As Integer = 1 To u.ChildrenCount
                                    .Row(c.Row + i).Visible = False
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            Else
                                u.Expand()
                                .AutoRedraw = False
                                ' When expanding, each row below is shown only if its node reports
                                ' Visible. Rows beneath a collapsed child therefore stay hidden.
                                For i As Integer = 1 To u.ChildrenCount
                                    If u.FindNode(i + 1).Visible Then
                                        .Row(c.Row + i).Visible = True
                                    End If
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            End If
                        End If
                    End If
                End If
            End If
        End With
        With Sender
            ' The mark in the clicked row is kept and every other row's column 1 is blanked, which
            ' is what lets the match buttons take the first marked row as the only one.
            If .ActiveCell.Col = 1 Then
                For i = 1 To .Rows - 1
                    If i <> .ActiveCell.Row Then
                        .Cell(i, 1).Text = ""
                    End If
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Draws Grid2's column 3 tree from plyy_tree2 with the same geometry and row-to-node offset as
    ''' Grid1_OwnerDrawCell. Any layout change must be made in both handlers and in both click
    ''' handlers.
    ''' </summary>
    Private Sub Grid2_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid2.OwnerDrawCell
        If e.Row = 0 Or e.Col <> 3 Then
            Exit Sub
        End If
        Dim visibleNext As Boolean
        Dim r As Node
        Dim level As Integer
        r = plyy_tree2.FindNode(e.Row + 1)
        If r Is Nothing Then
            Exit Sub
        End If
        Dim pen As New Pen(Color.DarkSlateGray, 1) '画枝节点的线条
        pen.DashStyle = Drawing2D.DashStyle.Solid
        level = r.Level - 1
        For j As Integer = 0 To level + 1
            If j < level Then
                visibleNext = True
                Dim n As Node = r
                For i As Integer = j To level - 1
                    n = n.Parent
                Next
                If n.NextNode Is Nothing Then
                    visibleNext = False
                End If
                If visibleNext Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            ElseIf j = level Then
                If e.Row > 1 Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
                If r.NextNode IsNot Nothing Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            ElseIf j = level + 1 Then
                If r.VisibleNodesCount > 1 Then
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * j, e.Bounds.Bottom + 1)
                End If
            End If
            e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2)
        Next
        pen.Dispose()
        If r.ChildrenCount > 0 Then
            Dim rect As Rectangle = New Rectangle(e.Bounds.Left + 12 + level * 10, CInt(e.Bounds.Top + (e.Bounds.Height - 9) / 2), 8, 8)
            e.Graphics.FillRectangle(Brushes.White, rect)
            e.Graphics.DrawRectangle(Pens.Black, rect)
            If r.Expanded Then
                e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)

            Else
                e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)
                e.Graphics.DrawLine(Pens.Black, rect.Left + 4, rect.Top + 2, rect.Left + 4, rect.Bottom - 2)
            End If
        End If
        With Me.Grid2.Cell(e.Row, e.Col)
            e.Graphics.DrawString(.Text, .Font, Brushes.Navy, e.Bounds.Left + 10 * level + 22, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(.Text, .Font).Height) / 2 + 1)
        End With
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Folds Grid2 tree nodes the same way as Grid1_Click. Grid2 has no single-mark rule, so any
    ''' number of target rows can stay marked.
    ''' </summary>
    Private Sub Grid2_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.Click

        With Me.Grid2
            Dim u As Node, levelRect As Rectangle
            Dim pt As Point = .PointToClient(Cursor.Position)
            Dim c As FlexCell.Cell = .HitTest(pt.X, pt.Y)
            If Not c Is Nothing Then
                If c.Row > 0 And c.Col = 3 Then
                    u = plyy_tree2.FindNode(c.Row + 1)
                    If u IsNot Nothing Then
                        levelRect = New Rectangle(c.Bounds.Left + 12 + (u.Level - 1) * 10, CInt(c.Bounds.Top + (c.Bounds.Height - 9) / 2), 8, 8)
                        If levelRect.Contains(pt) Then
                            If u.Expanded = True Then
                                u.Collapse()
                                .AutoRedraw = False
                                For i As Integer = 1 To u.ChildrenCount
                                    .Row(c.Row + i).Visible = False
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            Else
                                u.Expand()
                                .AutoRedraw = False
                                For i As Integer = 1 To u.ChildrenCount
                                    If u.FindNode(i + 1).Visible Then
                                        .Row(c.Row + i).Visible = True
                                    End If
                                Next
                                .AutoRedraw = True
                                .Refresh()
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Hides every target row that already has a value in column 6, which is copied from GridM
    ''' column 15. Hidden rows keep their marks and are still visited by the match and copy loops.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        With Grid2
            .AutoRedraw = False
            .Refresh()
            For i = 1 To .Rows - 1
                If .Cell(i, 6).Text <> "" Then '有价清单行隐藏
                    .Row(i).Visible = False
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Hides source rows that have no column 6 value but do have a column 5 value. Rows with both
    ''' columns empty stay visible.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        With Grid1
            .AutoRedraw = False
            .Refresh()
            For i = 1 To .Rows - 1
                If .Cell(i, 6).Text = "" And .Cell(i, 5).Text <> "" Then '无价清单行隐藏
                    .Row(i).Visible = False
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Matches target rows on the first 9 characters of the code in column 2. CheckBox3 also
    ''' requires equal column 5 values. CheckBox1 marks only target rows whose column 6 is empty.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Dim bmbh As String, gcl As String
        Dim sy_pos As Short = 0, sl As Short = 0
        ' All Grid2 marks are cleared first, so the result shows only this match.
        ToolStripButton5.PerformClick()
        With Grid1
            ' The first marked source row is used. Grid1_Click normally leaves only one.
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    sy_pos = i
                    Exit For
                End If
            Next
            If sy_pos = 0 Then
                MsgBox("当前的源文件没有选择需要引用的源清单")
                Exit Sub
            End If
            ' The length must be greater than 9, so a code of exactly 9 characters is rejected. A
            ' 12-character code is compared by its first 9 characters. Target codes shorter than 9
            ' characters are compared whole.
            If .Cell(sy_pos, 2).Text.Length > 9 Then
                '=前9位==============================================================
                bmbh = Microsoft.VisualBasic.Left(.Cell(sy_pos, 2).Text, 9)
                gcl = .Cell(sy_pos, 5).Text
                With Grid2
                    For j = 1 To .Rows - 1
                        If Microsoft.VisualBasic.Left(.Cell(j, 2).Text, 9) = bmbh Then
                            If CheckBox3.Checked Then
                                If gcl = .Cell(j, 5).Text Then
                                    ' With CheckBox1 ticked, target rows that already have a value
                                    ' in column 6 stay unmarked.
                                    If CheckBox1.Checked Then
                                        If .Cell(j, 6).Text = "" Then
                                            .Cell(j, 1).Text = "1"
                                        End If
                                    Else
                                        .Cell(j, 1).Text = "1"
                                    End If
                                    ' sl counts matching rows, not marked ones. A match skipped
                                    ' because of CheckBox1 still adds to the reported total.
                                    sl = sl + 1
                                End If
                            Else
                                If CheckBox1.Checked Then
                                    If .Cell(j, 6).Text = "" Then
                                        .Cell(j, 1).Text = "1"
                                    End If
                                Else
                                    .Cell(j, 1).Text = "1"
                                End If
                                sl = sl + 1
                            End If
                        End If
                    Next
                End With
                ' Marking is only a proposal. Nothing is written to GridM until Button1 is
                ' pressed.
                MsgBox("当前共匹配" & CStr(sl) & "条清单，请检查！")
            Else
                MsgBox("当前清单的编码是不规则的，请手工对应！")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clears every Grid2 mark. The match buttons call it first, so earlier marks do not build up.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        With Grid2
            .AutoRedraw = False
            .Refresh()
            For i = 1 To .Rows - 1
                .Cell(i, 1).Text = ""
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Disposing here releases the form and its grids once the window is closed.
    ''' </summary>
    Private Sub PLYYDJ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' When ticked, both grids switch to extended drawing and their trees are rebuilt from column
    ''' 7. When unticked, both return to normal drawing. Button1 calls this again after deleting
    ''' rows, because node indexes follow row positions.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' A failing step, such as FindNode returning nothing for a parent row, is skipped and the
        ' build continues.
        On Error Resume Next
        If CheckBox2.Checked Then
            Dim level1 As Double
            Dim level2 As Double
            With Grid1
                .DrawMode = CType(1, FlexCell.DrawModeEnum) '设置成扩展模式
                ' The tree is cleared and rebuilt from scratch, so it always reflects the current
                ' row order rather than earlier edits.
                plyy_tree1.Nodes.Clear()
                For i = 1 To .Rows - 1
                    ' Val reads an empty or non-numeric level as 0. Such a row matches neither
                    ' branch cleanly.
                    level1 = Val(.Cell(i, 7).Text)
                    If level1 = 1 Then
                        plyy_tree1.Nodes.Add(1)
                    Else
                        ' Each child is attached to the nearest row above it whose level is one
                        ' less. For levels 1, 2, 2, 1, 2, rows 2 and 3 go under row 1's node and
                        ' row 5 goes under row 4's node. The scan starts at row i itself, which
                        ' cannot match because its own level differs.
                        For j = i To 1 Step -1
                            If Val(.Cell(j, 7).Text) = level1 - 1 Then
                                ' Row j's node is found at index j+1, the same offset used by the
                                ' draw and click handlers.
                                plyy_tree1.FindNode(j + 1).Nodes.Add()
                                Exit For
                            End If
                        Next
                    End If
                Next
                .Refresh()
            End With
            With Grid2
                .DrawMode = CType(1, FlexCell.DrawModeEnum) '设置成扩展模式
                plyy_tree2.Nodes.Clear()
                For i = 1 To .Rows - 1
                    level2 = Val(.Cell(i, 7).Text)
                    If level2 = 1 Then
                        plyy_tree2.Nodes.Add(1)
                    Else
                        For j = i To 1 Step -1
                            If Val(.Cell(j, 7).Text) = level2 - 1 Then
                                plyy_tree2.FindNode(j + 1).Nodes.Add()
                                Exit For
                            End If
                        Next
                    End If
                Next
                .Refresh()
            End With
        Else
            ' DrawMode 0 stops the owner-draw events, so column 3 shows plain text again.
            Grid1.DrawMode = CType(0, FlexCell.DrawModeEnum)
            Grid1.Refresh()
            Grid2.DrawMode = CType(0, FlexCell.DrawModeEnum)
            Grid2.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Matches target rows whose name in column 3 equals the marked source row's name. The
    ''' CheckBox3 and CheckBox1 filters, and the counting, work as in ToolStripButton3_Click.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Dim name As String, gcl As String
        Dim sy_pos As Short = 0, sl As Short = 0
        ToolStripButton5.PerformClick()
        With Grid1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    sy_pos = i
                    Exit For
                End If
            Next
            If sy_pos = 0 Then
                MsgBox("当前的源文件没有选择需要引用的源清单")
                Exit Sub
            End If
            ' The name is compared as exact text, so differences in spacing or case give no match.
            name = .Cell(sy_pos, 3).Text
            gcl = .Cell(sy_pos, 5).Text
            With Grid2
                For j = 1 To .Rows - 1
                    If .Cell(j, 3).Text = name Then
                        If CheckBox3.Checked Then
                            If gcl = .Cell(j, 5).Text Then
                                If CheckBox1.Checked Then
                                    If .Cell(j, 6).Text = "" Then
                                        .Cell(j, 1).Text = "1"
                                    End If
                                Else
                                    .Cell(j, 1).Text = "1"
                                End If
                                sl = sl + 1
                            End If
                        Else
                            If CheckBox1.Checked Then
                                If .Cell(j, 6).Text = "" Then
                                    .Cell(j, 1).Text = "1"
                                End If
                            Else
                                .Cell(j, 1).Text = "1"
                            End If
                            sl = sl + 1
                        End If
                    End If
                Next
                MsgBox("当前共匹配" & CStr(sl) & "条清单，请检查！")
            End With
        End With
    End Sub
    ''' <summary>
    ''' Matches target rows on column 3 and column 4 joined together. The filters and counting are
    ''' the same as the other match buttons.
    ''' </summary>
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        Dim name As String, gcl As String
        Dim sy_pos As Short = 0, sl As Short = 0
        ToolStripButton5.PerformClick()
        With Grid1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    sy_pos = i
                    Exit For
                End If
            Next
            If sy_pos = 0 Then
                MsgBox("当前的源文件没有选择需要引用的源清单")
                Exit Sub
            End If
            ' Joining the two columns and comparing the result requires both parts to agree at
            ' once, without a separate test for each.
            name = .Cell(sy_pos, 3).Text & .Cell(sy_pos, 4).Text
            gcl = .Cell(sy_pos, 5).Text
            With Grid2
                For j = 1 To .Rows - 1
                    If .Cell(j, 3).Text & .Cell(j, 4).Text = name Then
                        If CheckBox3.Checked Then
                            If gcl = .Cell(j, 5).Text Then
                                If CheckBox1.Checked Then
                                    If .Cell(j, 6).Text = "" Then
                                        .Cell(j, 1).Text = "1"
                                    End If
                                Else
                                    .Cell(j, 1).Text = "1"
                                End If
                                sl = sl + 1
                            End If
                        Else
                            If CheckBox1.Checked Then
                                If .Cell(j, 6).Text = "" Then
                                    .Cell(j, 1).Text = "1"
                                End If
                            Else
                                .Cell(j, 1).Text = "1"
                            End If
                            sl = sl + 1
                        End If
                    End If
                Next
                MsgBox("当前共匹配" & CStr(sl) & "条清单，请检查！")
            End With
        End With
    End Sub


    ''' <summary>
    ''' Copies the marked source row's price into every marked target row in FXMQD.GridM. It then
    ''' deletes the finished rows from Grid2 so the user can continue with the next source.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim syhj_pos As Short, mbhj_pos As Short
        With Grid1
            ' Column 0 holds the GridM row number, so syhj_pos addresses GridM directly, not
            ' Grid1.
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    syhj_pos = .Cell(i, 0).Text
                    Exit For
                End If
            Next
        End With
        ' A value of 0 means no Grid1 row is marked, because GridM rows in these grids start at 2.
        If syhj_pos = 0 Then
            MsgBox("您没有选择需要引用的源清单！")
            Exit Sub
        End If
        ' Every marked Grid2 row is written. mbhj_pos ends up holding the last one, which is
        ' enough for the check below.
        With FXMQD.GridM
            For i = 1 To Grid2.Rows - 1
                If Grid2.Cell(i, 1).Text = "1" Then
                    mbhj_pos = Grid2.Cell(i, 0).Text
                    ' The source row's column 2 tag is stored as the target's column 15 tag, and
                    ' column 15's text is copied, so both the price value and its tag come from
                    ' the source.
                    .Cell(mbhj_pos, 15).Tag = .Cell(syhj_pos, 2).Tag
                    ' This marker makes Loadyydj leave the row out of both grids on later loads.
                    .Cell(mbhj_pos, 23).Text = "引用单价"
                    .Cell(mbhj_pos, 15).Text = .Cell(syhj_pos, 15).Text
                End If
            Next
        End With
        ' This check runs after the write loop. With no marked target the loop writes nothing, so
        ' the early exit changes no data.
        If mbhj_pos = 0 Then
            MsgBox("您没有选择需要设置引用的清单！")
            Exit Sub
        End If
        MsgBox("引用完成！点击确定可继续引用!")
        With Grid2
            ' Rows are deleted from the bottom up, so deleting one does not shift the rows still
            ' to be checked.
            For i = .Rows - 1 To 1 Step -1
                If .Cell(i, 1).Text = "1" Then
                    .Row(i).Delete()
                End If
            Next
        End With
        ' Deleting rows breaks the row-to-node mapping, so the trees are rebuilt when tree drawing
        ' is on.
        If CheckBox2.Checked Then CheckBox2_CheckedChanged(CheckBox2, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Filters Grid2 by the selected text. Any other text leaves the current visibility unchanged.
    ''' </summary>
    Private Sub ToolStripButton7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.SelectedIndexChanged
        With Grid2
            .AutoRedraw = False
            .Refresh()
            ' "选中" hides every unmarked row and shows the marked ones. "全部" shows all rows,
            ' including those hidden by ToolStripButton1.
            Select Case ToolStripButton7.Text
                Case "全部"
                    For i = 1 To .Rows - 1
                        .Row(i).Visible = True
                    Next
                Case "选中"
                    For i = 1 To .Rows - 1
                        If .Cell(i, 1).Text = "1" Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
            End Select
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' For each marked target row, selects the next Grid1 row from CZ3 onward whose first 9 code
    ''' characters match. CheckBox3 also requires equal column 5 values. Repeated clicks step
    ''' through the matches.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        With Grid2
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    ' CZ3 is carried between clicks. It is reset to 1 when it points past Grid1's
                    ' last row, for example after a match on the last row set it to Rows.
                    If CZ3 > Grid1.Rows - 1 Then CZ3 = 1
                    For j = CZ3 To Grid1.Rows - 1
                        ' Codes are compared on their first 9 characters here, without the length
                        ' check that ToolStripButton3_Click uses.
                        If Microsoft.VisualBasic.Left(.Cell(i, 2).Text, 9) = Microsoft.VisualBasic.Left(Grid1.Cell(j, 2).Text, 9) Then
                            If CheckBox3.Checked Then
                                If .Cell(i, 5).Text = Grid1.Cell(j, 5).Text Then
                                    ' Selecting only column 0 of the found row moves the Grid1
                                    ' selection to it. CZ3 then moves one row past, so the next
                                    ' click continues below.
                                    Grid1.Range(j, 0, j, 0).SelectCells()
                                    CZ3 = j + 1
                                    Exit For
                                End If
                            Else
                                Grid1.Range(j, 0, j, 0).SelectCells()
                                CZ3 = j + 1
                                Exit For
                            End If
                        End If
                        ' Reaching the last row without a match sets CZ3 back to 1. For example,
                        ' with 5 data rows and CZ3 = 4, a failed search of rows 4 and 5 makes the
                        ' next click start from row 1.
                        If j = Grid1.Rows - 1 Then
                            CZ3 = 1
                        End If
                    Next
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Works like ToolStripButton8_Click, but matches on the name in column 3 and shares the same
    ''' CZ3 cursor. Switching buttons continues from where the last search stopped.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        With Grid2
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    If CZ3 > Grid1.Rows - 1 Then CZ3 = 1
                    For j = CZ3 To Grid1.Rows - 1
                        ' With several marked target rows, each one runs its own search from CZ3,
                        ' so the selection left in Grid1 comes from the last of them.
                        If .Cell(i, 3).Text = Grid1.Cell(j, 3).Text Then
                            If CheckBox3.Checked Then
                                If .Cell(i, 5).Text = Grid1.Cell(j, 5).Text Then
                                    Grid1.Range(j, 0, j, 0).SelectCells()
                                    CZ3 = j + 1
                                    Exit For
                                End If
                            Else
                                Grid1.Range(j, 0, j, 0).SelectCells()
                                CZ3 = j + 1
                                Exit For
                            End If
                        End If
                        If j = Grid1.Rows - 1 Then
                            CZ3 = 1
                        End If
                    Next
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Works like ToolStripButton8_Click, but matches on column 4 with the same CheckBox3 column 5
    ''' test and the shared CZ3 cursor.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        With Grid2
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    If CZ3 > Grid1.Rows - 1 Then CZ3 = 1
                    For j = CZ3 To Grid1.Rows - 1
                        ' Two empty column 4 values count as equal, so rows that are blank in
                        ' column 4 match each other.
                        If .Cell(i, 4).Text = Grid1.Cell(j, 4).Text Then
                            If CheckBox3.Checked Then
                                If .Cell(i, 5).Text = Grid1.Cell(j, 5).Text Then
                                    Grid1.Range(j, 0, j, 0).SelectCells()
                                    CZ3 = j + 1
                                    Exit For
                                End If
                            Else
                                Grid1.Range(j, 0, j, 0).SelectCells()
                                CZ3 = j + 1
                                Exit For
                            End If
                        End If
                        If j = Grid1.Rows - 1 Then
                            CZ3 = 1
                        End If
                    Next
                End If
            Next
        End With
    End Sub
End Class

''' <summary>
''' Form that loads items from FXMQD.GridM into Grid1 and shows them as a collapsible tree, computes
''' amounts and over/under differences per row, and rolls the totals up into parent rows.
''' ToolStripButton1_Click fills the grid from row 3 down and builds m_Tree11 so that each data row
''' maps to one tree node. It then calls js to recompute every row and sum children into parents.
''' Grid1_OwnerDrawCell and Grid1_Click share the same row-to-node offset and expander-box geometry
''' to draw and toggle branches. Grid1_LeaveCell recalculates one row after an edit unless the
''' shared flag sf marks a bulk update, and ToolStripButton3 re-copies columns 1–9 from the source
''' grid by key.
''' </summary>
Public Class KZJSH
    ''' <summary>
    ''' Set True while ToolStripButton1_Click or js rewrite many cells, so Grid1_LeaveCell skips its
    ''' per-row recalculation; js resets it to False when done.
    ''' </summary>
    Dim sf As Boolean
    ''' <summary>
    ''' Built in code, not by the designer; the constructor appends it to ToolStrip1 after
    ''' InitializeComponent.
    ''' </summary>
    Friend WithEvents ToolStripButton3 As New System.Windows.Forms.ToolStripButton("刷新数据")
#Region "初始化"
    '窗体初始化
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        ToolStrip1.Items.Add(ToolStripButton3)
        ' Rows 0–2 are kept and data rows are appended from row 3 on; row 0 is shrunk to zero
        ' height. Hidden column 10 holds the tree level and hidden column 11 the key matched by
        ' the refresh button. OwnerDraw is required for Grid1_OwnerDrawCell to paint the tree
        ' column.
        With Grid1
            '表格初始化
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\审核模板.flx")
            .DefaultRowHeight = 23
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.EmbeddedSkins '启用平滑效果
            .Column(2).Visible = False
            .Column(10).Visible = False
            .Column(11).Visible = False
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            .Rows = 3
            .Row(0).Height = 0
            .Refresh()
        End With
    End Sub

#End Region
#Region "表格事件"
    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        With Grid1.Selection
            ' Marking the key handled keeps Ctrl+C from reaching the grid's own handling while
            ' ZCMS equals 1.
            If ZCMS = 1 Then
                If e.Control And e.KeyCode = Keys.C Then

                    e.Handled = True
                End If
            End If
        End With
    End Sub

    Private Sub Grid1_LeaveCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles Grid1.LeaveCell
        On Error Resume Next
        With Grid1
            .AutoRedraw = False
            ' Only the active cell's row is recomputed, only for data rows and outside bulk
            ' updates. Column 15 = col12 × col13 and column 16 = col12 × col14, each rounded to 2
            ' places. A product is only rewritten when both of its factors are non-empty.
            If sf = False And e.Row > 2 Then
                If .Cell(.ActiveCell.Row, 12).Text <> "" Then
                    If .Cell(.ActiveCell.Row, 13).Text <> "" Then
                        .Cell(.ActiveCell.Row, 15).Text = Math.Round(.Cell(.ActiveCell.Row, 12).DoubleValue * .Cell(.ActiveCell.Row, 13).DoubleValue, 2)
                    End If
                    If .Cell(.ActiveCell.Row, 14).Text <> "" Then
                        .Cell(.ActiveCell.Row, 16).Text = Math.Round(.Cell(.ActiveCell.Row, 12).DoubleValue * .Cell(.ActiveCell.Row, 14).DoubleValue, 2)
                    End If


                    ' Excess of column 15 over column 8 goes to column 18, a shortfall to column
                    ' 17, each rounded to a whole number, with the other column blanked. Example:
                    ' col12 = 10 and col13 = 5.5 give col15 = 55; with col8 = 50, col18 = 5 and
                    ' col17 is empty.
                    If .Cell(.ActiveCell.Row, 15).DoubleValue > .Cell(.ActiveCell.Row, 8).DoubleValue Then
                        .Cell(.ActiveCell.Row, 18).Text = Math.Round(.Cell(.ActiveCell.Row, 15).DoubleValue - .Cell(.ActiveCell.Row, 8).DoubleValue, 0)
                        .Cell(.ActiveCell.Row, 17).Text = ""
                    ElseIf .Cell(.ActiveCell.Row, 15).DoubleValue < .Cell(.ActiveCell.Row, 8).DoubleValue Then
                        .Cell(.ActiveCell.Row, 17).Text = Math.Round(.Cell(.ActiveCell.Row, 8).DoubleValue - .Cell(.ActiveCell.Row, 15).DoubleValue, 0)
                        .Cell(.ActiveCell.Row, 18).Text = ""
                    ElseIf .Cell(.ActiveCell.Row, 15).DoubleValue = .Cell(.ActiveCell.Row, 8).DoubleValue Then
                        .Cell(.ActiveCell.Row, 17).Text = ""
                        .Cell(.ActiveCell.Row, 18).Text = ""
                    End If
                End If
            End If
            ' Redraw was switched off above so the several cell writes repaint once here.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    '表格树形结构显示
    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        On Error Resume Next
        ' Only tree rows in column m11_Col are painted by hand; other cells keep default drawing
        ' because e.Handled stays False.
        If e.Row >= m11_row And e.Col = m11_Col Then
            Dim i As Integer
            Dim level As Integer
            Dim b As Boolean
            Dim wid As Integer
            Dim nn As Node
            Dim pn As Node
            Dim r As Rectangle

            ' Grid row maps to a node by the offset e.Row - m11_row + 2, the same mapping used by
            ' Grid1_Click and js. wid is the indent depth: each level is 10 pixels wide, with its
            ' guide line at x = Left + 6 + 10 × level.
            nn = m_Tree11.FindNode(e.Row - m11_row + 2)
            If nn Is Nothing Then Exit Sub
            wid = nn.Level - 1
            Dim pen As New Pen(System.Drawing.Color.DarkSlateGray, 1)
            pen.DashStyle = Drawing2D.DashStyle.Solid
            For level = 0 To wid
                ' For outer levels, the code climbs wid - 1 - level parents to the ancestor that
                ' owns this column and draws a full-height line only if that ancestor has a later
                ' sibling. Example: wid = 3 and level 0 climb two parents.
                If level < wid - 1 Then
                    b = True
                    pn = nn
                    For i = level To wid - 2
                        pn = pn.Parent
                    Next i
                    If (pn.NextNode Is Nothing) Then b = False
                    If b Then
                        e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * level, e.Bounds.Bottom + 1)
                    End If
                ElseIf level = wid - 1 Then
                    ' The node's own connector column always gets its upper half; the lower half
                    ' is added only when a sibling follows, giving a tee, otherwise a corner.
                    e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2)
                    If Not (nn.NextNode Is Nothing) Then
                        e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * level, e.Bounds.Bottom + 1)
                    End If
                ElseIf level = wid Then
                    ' At the node's own depth, a line runs down from mid-height when
                    ' VisibleNodesCount exceeds 1, joining the node to the rows shown beneath it.
                    If nn.VisibleNodesCount > 1 Then
                        e.Graphics.DrawLine(pen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * level, e.Bounds.Bottom + 1)
                    End If
                End If
                If wid > 0 Then
                    ' Horizontal stub at mid-height from the parent's guide line (Left + 6 + 10 ×
                    ' (wid - 1)) across to this node's column.
                    e.Graphics.DrawLine(pen, e.Bounds.Left - 4 + 10 * wid, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * wid, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
            Next
            pen.Dispose()

            ' Nodes with children get an 8×8 box at Left + 2 + 10 × wid, showing a minus when
            ' expanded and a plus when collapsed. Grid1_Click tests clicks against this same
            ' rectangle, so the two must change together.
            If nn.ChildrenCount > 0 Then
                r = New Rectangle(e.Bounds.Left + 2 + wid * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                e.Graphics.FillRectangle(Brushes.White, r)
                e.Graphics.DrawRectangle(Pens.Black, r)

                If nn.Expanded Then
                    e.Graphics.DrawLine(Pens.Black, r.Left + 2, r.Top + 4, r.Right - 2, r.Top + 4)
                Else
                    e.Graphics.DrawLine(Pens.Black, r.Left + 2, r.Top + 4, r.Right - 2, r.Top + 4)
                    e.Graphics.DrawLine(Pens.Black, r.Left + 4, r.Top + 2, r.Left + 4, r.Bottom - 2)
                End If
            End If

            With Grid1.Cell(e.Row, e.Col)
                ' Text starts 12 pixels past the indent and is centred vertically from its
                ' measured height.
                e.Graphics.DrawString(.Text, .Font, Brushes.Black, e.Bounds.Left + 10 * wid + 12, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(.Text, .Font).Height) / 2 + 1)
            End With

            ' Handled stops the grid from painting this cell over the custom drawing.
            e.Handled = True
        End If
    End Sub

    '展开树
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim p As Point, xx As FlexCell.Cell
        Dim r As Rectangle
        Dim i As Integer
        Dim nn As Node

        p = Grid1.PointToClient(Cursor.Position)
        xx = Grid1.HitTest(p.X, p.Y)
        If xx Is Nothing Then Exit Sub

        ' Only clicks in the tree column below row 0 can toggle a branch.
        If xx.Row <= 0 Or xx.Col <> m11_Col Then Exit Sub

        '判断是否是第几行
        nn = m_Tree11.FindNode(xx.Row - m11_row + 2)
        If nn Is Nothing Then Exit Sub

        ' Rebuilds the expander box exactly as drawn (Level - 1 equals wid) and ignores clicks
        ' outside it, so clicking the text does not toggle.
        r = New Rectangle(xx.Bounds.Left + 2 + (nn.Level - 1) * 10, xx.Bounds.Top + (xx.Bounds.Height - 9) / 2, 8, 8)
        If r.Contains(p) = False Then Exit Sub

        ' Collapsing hides, and expanding shows, the ChildrenCount grid rows directly below the
        ' clicked row; the node's children must therefore occupy those consecutive rows.
        If nn.Expanded = True Then
            nn.Collapse()
            Grid1.AutoRedraw = False
            For i = 1 To nn.ChildrenCount
                Grid1.Row(xx.Row + i).Visible = False
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
        Else
            nn.ExpandAll()
            Grid1.AutoRedraw = False
            For i = 1 To nn.ChildrenCount
                Grid1.Row(xx.Row + i).Visible = True
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
        End If

    End Sub


#End Region

#Region "菜单事件"

    '读取
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim n As Double
        With Grid1
            ' Cutting back to 3 rows drops the old data. sf is raised so LeaveCell ignores the
            ' cell changes made while loading.
            .AutoRedraw = False
            .Rows = 3
            sf = True
            '合同量填入表格
            For i = 1 To FXMQD.GridM.Rows - 1
                ' Source rows are taken only when column 6 is non-empty and DEMC of column 23
                ' returns False. The 14 tab-separated fields fill columns 1–14 in order: column 10
                ' gets the Tag of source column 5 (the tree level), and column 11 gets the Tag of
                ' source column 2 (the refresh key).
                If FXMQD.GridM.Cell(i, 6).Text <> "" And DEMC(FXMQD.GridM.Cell(i, 23).Text) = False Then
                    .AddItem(FXMQD.GridM.Cell(i, 3).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 5).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 6).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 10).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 12).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 15).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 16).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 17).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 18).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 5).Tag & vbTab & _
                             FXMQD.GridM.Cell(i, 2).Tag & vbTab & _
                             FXMQD.GridM.Cell(i, 43).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 44).Text & vbTab & _
                             FXMQD.GridM.Cell(i, 45).Text, True)
                End If
            Next
            ' Nodes are added in row order so node indices follow the rows. Level-2 rows become
            ' children of the single root node. A deeper row attaches to the nearest earlier row
            ' whose level is one less, so parents must come before their children.
            m_Tree11.Nodes.Clear()
            m_Tree11.Nodes.Add(1)
            For i = 3 To .Rows - 1
                n = .Cell(i, 10).DoubleValue
                If n = 2 Then
                    m_Tree11.Nodes(1).Nodes.Add(1)
                Else
                    ' Example: levels 2, 3, 3, 4 in rows 3–6; row 6 scans back to row 5 (level 3)
                    ' and becomes its child.
                    For j = i To 3 Step -1
                        If .Cell(j, 10).DoubleValue = n - 1 Then
                            Dim ddd As Node
                            ddd = m_Tree11.FindNode(j - m11_row + 2)
                            ddd.Nodes.Add()
                            Exit For
                        End If
                    Next
                End If
            Next
            .Cell(3, 3).Text = "汇总"
            ' js writes each node's level back into column 10 and fills every computed column.
            js()
            .AutoRedraw = True
            .Refresh()
        End With

        sf = False
    End Sub
    ''' <summary>
    ''' Recomputes each data row, then rolls child values up into parents. Row values use
    ''' FrmMAIN.DomainUpDown4.Text decimals and subtotals use DomainUpDown5.Text, formatted without
    ''' digit grouping or negative parentheses.
    ''' </summary>
    Private Sub js()
        On Error Resume Next
        sf = True
        With Grid1
            Dim s1, s2, s3, s4, s5, s6 As Double
            Dim m, n As Double
            Dim nn As Node
            Dim c As Double
            .AutoRedraw = False
            For i = 3 To .Rows - 1
                nn = m_Tree11.FindNode(i - m11_row + 2)
                ' c tracks the deepest level seen, which bounds the roll-up loop below.
                If nn Is Nothing = False Then .Cell(i, 10).Text = CStr(nn.Level)
                If Val(nn.Level) > c Then
                    c = Val(nn.Level)
                End If
                ' Both difference columns start blank and are refilled by the comparison further
                ' down.
                .Cell(i, 17).Text = "" : .Cell(i, 18).Text = ""
                ' Column 8 = col5 × col6 and column 9 = col5 × col7, each blanked when its
                ' multiplier is empty. Both are left unchanged when column 5 is empty. Columns 15
                ' and 16 follow the same rule based on column 12.
                If .Cell(i, 5).Text <> "" Then
                    If .Cell(i, 6).Text <> "" Then
                        .Cell(i, 8).Text = FormatNumber(.Cell(i, 5).DoubleValue * .Cell(i, 6).DoubleValue, (FrmMAIN.DomainUpDown4.Text), TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 8).Text = ""
                    End If
                    If .Cell(i, 7).Text <> "" Then
                        .Cell(i, 9).Text = FormatNumber(.Cell(i, 5).DoubleValue * .Cell(i, 7).DoubleValue, (FrmMAIN.DomainUpDown4.Text), TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 9).Text = ""
                    End If
                End If
                If .Cell(i, 12).Text <> "" Then
                    If .Cell(i, 13).Text <> "" Then
                        .Cell(i, 15).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 13).DoubleValue, (FrmMAIN.DomainUpDown4.Text), TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 15).Text = ""
                    End If
                    If .Cell(i, 14).Text <> "" Then
                        .Cell(i, 16).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 14).DoubleValue, (FrmMAIN.DomainUpDown4.Text), TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 16).Text = ""
                    End If
                End If

                ' Same excess/shortfall split as Grid1_LeaveCell, applied to every row.
                If .Cell(i, 15).DoubleValue > .Cell(i, 8).DoubleValue Then
                    .Cell(i, 18).Text = Math.Round(.Cell(i, 15).DoubleValue - .Cell(i, 8).DoubleValue, 0)
                    .Cell(i, 17).Text = ""
                ElseIf .Cell(i, 15).DoubleValue < .Cell(i, 8).DoubleValue Then
                    .Cell(i, 17).Text = Math.Round(.Cell(i, 8).DoubleValue - .Cell(i, 15).DoubleValue, 0)
                    .Cell(i, 18).Text = ""
                ElseIf .Cell(i, 15).DoubleValue = .Cell(i, 8).DoubleValue Then
                    .Cell(i, 17).Text = ""
                    .Cell(i, 18).Text = ""
                End If
            Next
            ' Working from the deepest parent level up to level 1 means each parent's children
            ' already hold their own subtotals before they are summed. Only direct children (level
            ' m + 1) are added, and the scan stops at the first later row with level ≤ m, which
            ' closes the subtree.
            For k = c - 1 To 1 Step -1
                For i = 1 To .Rows - 1
                    If (.Cell(i, 10).DoubleValue = k) Then
                        s1 = 0 : s2 = 0 : s3 = 0 : s4 = 0 : s5 = 0 : s6 = 0
                        n = m_Tree11.FindNode(i - m11_row + 2).ChildrenCount
                        If n > 0 Then
                            m = .Cell(i, 10).DoubleValue
                            For j = i + 1 To .Rows - 1
                                If .Cell(j, 10).DoubleValue <= m Then Exit For
                                If .Cell(j, 10).DoubleValue = (m + 1) Then
                                    ' Example: children with column 8 of 100 and 50 give the
                                    ' parent 150. Columns 17 and 18 sum the children's own
                                    ' differences, so one child 5 over and another 3 under leave
                                    ' the parent with 3 in column 17 and 5 in column 18.
                                    s1 = s1 + .Cell(j, 8).DoubleValue
                                    s2 = s2 + .Cell(j, 9).DoubleValue
                                    s3 = s3 + .Cell(j, 15).DoubleValue
                                    s4 = s4 + .Cell(j, 16).DoubleValue
                                    s5 = s5 + .Cell(j, 17).DoubleValue
                                    s6 = s6 + .Cell(j, 18).DoubleValue
                                End If
                            Next
                            ' Column 8 is always written, even when the sum is 0; the other five
                            ' totals are blanked when zero.
                            .Cell(i, 8).Text = FormatNumber(s1, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            If s2 = 0 Then
                                .Cell(i, 9).Text = ""
                            Else
                                .Cell(i, 9).Text = FormatNumber(s2, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                            If s3 = 0 Then
                                .Cell(i, 15).Text = ""
                            Else
                                .Cell(i, 15).Text = FormatNumber(s3, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                            If s4 = 0 Then
                                .Cell(i, 16).Text = ""
                            Else
                                .Cell(i, 16).Text = FormatNumber(s4, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                            If s5 = 0 Then
                                .Cell(i, 17).Text = ""
                            Else
                                .Cell(i, 17).Text = FormatNumber(s5, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                            If s6 = 0 Then
                                .Cell(i, 18).Text = ""
                            Else
                                .Cell(i, 18).Text = FormatNumber(s6, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    End If
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        sf = False
    End Sub

    ''' <summary>
    ''' For each grid row, columns 1–9 are re-read from the first FXMQD.GridM row whose column-2 Tag
    ''' equals the row's key in column 11. Columns 10–18 and the tree are left as they are, and js
    ''' is not called.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        On Error Resume Next
        With Grid1
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                For j = 1 To FXMQD.GridM.Rows - 1
                    If .Cell(i, 11).Text = FXMQD.GridM.Cell(j, 2).Tag Then
                        .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 3).Text
                        .Cell(i, 2).Text = FXMQD.GridM.Cell(j, 5).Text
                        .Cell(i, 3).Text = FXMQD.GridM.Cell(j, 6).Text
                        .Cell(i, 4).Text = FXMQD.GridM.Cell(j, 10).Text
                        .Cell(i, 5).Text = FXMQD.GridM.Cell(j, 12).Text
                        .Cell(i, 6).Text = FXMQD.GridM.Cell(j, 15).Text
                        .Cell(i, 7).Text = FXMQD.GridM.Cell(j, 16).Text
                        .Cell(i, 8).Text = FXMQD.GridM.Cell(j, 17).Text
                        .Cell(i, 9).Text = FXMQD.GridM.Cell(j, 18).Text
                        Exit For
                    End If
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
#End Region

End Class

''' <summary>
''' Shows a per-year investment breakdown in a grid drawn as a tree. ToolStripButton1 copies project
''' rows and totals from FXMQD.GridM and builds m_Tree10 from each row's level, kept in hidden
''' column 4. ToolStripComboBox1 sets how many year column pairs exist. js fills the yearly amounts
''' from the percentages and rolls them up into parent rows. Grid row r is paired with tree node r +
''' 1 when drawing, clicking and rolling up, so the rows and the tree must be rebuilt together. The
''' shared field cs holds the unit divisor, and each handler runs under On Error Resume Next, so a
''' failing step is skipped and the rest carries on.
''' </summary>
Public Class KFNTZ

    ''' <summary>
    ''' Divisor for amounts taken from FXMQD.GridM: 1, or 10000 when ToolStripComboBox3 shows the
    ''' larger unit. Both ToolStripButton1_Click and js reset it before they use it.
    ''' </summary>
    Private cs As Double = 1

    Public Sub New()
        InitializeComponent()
        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .DefaultRowHeight = 23
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Vista
            End If
            .SelectionMode = CType(3, FlexCell.SelectionModeEnum)
            ' Owner drawing sends every cell through Grid1_OwnerDrawCell, which paints only data
            ' rows in column m10_Col; other cells return without Handled, so the grid draws them
            ' normally.
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            .Column(1).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(2).Width = 220
            .Column(3).Alignment = FlexCell.AlignmentEnum.RightCenter
            ' Columns 4 and 5 stay hidden. ToolStripButton1_Click stores each row's level in
            ' column 4 and its key from FXMQD.GridM in column 5, and js reads both.
            .Column(4).Visible = False
            .Column(5).Visible = False
            .Cell(0, 1).Text = "序号"
            .Cell(0, 2).Text = "项目名称"
            .Cell(0, 3).Text = "投资合计"
            .Cell(0, 3).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Row(0).Height = 35
            .Refresh()
        End With
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        Select Case e.Col
            ' Only the even percentage columns from 6 to 30 are handled. Year y uses column 6 + (y
            ' - 1) * 2, so this covers years 1 to 13, with year 13 at column 30.
            Case 6, 8, 10, 12, 14, 16, 18, 20, 22, 24, 26, 28, 30
            Case Else
                Exit Sub
        End Select
        ' Appends a percent sign when the active cell's text doesn't already end with one; rows 0
        ' and 1 are left alone.
        If Strings.Right(Grid1.ActiveCell.Text, 1) <> "%" And e.Row > 1 Then
            Grid1.ActiveCell.Text = Grid1.ActiveCell.Text & "%"
        End If
    End Sub

    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        On Error Resume Next
        Dim hasSiblingBelow As Boolean
        Dim i As Integer
        Dim x As Integer
        Dim anc As Node
        Dim lp As Pen
        Dim rc As Rectangle

        If e.Row = 0 Or e.Col <> m10_Col Then Exit Sub
        Dim n As Node = m_Tree10.FindNode(e.Row + 1)
        If n Is Nothing Then Exit Sub

        ' draw the tree
        x = n.Level - 1
        ' x is the indent depth, Level - 1, and each step is 10 pixels. A level 3 node has x = 2,
        ' so its vertical lines can fall at Left+6, Left+16 and Left+26.
        lp = New Pen(Color.Gray, 1)
        lp.DashStyle = Drawing2D.DashStyle.Solid
        lp.Color = Color.Navy

        ' topmost ancestors need r "room" to draw the lines
        For i = 0 To x
            If i < x - 1 Then
                ' Draw the vet line from the affected ancestor 
                ' down to the bottom of the cell (extending to the bottom of the
                ' cell makes the lines connect when the row has no lines).
                ' No vertical line is drawn for an ancestor earlier than the parent
                ' if it doesn't have a sibling below, which is what the next line checks...
                hasSiblingBelow = True
                anc = n
                ' Climbs x - 1 - i parents from n to reach the ancestor that owns column i. With x
                ' = 3 and i = 0 it climbs twice, to the grandparent.
                For j As Integer = i To x - 2
                    anc = anc.Parent
                Next
                If anc.NextNode Is Nothing Then hasSiblingBelow = False
                If hasSiblingBelow Then
                    e.Graphics.DrawLine(lp, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            ElseIf i = x - 1 Then
                ' this draws the line starting from the parent down
                e.Graphics.DrawLine(lp, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + (e.Bounds.Height \ 2))
                ' now draw center of sibling line
                If n.NextNode IsNot Nothing Then
                    e.Graphics.DrawLine(lp, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            ElseIf i = x Then
                ' and last we draw the vert from parent to siblings
                If n.VisibleNodesCount > 1 Then
                    e.Graphics.DrawLine(lp, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            End If
            ' draw horz line from vertical line to expomdo
            If x > 0 Then
                ' The horizontal stub runs at mid-height from Left + 10*x - 4 to Left + 10*x + 6,
                ' joining the parent's vertical line to the expander.
                e.Graphics.DrawLine(lp, e.Bounds.Left - 4 + 10 * x, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * x, e.Bounds.Top + e.Bounds.Height \ 2)
            End If
        Next
        ' The pen is disposed here because the expander and the text below use stock Pens and
        ' Brushes.
        lp.Dispose()

        ' draw the expandomatic if applicable
        If n.ChildrenCount > 0 Then
            ' The 8x8 expander starts at Left + 2 + 10*x, the same rectangle Grid1_Click
            ' hit-tests. With x = 2 it spans Left+22 to Left+30, just before the text at Left+32.
            rc = New Rectangle(e.Bounds.Left + 2 + x * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
            e.Graphics.FillRectangle(Brushes.White, rc)
            e.Graphics.DrawRectangle(Pens.Black, rc)
            If n.Expanded Then
                e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
            Else
                e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                e.Graphics.DrawLine(Pens.Black, rc.Left + 4, rc.Top + 2, rc.Left + 4, rc.Bottom - 2)
            End If
        End If

        ' and draw the text since we owner drew the cell
        Dim c As FlexCell.Cell = Grid1.Cell(e.Row, e.Col)
        ' The text is centred vertically using the MeasureString height plus 1 pixel. Handled =
        ' True stops the grid from drawing the cell again over the tree.
        e.Graphics.DrawString(c.Text, c.Font, Brushes.Black, e.Bounds.Left + 10 * x + 12, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2 + 1)
        c = Nothing
        e.Handled = True
    End Sub

    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim pt As Point
        Dim cc As FlexCell.Cell
        Dim rc As Rectangle
        Dim j As Integer

        ' Click carries no coordinates, so the cursor position is mapped into grid coordinates and
        ' hit-tested.
        pt = Grid1.PointToClient(Cursor.Position)
        cc = Grid1.HitTest(pt.X, pt.Y)
        If cc Is Nothing Then Exit Sub
        If cc.Row <= 0 Or cc.Col <> m10_Col Then Exit Sub
        Dim n As Node = m_Tree10.FindNode(cc.Row + 1)
        If n Is Nothing Then Exit Sub

        ' is it in the expando rectangle?
        rc = New Rectangle(cc.Bounds.Left + 2 + (n.Level - 1) * 10, cc.Bounds.Top + (cc.Bounds.Height - 9) / 2, 8, 8)
        ' Only clicks inside the expander toggle. Level - 1 here equals x in Grid1_OwnerDrawCell,
        ' so the two rectangles match.
        If rc.Contains(pt) Then
            If n.Expanded Then
                n.Collapse()
                ' we need to update visibleindex
                Grid1.AutoRedraw = False
                ' collapse here and make them invisible
                For j = 1 To n.ChildrenCount
                    ' Hides as many rows directly below the clicked row as the node's
                    ' ChildrenCount. AutoRedraw is off during the loop, so the grid repaints once
                    ' at Refresh.
                    Grid1.Row(cc.Row + j).Visible = False
                Next
                Grid1.AutoRedraw = True
                Grid1.Refresh()
            Else
                ' expand
                n.ExpandAll()
                ' make them visible
                Grid1.AutoRedraw = False
                For j = 1 To n.ChildrenCount
                    ' Expanding calls ExpandAll, then shows the same number of rows below that
                    ' collapsing hides.
                    Grid1.Row(cc.Row + j).Visible = True
                Next
                Grid1.AutoRedraw = True
                Grid1.Refresh()
            End If
        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        Dim li As Double
        With Grid1
            .AutoRedraw = False
            ' Setting Rows to 1 drops every data row and keeps only the header before refilling.
            .Rows = 1

            If ToolStripComboBox3.Text = "万元" Then
                cs = 10000
            Else
                cs = 1
            End If

            For i = 1 To FXMQD.GridM.Rows - 1
                ' A source row is copied only when its level, the Tag of column 5, is below the
                ' number in ToolStripComboBox2, so that box limits the depth.
                If Val(FXMQD.GridM.Cell(i, 5).Tag) < Val(ToolStripComboBox2.Text) Then
                    ' Each row gets the serial from GridM column 3 and the name from column 6. Its
                    ' total is (col 17 + col 18) / cs rounded to one decimal, followed by the
                    ' level and the key from column 2's Tag. For example, 125000 + 5000 with cs =
                    ' 10000 gives 13.
                    .AddItem(FXMQD.GridM.Cell(i, 3).Text & vbTab & FXMQD.GridM.Cell(i, 6).Text & vbTab & Math.Round((FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue) / cs, 1) & vbTab & FXMQD.GridM.Cell(i, 5).Tag + vbTab + FXMQD.GridM.Cell(i, 2).Tag, True)
                End If
            Next
            .Cell(1, 2).Text = "汇总"
            m_Tree10.Nodes.Clear()
            ' Node 1 is the single root. Level 2 rows go straight under it, and a deeper row goes
            ' under the nearest earlier row whose level is one less, found by scanning upward.
            m_Tree10.Nodes.Add(1)
            For i = 1 To .Rows - 1
                li = .Cell(i, 4).DoubleValue
                If li = 2 Then
                    m_Tree10.Nodes(1).Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If .Cell(j, 4).DoubleValue = li - 1 Then
                            ' Row j's node is FindNode(j + 1), the same row-to-node offset used in
                            ' drawing and clicking.
                            m_Tree10.FindNode(j + 1).Nodes.Add()
                            Exit For
                        End If
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()

        End With
    End Sub

    Private Sub ToolStripComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.TextChanged
        On Error Resume Next
        ' Each year takes two columns after columns 0 to 5: a percentage at 6 + (i - 1)*2 and a
        ' locked amount at 7 + (i - 1)*2. Three years gives 12 columns, numbered 0 to 11.
        Grid1.Cols = 6 + Val(ToolStripComboBox1.Text) * 2
        With Grid1
            For i = 1 To CInt(ToolStripComboBox1.Text)
                .Cell(0, 6 + (i - 1) * 2).Text = "第" & i & "年" + vbLf & "投资比例%"
                .Cell(0, 6 + (i - 1) * 2).WrapText = True
                .Column(6 + (i - 1) * 2).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Cell(0, 7 + (i - 1) * 2).Text = "第" & i & "年" + vbLf & "投资金额"
                .Cell(0, 7 + (i - 1) * 2).WrapText = True
                .Column(7 + (i - 1) * 2).Alignment = FlexCell.AlignmentEnum.RightCenter
                .Column(7 + (i - 1) * 2).Locked = True
                .Cell(0, 7 + (i - 1) * 2).Alignment = FlexCell.AlignmentEnum.CenterCenter
            Next

        End With
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Call js()
    End Sub
    ''' <summary>
    ''' Recalculates in three passes: it refreshes each row's total from FXMQD.GridM by key, derives
    ''' the yearly amounts from the percentages, then sums children into their parents.
    ''' </summary>
    Sub js()
        On Error Resume Next
        If ToolStripComboBox3.Text = "万元" Then
            cs = 10000
        Else
            cs = 1
        End If
        Dim r As Short
        Dim y As Short
        Dim JB As Double
        With Grid1
            For i = 1 To .Rows - 1
                For j = 1 To FXMQD.GridM.Rows - 1
                    ' Compares the row's hidden key in column 5 with the Tag of GridM column 2;
                    ' the first match supplies the new total.
                    If FXMQD.GridM.Cell(j, 2).Tag = .Cell(i, 5).Text Then
                        .Cell(i, 3).Text = Math.Round((FXMQD.GridM.Cell(j, 17).DoubleValue + FXMQD.GridM.Cell(j, 18).DoubleValue) / cs, 1)
                        Exit For
                    End If
                Next
                For k = 1 To CInt(ToolStripComboBox1.Text)
                    ' An amount is written only when the percentage is positive, so an empty or
                    ' zero percentage leaves the previous amount in place.
                    If .Cell(i, 6 + (k - 1) * 2).DoubleValue > 0 Then
                        .Cell(i, 7 + (k - 1) * 2).Text = Math.Round(.Cell(i, 6 + (k - 1) * 2).DoubleValue * .Cell(i, 3).DoubleValue, 1)
                    End If
                Next
            Next
            JB = 0
            For j = 1 To .Rows - 1
                If .Cell(j, 4).DoubleValue > JB Then
                    JB = .Cell(j, 4).DoubleValue
                End If
            Next
            For y = 1 To ToolStripComboBox1.Text
                ' Levels run from JB - 1 up to 1, so each parent sums children that are already
                ' totalled. With a deepest level of 4, level 3 rows are summed first, then 2, then
                ' 1.
                For k = JB - 1 To 1 Step -1
                    For r = 1 To .Rows - 1
                        If .Cell(r, 4).DoubleValue = k Then
                            Dim tc As Double = 0
                            ' Only rows whose node has children are overwritten; leaf amounts keep
                            ' the values computed above.
                            Dim ct As Double = m_Tree10.FindNode(r + 1).ChildrenCount
                            If ct > 0 Then
                                Dim lk1 As Double = .Cell(r, 4).DoubleValue
                                ' Scans forward from the parent. Rows exactly one level deeper are
                                ' direct children and are added, deeper rows are skipped, and the
                                ' first row at the parent's level or above ends the block.
                                For j = r + 1 To .Rows - 1
                                    If .Cell(j, 4).DoubleValue <= lk1 Then Exit For
                                    If .Cell(j, 4).DoubleValue = lk1 + 1 Then
                                        tc += .Cell(j, 7 + (y - 1) * 2).DoubleValue
                                    End If
                                Next
                                .Cell(r, 7 + (y - 1) * 2).Text = tc
                            End If
                        End If
                    Next
                Next
            Next
        End With
    End Sub

    Private Sub ToolStripLabel4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripLabel4.Click
        On Error Resume Next
        Dim danji As String = "http://www.costhelp.example/2005/docs/help/FUBIAO/FNTZ.htm"
        ' Starts the browser executable with the help page address. If Shell returns 0, the same
        ' program is tried on drive D.
        Dim lll As Object = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & danji, 1)
        If lll = 0 Then
            lll = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & danji, 1)
        End If
    End Sub
End Class

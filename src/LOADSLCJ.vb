''' <summary>
''' Shows a checkable, tree-indented list of rows taken from FSL.Grid1 and copies the checked ones
''' into FXMQD.GridM as children of that grid's active row. jz fills Grid1 and then calls
''' DRSLCJTREE. The event handlers rely on m_Tree60 matching Grid1: grid row r is looked up as node
''' r + 1, and a node's children sit in the rows right after it. OwnerDrawCell draws the tree lines
''' and expand box in column 2, Click hit-tests that same box to show or hide child rows,
''' CellChanging spreads a check in column 1 to the children, and Button1 does the transfer and
''' closes the form.
''' </summary>
Public Class LOADSLCJ
    Public Sub New()
        InitializeComponent()

        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\算量2.flx")
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
            ' OwnerDraw makes the grid raise OwnerDrawCell, where column 2 is painted by hand.
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            ' Columns 7 and 8 are filled by jz from FSL.Grid1 columns 10 and 11; they stay hidden,
            ' but Button1_Click still reads column 7.
            .Column(7).Visible = False
            .Column(8).Visible = False
        End With
    End Sub
    Public Sub jz()
        FSL.slxtm()
        With Grid1
            ' Keeping only the header row makes each call rebuild the list instead of appending to
            ' it.
            .Rows = 1
            For i = 1 To FSL.Grid1.Rows - 1
                ' Copying stops at the first source row with an empty column 7, so rows after a
                ' gap are never loaded; each AddItem keeps grid row i aligned with source row i.
                If FSL.Grid1.Cell(i, 7).Text = "" Then Exit For
                .AddItem("", True)
                .Cell(i, 2).Text = FSL.Grid1.Cell(i, 1).Text
                .Cell(i, 3).Text = FSL.Grid1.Cell(i, 3).Text '名称
                .Cell(i, 4).Text = FSL.Grid1.Cell(i, 4).Text '单位
                .Cell(i, 5).Text = FSL.Grid1.Cell(i, 5).Text '工程量
                .Cell(i, 6).Text = FSL.Grid1.Cell(i, 7).Text
                .Cell(i, 7).Text = FSL.Grid1.Cell(i, 10).Text '序号
                .Cell(i, 8).Text = FSL.Grid1.Cell(i, 11).Text '算量
            Next
            ' This runs only after the rows exist, because the handlers below expect m_Tree60 to
            ' describe them.
            DRSLCJTREE()
        End With
    End Sub

    Private Sub Grid1_CellChanging(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangingEventArgs) Handles Grid1.CellChanging
        Try
            Dim Row1 As Node
            With Grid1
                ' Same row-to-node offset as elsewhere: grid row 3 is node 4.
                Row1 = m_Tree60.FindNode(.ActiveCell.Row + 1)
                If .ActiveCell.Col = 1 And .Cell(.ActiveCell.Row, 1).Text = "1" Then
                    ' The children are assumed to occupy the next ChildrenCount rows, so a checked
                    ' parent at row 3 with 2 children also checks rows 4 and 5. Any failure, such
                    ' as a missing node, is swallowed by the Catch.
                    If Row1.ChildrenCount > 0 Then
                        For j = 1 To Row1.ChildrenCount
                            Grid1.Cell(.ActiveCell.Row + j, 1).Text = "1"
                        Next
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        Dim Row As Node, Row1 As Node, f_p1 As Pen, HasNextSibling As Boolean, iLevel1 As Integer, iLevel As Integer, iRow1 As Integer
        Dim ExpandRect As Rectangle, cel1 As FlexCell.Cell
        ' The header row and every column but 2 are left to the grid's default drawing.
        If e.Row = 0 Or e.Col <> 2 Then Exit Sub
        Row = m_Tree60.FindNode(e.Row + 1)
        If Row Is Nothing Then Exit Sub

        ' Each level indents 10 px, and a level's guide line sits at x = Left + 6 + 10 * level.
        ' For a node of Level 2, iLevel is 1, so guides fall at Left + 6 and Left + 16, the box
        ' spans Left + 22 to Left + 30, and the text starts at Left + 32.
        iLevel = Row.Level - 1: f_p1 = New Pen(Color.DarkSlateGray, 1)
        f_p1.DashStyle = Drawing2D.DashStyle.Solid
        For iLevel1 = 0 To iLevel + 1
            If iLevel1 < iLevel Then
                HasNextSibling = True
                Row1 = Row
                ' Climbs iLevel - iLevel1 parents to reach the ancestor at that depth; its guide
                ' runs the full row height only while that ancestor has a later sibling.
                For iRow1 = iLevel1 To iLevel - 1
                    Row1 = Row1.Parent
                Next
                If Row1.NextNode Is Nothing Then HasNextSibling = False
                If HasNextSibling Then
                    e.Graphics.DrawLine(f_p1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Bottom + 1)
                End If
            ElseIf iLevel1 = iLevel Then
                ' The upper half joins the row above, except on the first data row; the lower half
                ' is drawn only when a sibling follows.
                If e.Row > 1 Then e.Graphics.DrawLine(f_p1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Top + e.Bounds.Height \ 2)
                If Not Row.NextNode Is Nothing Then e.Graphics.DrawLine(f_p1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Bottom + 1)
            ElseIf iLevel1 = iLevel + 1 Then
                ' At the child depth, a stub runs down from the middle when VisibleNodesCount
                ' exceeds 1.
                If Row.VisibleNodesCount > 1 Then e.Graphics.DrawLine(f_p1, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * iLevel1, e.Bounds.Bottom + 1)
            End If
            e.Graphics.DrawLine(f_p1, e.Bounds.Left + 6 + 10 * iLevel, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * iLevel, e.Bounds.Top + e.Bounds.Height \ 2)
        Next
        f_p1.Dispose()
        If Row.ChildrenCount > 0 Then
            ' This rectangle must stay identical to the one Click tests, or clicks will miss the
            ' drawn box.
            ExpandRect = New Rectangle(e.Bounds.Left + 12 + iLevel * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
            e.Graphics.FillRectangle(Brushes.White, ExpandRect)
            e.Graphics.DrawRectangle(Pens.Black, ExpandRect)
            If Row.Expanded Then
                e.Graphics.DrawLine(Pens.Black, ExpandRect.Left + 2, ExpandRect.Top + 4, ExpandRect.Right - 2, ExpandRect.Top + 4)
            Else
                ' A collapsed node gets a plus (a horizontal plus a vertical stroke); an expanded
                ' one gets only the minus.
                e.Graphics.DrawLine(Pens.Black, ExpandRect.Left + 2, ExpandRect.Top + 4, ExpandRect.Right - 2, ExpandRect.Top + 4)
                e.Graphics.DrawLine(Pens.Black, ExpandRect.Left + 4, ExpandRect.Top + 2, ExpandRect.Left + 4, ExpandRect.Bottom - 2)
            End If
        End If
        cel1 = Me.Grid1.Cell(e.Row, e.Col)
        e.Graphics.DrawString(cel1.Text, cel1.Font, Brushes.Navy, e.Bounds.Left + 10 * iLevel + 22, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(cel1.Text, cel1.Font).Height) / 2 + 1)
        ' Handled = True stops the grid from painting its default content over this drawing.
        cel1 = Nothing: e.Handled = True
    End Sub

    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Dim pt1 As Point, cel1 As FlexCell.Cell, Row As Node, i As Integer, ExpandRect As Rectangle
        ' Click carries no coordinates, so the cursor position is converted to grid space.
        pt1 = Grid1.PointToClient(Cursor.Position)
        cel1 = Grid1.HitTest(pt1.X, pt1.Y)
        If cel1 Is Nothing Then Exit Sub
        If cel1.Row > 0 And cel1.Col = 2 Then
            Row = m_Tree60.FindNode(cel1.Row + 1)
            If Row Is Nothing Then Exit Sub
            ' Row.Level - 1 equals iLevel in OwnerDrawCell, which reproduces the drawn box.
            ExpandRect = New Rectangle(cel1.Bounds.Left + 12 + (Row.Level - 1) * 10, cel1.Bounds.Top + (cel1.Bounds.Height - 9) / 2, 8, 8)
            If ExpandRect.Contains(pt1) Then
                If Row.Expanded Then
                    Row.Collapse()
                    ' Redraw is suspended so that toggling many rows repaints once, at Refresh.
                    Grid1.AutoRedraw = False
                    For i = 1 To Row.ChildrenCount
                        Grid1.Row(cel1.Row + i).Visible = False
                    Next
                    Grid1.AutoRedraw = True
                    Grid1.Refresh()
                Else
                    Row.Expand()
                    Grid1.AutoRedraw = False
                    For i = 1 To Row.ChildrenCount
                        ' Children are looked up as FindNode(i + 1), and only those whose node
                        ' reports Visible are shown again.
                        If Row.FindNode(i + 1).Visible Then Grid1.Row(cel1.Row + i).Visible = True
                    Next
                    Grid1.AutoRedraw = True
                    Grid1.Refresh()
                End If
            End If
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any runtime error simply moves on to the next statement, so a failed step does not stop
        ' the transfer.
        On Error Resume Next
        Dim Row As Integer, Row1 As Node
        ' These flags are switched for the duration of the transfer and restored on both exits
        ' below.
        YNCX = False: cxjsing = True: YNsrdeh = False

        With FXMQD.GridM

            Row = .ActiveCell.Row
            Row1 = m_Root.FindNode(Row + 1)
            If Row1 Is Nothing Then YNCX = True: cxjsing = False: YNsrdeh = True: Exit Sub
            .AutoRedraw = False

            For k = 1 To Grid1.Rows - 1
                If Grid1.Cell(k, 1).Text = "1" Then
                    ' The node is added first, so ChildrenCount already includes it. With Row = 5
                    ' and no earlier children, the target row is 6.
                    Row1.Nodes.Add()
                    ' A target equal to .Rows lies past the last row, so it is appended; otherwise
                    ' a row is inserted there and later rows shift down.
                    If Row + Row1.ChildrenCount = .Rows Then
                        .AddItem("", True)
                        .Cell(.Rows - 1, 3).Text = Grid1.Cell(k, 2).Text
                        .Cell(.Rows - 1, 6).Text = Grid1.Cell(k, 4).Text
                        .Cell(.Rows - 1, 10).Text = Grid1.Cell(k, 5).Text
                        .Cell(.Rows - 1, 12).Text = Grid1.Cell(k, 6).Text
                        ' The hidden column 7 value is stored in the tag with a leading comma.
                        .Cell(.Rows - 1, 34).Tag = "," & Grid1.Cell(k, 7).Text
                        ' New rows under a collapsed parent are hidden so the grid matches the
                        ' tree state.
                        If Row1.Expanded = False Then .Row(.Rows - 1).Visible = False
                    Else
                        .InsertRow(Row + Row1.ChildrenCount, 1)
                        .Cell(Row + Row1.ChildrenCount, 3).Text = Grid1.Cell(k, 2).Text
                        .Cell(Row + Row1.ChildrenCount, 6).Text = Grid1.Cell(k, 4).Text
                        .Cell(Row + Row1.ChildrenCount, 10).Text = Grid1.Cell(k, 5).Text
                        .Cell(Row + Row1.ChildrenCount, 12).Text = Grid1.Cell(k, 6).Text
                        .Cell(Row + Row1.ChildrenCount, 34).Tag = "," & Grid1.Cell(k, 7).Text
                        If Row1.Expanded = False Then .Row(Row + Row1.ChildrenCount).Visible = False
                    End If
                End If
            Next
            YNCX = True: cxjsing = False: YNsrdeh = True
            ' These run once, after every checked row has been added and before redraw resumes.
            Jllevel()
            CLstsx.Sxym()
            .AutoRedraw = True
            .Refresh()
        End With
        ' Closed first, as F_SLCJYY does: disposing the open dialog alone leaves the main window disabled.
        Close()
        Call Dispose()
    End Sub

End Class

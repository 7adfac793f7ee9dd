' Works out a value for each row of Grid1 from the expression in column 6, and draws column m6_Col
' as a tree whose boxes collapse and expand the rows below. Leaving column 6 calls slbgdj. It
' strips brace groups with myReplace1, then swaps each angle-bracket name for a column 7 value
' through myReplace and ReplaceCC. It evaluates the text with SimpleRPN.ComputeRPN into column 7,
' then slxtm numbers the rows in hidden column 10. The field i is shared as a loop counter by
' ReplaceCC and slxtm. Drawing and clicking build the expand box with the same formula, so clicks
' land on the drawn box.
Imports System.Text.RegularExpressions

Public Class FSLCJ
    Private currentNode As Node
    ''' <summary>
    ''' i is the loop counter for ReplaceCC and slxtm; the tree handlers declare their own local i.
    ''' </summary>
    Private i As Integer, intCurrentRow As Integer
    Private intChildrenCount As Integer, intPrevChildrenCount As Integer

    ''' <summary>
    ''' Removes every brace group without nested braces, so "2*{len}3" becomes "2*3"; each match
    ''' removes only the first remaining copy of its text.
    ''' </summary>
    Function myReplace1(ByVal Str As String) As String
        Dim MC As MatchCollection
        Dim M As Match
        Dim regx As Regex
        Dim patn As String = "{[^{}]*}"
        Dim r As String
        regx = New Regex(patn, RegexOptions.Multiline)
        If regx.IsMatch(Str) = True Then

            MC = regx.Matches(Str)
            For Each M In MC
                r = M.Value
                Str = Replace(Str, r, "", 1, 1)
            Next
        End If
        Return Str
    End Function
    ''' <summary>
    ''' Runs ReplaceCC on every angle-bracket group, so "&lt;A&gt;+1" becomes "5+1" when a row has A
    ''' in column 8 and 5 in column 7.
    ''' </summary>
    Function myReplace(ByVal Str As String) As String
        Dim rgx As Regex
        Dim patn As String = "<[^>]*>"
        rgx = New Regex(patn, RegexOptions.Multiline)
        Dim mev As MatchEvaluator = New MatchEvaluator(AddressOf ReplaceCC)
        Str = rgx.Replace(Str, mev)
        Return Str

    End Function
    ''' <summary>
    ''' Scans from row 1 and returns column 7 of the first row whose non-empty column 8, wrapped in
    ''' angle brackets, equals the match; an unknown name becomes an empty string.
    ''' </summary>
    Function ReplaceCC(ByVal m As Match) As String
        Dim slb As String
        slb = ""
        With Grid1
            For i = 1 To .Rows - 1
                If .Cell(i, 8).Text <> "" And "<" + .Cell(i, 8).Text + ">" = m.Value Then
                    slb = .Cell(i, 7).Text
                    Exit For
                End If
            Next
        End With
        Return slb
    End Function

    Private Sub Grid1_LeaveCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles Grid1.LeaveCell
        ' Only edits in the expression column trigger recomputation, followed by
        ' Module1.CLCXJS.Jssl.
        If e.Col = 6 Then
            slbgdj()
            Module1.CLCXJS.Jssl()
        End If
    End Sub
    Sub slbgdj()
        ' Any error leaves column 7 of a computed row empty, and numbering still runs afterwards.
        On Error Resume Next
        Dim Str As String
        Str = ""
        With Grid1
            ' Rows with text in hidden column 13 are not computed and keep their column 7.
            If .Cell(.ActiveCell.Row, 6).Text <> "" And .ActiveCell.Row > 0 And .Cell(.ActiveCell.Row, 13).Text = "" Then
                ' Because this is cleared first, a reference to this row's own name resolves to an
                ' empty value during substitution.
                .Cell(.ActiveCell.Row, 7).Text = ""
                ' Braces are stripped before names are substituted.
                Str = myReplace(myReplace1(.Cell(.ActiveCell.Row, 6).Text))
                ' Decimal places come from the DomainUpDown6 text through Val, with a leading zero
                ' kept and no digit grouping or negative parentheses.
                .Cell(.ActiveCell.Row, 7).Text = FormatNumber(SimpleRPN.ComputeRPN(Str), Val(garvidor.FrmMAIN.DomainUpDown6.Text), TriState.True, TriState.False, TriState.False)
            End If
        End With
        ' Numbering runs even when the row was skipped.
        slxtm()
    End Sub
    Sub slxtm()
        On Error Resume Next
        Dim sltm As Short
        With Grid1
            ' Redraw stays off while cells change, then is restored and refreshed at the end.
            .AutoRedraw = False
            .Refresh()
            sltm = 0
            ' The first pass finds the largest number already in column 10, starting from 0.
            For i = 1 To .Rows - 1
                If .Cell(i, 10).DoubleValue > sltm Then
                    sltm = CShort(.Cell(i, 10).DoubleValue)
                End If
            Next
            ' The second pass gives each empty column 10 cell the next number in row order, so
            ' values 3, empty, 1, empty give the empty rows 4 and 5.
            For i = 1 To .Rows - 1
                If .Cell(i, 10).Text = "" Then
                    .Cell(i, 10).Text = sltm + 1
                    sltm = sltm + 1
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        Dim hasSibling As Boolean

        ' Only data rows in the tree column are custom drawn; all others keep default drawing.
        If e.Row = 0 Or e.Col <> m6_Col Then Exit Sub

        Dim nd As Node
        Dim level As Integer
        ' The node for a grid row is looked up at e.Row + 1; if none is found, Handled stays false
        ' and the grid draws the cell itself.
        nd = m_Tree6.FindNode(e.Row + 1)
        If Not nd Is Nothing Then
            ' level is zero-based, and each level indents 10 pixels, so guide lines sit at x
            ' offsets 6, 16, 26 and so on.
            level = nd.Level - 1
            Dim linePen As New Pen(Color.DarkSlateGray, 1)
            linePen.DashStyle = Drawing2D.DashStyle.Solid
            Dim parentNode As Node, i As Integer, intIndex As Integer
            ' Columns 0 to level-1 are ancestor guides, column level is this node's own connector,
            ' and column level+1 is the stub down to its children.
            For i = 0 To level + 1
                If i < level Then
                    hasSibling = True
                    parentNode = nd
                    ' Climbs level - i parents to reach the ancestor at depth i; its guide
                    ' continues only if that ancestor has a later sibling.
                    For intIndex = i To level - 1
                        parentNode = parentNode.Parent
                    Next

                    If parentNode.NextNode Is Nothing Then hasSibling = False
                    If hasSibling Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                    End If
                ElseIf i = level Then
                    ' Row 1 has nothing above it, so its top half is skipped.
                    If e.Row > 1 Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2)
                    End If
                    If Not nd.NextNode Is Nothing Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                    End If
                ElseIf i = level + 1 Then
                    If nd.VisibleNodesCount > 1 Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                    End If
                End If
                ' The horizontal connector runs from the node's guide 10 pixels to the right; it
                ' is redrawn at the same place on every pass.
                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * level, e.Bounds.Top + e.Bounds.Height \ 2)
            Next
            linePen.Dispose()
            Dim rect As Rectangle
            'TVS_HASBUTTONS
            If nd.ChildrenCount > 0 Then
                ' The 8-pixel box sits at 12 + 10 * level and is centred vertically; Grid1_Click
                ' rebuilds this rectangle to detect hits on it.
                rect = New Rectangle(e.Bounds.Left + 12 + level * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                e.Graphics.FillRectangle(Brushes.White, rect)
                e.Graphics.DrawRectangle(Pens.Black, rect)
                ' The box shows a minus sign when expanded and a plus sign when collapsed.
                If nd.Expanded Then
                    e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)
                Else
                    e.Graphics.DrawLine(Pens.Black, rect.Left + 2, rect.Top + 4, rect.Right - 2, rect.Top + 4)
                    e.Graphics.DrawLine(Pens.Black, rect.Left + 4, rect.Top + 2, rect.Left + 4, rect.Bottom - 2)
                End If
            End If
            Dim cel As FlexCell.Cell
            cel = Grid1.Cell(e.Row, e.Col)
            ' Text starts 22 pixels past the indent, right of the box, and is centred by its
            ' measured height.
            e.Graphics.DrawString(cel.Text, cel.Font, Brushes.Navy, e.Bounds.Left + 10 * level + 22, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(cel.Text, cel.Font).Height) / 2 + 1)
            cel = Nothing
            ' Handled stops the grid from drawing this cell again over the tree.
            e.Handled = True
        End If
    End Sub

    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Dim iCol As Integer
        Dim ptClick As Point
        Dim cel As FlexCell.Cell
        Dim nd As Node
        Dim i As Integer
        Dim rect As Rectangle
        iCol = Grid1.ActiveCell.Col
        ' The context menu is offered only while the active cell is in column 6.
        Select Case iCol
            Case Is = 6
                Grid1.ContextMenuStrip = ContextMenuStrip1
            Case Else
                Grid1.ContextMenuStrip = Nothing
        End Select
        ' Click gives no coordinates, so the cursor position is converted to grid coordinates.
        ptClick = Grid1.PointToClient(Cursor.Position)
        cel = Grid1.HitTest(ptClick.X, ptClick.Y)
        If Not cel Is Nothing Then
            If cel.Row > 0 And cel.Col = m6_Col Then
                nd = m_Tree6.FindNode(cel.Row + 1)
                If Not nd Is Nothing Then
                    ' This is the same rectangle OwnerDrawCell draws; clicks outside it do
                    ' nothing.
                    rect = New Rectangle(cel.Bounds.Left + 12 + (nd.Level - 1) * 10, cel.Bounds.Top + (cel.Bounds.Height - 9) / 2, 8, 8)
                    If rect.Contains(ptClick) Then
                        If nd.Expanded Then
                            nd.Collapse()
                            Grid1.AutoRedraw = False
                            ' The node's children are taken to be the ChildrenCount rows directly
                            ' below it, and all of them are hidden.
                            For i = 1 To nd.ChildrenCount
                                Grid1.Row(cel.Row + i).Visible = False
                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        Else
                            nd.Expand()
                            Grid1.AutoRedraw = False
                            For i = 1 To nd.ChildrenCount
                                ' On expand, only rows whose node, looked up at i + 1 within nd,
                                ' reports Visible are shown again.
                                If nd.FindNode(i + 1).Visible Then
                                    Grid1.Row(cel.Row + i).Visible = True
                                End If
                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        On Error Resume Next
        ' Opens an XYJSCT window over the rows from 2 to the last row of FXMQD.GridM; errors are
        ' ignored.
        Dim xs As New XYJSCT
        xs.slcj = True
        xs.ksrow = 2
        xs.endrow = CShort(FXMQD.GridM.Rows - 1)
        xs.QDLX = 3
        xs.Show()   'show
        ' After Show, the window is placed at the top of the screen, 460 pixels from the right
        ' edge, almost as tall as this form.
        xs.Left = My.Computer.Screen.Bounds.Width - 460
        xs.Top = 0
        xs.Height = Me.Height - 15
    End Sub

    Private Sub FSLCJ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista Then
            Grid1.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
        End If
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            ' The layout comes from a file in the application folder; the settings below override
            ' it, so they must follow OpenFile.
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\算量.flx")
            If RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            End If
            ' Owner draw is what makes Grid1_OwnerDrawCell fire for the tree column.
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            .Cell(0, 0).Text = "行号"
            ' Column 7 holds computed results, so it is locked against edits.
            .Column(7).Locked = True
            ' Columns 10 and 13 are hidden but still hold the row numbers and the skip marker.
            .Column(2).Visible = False
            .Column(10).Visible = False
            .Column(11).Visible = False
            .Column(13).Visible = False
        End With
        Grid2.OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\算量函数.flx")
    End Sub

    Private Sub qjzbjto(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        With Sender
            ' Every edited cell's text is passed through ToDBC, then wrapped, and the row height
            ' is fitted; Sender is late-bound as Object.
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
            .ActiveCell.WrapText = True
            .row(.ActiveCell.row).AutoFit()
        End With
    End Sub
End Class

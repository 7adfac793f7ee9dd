' Builds two report-selection trees and shows each one as an indented, collapsible outline inside
' a FlexCell grid. shu fills m_Tree with a fixed catalogue of report names, and fills m_BZTree
' with one branch per folder name found on disk. It then sizes Grid2 and Grid5 to match their
' trees, collapses the level-3 and level-2 nodes, and hides the rows under them. The handler for
' both grids paints the connector lines, the expand box and the node text for column m_Col. The
' handler links grid row r to tree node r+1, so each grid must be sized from its tree before any
' painting, which is the order shu follows.
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These counters are shared with shu's loops and are Short, so row numbers above 32767 would
    ''' overflow them.
    ''' </summary>
    Dim i, j As Short
    Public Sub shu()
        ' Because of Resume Next, any failing line is skipped and the method carries on, so a
        ' missing folder or node leaves a partial tree or grid instead of raising an error.
        On Error Resume Next
        Dim objNode As Node
        Dim fil As String
        Dim d() As String
        Dim RootNode As Node
        Dim Node1 As Node
        Dim Node2 As Node
        Dim Node4 As Node
        Dim Node5 As Node
        Dim Node6 As Node
        Dim Node7 As Node


        RootNode = m_Tree.Nodes.Add("成果表格")
        RootNode.Nodes.Add("(1)封面")
        RootNode.Nodes.Add("(2)总概算表")
        RootNode.Nodes.Add("(3)概算工程量清单")
        RootNode.Nodes.Add("(4)报价汇总表")
        RootNode.Nodes.Add("(5)工程量清单表(合并)")
        RootNode.Nodes.Add("(6)工程量清单表(按分部)")


        Node1 = RootNode.Nodes.Add("(7)组价分析")
        Node1.Nodes.Add("7.1-套价分析表")
        Node1.Nodes.Add("7.2-定额单价汇总表")
        Node1.Nodes.Add("7.3-单价费用分析汇总表")
        Node1.Nodes.Add("7.4-分部报价组成表")
        Node1.Nodes.Add("7.5-总价项目分解表")
        Node1.Nodes.Add("7.5.1-总价项目汇总表")
        Node1.Nodes.Add("7.6-暂定价项目汇总表")
        Node1 = Nothing
        Node1 = RootNode.Nodes.Add("(8)工料类")

        Node1.Nodes.Add("8.1-人工费单价汇总表")
        Node1.Nodes.Add("8.2-工料单价汇总表")
        Node1.Nodes.Add("8.3-工料机用量统计汇总表")
        Node1.Nodes.Add("8.4-主材预算价格计算汇总表")
        Node1.Nodes.Add("8.5-主材用量分析表")
        Node1.Nodes.Add("8.6-暂定价材料汇总")
        Node1 = Nothing
        Node2 = RootNode.Nodes.Add("(9)混凝土砂浆类")
        Node2.Nodes.Add("9.1-级配分析表")
        Node2.Nodes.Add("9.2-级配明细表")
        Node2 = Nothing
        Node4 = RootNode.Nodes.Add("(10)机械类")
        Node4.Nodes.Add("10.1-机械单价汇总表")
        Node4.Nodes.Add("10.2-机械单价分析表")
        Node4.Nodes.Add("10.3-机械用量统计表")
        Node4 = Nothing
        Node5 = RootNode.Nodes.Add("(11)风水电计算表")
        Node5.Nodes.Add("11.1-电价计算表")
        Node5.Nodes.Add("11.2-风价计算表")
        Node5.Nodes.Add("11.3-水价计算表")
        Node5.Nodes.Add("11.4-风水价计算表")
        Node5 = Nothing
        Node6 = RootNode.Nodes.Add("(12)附表")
        ' This entry is added only when XTGZMS is 2, and it then moves every later entry in this
        ' branch, and every row after it, down by one.
        If XTGZMS = 2 Then Node6.Nodes.Add("12.0-人工单价计算表")
        Node6.Nodes.Add("12.1-费率表")
        Node6.Nodes.Add("12.1.1-费率表")
        Node6.Nodes.Add("12.2-基础单价汇总表")
        Node6.Nodes.Add("12.3-基础单价分析表")
        Node6.Nodes.Add("12.4-工程量计算汇总表")
        Node6.Nodes.Add("12.4.1-清单工程量计算书")
        Node6.Nodes.Add("12.5-甲供材料")
        Node6.Nodes.Add("12.6-甲供机械")
        Node6.Nodes.Add("12.7-计日工")
        Node6.Nodes.Add("12.8-分年投资计算表")
        Node6.Nodes.Add("12.9-融资利息计算表")
        Node6.Nodes.Add("12.10-造价审核表")
        Node6 = Nothing

        RootNode.Nodes.Add("(13)单价分析表")
        RootNode = Nothing

        '浙江清单工程量表
        With Grid2
            .AutoRedraw = False
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)

            ' There is one grid row per tree node plus one header row, so a tree with 50 nodes
            ' gives 51 rows.
            .Rows = m_Tree.ChildrenCount() + 1
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.MixedStyle
            .Column(0).Visible = False
            .Column(1).Locked = True
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            ' Grid row i displays node i+1. When a level-3 node collapses, the ChildrenCount rows
            ' just below it are hidden; for example, a node on row 5 with 3 children hides rows 6
            ' to 8.
            For i = 2 To .Rows - 1
                objNode = m_Tree.FindNode(i + 1)
                If objNode.Level = 3 Then
                    If objNode Is Nothing Then Exit Sub
                    objNode.Collapse()
                    For j = i + 1 To i + objNode.ChildrenCount
                        .Row(j).Visible = False
                    Next j
                End If
            Next i

            ' Level 2 is handled after level 3, so the rows under a level-2 node are hidden even
            ' if some of them were already hidden by the first pass.
            For i = 2 To .Rows - 1
                objNode = m_Tree.FindNode(i + 1)
                If objNode.Level = 2 Then
                    If objNode Is Nothing Then Exit Sub
                    objNode.Collapse()
                    For j = i + 1 To i + objNode.ChildrenCount
                        .Row(j).Visible = False
                    Next j
                End If
            Next i
            .AutoRedraw = True
            .Refresh()
        End With
        Grid2.Refresh()
        '----------------------------------------------------------------------------
        '报表
        '----------------------------------------------------------------------------
        Node7 = m_BZTree.Nodes.Add("成果表格")

        With Node7.Nodes.Add(ZT_TenderMan)
            ' Each subfolder under this party's folder in FLEXGRID becomes a child node, with no
            ' sorting or filtering beyond what GetDirectories returns.
            For Each fil In My.Computer.FileSystem.GetDirectories(Application.StartupPath & "\FLEXGRID\浙江清单\" & ZT_TenderMan & "\")
                ' The path is split on both separators and only the last segment is kept, so
                ' "...\X\Y" becomes the node text "Y".
                d = fil.Split("\"c, "/"c)

                .Nodes.Add(d(d.Length - 1))

            Next

        End With

        With Node7.Nodes.Add(ZT_BidMan)
            For Each fil In My.Computer.FileSystem.GetDirectories(Application.StartupPath & "\FLEXGRID\浙江清单\" & ZT_BidMan & "\")
                d = fil.Split("\"c, "/"c)

                .Nodes.Add(d(d.Length - 1))

            Next

        End With

        With Node7.Nodes.Add(ZT_KZJ)
            For Each fil In My.Computer.FileSystem.GetDirectories(Application.StartupPath & "\FLEXGRID\浙江清单\" & ZT_KZJ & "\")
                d = fil.Split("\"c, "/"c)
                .Nodes.Add(d(d.Length - 1))
            Next
        End With
        Node7 = Nothing

        '----------------------------------------------------------------------------------------------
        '招标文件清单
        '-----------------------------------------------------------------------------------------------
        With Grid5
            .AutoRedraw = False
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)

            ' Grid5 uses the same row layout as Grid2, but it is driven by m_BZTree, so its row
            ' count follows the number of folders found at run time.
            .Rows = m_BZTree.ChildrenCount() + 1
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.MixedStyle
            .Column(0).Visible = False
            .Column(1).Locked = True
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
            For i = 2 To .Rows - 1
                objNode = m_BZTree.FindNode(i + 1)
                If objNode.Level = 3 Then
                    If objNode Is Nothing Then Exit Sub
                    objNode.Collapse()
                    For j = i + 1 To i + objNode.ChildrenCount
                        .Row(j).Visible = False
                    Next j
                End If
            Next i

            For i = 2 To .Rows - 1
                objNode = m_BZTree.FindNode(i + 1)
                If objNode.Level = 2 Then
                    If objNode Is Nothing Then Exit Sub
                    objNode.Collapse()
                    For j = i + 1 To i + objNode.ChildrenCount
                        .Row(j).Visible = False
                    Next j
                End If
            Next i
            .AutoRedraw = True
            .Refresh()
        End With
        Grid5.Refresh()

    End Sub
    Private Sub Grid2_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid2.OwnerDrawCell, Grid5.OwnerDrawCell
        On Error Resume Next
        Dim X As Rectangle
        Dim Pen As Pen
        Dim i As Integer
        Dim j As Integer
        Dim bolHasMoreSiblings As Boolean
        Dim Ident As Integer
        Dim objNode As Node

        ' The header row and every column except m_Col are skipped here, so those cells keep the
        ' grid's normal drawing.
        If (e.Row = 0) Or (e.Col <> m_Col) Then Exit Sub
        ' The sender decides which tree to read, and the node is looked up at index row+1,
        ' matching how shu sized the grids.
        objNode = IIf(Sender Is Grid5, m_BZTree, m_Tree).FindNode(e.Row + 1)
        If objNode Is Nothing Then Exit Sub

        ' The indent depth is one less than the node's level, and each depth step moves the
        ' drawing 10 pixels to the right.
        Ident = objNode.Level - 1

        Pen = New Pen(System.Drawing.Color.DarkSlateGray, 1)
        Pen.DashStyle = Drawing2D.DashStyle.Solid

        ' Each depth column i gets its own vertical line segment at x = Left+6+10i.
        For i = 0 To Ident
            ' For the outer columns, the loop walks up Ident-1-i parents to reach the ancestor at
            ' level i+2, and draws a full-height line only if that ancestor has a next sibling.
            ' For example, a level-4 node walks up 2 parents for column 0 and 1 parent for column
            ' 1.
            If i < Ident - 1 Then
                bolHasMoreSiblings = True
                Dim tempNode As Node
                tempNode = objNode
                For j = i To Ident - 2
                    tempNode = tempNode.Parent
                Next
                If tempNode.NextNode Is Nothing Then
                    bolHasMoreSiblings = False
                End If

                If bolHasMoreSiblings Then
                    e.Graphics.DrawLine(Pen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If

            ElseIf i = Ident - 1 Then
                e.Graphics.DrawLine(Pen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2)

                If Not (objNode.NextNode Is Nothing) Then
                    e.Graphics.DrawLine(Pen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If

            ElseIf i = Ident Then
                ' This line drops from the middle of the row into the child column only when the
                ' node reports more than one visible node, which connects it to the expanded
                ' children below.
                If objNode.VisibleNodesCount > 1 Then
                    e.Graphics.DrawLine(Pen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            End If

            ' This horizontal stub joins the elbow to the node. Its position does not depend on i,
            ' so each pass of the loop draws the same segment again.
            If Ident > 0 Then
                e.Graphics.DrawLine(Pen, e.Bounds.Left - 4 + 10 * Ident, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * Ident, e.Bounds.Top + e.Bounds.Height \ 2)
            End If
        Next i

        Pen.Dispose()

        If objNode.ChildrenCount > 0 Then
            ' The 8-by-8 box sits at Left+2+10×Ident and is centred vertically; for example, a
            ' level-3 node places it at Left+22.
            X = New Rectangle(e.Bounds.Left + 2 + Ident * 10, CInt(e.Bounds.Top + (e.Bounds.Height - 9) / 2), 8, 8)
            e.Graphics.FillRectangle(Brushes.White, X)
            e.Graphics.DrawRectangle(Pens.Black, X)

            ' An expanded node shows a minus sign, and a collapsed node adds a vertical stroke to
            ' make a plus.
            If objNode.Expanded Then
                e.Graphics.DrawLine(Pens.Black, X.Left + 2, X.Top + 4, X.Right - 2, X.Top + 4)
            Else
                e.Graphics.DrawLine(Pens.Black, X.Left + 2, X.Top + 4, X.Right - 2, X.Top + 4)
                e.Graphics.DrawLine(Pens.Black, X.Left + 4, X.Top + 2, X.Left + 4, X.Bottom - 2)
            End If
        End If
        With CType(Sender, FlexCell.Grid).Cell(e.Row, e.Col)
            ' The text starts 12 pixels past the indent and is centred using its measured height
            ' plus 1; for example, at level 3 it starts at Left+32.
            e.Graphics.DrawString(objNode.Text, .Font, Brushes.Navy, e.Bounds.Left + 10 * Ident + 12, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(objNode.Text, .Font).Height) / 2 + 1)
        End With
        ' The cell is marked as handled after this handler has drawn the lines, box and text
        ' itself.
        e.Handled = True
    End Sub

End Class

' Imports rows from a 计算手稿 XML file into the main bill grid FXMQD.GridM, either adding every
' checked row or updating rows that share a GUID. The first toolbar button loads the file's 计算式
' element into Grid1, one row per child element with column 1 set to "1". It also paints red each
' row whose GUID already appears as a column 1 tag in GridM. The second and third buttons copy the
' rows whose column 1 reads "1" under the tree node of GridM's active row, switching the shared
' flags YNCX, cxjsing and YNsrdeh around the bulk edit. The owner-draw and click handlers paint
' and toggle a tree in column m_Col using m_Tree.
Option Explicit On
Imports System.Math
Public Class QDDRGX
    Private qdlx As Short
    ''' <summary>
    ''' Path of the last file chosen in the open dialog.
    ''' </summary>
    Private lj As String
    ''' <summary>
    ''' One document object is reused for every load; each Load call replaces its content.
    ''' </summary>
    Private xmldoc As New Xml.XmlDocument()
    ''' <summary>
    ''' Points at the 计算式 element of the loaded document; Grid1 rows are filled from its children in
    ''' order.
    ''' </summary>
    Private nd As Xml.XmlNode = Nothing
    Private ndx As Xml.XmlNode = Nothing
    ''' <summary>
    ''' qi and qj count updated and added rows in the update import; both are reset at the start of
    ''' each run and shown in its final message.
    ''' </summary>
    Dim qi As Short
    Dim qj As Short
    ''' <summary>
    ''' Tree behind Grid1's tree column; grid row r is looked up as FindNode(r + 1).
    ''' </summary>
    Public m_Tree As New Node

    ''' <summary>
    ''' Column drawn as a tree. Assigning Nothing to a Short gives 0, so until this is set the tree
    ''' code checks column 0.
    ''' </summary>
    Public m_Col As Short = Nothing
    ''' <summary>
    ''' The layout comes from a .flx file under the startup folder. Redraw is off while styling and
    ''' comes back on with a Refresh at the end. Any failure is shown in a message box, and the form
    ''' still opens.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
            With Grid1
                .AutoRedraw = False
                .Refresh()
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\计算手稿导入.flx")
                ' Vista-style fixed rows and columns are used only when RunOnVista is set.
                If RunOnVista Then
                    .FixedRowColStyle = 2
                End If
                .BackColor1 = Color.FromArgb(231, 235, 247)
                .BackColor2 = Color.FromArgb(239, 243, 255)
                .GridColor = Color.FromArgb(148, 190, 231)
                .SelectionBorderColor = Color.FromArgb(28, 68, 230)
                .BackColorSel = Color.FromArgb(220, 240, 238)
                .BackColorFixedSel = Color.FromArgb(173, 230, 239)
                ' Columns 7 and 8 hold the print format and the GUID, which the import copies but
                ' the grid does not show.
                .Column(7).Visible = False
                .Column(8).Visible = False
                .DisplayRowNumber = True
                .ExtendLastCol = True
                .AutoRedraw = True
                .Refresh()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Paints the tree column itself: connector lines every 10 pixels per level, an 8x8 expand box,
    ''' then the text indented past the box. e.Handled stops the grid's own drawing of that cell.
    ''' Other columns, row 0 and rows with no node are left to the grid. On Error Resume Next skips
    ''' failed steps, so a bad node leaves a partly drawn cell rather than an exception.
    ''' </summary>
    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs)
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim bXX As Boolean
        Dim rcExp As Rectangle
        If e.Row <> 0 And e.Col = m_Col Then
            Dim oNode As Node
            oNode = m_Tree.FindNode(e.Row + 1)
            If Not oNode Is Nothing Then
                Dim oNode2 As Node
                Dim n As Integer
                Dim pens As New Pen(Color.Gray, 1)
                pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                pens.Color = Color.Navy
                ' Worked example for a node at Level 2. n = 0 draws a full-height line at x = Left
                ' + 6 only if the parent has a next sibling. n = 1 draws at Left + 16 the upper
                ' half (below row 1), and the lower half if the node has a next sibling. n = 2
                ' draws a lower half at Left + 26 when VisibleNodesCount is over 1.
                For n = 0 To oNode.Level
                    If n < oNode.Level - 1 Then
                        bXX = True
                        oNode2 = oNode
                        ' Climbs Level - 1 - n parents to reach the ancestor whose vertical line
                        ' belongs at position n; that ancestor's next sibling decides whether the
                        ' line runs through this row.
                        For j = n To oNode.Level - 2
                            oNode2 = oNode2.Parent
                        Next
                        If oNode2.NextNode Is Nothing Then
                            bXX = False
                        End If
                        If bXX Then
                            e.Graphics.DrawLine(pens, e.Bounds.Left + 6 + 10 * n, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * n, e.Bounds.Bottom + 1)
                        End If
                    ElseIf n = oNode.Level - 1 Then
                        If e.Row > 1 Then
                            e.Graphics.DrawLine(pens, e.Bounds.Left + 6 + 10 * n, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * n, e.Bounds.Top + e.Bounds.Height \ 2)
                        End If
                        If oNode.NextNode Is Nothing = False Then
                            e.Graphics.DrawLine(pens, e.Bounds.Left + 6 + 10 * n, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * n, e.Bounds.Bottom + 1)
                        End If
                    ElseIf n = oNode.Level Then
                        If oNode.VisibleNodesCount > 1 Then
                            e.Graphics.DrawLine(pens, e.Bounds.Left + 6 + 10 * n, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * n, e.Bounds.Bottom + 1)
                        End If
                    End If
                    ' Horizontal stub at mid-height, from the node's vertical line to its box.
                    e.Graphics.DrawLine(pens, e.Bounds.Left + 6 + 10 * (oNode.Level - 1), e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * (oNode.Level - 1), e.Bounds.Top + e.Bounds.Height \ 2)
                Next n
                pens.Dispose()
                If oNode.ChildrenCount > 0 Then
                    ' The box sits at Left + 12 + 10 * (Level - 1); for Level 2 it spans Left + 22
                    ' to Left + 30. Grid1_Click rebuilds this exact rectangle for its hit test, so
                    ' the two must change together.
                    rcExp = New Rectangle(e.Bounds.Left + 12 + (oNode.Level - 1) * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                    e.Graphics.FillRectangle(Brushes.White, rcExp)
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rcExp)
                    ' Expanded nodes show a minus, collapsed ones a plus.
                    If oNode.Expanded Then
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, rcExp.Left + 2, rcExp.Top + 4, rcExp.Right - 2, rcExp.Top + 4)
                    Else
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, rcExp.Left + 2, rcExp.Top + 4, rcExp.Right - 2, rcExp.Top + 4)
                        e.Graphics.DrawLine(System.Drawing.Pens.Black, rcExp.Left + 4, rcExp.Top + 2, rcExp.Left + 4, rcExp.Bottom - 2)
                    End If
                End If
                With Grid1.Cell(e.Row, e.Col)
                    ' Text starts at Left + 22 + 10 * (Level - 1), just right of the box, and is
                    ' centred vertically using its measured height.
                    e.Graphics.DrawString(.Text, .Font, Brushes.Black, e.Bounds.Left + 10 * (oNode.Level - 1) + 22, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(.Text, .Font).Height) / 2 + 1)
                End With
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles a node when the click lands inside its expand box. The handler gets no mouse
    ''' position, so the cursor is converted to grid coordinates and hit-tested.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim rcCell As Rectangle
        Dim pt As Point
        Dim i As Integer
        Dim cll As FlexCell.Cell

        pt = Grid1.PointToClient(Cursor.Position)
        cll = Grid1.HitTest(pt.X, pt.Y)
        If Not cll Is Nothing Then
            If cll.Row > 0 And cll.Col = m_Col Then
                Dim oNode As Node
                oNode = m_Tree.FindNode(cll.Row + 1)
                If Not oNode Is Nothing Then
                    ' Same rectangle as in Grid1_OwnerDrawCell.
                    rcCell = New Rectangle(cll.Bounds.Left + 12 + (oNode.Level - 1) * 10, cll.Bounds.Top + (cll.Bounds.Height - 9) / 2, 8, 8)
                    If rcCell.Contains(pt) Then
                        If oNode.Expanded Then
                            ' Hides the ChildrenCount rows directly below by offset, so the node's
                            ' descendants are expected to occupy exactly those rows.
                            oNode.Collapse()
                            Grid1.AutoRedraw = False
                            For i = 1 To oNode.ChildrenCount
                                Grid1.Row(cll.Row + i).Visible = False
                            Next i
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        Else
                            oNode.Expand()
                            Grid1.AutoRedraw = False
                            For i = 1 To oNode.ChildrenCount
                                ' On expand, a row is shown only when the node at index i + 1
                                ' under this node reports Visible; other rows keep their hidden
                                ' state.
                                If oNode.FindNode(i + 1).Visible = True Then
                                    Grid1.Row(cll.Row + i).Visible = True
                                End If
                            Next i
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub QDDRGX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim qdlx0 As Short = Me.qdlx
    End Sub

    ''' <summary>
    ''' Loads the chosen file into Grid1 and marks which rows already exist in the bill. A missing
    ''' element or attribute gives a null reference, which the Catch shows as a message.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            Dim filedialog As OpenFileDialog
            filedialog = New OpenFileDialog()
            filedialog.Title = "选择需要导入的工程文件"
            filedialog.Filter = "擎洲水利算量(*.计算手稿)|*.计算手稿|all files(*.*)|*.*"
            filedialog.FilterIndex = 1
            filedialog.ShowReadOnly = True
            filedialog.DefaultExt = "计算手稿"
            If filedialog.ShowDialog() = DialogResult.OK Then
                With Grid1
                    lj = filedialog.FileName
                    ' With no resolver, the document is loaded without fetching external
                    ' resources.
                    xmldoc.XmlResolver = Nothing
                    xmldoc.Load(lj)
                    nd = xmldoc.DocumentElement.SelectSingleNode("计算式")
                    .AutoRedraw = False
                    ' ROWS sets the grid size. Rows 1 to the child count are written below, so
                    ' ROWS must be at least one more than the number of child elements.
                    .Rows = CInt(nd.Attributes("ROWS").Value)
                    For i = 1 To nd.ChildNodes.Count
                        ' Column 1 is set to "1" for each row; both import buttons take only rows
                        ' whose column 1 still reads "1".
                        .Cell(i, 1).Text = "1"
                        .Cell(i, 1).Tag = nd.ChildNodes(i - 1).Attributes("LEV").Value
                        .Cell(i, 2).Text = nd.ChildNodes(i - 1).Attributes("序号").Value
                        .Cell(i, 3).Text = nd.ChildNodes(i - 1).Attributes("定额号").Value
                        .Cell(i, 3).Tag = nd.ChildNodes(i - 1).Attributes("定额库").Value
                        .Cell(i, 4).Text = nd.ChildNodes(i - 1).Attributes("名称").Value
                        .Cell(i, 5).Text = nd.ChildNodes(i - 1).Attributes("单位").Value
                        ' Quantity and print format go through Lglp with the same key; other
                        ' attributes are copied as they are. Column 8 gets the GUID used for
                        ' matching, and column 9 starts as 新增.
                        .Cell(i, 6).Text = Lglp(nd.ChildNodes(i - 1).Attributes("工程量").Value, "YOUR_LGL")
                        .Cell(i, 7).Text = Lglp(nd.ChildNodes(i - 1).Attributes("打印格式").Value, "YOUR_LGL")
                        .Cell(i, 8).Text = nd.ChildNodes(i - 1).Attributes("GUID").Value
                        .Cell(i, 9).Text = "新增"
                    Next
                    ' Each imported row is compared with the column 1 tag of each bill row. The
                    ' first match paints the row red and sets column 9 to 已存. With n file rows and
                    ' m bill rows, this is up to n × m comparisons.
                    For i = 1 To nd.ChildNodes.Count
                        For k = 1 To FXMQD.GridM.Rows - 1
                            If FXMQD.GridM.Cell(k, 1).Tag = .Cell(i, 8).Text Then
                                .Range(i, 1, i, .Cols - 1).ForeColor = Color.Red
                                .Cell(i, 9).Text = "已存"
                                Exit For
                            End If
                        Next
                    Next
                    .AutoRedraw = True
                    .Refresh()
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds every row whose column 1 reads "1" as a new child of the node at GridM's active row,
    ''' with no GUID check and without writing column 34. The shared flags are set for the bulk
    ''' edit, then restored before Jllevel and CLstsx.Sxym run on the finished grid.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            YNCX = False
            cxjsing = True
            YNsrdeh = False
            With FXMQD.GridM
                Dim ir As Integer
                ir = .ActiveCell.Row
                Dim ons As Node
                ' Grid row r maps to tree index r + 1, as in Grid1_OwnerDrawCell. With no node,
                ' the method returns at once.
                ons = m_Root.FindNode(ir + 1)
                If ons Is Nothing Then Return
                .AutoRedraw = False
                For k = 1 To Grid1.Rows - 1
                    If Grid1.Cell(k, 1).Text = "1" Then
                        ' The child node is added before the row, so ChildrenCount already
                        ' includes it and the new row goes at ir + ChildrenCount. Example: active
                        ' row 5 with 2 children gives target row 8. If GridM has 8 rows, the row
                        ' is appended; otherwise it is inserted at row 8, pushing later rows down.
                        ons.Nodes.Add()
                        If ir + ons.ChildrenCount = .Rows Then
                            .AddItem("", True)
                            ' Column mapping: the GUID goes to the column 1 tag, Grid1 columns 2,
                            ' 4, 5 and 6 go to GridM columns 3, 6, 10 and 12, and the print format
                            ' plus "┆2┊┊" goes to column 38.
                            .Cell(.Rows - 1, 1).Tag = Grid1.Cell(k, 8).Text
                            .Cell(.Rows - 1, 3).Text = Grid1.Cell(k, 2).Text
                            .Cell(.Rows - 1, 6).Text = Grid1.Cell(k, 4).Text
                            .Cell(.Rows - 1, 10).Text = Grid1.Cell(k, 5).Text
                            .Cell(.Rows - 1, 12).Text = Grid1.Cell(k, 6).Text
                            .Cell(.Rows - 1, 38).Text = Grid1.Cell(k, 7).Text & "┆2┊┊"
                            ' An appended row is hidden when the parent node is collapsed.
                            If ons.Expanded = False Then
                                .Row(.Rows - 1).Visible = False
                            End If
                        Else
                            .InsertRow(ir + ons.ChildrenCount, 1)
                            .Cell(ir + ons.ChildrenCount, 1).Tag = Grid1.Cell(k, 8).Text
                            .Cell(ir + ons.ChildrenCount, 3).Text = Grid1.Cell(k, 2).Text
                            .Cell(ir + ons.ChildrenCount, 6).Text = Grid1.Cell(k, 4).Text
                            .Cell(ir + ons.ChildrenCount, 10).Text = Grid1.Cell(k, 5).Text
                            .Cell(ir + ons.ChildrenCount, 12).Text = Grid1.Cell(k, 6).Text
                            .Cell(ir + ons.ChildrenCount, 38).Text = Grid1.Cell(k, 7).Text & "┆2┊┊"
                        End If
                    End If
                Next
                YNCX = True
                cxjsing = False
                YNsrdeh = True
                Jllevel()
                CLstsx.Sxym()
                .AutoRedraw = True
                .Refresh()
            End With
            MsgBox("导入完成！", MsgBoxStyle.Information)
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Updates bill rows that share a GUID with a checked Grid1 row, adds the rest as new children
    ''' of the active row's node, then reports both counts.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Try
            YNCX = False
            cxjsing = True
            YNsrdeh = False
            With FXMQD.GridM
                qi = 0
                qj = 0
                Dim ir As Integer
                ir = .ActiveCell.Row
                Dim ons As Node
                ons = m_Root.FindNode(ir + 1)
                If ons Is Nothing Then Return
                .AutoRedraw = False
                For k = 1 To Grid1.Rows - 1
                    If Grid1.Cell(k, 1).Text = "1" Then
                        Dim level() As String
                        Dim bxx As Boolean
                        bxx = False
                        ' Every bill row is scanned, and the loop does not stop at a match. A GUID
                        ' found in two bill rows updates both and adds 2 to qi.
                        For j = 1 To .Rows - 1
                            If .Cell(j, 1).Tag = Grid1.Cell(k, 8).Text Then
                                qi = qi + 1
                                ' Only name, unit, quantity and column 38 are overwritten; column
                                ' 3, column 34 and the row's place in the tree stay as they were.
                                ' Any text after a third ┊ in the old column 38 is dropped.
                                .Cell(j, 6).Text = Grid1.Cell(k, 4).Text
                                .Cell(j, 10).Text = Grid1.Cell(k, 5).Text
                                .Cell(j, 12).Text = Grid1.Cell(k, 6).Text
                                ' The old column 38 text must contain at least two "┊". Otherwise
                                ' level(2) throws, and the Catch ends the whole import after the
                                ' rows already changed.
                                level = .Cell(j, 38).Text.Split("┊"c)
                                ' Example: an old value of "A┆2┊x┊y" becomes "<new format>┆2┊x┊y",
                                ' so both trailing fields are kept.
                                .Cell(j, 38).Text = Grid1.Cell(k, 7).Text & "┆2┊" & level(1) & "┊" & level(2)
                                bxx = True
                            End If
                        Next
                        ' Unmatched rows are added as in ToolStripButton2_Click, and also get
                        ' column 34 set to the library tag, a comma and the quota number from
                        ' Grid1 column 3.
                        If bxx = False Then
                            qj = qj + 1
                            ons.Nodes.Add()
                            If ir + ons.ChildrenCount = .Rows Then
                                .AddItem("", True)
                                .Cell(.Rows - 1, 1).Tag = Grid1.Cell(k, 8).Text
                                .Cell(.Rows - 1, 3).Text = Grid1.Cell(k, 2).Text
                                .Cell(.Rows - 1, 6).Text = Grid1.Cell(k, 4).Text
                                .Cell(.Rows - 1, 10).Text = Grid1.Cell(k, 5).Text
                                .Cell(.Rows - 1, 12).Text = Grid1.Cell(k, 6).Text
                                .Cell(.Rows - 1, 38).Text = Grid1.Cell(k, 7).Text & "┆2┊┊"
                                .Cell(.Rows - 1, 34).Text = Grid1.Cell(k, 3).Tag & "," & Grid1.Cell(k, 3).Text
                                If ons.Expanded = False Then
                                    .Row(.Rows - 1).Visible = False
                                End If
                            Else
                                .InsertRow(ir + ons.ChildrenCount, 1)
                                .Cell(ir + ons.ChildrenCount, 1).Tag = Grid1.Cell(k, 8).Text
                                .Cell(ir + ons.ChildrenCount, 3).Text = Grid1.Cell(k, 2).Text
                                .Cell(ir + ons.ChildrenCount, 6).Text = Grid1.Cell(k, 4).Text
                                .Cell(ir + ons.ChildrenCount, 10).Text = Grid1.Cell(k, 5).Text
                                .Cell(ir + ons.ChildrenCount, 12).Text = Grid1.Cell(k, 6).Text
                                .Cell(ir + ons.ChildrenCount, 38).Text = Grid1.Cell(k, 7).Text & "┆2┊┊"
                                .Cell(ir + ons.ChildrenCount, 34).Text = Grid1.Cell(k, 3).Tag & "," & Grid1.Cell(k, 3).Text
                            End If
                        End If
                    End If
                Next
                YNCX = True
                cxjsing = False
                YNsrdeh = True
                Jllevel()
                CLstsx.Sxym()
                .AutoRedraw = True
                .Refresh()
            End With
            MsgBox("操作完毕，共导入" & qj & "条清单，更新" & qi & "条清单", MsgBoxStyle.Information)
            ' The form is closed and disposed only after a successful run. After an error it stays
            ' open with the message shown. Closing it first lets the modal loop end as usual, so the
            ' main window is enabled again.
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' An early return or an error must not leave the bill in its bulk-edit state.
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+C in Grid1 is flagged as handled; other keys pass through.
    ''' </summary>
    Private Sub Grid1_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        Dim sel As Object
        sel = Sender.Selection
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
        sel = Nothing
    End Sub
End Class

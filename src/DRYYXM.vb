' Imports a saved project file into a tree-shaped grid, lets the user pick rows, and copies the
' picked rows into the main list grid. DRYYXM.drwbdj loads the XML and fills Grid1 from the
' project list. It rebuilds YYXM_tree from each row's Level tag, merges the material library into
' FCLK.GRID1 and replaces the concrete library in FHNTK.BG_HNT. Grid1_OwnerDrawCell and
' Grid1_Click draw and toggle the tree in column 6 from that tree, so drwbdj must run first.
' Button1_Click then calls ppdrde for each PType, which copies checked rows into FXMQD.GridM.
' DCDRCLJG.loadclk merges a standalone material library file into FCLK.GRID1 the same way.
Imports System.Xml
Imports ADODB
Imports System.Data.Odbc
Imports FlexCell
Public Class DRYYXM

    ''' <summary>
    ''' Holds the loaded file; nd points at its "一般模式" node after a successful drwbdj and is public
    ''' so other forms can read from it.
    ''' </summary>
    Dim xmldoc As New XmlDocument
    Public nd As XmlNode = Nothing
    Dim ndx As XmlNode = Nothing
    ''' <summary>
    ''' Version number read from the file's save-info node; files below 234 are refused.
    ''' </summary>
    Dim bbh As Int16
    ''' <summary>
    ''' Path of the last file that passed every check in drwbdj; it is not set when the import is
    ''' refused.
    ''' </summary>
    Public drrl As String
    ''' <summary>
    ''' objNode and DQNode are set by ppdrde to the source parent node and the target parent node.
    ''' </summary>
    Dim objNode, DQNode, EDNode As Node

    ''' <summary>
    ''' Paints only data rows of column 6 as a tree, with 10 px of indent per level; grid row r maps
    ''' to tree node r+1, the same offset used in Grid1_Click, drwbdj and ppdrde.
    ''' </summary>
    Private Sub Grid1_OwnerDrawCell(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell

        ' Any drawing error is skipped and the following statements still run.
        On Error Resume Next
        If e.Row = 0 Or Not e.Col = 6 Then Exit Sub
        Dim KKk, di, cokl, k As Int32
        Dim MM As Boolean

        Dim oNode As Node = YYXM_tree.FindNode(e.Row + 1)


        If Not oNode Is Nothing Then
            cokl = oNode.Level - 1
            Dim vLine As Pen, nodeI As Node
            vLine = New Pen(System.Drawing.Color.Gray, 1)
            vLine.DashStyle = Drawing2D.DashStyle.Solid
            vLine.Color = Color.Navy
            ' One guide column per depth, at x = Left+6+10k. For a Level 3 node (cokl 2), k=0 is
            ' the grandparent's column, k=1 is its own connector, and k=2 is the line down to its
            ' children.
            For k = 0 To cokl

                ' For ancestor columns, a full-height line is drawn only while the ancestor at
                ' that depth still has a following sibling.
                If k < cokl - 1 Then

                    '						're-station to parent of parent
                    MM = True

                    nodeI = oNode
                    ' Climbs cokl-1-k parents; for cokl 2 and k 0 that is one step, to the parent.
                    For KKk = k To (cokl - 2)
                        nodeI = nodeI.Parent
                    Next

                    If nodeI.NextNode Is Nothing Then MM = False

                    If MM = True Then
                        e.Graphics.DrawLine(vLine, e.Bounds.Left + 6 + 10 * k, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * k, e.Bounds.Bottom + 1)
                    End If

                ElseIf k = cokl - 1 Then

                    '						'draw line at cell top 3/4 height
                    e.Graphics.DrawLine(vLine, e.Bounds.Left + 6 + 10 * k, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * k, e.Bounds.Top + (e.Bounds.Height \ 2))

                    ' The lower half continues only if a sibling follows, which gives a corner
                    ' shape on the last child.
                    If Not oNode.NextNode Is Nothing Then
                        e.Graphics.DrawLine(vLine, e.Bounds.Left + 6 + 10 * k, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * k, e.Bounds.Bottom + 1)
                    End If

                Else

                    If k = cokl Then

                        ' The node's own column gets a line down from the middle when
                        ' VisibleNodesCount is above 1.
                        If oNode.VisibleNodesCount > 1 Then
                            e.Graphics.DrawLine(vLine, e.Bounds.Left + 6 + 10 * k, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * k, e.Bounds.Bottom + 1)
                        End If

                    End If

                End If


                ' Short horizontal stub from Left-4+10*cokl to Left+6+10*cokl that joins the
                ' vertical connector to the box and text.
                If cokl > 0 Then
                    e.Graphics.DrawLine(vLine, e.Bounds.Left - 4 + 10 * cokl, e.Bounds.Top + (e.Bounds.Height \ 2), e.Bounds.Left + 6 + 10 * cokl, e.Bounds.Top + (e.Bounds.Height \ 2))
                End If
            Next

            vLine.Dispose()


            ' 8x8 expand box at Left+2+10*cokl, centred vertically; Grid1_Click hit-tests the same
            ' rectangle, so both must change together.
            If oNode.ChildrenCount > 0 Then
                Dim r As Rectangle
                r = New Rectangle(e.Bounds.Left + 2 + (cokl * 10), e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)

                e.Graphics.FillRectangle(Brushes.White, r)
                e.Graphics.DrawRectangle(Pens.Black, r)

                ' A minus sign when expanded, a plus sign when collapsed.
                If oNode.Expanded Then
                    e.Graphics.DrawLine(Pens.Black, r.Left + 2, r.Top + 4, r.Right - 2, r.Top + 4)
                Else
                    e.Graphics.DrawLine(Pens.Black, r.Left + 2, r.Top + 4, r.Right - 2, r.Top + 4)
                    e.Graphics.DrawLine(Pens.Black, r.Left + 4, r.Top + 2, r.Left + 4, r.Bottom - 2)
                End If
            End If

            Dim FC As Cell = Grid1.Cell(e.Row, e.Col)


            ' Text starts 12 px past the indent and is centred vertically using its measured
            ' height.
            e.Graphics.DrawString(FC.Text, FC.Font, Brushes.Black, e.Bounds.Left + (10 * cokl) + 12, e.Bounds.Top + (e.Bounds.Height - (e.Graphics.MeasureString(FC.Text, FC.Font)).Height) / 2 + 1)

            FC = Nothing

            ' Marks the cell as painted here so the grid does not draw its default content.
            e.Handled = True
        End If


    End Sub


    ''' <summary>
    ''' Uses the cursor position instead of the event arguments to find the clicked cell, then
    ''' checks whether the point falls in the expand box.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click

        On Error Resume Next

        Dim pt As Point = Grid1.PointToClient(Cursor.Position), ti As Int32
        Dim c As Cell = Grid1.HitTest(pt.X, pt.Y)
        Dim odlk As Node, dr As Rectangle
        If Not c Is Nothing Then
            If c.Row > 0 And c.Col = 6 Then


                odlk = YYXM_tree.FindNode(c.Row + 1)

                If Not odlk Is Nothing Then
                    ' Must match the box rectangle in Grid1_OwnerDrawCell, otherwise clicks miss
                    ' the drawn box.
                    dr = New Rectangle(c.Bounds.Left + 2 + ((odlk.Level - 1) * 10), c.Bounds.Top + (c.Bounds.Height - 9) / 2, 8, 8)
                    If dr.Contains(pt) Then
                        If odlk.Expanded Then
                            odlk.Collapse()
                            ' Redraw is suspended while rows change visibility, then the grid
                            ' refreshes once.
                            Grid1.AutoRedraw = False
                            ' Hides rows c.Row+1 to c.Row+ChildrenCount, which assumes the node's
                            ' rows directly follow it in the grid.
                            For ti = 1 To odlk.ChildrenCount
                                Grid1.Row(c.Row + ti).Visible = False
                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()

                        Else
                            odlk.ExpandAll()
                            Grid1.AutoRedraw = False
                            For ti = 1 To odlk.ChildrenCount
                                Grid1.Row(c.Row + ti).Visible = True
                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()

                        End If
                    End If

                End If

            End If
        End If
        With Grid1
            ' Ticking or unticking a parent row copies its checkbox value into each of its
            ' following ChildrenCount rows.
            If .ActiveCell.Col = 1 Then
                odlk = YYXM_tree.FindNode(.ActiveCell.Row + 1)
                If odlk.ChildrenCount > 0 Then
                    For i = 1 To odlk.ChildrenCount
                        .Cell(.ActiveCell.Row + i, 1).Text = .Cell(.ActiveCell.Row, 1).Text
                    Next
                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Loads the grid layout from a file, then restyles it.
    ''' </summary>
    Private Sub DRYYXM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With Grid1


            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\ZCT.FLX")

            ' RunOnVista switches fixed rows and columns to the XP style.
            If RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
            End If

            .AutoRedraw = False
            .Refresh()
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Rows = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.Indigo
            .BackColorFixedSel = Color.LightBlue
            .Column(6).Width = 184
            .Column(15).Width = 72
            .Column(0).Visible = False
            .Column(1).CellType = CellTypeEnum.CheckBox
            .Column(2).Visible = False
            .Column(4).Visible = False
            ' Hides every column from 8 onward; columns 10 and 15 are shown again just below.
            For i = 8 To .Cols - 1
                .Column(i).Visible = False
            Next

            .Column(10).Visible = True
            .Column(15).Visible = True
            .Column(10).Alignment = AlignmentEnum.RightCenter
            .Column(3).Alignment = AlignmentEnum.RightCenter

            .Column(6).Alignment = AlignmentEnum.LeftCenter
            .Column(15).Alignment = AlignmentEnum.CenterCenter
            .AutoRedraw = True
            .Refresh()

        End With


    End Sub

    ''' <summary>
    ''' Returns early through MsgBox on an unreadable file, missing nodes or an old version. YNsrdeh
    ''' is False during the import and is set back to True on every exit path.
    ''' </summary>
    Public Sub drwbdj(ByRef lj As String)
        On Error Resume Next
        Dim MxC, KQ As Int16, zxb() As String

        MxC = 2
        YNsrdeh = False
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(lj)
        ' If a node on this path is missing, On Error Resume Next swallows the exception and
        ' Err.Number is set, which the next check catches.
        bbh = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText
        If Err.Number <> 0 OrElse xmldoc.DocumentElement.SelectSingleNode("一般模式") Is Nothing OrElse xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("项目清单") Is Nothing OrElse xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库") Is Nothing OrElse xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库").SelectSingleNode("材料库") Is Nothing OrElse xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库").SelectSingleNode("混凝土库") Is Nothing Then
            MsgBox("文件无法读取或格式不正确，无法导入!")
            YNsrdeh = True
            Exit Sub
        End If
        If bbh < 234 Then

            MsgBox("当前文件版本太低，请用软件打开并保存后，重新导入!")
            YNsrdeh = True
            Exit Sub
        End If

        drrl = lj

        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式")
        Dim MM As Boolean, QQ As String, fdd As Double
        With Grid1
            .AutoRedraw = False
            .Refresh()
            ' Keeps only the header row before adding the list rows.
            .Rows = 1
            ' Rows are looked up by name R1..Rn, but their attributes come from ChildNodes(i-1),
            ' so the child nodes must be in R order. Each decoded line has "|" turned into tabs to
            ' split it into columns. Level is kept in the tag of column 5 and PType in the tag of
            ' column 21.
            For i = 1 To nd.SelectSingleNode("项目清单").ChildNodes.Count
                QQ = nd.SelectSingleNode("项目清单").SelectSingleNode("R" & i).InnerText.ToString
                .AddItem(Replace(Lglp(QQ, SoKEY), "|", vbTab))
                .Cell(.Rows - 1, 5).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Level").Value
                .Cell(.Rows - 1, 21).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("PType").Value
            Next
            For i = 1 To .Rows - 1
                ' DEMC on column 23 picks the style: maroon at 9 pt when true, navy at 10 pt
                ' otherwise.
                If DEMC(.Cell(i, 23).Text) Then
                    .Range(i, 1, i, 23).ForeColor = Color.Maroon
                    .Range(i, 1, i, 23).FontSize = 9
                Else
                    .Range(i, 1, i, 23).ForeColor = Color.Navy
                    .Range(i, 1, i, 23).FontSize = 10

                End If

            Next
            ' Owner-drawn mode is what routes column 6 painting to Grid1_OwnerDrawCell.
            .DrawMode = FlexCell.DrawModeEnum.OwnerDrawn
            YYXM_tree.Nodes.Clear()
            ' Level 1 rows become top-level nodes. Every other row becomes a child of the nearest
            ' earlier row one level up. For levels 1,2,3,2, row 4 skips rows 3 and 2 and attaches
            ' to row 1.
            For i = 1 To .Rows - 1
                fdd = Val(.Cell(i, 5).Tag)
                If fdd = 1 Then
                    YYXM_tree.Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If Val(.Cell(j, 5).Tag) = fdd - 1 Then
                            YYXM_tree.FindNode(j + 1).Nodes.Add()
                            Exit For
                        End If
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        ' Merges by code in column 1: a matching row gets columns 2–8 from fields 1–7; otherwise
        ' the whole decoded row is appended.
        With FCLK.GRID1
            For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
                QQ = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString
                zxb = Lglp(QQ, mGetString_SAVE).Split("|")
                MM = False
                For j = 1 To .Rows - 1
                    If .Cell(j, 1).Text = zxb(0) Then
                        MM = True
                        For K = 2 To 8
                            .Cell(j, K).Text = zxb(K - 1)
                        Next
                        Exit For
                    End If
                Next
                If MM = False Then
                    .AddItem(Replace(Lglp(QQ, mGetString_SAVE), "|", vbTab))
                End If
            Next
        End With
        ' The concrete library is replaced outright, not merged.
        With FHNTK.BG_HNT
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").ChildNodes.Count
                QQ = nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").SelectSingleNode("R" & i).InnerText.ToString
                .AddItem(Replace(Lglp(QQ, mGetString_SAVE), "|", vbTab))
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        YNsrdeh = True
    End Sub
    ''' <summary>
    ''' fb is matched against the PType tag in column 21, searching from row 2 in both grids. The
    ''' first match in each grid is the source parent and the target parent. If either is missing,
    ''' both flags are restored and nothing is copied.
    ''' </summary>
    Sub ppdrde(ByVal fb As String)
        YNCX = False

        YNsrdeh = False
        Dim ggg, DMK, MXCS, SL1, SL2, SL4 As Int16
        ggg = 0
        DMK = 0
        MXCS = 0
        For SL1 = 2 To FXMQD.GridM.Rows - 1
            If FXMQD.GridM.Cell(SL1, 21).Tag = fb Then
                ggg = SL1
                Exit For
            End If
        Next
        For SL4 = 2 To Grid1.Rows - 1
            If Grid1.Cell(SL4, 21).Tag = fb.ToString Then
                DMK = SL4
                Exit For
            End If
        Next
        If DMK = 0 Or ggg = 0 Then
            YNCX = True
            YNsrdeh = True
            Exit Sub
        End If

        objNode = YYXM_tree.FindNode(DMK + 1)


        ' Covers the parent row and its ChildrenCount following rows.
        MXCS = DMK + objNode.ChildrenCount
        For SL2 = DMK To MXCS
            ' Focus goes back to the target parent row on each pass, before cljd is called.
            FXMQD.GridM.Cell(ggg, 6).SetFocus()
            DQNode = m_Root.FindNode(ggg + 1)
            ' Only ticked rows with an empty PType tag are copied, so the parent row itself is
            ' never copied.
            If Grid1.Cell(SL2, 1).Text = "1" And Grid1.Cell(SL2, 21).Tag = "" Then
                cljd(1, 0)
                ' The destination is the target parent's last visible child, with AbsIndex-1
                ' undoing the node-to-row offset. Columns 3–34, column 38 and the Level tag are
                ' copied.
                j = DQNode.FindLastVisibleChildNode().AbsIndex - 1
                For n = 3 To 34
                    FXMQD.GridM.Cell(j, n).Text = Grid1.Cell(SL2, n).Text
                Next
                FXMQD.GridM.Cell(j, 38).Text = Grid1.Cell(SL2, 38).Text
                FXMQD.GridM.Cell(j, 5).Tag = Grid1.Cell(SL2, 5).Tag
                XMQDJLS()
            End If
        Next
        ' YNCX is set to True before ffcx runs.
        YNCX = True
        ffcx()
        YNsrdeh = True

    End Sub
    ''' <summary>
    ''' Imports the four PType groups in this fixed order, then reports completion.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ppdrde("1")
        ppdrde("2")
        ppdrde("3")
        ppdrde("11")
        MsgBox("完成")
    End Sub
End Class
Public Class DCDRCLJG

    Dim xmldoc As New XmlDocument
    Dim nd As XmlNode = Nothing

    ''' <summary>
    ''' Reads the material library node of the chosen file into FCLK.Grid0, then merges each row
    ''' into FCLK.GRID1 by the code in column 1. Any exception is shown in a message box.
    ''' </summary>
    Public Sub loadclk()
        Dim found As Boolean = False
        Dim d As OpenFileDialog = New OpenFileDialog()
        Try
            d.Title = "选择需要导入的材料库文件"
            d.InitialDirectory = Application.StartupPath & "\材料库文件\"
            d.Filter = "材料库(*.clk)|*.clk|garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
            d.FilterIndex = 1
            d.ShowReadOnly = True
            d.DefaultExt = "clk"

            d.InitialDirectory = Application.StartupPath & "\材料库文件\"
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then

                xmldoc.XmlResolver = Nothing
                xmldoc.Load(d.FileName)
                nd = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库").SelectSingleNode("材料库")
                Dim g As String
                With FCLK.Grid0
                    .AutoRedraw = False
                    .Refresh()
                    .Rows = 1
                    .Cols = 12

                    ' Unlike drwbdj, every child is read in document order whatever its name.
                    For i = 0 To nd.ChildNodes.Count - 1
                        g = nd.ChildNodes(i).InnerText.ToString
                        .AddItem(Replace(Lglp(g, mGetString_SAVE), "|", vbTab))
                    Next
                    For i = 1 To nd.ChildNodes.Count
                        With FCLK.GRID1
                            For j = 1 To .Rows - 1
                                found = False
                                ' On a match, columns 2–10 are copied and Grid0 column 11 goes to
                                ' GRID1 column 17.
                                If .Cell(j, 1).Text = FCLK.Grid0.Cell(i, 1).Text Then
                                    found = True
                                    For k = 2 To 10
                                        .Cell(j, k).Text = FCLK.Grid0.Cell(i, k).Text
                                    Next
                                    .Cell(j, 17).Text = FCLK.Grid0.Cell(i, 11).Text
                                    Exit For
                                End If
                            Next
                            ' An unmatched row is appended with only its first ten columns, so
                            ' column 17 stays empty for new rows.
                            If found = False Then
                                With FCLK.GRID1
                                    .AddItem(FCLK.Grid0.Cell(i, 1).Text & vbTab & FCLK.Grid0.Cell(i, 2).Text & vbTab & FCLK.Grid0.Cell(i, 3).Text & vbTab & FCLK.Grid0.Cell(i, 4).Text & vbTab & FCLK.Grid0.Cell(i, 5).Text & vbTab & FCLK.Grid0.Cell(i, 6).Text & vbTab & FCLK.Grid0.Cell(i, 7).Text & vbTab & FCLK.Grid0.Cell(i, 8).Text & vbTab & FCLK.Grid0.Cell(i, 9).Text & vbTab & FCLK.Grid0.Cell(i, 10).Text, True)
                                End With
                            End If
                        End With


                    Next
                    .AutoRedraw = True
                    .Refresh()
                End With

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class

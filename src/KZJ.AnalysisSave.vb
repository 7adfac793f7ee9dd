' Writes the edited analysis panels back into the current row of GridM, and handles the menus,
' tabs and grid events that edit those panels. Each editing path (cell change, price edit, quick
' rename, add, delete, supplement, Grid3 click) changes Grid1 or Grid3 and then calls baocun.
' baocun reads Grid1, Grid3, Grid4 and Grid5 to Grid7 and packs their values into comma- or
' "│"-joined strings in fixed GridM columns. The row is the shared field dqrow, copied to TQDErow.
' The xg flag is cleared while a row is being built, so that the CellChange handler does not save
' a half-filled row.
Imports FlexCell
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Packs the panel contents into the current GridM row, then calls ffcx and dibude and restores
    ''' Grid1's scroll position from top. All errors are passed over by On Error Resume Next, so a
    ''' failed step leaves the rest of the row still written.
    ''' </summary>
    Sub baocun(ByVal top As Short, ByVal acrow As Short, ByVal accol As Short)
        On Error Resume Next
        Dim Ynxg As Boolean = False
        Dim j As Integer
        '----------是否重新选用材料指标费--------------
        With GridM
            ' The target row is dqrow, not the acrow argument.
            TQDErow = dqrow

            Dim ptmp As Node
            ' The node is looked up at row + 1 in the tree chosen by LX (1 uses m_Root, 2 uses
            ' m_Tree2). A node with children is a parent row, and the method leaves it untouched.
            Select Case LX
                Case 1 '预算
                    ptmp = m_Root.FindNode(TQDErow + 1)
                Case 2 '投标
                    ptmp = m_Tree2.FindNode(TQDErow + 1)
            End Select
            If ptmp.ChildrenCount > 0 Then
                Exit Sub
            End If
            ' Redraw stays off while many cells are written, and YNCX and YNsrdeh stay False until
            ' ffcx is called.
            .AutoRedraw = False
            YNCX = False
            YNsrdeh = False
            ' The row counts as modified if any Grid4 factor in rows 3–5 is not exactly "1".
            If Grid4.Cell(3, 2).Text <> "1" Or Grid4.Cell(4, 2).Text <> "1" Or Grid4.Cell(5, 2).Text <> "1" Then
                Ynxg = True
            End If
            For j = 1 To Grid1.Rows - 1
                ' Brackets are ignored, so "[C01]" and "C01" compare equal and do not by
                ' themselves mark a change. A quantity in column 7 other than 1 also marks one.
                If Grid1.Cell(j, 5).Text.Replace("[", "").Replace("]", "") <> Grid1.Cell(j, 6).Text.Replace("[", "").Replace("]", "") Then
                    Ynxg = True
                End If
                If Grid1.Cell(j, 7).DoubleValue <> 1.0# Then
                    Ynxg = True
                End If
            Next

            If Ynxg = True Then
                ' The ComboBox1 text is appended at most once, because it is skipped when the last
                ' three characters of TextBox1 already match it.
                If Microsoft.VisualBasic.Right(TextBox1.Text, 3) <> FrmMAIN.ComboBox1.Text Then
                    TextBox1.AppendText(FrmMAIN.ComboBox1.Text)
                End If
            End If

            ' Both mode groups copy the same Grid3 cell (12,6) into column 15.
            Select Case XTGZMS
                Case 1, 3, 4
                    .Cell(TQDErow, 15).Text = Grid3.Cell(12, 6).Text
                Case 2, 5
                    .Cell(TQDErow, 15).Text = Grid3.Cell(12, 6).Text
            End Select
            .Cell(TQDErow, 5).Text = TextBox1.Text
            .Cell(TQDErow, 24).Text = Grid4.Cell(1, 2).Text
            '----------水工构件调整-------------
            Select Case XTGZMS
                Case 1, 3, 4
                    .Cell(TQDErow, 25).Text = Grid3.Cell(2, 4).Text & "," & Grid3.Cell(3, 4).Text & "," & Grid3.Cell(4, 4).Text & "," & Grid3.Cell(7, 4).Text & "," & Grid3.Cell(8, 4).Text & "," & Grid3.Cell(9, 4).Text & "," & Grid3.Cell(10, 4).Text
                    ' Column 27 holds comma fields, and entries from index 26 onward are carried
                    ' over as a tail. Entry 29 is first replaced by Grid3(5,6) if the array is
                    ' long enough.
                    Dim xtjc As String() = Split(.Cell(TQDErow, 27).Text, ",")
                    Dim tjmj As String = ""
                    If xtjc.Length > 29 Then xtjc(29) = Grid3.Cell(5, 6).Text
                    ' Each carried entry gets a leading comma, so tjmj is either empty or starts
                    ' with ",". It can then be concatenated straight after tjqtjcf.
                    For j = 26 To xtjc.Length - 1
                        tjmj = tjmj & "," & xtjc(j)
                    Next
                    ' Column 27 is rebuilt as three totals, then Grid3 values in a fixed order,
                    ' then the six tj* values, then the carried tail.
                    .Cell(TQDErow, 27).Text = TJ_RGHJ & "," & TJ_CLHJ & "," & TJ_JXHJ & "," & Grid3.Cell(1, 6).Text & "," & _
                        Grid3.Cell(2, 5).Text & "," & Grid3.Cell(2, 6).Text & "," & Grid3.Cell(3, 5).Text & "," & Grid3.Cell(3, 6).Text & "," & _
                        Grid3.Cell(4, 5).Text & "," & Grid3.Cell(4, 6).Text & "," & Grid3.Cell(6, 6).Text & "," & _
                        Grid3.Cell(7, 5).Text & "," & Grid3.Cell(7, 6).Text & "," & Grid3.Cell(8, 5).Text & "," & Grid3.Cell(8, 6).Text & "," & Grid3.Cell(9, 5).Text & "," & Grid3.Cell(9, 6).Text & "," & Grid3.Cell(10, 5).Text & "," & Grid3.Cell(10, 6).Text & "," & _
                        Grid3.Cell(11, 6).Text & "," & tjlxclf & "," & tjqtclf & "," & tjtzclf & "," & tjqtjxf & "," & tjlxjcf & "," & tjqtjcf & tjmj

                    .Cell(TQDErow, 28).Text = Grid3.Cell(12, 5).Text
                Case 2, 5
                    .Cell(TQDErow, 25).Text = Grid3.Cell(2, 4).Text & "," & Grid3.Cell(3, 4).Text & "," & Grid3.Cell(4, 4).Text & "," & Grid3.Cell(5, 4).Text & "," & Grid3.Cell(7, 4).Text & "," & _
                                    Grid3.Cell(8, 4).Text & "," & Grid3.Cell(9, 4).Text & "," & Grid3.Cell(10, 4).Text
                    ' In modes 2 and 5 the field list differs, and one field is the numeric sum
                    ' Grid3(7,7) + Grid3(8,7), for example 3 + 4.5 gives "7.5". No tail from the
                    ' old column 27 is kept here.
                    .Cell(TQDErow, 27).Text = TJ_RGHJ & "," & TJ_CLHJ & "," & TJ_JXHJ & "," & Grid3.Cell(1, 7).Text & "," & Grid3.Cell(2, 5).Text & "," & Grid3.Cell(2, 7).Text & "," & Grid3.Cell(3, 7).Text & "," & Grid3.Cell(4, 7).Text & "," & Grid3.Cell(5, 7).Text & "," & Grid3.Cell(6, 7).Text & "," & _
                                                Grid3.Cell(8, 7).Text & "," & Grid3.Cell(7, 7).DoubleValue + Grid3.Cell(8, 7).DoubleValue & "," & _
                                               tjlxclf & "," & tjqtclf & "," & tjtzclf & "," & tjqtjxf & "," & tjlxjcf & "," & _
                                                tjqtjcf
                    .Cell(TQDErow, 28).Text = Grid3.Cell(12, 5).Text
            End Select
            '取材料换算系数

            .Cell(TQDErow, 26).Text = Grid4.Cell(2, 2).Text & "," & Grid4.Cell(3, 2).Text & "," & Grid4.Cell(4, 2).Text & "," & _
                Grid4.Cell(5, 2).Text & "," & Grid4.Cell(7, 2).Text & "," & Grid4.Cell(8, 2).Text & "," & Grid4.Cell(6, 2).Text
            ' Column 32 takes the Grid3 column 3 flags for the same seven rows that column 25 took
            ' from column 4. Rows 5 and 7 swap depending on the mode group.
            Select Case XTGZMS
                Case 1, 3, 4
                    .Cell(TQDErow, 32).Text = Grid3.Cell(2, 3).Text & "," & Grid3.Cell(3, 3).Text & "," & Grid3.Cell(4, 3).Text & "," & Grid3.Cell(7, 3).Text & "," & Grid3.Cell(8, 3).Text & "," & Grid3.Cell(9, 3).Text & "," & Grid3.Cell(10, 3).Text
                Case 2, 5
                    .Cell(TQDErow, 32).Text = Grid3.Cell(2, 3).Text & "," & Grid3.Cell(3, 3).Text & "," & Grid3.Cell(4, 3).Text & "," & Grid3.Cell(5, 3).Text & "," & Grid3.Cell(8, 3).Text & "," & Grid3.Cell(9, 3).Text & "," & Grid3.Cell(10, 3).Text
            End Select
            Dim strtjh As String = ""
            ' Column 31 gets five fields per Grid1 row: columns 1, 5, 6, 7 and 17. Two rows give
            ' ten comma fields, and an empty Grid1 gives "".
            For x = 1 To Grid1.Rows - 1
                If x = 1 Then
                    strtjh = Grid1.Cell(x, 1).Text & "," & Grid1.Cell(x, 5).Text & "," & Grid1.Cell(x, 6).Text & "," & Grid1.Cell(x, 7).Text & "," & Grid1.Cell(x, 17).Text
                Else
                    strtjh = strtjh & "," & Grid1.Cell(x, 1).Text & "," & Grid1.Cell(x, 5).Text & "," & Grid1.Cell(x, 6).Text & "," & Grid1.Cell(x, 7).Text & "," & Grid1.Cell(x, 17).Text
                End If
            Next
            .Cell(TQDErow, 31).Text = strtjh 'tj_tjh

            Dim sp1, sp2, sp3 As String
            sp1 = ""
            ' sp1 and sp2 join columns 1, 4 and 3 of every row with "│". For example, rows (A,x,1)
            ' and (B,y,2) give "A│1│x│B│2│y". sp3 joins columns 1 and 3 of Grid5 with commas.
            With Grid7
                For j = 1 To .Rows - 1
                    If j = 1 Then
                        sp1 = .Cell(j, 1).Text & "│" & .Cell(j, 4).Text & "│" & .Cell(j, 3).Text
                    Else
                        sp1 = sp1 & "│" & .Cell(j, 1).Text & "│" & .Cell(j, 4).Text & "│" & .Cell(j, 3).Text
                    End If
                Next
            End With
            sp2 = ""
            With Grid6
                For j = 1 To .Rows - 1
                    If j = 1 Then
                        sp2 = .Cell(j, 1).Text & "│" & .Cell(j, 4).Text & "│" & .Cell(j, 3).Text
                    Else
                        sp2 = sp2 & "│" & .Cell(j, 1).Text & "│" & .Cell(j, 4).Text & "│" & .Cell(j, 3).Text
                    End If
                Next
            End With
            sp3 = ""
            With Grid5
                For j = 1 To .Rows - 1
                    If j = 1 Then
                        sp3 = .Cell(j, 1).Text & "," & .Cell(j, 3).Text
                    Else
                        sp3 = sp3 & "," & .Cell(j, 1).Text & "," & .Cell(j, 3).Text
                    End If
                Next j
            End With
            ' Column 34 is treated as "─"-separated sections. With 3 parts it becomes five parts,
            ' with the last two empty. With 5 parts, sections 3 and 4 are kept and the first three
            ' are replaced. Any other count leaves the cell as it was.
            Dim tx1() As String = .Cell(TQDErow, 34).Text.Split("─"c)

            Select Case tx1.Length
                Case 3
                    .Cell(TQDErow, 34).Text = sp1 & "─" & sp2 & "─" & sp3 & "──"
                Case 5
                    .Cell(TQDErow, 34).Text = sp1 & "─" & sp2 & "─" & sp3 & "─" & tx1(3) & "─" & tx1(4)
            End Select
            YNsrdeh = True
            YNCX = True
            ffcx()
            .AutoRedraw = True
            .Refresh()
        End With
        ' dibude runs after the With block on the same row, and then Grid1 is scrolled back to the
        ' caller's top row.
        dibude(TQDErow)
        Grid1.TopRow = top
    End Sub
    '---------控制价单元表---------
    Private Sub Grid1_ButtonClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ButtonClickEventArgs) Handles Grid1.ButtonClick
        ' Opens the selection dialog, then runs jsdedj after the dialog closes.
        jgljct()
        jsdedj()
    End Sub
    '-------显示工料机选调对话框-----------
    Sub jgljct()
        ' The dialog is placed 715 pixels left of the screen's right edge. qdlx and lx("123") are
        ' set before ShowDialog so they apply when it opens.
        Dim fv As New CLXZ
        fv.Left = My.Computer.Screen.Bounds.Width - 715
        fv.qdlx = 1
        With fv
            .lx("123")
            fv.ShowDialog()
        End With
    End Sub
    '-------控制价单元表-----------
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        ' Only edits in columns 1, 6, 7 and 17 fall through to the conversion and save. Every
        ' other column returns at once.
        Select Case e.Col
            Case 1
            Case 2
                Exit Sub
            Case 3
                Exit Sub
            Case 4
                Exit Sub
            Case 5
                Exit Sub
            Case 6
            Case 7 '数量
            Case 8
                Exit Sub
            Case 9
                Exit Sub
            Case 10
                Exit Sub
            Case 11
                Exit Sub
            Case 12
                Exit Sub
            Case 13
                Exit Sub
            Case 14
                Exit Sub
            Case 15
                Exit Sub
            Case 16
                Exit Sub
            Case 17 '未计价材料
            Case Else
                Exit Sub
        End Select
        ' The edited text is passed through ToDBC before any save.
        Grid1.ActiveCell.Text = ToDBC(Grid1.ActiveCell.Text)
        ' A save happens only when both xg and xsbd are True. save reprices before baocun writes
        ' the row, as the other panels' handlers do.
        If xg = True And xsbd = True Then
            save(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
        End If
    End Sub
    '-----------材料价格修改---------------------
    Private Sub ToolStripMenuItem01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem01.Click
        On Error Resume Next
        Dim fv As New F_CLJGXG
        ' The row's code from column 1 seeds the dialog's query. After the modal dialog closes,
        ' jsdedj runs and baocun stores the result.
        fv.Grid1.Cell(1, 1).Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
        fv.chaxun()
        fv.ShowDialog()
        fv.Dispose()
        jsdedj()
        baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
    End Sub
    '-----[]---------------
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click

        Try
            ' Removes the brackets that ToolStripMenuItem2 adds, and shows any exception in a
            ' message box.
            Dim str As String = Grid1.Cell(Grid1.ActiveCell.Row, 6).Text.Trim
            Grid1.Cell(Grid1.ActiveCell.Row, 6).Text = str.Replace("[", "").Replace("]", "")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub 材料快速改名ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 材料快速改名ToolStripMenuItem.Click
        On Error Resume Next
        Dim fv As New F_CLJGXG
        Dim sx As Short = 0
        ' Only codes for which DM.gljfl returns 20 can be renamed. A code that already contains
        ' "_" is a renamed copy and is refused.
        If DM.gljfl(Grid1.Cell(Grid1.ActiveCell.Row, 1).Text) = 20 Then
            If Grid1.Cell(Grid1.ActiveCell.Row, 1).Text.Contains("_") Then
                MsgBox("当前材料为改名后材料，请用修改单价方式修改")
                Exit Sub
            End If
            fv.lx = 2
            With FCLK.GRID1
                ' The loop runs upward over entries of the form code_n, and the largest suffix
                ' found sets sx. The new name uses sx + 1, for example code_2 becomes code_3.
                For i = .Rows - 1 To 1 Step -1
                    ' A list entry equal to the bare code has no second part. Indexing it raises
                    ' an error that On Error Resume Next passes over, leaving sx unchanged.
                    Dim tem() As String = .Cell(i, 1).Text.Split("_"c)
                    If tem(0) = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text Then
                        sx = Math.Max(sx, CShort(tem(1)))
                    End If
                Next
            End With
            ' The query runs on the original code first. The dialog cell is then changed to the
            ' new suffixed name before the dialog is shown.
            fv.Grid1.Cell(1, 1).Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
            fv.chaxun()
            fv.Grid1.Cell(1, 1).Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text & "_" & sx + 1
            fv.ShowDialog()
            fv.Dispose()
            ' Column 1 takes whatever xzcldsh holds after the dialog closes, and the row is then
            ' repriced and saved.
            Grid1.Cell(Grid1.ActiveCell.Row, 1).Text = xzcldsh
            jsdedj()
            baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
        Else
            MsgBox("该材料是特殊材料，不能快速改名！")
        End If
    End Sub
    '-----[]---------------
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        On Error Resume Next
        ' Wraps column 6 in brackets unless it already contains "[". baocun strips these brackets
        ' when it compares columns 5 and 6.
        If InStr(1, Grid1.Cell(Grid1.ActiveCell.Row, 6).Text, "[") <= 0 Then
            Grid1.Cell(Grid1.ActiveCell.Row, 6).Text = "[" & Grid1.Cell(Grid1.ActiveCell.Row, 6).Text & "]"
        End If
    End Sub

    '--------------控制价各表--------------
    Private Sub Grid_KeyDown(ByVal Sender As FlexCell.Grid, ByVal e As KeyEventArgs) Handles Grid1.KeyDown, Grid3.KeyDown, Grid0.KeyDown
        ' Ctrl+C is marked handled on these grids, so the grid does not process it.
        With Sender.Selection
            If e.Control = True And e.KeyCode = Keys.C Then
                e.Handled = True
            End If
        End With
    End Sub
    Private Sub TabStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip1.ItemClicked
        On Error Resume Next
        ' The tab actions are chosen by the trimmed caption text.
        Select Case Trim(e.ClickedItem.Text)
            Case "增加"
                ' xg is held False while the new row is added and filled. Columns 7 and 17 default
                ' to "1" and the selection moves to column 2. This stops CellChange from saving
                ' before baocun runs.
                xg = False
                Grid1.AddItem("", True)
                Grid1.Cell(Grid1.Rows - 1, 7).Text = "1"
                Grid1.Cell(Grid1.Rows - 1, 17).Text = "1"
                Grid1.Range(Grid1.Rows - 1, 2, Grid1.Rows - 1, 2).SelectCells()
                jgljct()
                xg = True
                baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)

            Case "删除"
                ' The selected rows are removed first, and baocun then stores what remains.
                Grid1.Selection.DeleteByRow()
                baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
            Case "补充"
                ' xzcl(1) must leave a code in xzcldsh. An empty value means nothing was chosen,
                ' and no row is added.
                xzcl(1)
                If xzcldsh <> "" Then
                    xg = False
                    Grid1.AddItem(xzcldsh, True)
                    Grid1.Cell(Grid1.Rows - 1, 7).Text = "1"
                    Grid1.Cell(Grid1.Rows - 1, 17).Text = "1"
                    Grid1.Range(Grid1.Rows - 1, 2, Grid1.Rows - 1, 2).SelectCells()
                    xg = True
                    baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
                End If
            Case "埋石砼"
                ' FMSHNT opens only when TabControl3 is on page 3 or 4, with lx set to "d1" or
                ' "d2" respectively.
                If FrmMAIN.TabControl3.SelectedIndex = 3 Then
                    FMSHNT.lx = "d1"
                    FMSHNT.Show()
                ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                    FMSHNT.lx = "d2"
                    FMSHNT.Show()
                End If

            Case "定额号调"
                On Error Resume Next
                ' Appends the ComboBox1 text once, as baocun does, and saves only when something
                ' was appended. YNsrdeh is held False around the change.
                YNsrdeh = False
                If Microsoft.VisualBasic.Right(TextBox1.Text, 3) <> FrmMAIN.ComboBox1.Text Then
                    TextBox1.Text = TextBox1.Text & FrmMAIN.ComboBox1.Text
                    baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
                End If
                YNsrdeh = True
        End Select
    End Sub
    Private Sub Grid3_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid3.Click
        On Error Resume Next
        ' Locks column 4 in each row whose column 3 is "1". The rows match those baocun reads for
        ' the current XTGZMS group: rows 2–4 and 7–9, or rows 2–5 and 8–10. Every click then
        ' saves.
        Select Case XTGZMS
            Case 1, 3, 4
                With Grid3
                    For i = 2 To 4
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                    For i = 7 To 9
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                End With
            Case 2, 5
                With Grid3
                    For i = 2 To 5
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                    For i = 8 To 10
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                End With
        End Select

        baocun(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
    End Sub
    Private Sub RichTextBoxPrintCtrl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBoxPrintCtrl1.KeyDown, RichTextBox4.KeyDown, RichTextBox1.KeyDown, RichTextBox3.KeyDown, RichTextBox2.KeyDown
        ' Ctrl+C is marked handled on all five rich text boxes, so they do not process it.
        If e.Control = True And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub
End Class

' Builds printable reports in Grid1 by copying cells from grids on other forms, and reformats the
' grid from toolbar and menu clicks. Gcljsqd and Rzlx first load a .flx template from the
' application folder, while Fntz and zjshhzb write into whatever layout Grid1 already holds. The
' four copy routines map rows and columns through fixed offsets, turning AutoRedraw off while they
' write and back on with a Refresh at the end. Jshz rolls child rows up into their parents using a
' level number kept in column 16. Most handlers act on Grid1.Selection, and the font toggles take
' the active cell's current state as the reference.
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    Sub Gcljsqd()
        ' With this in force, each failing statement is skipped and the next one runs, so a
        ' missing template or source form yields a partial report with no message shown.
        On Error Resume Next
        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\工程量算量清单.flx")
            .AutoRedraw = False
            .Refresh()
        End With
        With FSL.Grid1
            ' Row 0 of the source is skipped, and source row i is inserted at i+3. Source row 1
            ' therefore lands on row 4 and row 2 on row 5, keeping source order below the
            ' template's header rows.
            For i = 1 To .Rows - 1
                Grid1.InsertRow(i + 3, 1)
                ' Source column 2 is not copied. Column 1 maps to 1, and source columns 3 to 8
                ' shift left by one into columns 2 to 7.
                Grid1.Cell(i + 3, 1).Text = .Cell(i, 1).Text
                Grid1.Cell(i + 3, 2).Text = .Cell(i, 3).Text
                Grid1.Cell(i + 3, 3).Text = .Cell(i, 4).Text
                Grid1.Cell(i + 3, 4).Text = .Cell(i, 5).Text
                Grid1.Cell(i + 3, 5).Text = .Cell(i, 6).Text
                Grid1.Cell(i + 3, 6).Text = .Cell(i, 7).Text
                Grid1.Cell(i + 3, 7).Text = .Cell(i, 8).Text
                Grid1.Cell(i + 3, 5).WrapText = True
            Next
        End With
        ' Drops the grid's last row once every source row has been inserted.
        Grid1.Rows = Grid1.Rows - 1
        With Grid1
            .Cell(2, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")
            .Cell(3, 2).Alignment = 10
            .Cell(3, 3).Alignment = 10
            .Cell(3, 4).Alignment = 10
            .Cell(3, 5).Alignment = 10
            .Cell(3, 6).Alignment = 10
            .Cell(3, 7).Alignment = 10
        End With
        Grid1.Locked = False
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
    Sub Jshz()
        On Error Resume Next
        Dim jz As Double
        Dim tem(16) As String
        With Grid1
            ' Works from the deepest parent level TREELevel-1 up to level 1. A parent at level k
            ' then sums children whose own totals were already filled in on the previous pass, so
            ' totals propagate all the way to the top.
            For k = TREELevel - 1 To 1 Step -1
                For i = 6 To .Rows - 1
                    ' Column 16 holds each row's level; data rows start at row 6.
                    If .Cell(i, 16).DoubleValue = k Then
                        ' tem holds running sums as strings, and Val turns them back into numbers
                        ' on every add. Only indices 3 to 15 are used.
                        For m = 0 To 15
                            tem(m) = 0
                        Next
                        jz = .Cell(i, 16).DoubleValue
                        For j = i + 1 To .Rows - 1
                            ' A row at the same or a shallower level ends this parent's block of
                            ' children.
                            If .Cell(j, 16).DoubleValue <= jz Then Exit For
                            ' Only direct children count. With row 6 at level 1, row 7 at level 2
                            ' holding 5, row 8 at level 3 holding 2 and row 9 at level 2 holding
                            ' 3, row 6 gets 5+3=8. Row 8's 2 is already inside row 7's total.
                            If .Cell(j, 16).DoubleValue = jz + 1 Then
                                For m = 3 To 15
                                    tem(m) = Val(tem(m)) + .Cell(j, m).DoubleValue
                                Next
                            End If
                        Next
                        For m = 3 To 15
                            ' A zero sum leaves the parent's existing text in place rather than
                            ' writing 0.
                            If Val(tem(m)) <> 0 Then .Cell(i, m).Text = tem(m)
                        Next
                    End If
                Next
            Next
        End With
    End Sub
    Sub Rzlx()
        On Error Resume Next
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\融资利息表.flx")
        Grid1.AutoRedraw = False
        Grid1.Cell(3, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")
        With My.Forms.FrmMAIN.Grid9
            ' Inserts Grid9.Rows-2 rows at row 6. Source rows 1 to Rows-1 then go to row i+4, so
            ' source row 1 fills row 5 and columns 1 to 8 are copied unchanged.
            Grid1.InsertRow(6, .Rows - 2)
            For i = 1 To .Rows - 1
                For j = 1 To 8
                    Grid1.Cell(i + 4, j).Text = .Cell(i, j).Text
                Next
            Next
            ' Taken together, these two lines leave one more row than before.
            Grid1.Rows = Grid1.Rows - 1
            Grid1.Rows = Grid1.Rows + 2
        End With
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
    Sub Fntz()
        ' Unlike the other routines, errors are caught here. A non-numeric column count in
        ' ToolStripComboBox1 raises in CShort, and the message box appears before AutoRedraw is
        ' set back to True.
        Try
            With Grid1
                .AutoRedraw = False
                ' No template is opened, so Grid1 must already hold the layout this routine writes
                ' into.
                .InsertRow(6, FFNTZ.Grid1.Rows - 3)
                ' Target row i reads source row i-4, so rows 5 to Rows+3 receive source rows 1 to
                ' Rows-1.
                For i = 5 To FFNTZ.Grid1.Rows + 3
                    .Cell(i, 1).Text = FFNTZ.Grid1.Cell(i - 4, 1).Text
                    .Cell(i, 2).Text = FFNTZ.Grid1.Cell(i - 4, 2).Text
                    .Cell(i, 3).Text = FFNTZ.Grid1.Cell(i - 4, 3).Text
                    ' The combo box text sets how many value columns are copied.
                    For j = 1 To CShort(FFNTZ.ToolStripComboBox1.Text)
                        ' Source columns are read every second column from 7. For j=1 source
                        ' column 7 goes to target column 4, and for j=2 column 9 goes to column 5.
                        .Cell(i, 3 + j).Text = FFNTZ.Grid1.Cell(i - 4, 5 + j * 2).Text
                    Next
                Next
                .AutoRedraw = True
                .Refresh()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Sub zjshhzb()
        On Error Resume Next
        With My.Forms.KZJSH.Grid1
            Grid1.Locked = False
            Grid1.AutoRedraw = False
            ' Source rows start at 3 and are written at i+2, so source row 3 fills row 5.
            For i = 3 To .Rows - 1
                Grid1.Cell(i + 2, 1).Text = .Cell(i, 1).Text
                ' Source columns 3 to 9 go to columns 2 to 8, and source columns 12 to 19 go to
                ' columns 9 to 16. Source columns 2, 10 and 11 are not copied.
                For j = 3 To 9
                    Grid1.Cell(i + 2, j - 1).Text = .Cell(i, j).Text
                Next
                For j = 12 To 19
                    Grid1.Cell(i + 2, j - 3).Text = .Cell(i, j).Text
                Next
                ' Each pass inserts one row just above the grid's last row, so that last row stays
                ' below the copied data as the grid grows.
                Grid1.InsertRow(Grid1.Rows - 1, 1)
            Next
            ' Removes two rows after the loop.
            Grid1.Rows = Grid1.Rows - 2
            Grid1.AutoRedraw = True
            Grid1.Refresh()
        End With
        With Grid1
            .Cell(2, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        On Error Resume Next
        ' The new size is the active cell's size plus one, applied to the whole selection. A
        ' selection with mixed sizes therefore ends up one size.
        Grid1.Selection.FontSize = Val(Grid1.ActiveCell.FontSize) + 1
    End Sub

    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        On Error Resume Next
        Grid1.Selection.FontSize = Val(Grid1.ActiveCell.FontSize) - 1
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        On Error Resume Next
        ' Toggles relative to the active cell only. If the active cell is bold, the entire
        ' selection becomes non-bold, whatever the other cells held.
        Grid1.Selection.FontBold = Not Grid1.ActiveCell.Font.Bold
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        On Error Resume Next
        Grid1.Selection.FontItalic = Not Grid1.ActiveCell.Font.Italic
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        On Error Resume Next
        Grid1.Selection.FontUnderline = Not Grid1.ActiveCell.Font.Underline
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        On Error Resume Next
        Grid1.Selection.Alignment = 6
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        On Error Resume Next
        Grid1.Selection.Alignment = 10
    End Sub

    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        On Error Resume Next
        Grid1.Selection.Alignment = 14
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Grid1.Selection.Alignment = 5
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Grid1.Selection.Alignment = 9
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Grid1.Selection.Alignment = 13
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' Menu items 5, 6 and 7 set the same values 6, 10 and 14 as ToolStripButton8 to 10. Unlike
        ' those buttons they have no On Error Resume Next, so an error here is raised to the
        ' caller.
        Grid1.Selection.Alignment = 6
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Grid1.Selection.Alignment = 10
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Grid1.Selection.Alignment = 14
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Grid1.Selection.Alignment = 7
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        Grid1.Selection.Alignment = 11
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Grid1.Selection.Alignment = 15
    End Sub

    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        Grid1.Selection.InsertRows()
    End Sub

    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click
        Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click

    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Grid1.Selection.InsertCols()
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        ' When the active cell is in the last column there is no column after it to insert before,
        ' so the grid grows by one column at the end. Otherwise a column is inserted just right of
        ' the active cell.
        If Grid1.ActiveCell.Col = Grid1.Cols - 1 Then
            Grid1.Cols = Grid1.Cols + 1
        Else
            Grid1.InsertCol(Grid1.ActiveCell.Col + 1, 1)
        End If
    End Sub

    Private Sub ToolStripButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click
        Grid1.Selection.DeleteByCol()
    End Sub

    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        Grid1.Selection.MergeCells = True
    End Sub

    Private Sub 取消合并单元格ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取消合并单元格ToolStripMenuItem.Click
        Grid1.Selection.MergeCells = False
    End Sub

    Private Sub ToolStripButton19_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.ButtonClick
        Grid1.Selection.WrapText = True
    End Sub

    Private Sub 取消换行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取消换行ToolStripMenuItem.Click
        Grid1.Selection.WrapText = False
    End Sub

    Private Sub 取消边框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取消边框ToolStripMenuItem.Click
        Grid1.Selection.Borders(255) = 0
    End Sub

    Private Sub 上边框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 上边框ToolStripMenuItem.Click
        Grid1.Selection.Borders(4) = 1
    End Sub

    Private Sub 下边框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 下边框ToolStripMenuItem.Click
        Grid1.Selection.Borders(8) = 1
    End Sub

    Private Sub 左边框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 左边框ToolStripMenuItem.Click
        Grid1.Selection.Borders(1) = 1
    End Sub

    Private Sub 右边框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 右边框ToolStripMenuItem.Click
        Grid1.Selection.Borders(2) = 1
    End Sub

    Private Sub 内部水平线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内部水平线ToolStripMenuItem.Click
        Grid1.Selection.Borders(128) = 1
    End Sub

    Private Sub 内部垂直线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内部垂直线ToolStripMenuItem.Click
        Grid1.Selection.Borders(64) = 1
    End Sub

    Private Sub 内部线框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内部线框ToolStripMenuItem.Click
        Grid1.Selection.Borders(192) = 1
    End Sub

    Private Sub 粗外框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粗外框ToolStripMenuItem.Click
        Grid1.Selection.Borders(15) = 2
    End Sub

    Private Sub 细外框ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 细外框ToolStripMenuItem.Click
        Grid1.Selection.Borders(15) = 1
    End Sub

    Private Sub 内细外粗ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内细外粗ToolStripMenuItem.Click
        ' Applies the flag sets used by the two handlers above in sequence: 192 with value 1, then
        ' 15 with value 2.
        Grid1.Selection.Borders(192) = 1
        Grid1.Selection.Borders(15) = 2
    End Sub

    Private Sub 内细外细ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内细外细ToolStripMenuItem.Click
        ' 207 is 192 plus 15, so one call sets both flag groups that 内细外粗 sets separately, here
        ' with value 1 for both.
        Grid1.Selection.Borders(207) = 1
    End Sub

    Private Sub 正斜线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 正斜线ToolStripMenuItem.Click
        Grid1.Selection.Borders(32) = 1
    End Sub

    Private Sub 反斜线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 反斜线ToolStripMenuItem.Click
        Grid1.Selection.Borders(16) = 1
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        On Error Resume Next
        '预览
        Grid1.PrintPreview()
    End Sub

    Private Sub ToolStripButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton23.Click
        Grid1.OpenFile("")
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        gd = 1
        Grid1.Print()
    End Sub

End Class

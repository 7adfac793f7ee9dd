' Fills a fixed-layout summary estimate sheet. It loads a template into Grid1, then copies amounts
' from the grid held by Module4.FXMQD into fixed cells of that template. It then computes the
' subtotal and total rows from those cells. Source rows are matched either by a code in column
' 19's Tag or by the category text in column 6, and GSLB chooses which. Every target cell is
' addressed by a hard-coded row and column, so the template file and these indexes must change
' together. A final pass runs each non-header cell's text through CGXTR.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Class-level Short counters used by zgsb's final pass over Grid1. Short limits that pass to
    ''' 32767 rows or columns.
    ''' </summary>
    Dim m As Short
    Dim n As Short

    Public Sub zgsb()
        ' Any statement that fails is skipped and the next one runs, so the method does not raise
        ' to its caller. Examples are a missing template file or a cell index outside a grid. A
        ' failed step leaves its target cells as they were.
        On Error Resume Next
        With Grid1
            .AutoRedraw = False '先禁止重绘再导入模板
            .Refresh()
            ' Replaces Grid1's layout and contents with the template under the application folder.
            ' All the row and column numbers below assume this file's layout.
            .OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\" & "总概算表.flx")
        End With
        Dim MyGrid As FlexCell.Grid
        ' MyGrid refers to the grid held by Module4.FXMQD. Only its rows are read here, and it is
        ' never written.
        MyGrid = Module4.FXMQD.GridM

        ' GSLB "1" matches source rows by the code in column 19's Tag. Any other value matches
        ' them by the category text in column 6. Both branches write the same target cells.
        If GSLB = "1" Then
            ' Row 0 is skipped as the header. If several source rows carry the same code, each
            ' overwrites the cells, so the last matching row wins.
            For i = 1 To MyGrid.Rows - 1
                If MyGrid.Cell(i, 19).Tag = "11" Then
                    Grid1.Cell(5, 3).Text = MyGrid.Cell(i, 17).Text
                    ' A row total is column 3 plus column 4 plus column 5. Only column 3 comes
                    ' from the source here, so columns 4 and 5 keep whatever the template holds.
                    Grid1.Cell(5, 6).Text = Grid1.Cell(5, 3).DoubleValue + Grid1.Cell(5, 4).DoubleValue + Grid1.Cell(5, 5).DoubleValue
                ElseIf MyGrid.Cell(i, 19).Tag = "12" Then
                    Grid1.Cell(6, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(6, 4).Text = MyGrid.Cell(i, 18).Text
                    ' Column 17 feeds column 3 and column 18 feeds column 4. For example, 120 and
                    ' 30 with column 5 at 0 give a column 6 total of 150.
                    Grid1.Cell(6, 6).Text = Grid1.Cell(6, 3).DoubleValue + Grid1.Cell(6, 4).DoubleValue + Grid1.Cell(6, 5).DoubleValue
                    ' Zeros are blanked only after the total has been computed from the numeric
                    ' values, so the total is unaffected by the blanking.
                    If Grid1.Cell(6, 3).Text = "0" Then Grid1.Cell(6, 3).Text = ""
                    If Grid1.Cell(6, 4).Text = "0" Then Grid1.Cell(6, 4).Text = ""
                    If Grid1.Cell(6, 6).Text = "0" Then Grid1.Cell(6, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "13" Then
                    Grid1.Cell(7, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(7, 4).Text = MyGrid.Cell(i, 18).Text
                    Grid1.Cell(7, 6).Text = Grid1.Cell(7, 3).DoubleValue + Grid1.Cell(7, 4).DoubleValue + Grid1.Cell(7, 5).DoubleValue
                    If Grid1.Cell(7, 3).Text = "0" Then Grid1.Cell(7, 3).Text = ""
                    If Grid1.Cell(7, 4).Text = "0" Then Grid1.Cell(7, 4).Text = ""
                    If Grid1.Cell(7, 6).Text = "0" Then Grid1.Cell(7, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "14" Then
                    Grid1.Cell(8, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(8, 6).Text = Grid1.Cell(8, 3).DoubleValue + Grid1.Cell(8, 4).DoubleValue + Grid1.Cell(8, 5).DoubleValue
                    If Grid1.Cell(8, 3).Text = "0" Then Grid1.Cell(8, 3).Text = ""
                    If Grid1.Cell(8, 6).Text = "0" Then Grid1.Cell(8, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "15" Then
                    ' Code "15" puts its amount in column 5 rather than column 3. The row total
                    ' still sums all three columns.
                    Grid1.Cell(9, 5).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(9, 6).Text = Grid1.Cell(9, 3).DoubleValue + Grid1.Cell(9, 4).DoubleValue + Grid1.Cell(9, 5).DoubleValue
                    If Grid1.Cell(9, 5).Text = "0" Then Grid1.Cell(9, 5).Text = ""
                    If Grid1.Cell(9, 6).Text = "0" Then Grid1.Cell(9, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "16" Then
                    ' From code "16" onward, the source amount goes straight into column 6 and is
                    ' not split into component columns.
                    Grid1.Cell(11, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(11, 6).Text = "0" Then Grid1.Cell(11, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "161" Then
                    Grid1.Cell(12, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(12, 6).Text = "0" Then Grid1.Cell(12, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "162" Then
                    Grid1.Cell(13, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(13, 6).Text = "0" Then Grid1.Cell(13, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "17" Then
                    Grid1.Cell(14, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(14, 6).Text = "0" Then Grid1.Cell(14, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "18" Then
                    Grid1.Cell(15, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(15, 6).Text = "0" Then Grid1.Cell(15, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "21" Then
                    Grid1.Cell(19, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(19, 6).Text = "0" Then Grid1.Cell(19, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "22" Then
                    Grid1.Cell(20, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(20, 6).Text = "0" Then Grid1.Cell(20, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "23" Then
                    Grid1.Cell(21, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(21, 6).Text = "0" Then Grid1.Cell(21, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "24" Then
                    Grid1.Cell(22, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(22, 6).Text = "0" Then Grid1.Cell(22, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "25" Then
                    Grid1.Cell(24, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(24, 6).Text = "0" Then Grid1.Cell(24, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "251" Then
                    Grid1.Cell(25, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(25, 6).Text = "0" Then Grid1.Cell(25, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "252" Then
                    Grid1.Cell(26, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(26, 6).Text = "0" Then Grid1.Cell(26, 6).Text = ""
                ElseIf MyGrid.Cell(i, 19).Tag = "26" Then
                    Grid1.Cell(27, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(27, 6).Text = "0" Then Grid1.Cell(27, 6).Text = ""
                End If
            Next i
        Else
            For i = 1 To MyGrid.Rows - 1
                ' The category names here mirror the codes in the other branch: each text maps to
                ' the same target row as its code.
                If MyGrid.Cell(i, 6).Text = "建筑工程" Then
                    Grid1.Cell(5, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(5, 6).Text = Grid1.Cell(5, 3).DoubleValue + Grid1.Cell(5, 4).DoubleValue + Grid1.Cell(5, 5).DoubleValue
                ElseIf MyGrid.Cell(i, 6).Text = "机电设备及安装工程" Then
                    Grid1.Cell(6, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(6, 4).Text = MyGrid.Cell(i, 18).Text
                    Grid1.Cell(6, 6).Text = Grid1.Cell(6, 3).DoubleValue + Grid1.Cell(6, 4).DoubleValue + Grid1.Cell(6, 5).DoubleValue
                    If Grid1.Cell(6, 3).Text = "0" Then Grid1.Cell(6, 3).Text = ""
                    If Grid1.Cell(6, 4).Text = "0" Then Grid1.Cell(6, 4).Text = ""
                    If Grid1.Cell(6, 6).Text = "0" Then Grid1.Cell(6, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "金属结构设备及安装工程" Then
                    Grid1.Cell(7, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(7, 4).Text = MyGrid.Cell(i, 18).Text
                    Grid1.Cell(7, 6).Text = Grid1.Cell(7, 3).DoubleValue + Grid1.Cell(7, 4).DoubleValue + Grid1.Cell(7, 5).DoubleValue
                    If Grid1.Cell(7, 3).Text = "0" Then Grid1.Cell(7, 3).Text = ""
                    If Grid1.Cell(7, 4).Text = "0" Then Grid1.Cell(7, 4).Text = ""
                    If Grid1.Cell(7, 6).Text = "0" Then Grid1.Cell(7, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "临时工程" Then
                    Grid1.Cell(8, 3).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(8, 6).Text = Grid1.Cell(8, 3).DoubleValue + Grid1.Cell(8, 4).DoubleValue + Grid1.Cell(8, 5).DoubleValue
                    If Grid1.Cell(8, 3).Text = "0" Then Grid1.Cell(8, 3).Text = ""
                    If Grid1.Cell(8, 6).Text = "0" Then Grid1.Cell(8, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "独立费用" Then
                    Grid1.Cell(9, 5).Text = MyGrid.Cell(i, 17).Text
                    Grid1.Cell(9, 6).Text = Grid1.Cell(9, 3).DoubleValue + Grid1.Cell(9, 4).DoubleValue + Grid1.Cell(9, 5).DoubleValue
                    If Grid1.Cell(9, 5).Text = "0" Then Grid1.Cell(9, 5).Text = ""
                    If Grid1.Cell(9, 6).Text = "0" Then Grid1.Cell(9, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "预备费(工程部分)" Then
                    Grid1.Cell(11, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(11, 6).Text = "0" Then Grid1.Cell(11, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "基本预备费(工程部分)" Then
                    Grid1.Cell(12, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(12, 6).Text = "0" Then Grid1.Cell(12, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "价差预备费(工程部分)" Then
                    Grid1.Cell(13, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(13, 6).Text = "0" Then Grid1.Cell(13, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "建设期还贷利息(工程部分)" Then
                    Grid1.Cell(14, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(14, 6).Text = "0" Then Grid1.Cell(14, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "送出工程" Then
                    Grid1.Cell(15, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(15, 6).Text = "0" Then Grid1.Cell(15, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "水库淹没处理补偿费" Or MyGrid.Cell(i, 6).Text = "水库区征地补偿和移民安置投资" Then
                    Grid1.Cell(19, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(19, 6).Text = "0" Then Grid1.Cell(19, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "建设及施工场地征地补偿费" Or MyGrid.Cell(i, 6).Text = "工程建设区征地补偿和移民安置投资" Then
                    Grid1.Cell(20, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(20, 6).Text = "0" Then Grid1.Cell(20, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "水土保持工程及补偿费" Or MyGrid.Cell(i, 6).Text = "水土保持工程" Then
                    Grid1.Cell(21, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(21, 6).Text = "0" Then Grid1.Cell(21, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "环境保护补偿费" Or MyGrid.Cell(i, 6).Text = "环境保护工程" Then
                    Grid1.Cell(22, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(22, 6).Text = "0" Then Grid1.Cell(22, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "预备费(征地和环境部分)" Then
                    Grid1.Cell(24, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(24, 6).Text = "0" Then Grid1.Cell(24, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "基本预备费(征地和环境部分)" Then
                    Grid1.Cell(25, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(25, 6).Text = "0" Then Grid1.Cell(25, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "价差预备费(征地和环境部分)" Then
                    Grid1.Cell(26, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(26, 6).Text = "0" Then Grid1.Cell(26, 6).Text = ""
                ElseIf MyGrid.Cell(i, 6).Text = "建设期还贷利息(征地和环境部分)" Then
                    Grid1.Cell(27, 6).Text = MyGrid.Cell(i, 17).Text
                    If Grid1.Cell(27, 6).Text = "0" Then Grid1.Cell(27, 6).Text = ""
                End If
            Next i
        End If

        ' The formula rows must run in this order because each one reads rows set above it: 10
        ' feeds 16, 16 feeds 17 and 31, 23 feeds 28, 28 feeds 29 and 31, and 29 feeds 32. For
        ' example, rows 5–9 of 100, 150, 50, 20 and 30 give a row 10 of 350.
        Grid1.Cell(10, 6).Text = Grid1.Cell(5, 6).DoubleValue + Grid1.Cell(6, 6).DoubleValue + Grid1.Cell(7, 6).DoubleValue + Grid1.Cell(8, 6).DoubleValue + Grid1.Cell(9, 6).DoubleValue
        ' Continuing the example, row 12 at 17.5 and row 15 at 0 give a row 16 of 367.5. Row 16
        ' adds only row 12 of the 11–14 group, while rows 13 and 14 are added in row 17.
        Grid1.Cell(16, 6).Text = Grid1.Cell(10, 6).DoubleValue + Grid1.Cell(12, 6).DoubleValue + Grid1.Cell(15, 6).DoubleValue
        ' With row 13 at 5 and row 14 at 2, row 17 becomes 374.5.
        Grid1.Cell(17, 6).Text = Grid1.Cell(13, 6).DoubleValue + Grid1.Cell(14, 6).DoubleValue + Grid1.Cell(16, 6).DoubleValue
        ' Row 23 sums the four direct amounts in rows 19–22 of column 6.
        Grid1.Cell(23, 6).Text = Grid1.Cell(19, 6).DoubleValue + Grid1.Cell(20, 6).DoubleValue + Grid1.Cell(21, 6).DoubleValue + Grid1.Cell(22, 6).DoubleValue
        ' The cell text is compared with the number 0 through Visual Basic's string-to-number
        ' conversion, so "0" matches and the cell is blanked.
        If Grid1.Cell(23, 6).Text = 0 Then Grid1.Cell(23, 6).Text = ""
        ' Row 28 adds row 25 to row 23, mirroring how row 16 adds row 12. Rows 26 and 27 are left
        ' for row 29.
        Grid1.Cell(28, 6).Text = Grid1.Cell(23, 6).DoubleValue + Grid1.Cell(25, 6).DoubleValue
        If Grid1.Cell(28, 6).Text = 0 Then Grid1.Cell(28, 6).Text = ""
        ' Row 29 reads row 28 after the blanking step above, through DoubleValue.
        Grid1.Cell(29, 6).Text = Grid1.Cell(26, 6).DoubleValue + Grid1.Cell(27, 6).DoubleValue + Grid1.Cell(28, 6).DoubleValue
        If Grid1.Cell(29, 6).Text = 0 Then Grid1.Cell(29, 6).Text = ""
        ' Rows 31 and 32 combine the matching totals of the two parts: row 16 with row 28, and row
        ' 17 with row 29.
        Grid1.Cell(31, 6).Text = Grid1.Cell(16, 6).DoubleValue + Grid1.Cell(28, 6).DoubleValue
        Grid1.Cell(32, 6).Text = Grid1.Cell(17, 6).DoubleValue + Grid1.Cell(29, 6).DoubleValue
        '-----------------------------------------公式填值结束


        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                ' Every cell except row 0 and column 0 is passed through CGXTR, including blank
                ' and computed cells. This runs last, so the formulas above read the values before
                ' this pass.
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next n
        Next m
        ' This clears only the local reference. The grid in Module4.FXMQD is untouched.
        MyGrid = Nothing
    End Sub

End Class

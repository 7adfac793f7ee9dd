' Builds a report from the rows of FXMQD.GridM by cloning a template row, then rolls fee amounts
' up a nesting of rows and balances each total line. DJHZBHJ finds the first template row holding
' "{XMMC}", inserts one clone above it for each qualifying source row, fills its brace
' placeholders from GridM and then deletes the template. With s = 1 it first writes per-unit fee
' figures into GridM column 25 and multiplies them back by each row's column 12; with s = 2 it
' reads the comma lists in column 27 directly. XTGZMS picks an eleven-slot fee layout for modes 1,
' 3 and 4 and a twelve-slot one for mode 2.
Imports ADODB
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs in three stages: template filling chosen by s (1 or 2), a roll-up of fee columns by
    ''' depth, and a balancing of "{HJ}" cells. The last two stages run for any value of s. A Yes
    ''' answer to the message box between them deletes every generated row whose depth is not 2.
    ''' Rows are addressed both as Grid1 and as FCGXT.Grid1 with the same row indices, so the code
    ''' relies on both names reaching the same grid.
    ''' </summary>
    Sub DJHZBHJ(ByVal s As Short)
        ' Any statement that raises a runtime error is skipped, and execution continues with the
        ' next one. A failed cell read, a missing split slot or an out-of-range row therefore
        ' leaves the target of that statement unchanged instead of stopping the export, and a
        ' placeholder can survive in the output without any message.
        On Error Resume Next
        '初始化格式 生成文本
        Dim LRXS As Double
        ' In Visual Basic .NET the As clause covers every name in the list, so row2 and Nowcols
        ' are both Short. Nowcols starts at 0 and only changes when an {RGF} cell is filled.
        Dim row2, Nowcols As Short
        ' Allheight counts the rows inserted above the template so far. It is never reset between
        ' the two fee layouts because only one of them runs per call.
        Dim Allheight As Double
        Dim Zhaodaole As Boolean
        Allheight = 0
        ' Repainting is suspended while rows are inserted and filled. It is switched back on after
        ' the template is removed, switched off again for the money roll-up, and restored at the
        ' very end.
        Grid1.AutoRedraw = False
        Dim Rowheight As Short
        ' XN is a 21-element Object array (indexes 0 to 20) that holds running fee sums for one
        ' GridM row. Only the slots named in the active mode are reset and used. XHLJ is a plain
        ' Object that receives the string array from Split and is indexed by slot number.
        Dim XN(20), XHLJ As Object
        ' RowNum holds the Tag of column 15 of a "引用单价" row, converted to Integer, and is compared
        ' with the column 2 Tag of every row to find the referenced row.
        Dim RowNum As Integer
        Dim col As Short
        Dim AmountBank As Double
        ' flk receives the MsgBox result as a number; 6 is the value of the Yes button.
        Dim flk As Short
        ' Both Asum and AmountRow are Double, because the As clause applies to the whole list.
        ' Asum ends up holding the deepest level found in the depth column, not a money sum.
        Dim Asum, AmountRow As Double
        ' Two helper columns are appended. The second to last receives the Tag of GridM column 2
        ' as a row key, and the last receives the Tag of GridM column 5, which the roll-up treats
        ' as a depth. Both are removed near the end, depth column first, so only the template's
        ' own columns remain.
        Me.Grid1.Cols = Me.Grid1.Cols + 2
        If s = 1 Then '初始化
            Zhaodaole = False
            ' Locates the template row. m stops at the first row containing a "{XMMC}" cell, and
            ' every inserted row is placed relative to it. If no cell matches, the loop runs out
            ' and m ends at FCGXT.Grid1.Rows, one past the last row.
            For m = 1 To FCGXT.Grid1.Rows - 1 '行数循环
                For n = 1 To FCGXT.Grid1.Cols - 1  '列数
                    If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                        ' The template's height becomes the minimum height for every generated row
                        ' after AutoFit, so a short name never shrinks a row below the template.
                        Rowheight = FCGXT.Grid1.Row(m).Height
                        Zhaodaole = True
                        Exit For
                    End If
                Next
                If Zhaodaole = True Then Exit For
            Next
            '采购需要导出工料机
            Select Case XTGZMS
                ' This is the first pass for modes 1, 3 and 4. For each parent row it sums its
                ' children's fee slots, divides by the parent's column 12 and stores the per-unit
                ' result as an eleven-value comma list in GridM column 25, overwriting what was
                ' there.
                Case 1, 3, 4
                    With FXMQD.GridM
                        ' Row 2 is the first row read from GridM in both passes, so rows 0 and 1
                        ' never produce output or packed lists.
                        For i = 2 To .Rows - 1
                            ' The sums restart at 0 for every row, so values from the previous
                            ' parent never carry into the next. Slots outside this list are never
                            ' read in this mode.
                            XN(0) = 0
                            XN(1) = 0
                            XN(2) = 0
                            XN(5) = 0
                            XN(7) = 0
                            XN(9) = 0
                            XN(10) = 0
                            XN(12) = 0
                            XN(14) = 0
                            XN(16) = 0
                            XN(18) = 0
                            ' A row counts as a parent when DEMC returns False for its column 23
                            ' text and both column 10 and column 15 are non-empty. The rows
                            ' directly below it for which DEMC returns True are treated as its
                            ' children.
                            If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 10).Text <> "" And .Cell(i, 15).Text <> "" Then '从第一列开始，以0.00,引用单价结束
                                ' At most 20 following rows are examined. The scan ends at the
                                ' first row for which DEMC returns False. A child row with an
                                ' empty column 12 is skipped but does not end the scan.
                                For j = 1 To 20
                                    If DEMC(.Cell(i + j, 23).Text) = False Then
                                        Exit For
                                    ElseIf DEMC(.Cell(i + j, 23).Text) And .Cell(i + j, 12).Text <> "" Then
                                        ' LRXS scales a child's comma-list figures by its column
                                        ' 12 divided by its column 28. Example: column 12 = 4 and
                                        ' column 28 = 2 give LRXS = 2, so a slot 0 of "3.5" adds
                                        ' 7.00 to XN(0).
                                        LRXS = .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XHLJ = Split(.Cell(i + j, 27).Text, ",")
                                        ' Each child's contribution is rounded to two decimals
                                        ' before it is added. FormatNumber returns text, and the
                                        ' late-bound addition to the Object slot turns that text
                                        ' back into a number before summing.
                                        XN(0) = XN(0) + FormatNumber(Val(XHLJ(0)) * LRXS, 2)
                                        XN(1) = XN(1) + FormatNumber(Val(XHLJ(1)) * LRXS, 2)
                                        XN(2) = XN(2) + FormatNumber(Val(XHLJ(2)) * LRXS, 2)
                                        XN(5) = XN(5) + FormatNumber(Val(XHLJ(5)) * LRXS, 2)
                                        XN(7) = XN(7) + FormatNumber(Val(XHLJ(7)) * LRXS, 2)
                                        XN(9) = XN(9) + FormatNumber(Val(XHLJ(9)) * LRXS, 2)
                                        ' Slot 10 is combined with slot 29 before scaling, so this
                                        ' one packed figure covers two source slots. A list with
                                        ' fewer than 30 entries makes this statement fail, and
                                        ' XN(10) keeps its previous sum.
                                        XN(10) = XN(10) + FormatNumber((Val(XHLJ(10)) + Val(XHLJ(29))) * LRXS, 2)
                                        XN(12) = XN(12) + FormatNumber(Val(XHLJ(12)) * LRXS, 2)
                                        XN(14) = XN(14) + FormatNumber(Val(XHLJ(14)) * LRXS, 2)
                                        XN(16) = XN(16) + FormatNumber(Val(XHLJ(16)) * LRXS, 2)
                                        XN(18) = XN(18) + FormatNumber(Val(XHLJ(18)) * LRXS, 2)
                                    End If
                                Next
                                ' Dividing by the parent's column 12 turns the total into a
                                ' per-unit figure, kept as text with two decimals, a leading zero
                                ' and no digit grouping. Example: a sum of 7.00 with a parent
                                ' column 12 of 10 gives "0.70", and the second pass multiplies it
                                ' back to 7.
                                XN(0) = Format(CSng(FormatNumber(XN(0) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(1) = Format(CSng(FormatNumber(XN(1) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(2) = Format(CSng(FormatNumber(XN(2) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(5) = Format(CSng(FormatNumber(XN(5) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(7) = Format(CSng(FormatNumber(XN(7) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(9) = Format(CSng(FormatNumber(XN(9) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(10) = Format(CSng(FormatNumber(XN(10) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(12) = Format(CSng(FormatNumber(XN(12) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(14) = Format(CSng(FormatNumber(XN(14) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(16) = Format(CSng(FormatNumber(XN(16) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                XN(18) = Format(CSng(FormatNumber(XN(18) / .Cell(i, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                ' Packs the per-unit figures in a fixed order that the second pass
                                ' reads by position. Positions 0 to 10 hold slots 0, 1, 2, 5, 7,
                                ' 9, 10 plus 29, 12, 14, 16 and 18. They feed {RGF}, {CLF}, {JXF},
                                ' {CSF}, {JJF}, {LR}, {BC}, {SJ}, {ZDY1}, {ZDY2} and {ZDY3} in
                                ' that order.
                                .Cell(i, 25).Text = XN(0) & "," & XN(1) & "," & XN(2) & "," & XN(5) & "," & XN(7) & "," & XN(9) & "," & XN(10) & "," & XN(12) & "," & XN(14) & "," & XN(16) & "," & XN(18)
                            ElseIf DEMC(.Cell(i, 23).Text) = False Then
                                ' Every other item row gets a string of empty slots. This overwrites
                                ' whatever column 25 held before, so pass two never reads a
                                ' composite left over from an earlier call. Quota rows keep their
                                ' fee rates there.
                                .Cell(i, 25).Text = ",,,,,,,,,,,"
                            End If
                        Next
                        '重新计算引用单价的数据
                        For i = 2 To .Rows - 1
                            ' This is the second pass. One output row is made for each row for
                            ' which DEMC returns False, whose column 23 is not "引用单价" and whose
                            ' column 3 is non-empty. Child rows produce no output in this path.
                            If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text <> "引用单价" And .Cell(i, 3).Text <> "" Then
                                ' Reads the packed per-unit list that the first pass left in
                                ' column 25 of the same row. The first pass must run before this
                                ' loop for the figures to match the current GridM data.
                                XHLJ = Split(.Cell(i, 25).Text, ",")
                                ' Allheight counts the rows inserted so far. Each insert goes at m
                                ' + Allheight - 1, which pushes the template down to m +
                                ' Allheight, so the output keeps GridM order. Example: with the
                                ' template at row 5, the first insert lands at 5 (template now 6)
                                ' and the second at 6 (template now 7).
                                Allheight = Allheight + 1
                                FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                ' Copies the template row, which is now just below the new empty
                                ' row, and pastes it into the new row. The clone then carries
                                ' every placeholder text that the template holds.
                                FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                For cf = 1 To 2
                                    FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                Next
                                ' Writes the helper values through Grid1 at the row index computed
                                ' on FCGXT.Grid1. The depth from the column 5 Tag goes in the last
                                ' column, and the key from the column 2 Tag goes in the column
                                ' before it.
                                Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                ' Placeholders are matched on the whole cell text, so a cell is
                                ' replaced only when it holds exactly one of these tokens. Any
                                ' other text keeps what was copied from the template, and cells
                                ' with other text pass through unchanged to the CGXTR step.
                                For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                    Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                        ' The text tokens take GridM columns 3, 5, 6 and 10 of
                                        ' this row. In the s = 1 path, {XMBM} has a case only in
                                        ' this item branch of modes 1, 3 and 4.
                                        Case "{XH}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                        Case "{XMBM}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 5).Text
                                        Case "{XMMC}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                            ' AutoFit sizes the row to the inserted name. The next
                                            ' statement lifts it back to the template height if it
                                            ' came out smaller.
                                            FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                            If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                        Case "{DW}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                        Case "{RGF}"
                                            ' Nowcols records the {RGF} column. The roll-up sums
                                            ' every column from it to the last template column,
                                            ' and the balancing step puts the whole rounding gap
                                            ' into this cell.
                                            Nowcols = n
                                            ' A slot of exactly "0.00" leaves the cell blank.
                                            ' Otherwise the cell gets column 12 times the per-unit
                                            ' figure; for example, a column 12 of 10 with "0.70"
                                            ' gives 7. An empty slot is not "0.00", so it yields
                                            ' Val("") = 0 and the cell shows 0. Only this slot is
                                            ' also compared with "非数字".
                                            If XHLJ(0) = "0.00" Or XHLJ(0) = "非数字" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(0))
                                            End If
                                        Case "{CLF}"
                                            If XHLJ(1) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(1))
                                            End If
                                        Case "{JXF}"
                                            If XHLJ(2) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(2))
                                            End If
                                        ' From here on, the packed position differs from the
                                        ' source slot. Position 3 holds slot 5, position 4 holds
                                        ' slot 7 and position 5 holds slot 9. Position 6 holds
                                        ' slots 10 and 29 together.
                                        Case "{CSF}"
                                            If XHLJ(3) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(3))
                                            End If
                                        Case "{JJF}"
                                            If XHLJ(4) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(4))
                                            End If
                                        Case "{LR}"
                                            If XHLJ(5) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(5))
                                            End If
                                        Case "{BC}"
                                            If XHLJ(6) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(6))
                                            End If
                                        Case "{SJ}"
                                            If XHLJ(7) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(7))
                                            End If
                                        Case "{ZDY1}"
                                            If XHLJ(8) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(8))
                                            End If
                                        Case "{ZDY2}"
                                            If XHLJ(9) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(9))
                                            End If
                                        Case "{ZDY3}"
                                            If XHLJ(10) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(10))
                                            End If
                                    End Select
                                Next
                            ElseIf DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text = "引用单价" Then
                                ' For a "引用单价" row, the Tag of its column 15 is matched against
                                ' the Tag of column 2 on every row, starting at row 1. The first
                                ' row that matches supplies the fee figures.
                                RowNum = .Cell(i, 15).Tag
                                For row2 = 1 To .Rows - 1
                                    If .Cell(row2, 2).Tag = RowNum Then
                                        ' The referenced row's packed per-unit figures are
                                        ' multiplied by this row's own column 12, while the
                                        ' number, name and unit also come from this row. Example:
                                        ' a referenced "0.70" with a column 12 of 5 gives 3.5.
                                        XHLJ = Split(.Cell(row2, 25).Text, ",")
                                        Allheight = Allheight + 1
                                        FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                        FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next
                                        ' As in the item branch, the helper columns take this
                                        ' row's own key and depth, not the referenced row's. The
                                        ' roll-up therefore places the line by its own position in
                                        ' the tree.
                                        Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                        Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                        For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                            Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    Nowcols = n
                                                    If XHLJ(0) = "0.00" Or XHLJ(0) = "非数字" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(0))
                                                    End If
                                                Case "{CLF}"
                                                    If XHLJ(1) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(1))
                                                    End If
                                                Case "{JXF}"
                                                    If XHLJ(2) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(2))
                                                    End If
                                                Case "{CSF}"
                                                    If XHLJ(3) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(3))
                                                    End If
                                                Case "{JJF}"
                                                    If XHLJ(4) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(4))
                                                    End If
                                                Case "{LR}"
                                                    If XHLJ(5) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(5))
                                                    End If
                                                Case "{BC}"
                                                    If XHLJ(6) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(6))
                                                    End If
                                                Case "{SJ}"
                                                    If XHLJ(7) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(7))
                                                    End If
                                                Case "{ZDY1}"
                                                    If XHLJ(8) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(8))
                                                    End If
                                                Case "{ZDY2}"
                                                    If XHLJ(9) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(9))
                                                    End If
                                                Case "{ZDY3}"
                                                    If XHLJ(10) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(10))
                                                    End If
                                            End Select
                                        Next
                                        ' Only the first matching row is used. When no row
                                        ' matches, nothing is inserted for this row and Allheight
                                        ' stays unchanged.
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End With
                ' This is the first pass for mode 2. It uses twelve slots instead of eleven, and a
                ' parent needs a non-empty column 12 rather than column 10.
                Case 2
                    With FXMQD.GridM
                        For i = 2 To .Rows - 1
                            XN(0) = 0
                            XN(1) = 0
                            XN(2) = 0
                            XN(5) = 0
                            XN(7) = 0
                            XN(9) = 0
                            XN(11) = 0
                            XN(12) = 0
                            XN(14) = 0
                            XN(16) = 0
                            XN(18) = 0
                            XN(20) = 0
                            ' The parent and child rules match modes 1, 3 and 4 except for the
                            ' column 12 test. A row passing it always gets a fresh twelve-value
                            ' list in column 25.
                            If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 12).Text <> "" And .Cell(i, 15).Text <> "" Then '从第一列开始，以0.00,引用单价结束
                                For j = 1 To 20
                                    If DEMC(.Cell(i + j, 23).Text) = False Then
                                        Exit For
                                    ElseIf DEMC(.Cell(i + j, 23).Text) And .Cell(i + j, 12).Text <> "" Then
                                        XHLJ = Split(.Cell(i + j, 27).Text, ",")
                                        ' Contributions are summed here without rounding, each
                                        ' scaled by the child's column 12 over its column 28.
                                        ' Rounding happens once, after the division by the parent.
                                        ' Across many children this can differ by a cent or more
                                        ' from modes 1, 3 and 4, which round every contribution
                                        ' first.
                                        XN(0) = XN(0) + Val(XHLJ(0)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(1) = XN(1) + Val(XHLJ(1)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(2) = XN(2) + Val(XHLJ(2)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(5) = XN(5) + Val(XHLJ(5)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(7) = XN(7) + Val(XHLJ(7)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(9) = XN(9) + Val(XHLJ(9)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(11) = XN(11) + Val(XHLJ(11)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(12) = XN(12) + Val(XHLJ(12)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(14) = XN(14) + Val(XHLJ(14)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(16) = XN(16) + Val(XHLJ(16)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(18) = XN(18) + Val(XHLJ(18)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                        XN(20) = XN(20) + Val(XHLJ(20)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    End If
                                Next
                                ' Math.Round uses banker's rounding by default, so a midpoint goes
                                ' to the even digit: 0.125 becomes 0.12, not 0.13. Format then
                                ' keeps two decimals as text.
                                XN(0) = Format(Math.Round(XN(0) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(1) = Format(Math.Round(XN(1) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(2) = Format(Math.Round(XN(2) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(5) = Format(Math.Round(XN(5) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(7) = Format(Math.Round(XN(7) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(9) = Format(Math.Round(XN(9) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(11) = Format(Math.Round(XN(11) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(12) = Format(Math.Round(XN(12) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(14) = Format(Math.Round(XN(14) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(16) = Format(Math.Round(XN(16) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(18) = Format(Math.Round(XN(18) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                XN(20) = Format(Math.Round(XN(20) / .Cell(i, 12).DoubleValue, 2), "0.00")
                                ' Mode 2 packing order: positions 0 to 11 hold slots 0, 1, 2, 5,
                                ' 7, 9, 11, 12, 14, 16, 18 and 20. They are read by {RGF}, {CLF},
                                ' {JXF}, {QTZJF}, {XCJF}, {JJF}, {LR}, {BC}, {SJ}, {ZDY1}, {ZDY2}
                                ' and {ZDY3}.
                                .Cell(i, 25).Text = XN(0) & "," & XN(1) & "," & XN(2) & "," & XN(5) & "," & XN(7) & "," & XN(9) & "," & XN(11) & "," & XN(12) & "," & XN(14) & "," & XN(16) & "," & XN(18) & "," & XN(20)
                            ElseIf DEMC(.Cell(i, 23).Text) = False Then
                                ' Eleven commas give twelve empty slots, one per packed position
                                ' in this mode. The second pass turns each of them into 0, because
                                ' an empty slot is not "0.00".
                                .Cell(i, 25).Text = ",,,,,,,,,,,"
                            End If
                        Next
                        '重新计算引用单价的数据
                        For i = 2 To .Rows - 1
                            ' This is the mode 2 output pass, with the same row choice as in the
                            ' other modes. This token list has no {XMBM} case and no "非数字" check,
                            ' and it adds {QTZJF} and {XCJF}.
                            If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text <> "引用单价" And .Cell(i, 3).Text <> "" Then
                                XHLJ = Split(.Cell(i, 25).Text, ",")
                                Allheight = Allheight + 1
                                FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                For cf = 1 To 2
                                    FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                Next
                                Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                    Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                        Case "{XH}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                        Case "{XMMC}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                            FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                            If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                        Case "{DW}"
                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                        Case "{RGF}"
                                            Nowcols = n
                                            If XHLJ(0) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(0))
                                            End If
                                        Case "{CLF}"
                                            If XHLJ(1) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(1))
                                            End If
                                        Case "{JXF}"
                                            If XHLJ(2) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(2))
                                            End If
                                        ' {QTZJF} and {XCJF} take positions 3 and 4, so every
                                        ' later token sits one position further on than in modes
                                        ' 1, 3 and 4.
                                        Case "{QTZJF}"
                                            If XHLJ(3) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(3))
                                            End If
                                        Case "{XCJF}"
                                            If XHLJ(4) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(4))
                                            End If
                                        Case "{JJF}"
                                            If XHLJ(5) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(5))
                                            End If
                                        Case "{LR}"
                                            If XHLJ(6) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(6))
                                            End If
                                        Case "{BC}"
                                            If XHLJ(7) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(7))
                                            End If
                                        Case "{SJ}"
                                            If XHLJ(8) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(8))
                                            End If
                                        Case "{ZDY1}"
                                            If XHLJ(9) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(9))
                                            End If
                                        Case "{ZDY2}"
                                            If XHLJ(10) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(10))
                                            End If
                                        Case "{ZDY3}"
                                            If XHLJ(11) = "0.00" Then
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(11))
                                            End If
                                    End Select
                                Next
                            ElseIf DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text = "引用单价" Then
                                ' Referencing works as in the other modes. The first row whose
                                ' column 2 Tag equals this row's column 15 Tag supplies the packed
                                ' figures, which are then scaled by this row's column 12.
                                RowNum = .Cell(i, 15).Tag
                                For row2 = 1 To .Rows - 1
                                    If .Cell(row2, 2).Tag = RowNum Then
                                        XHLJ = Split(.Cell(row2, 25).Text, ",")
                                        Allheight = Allheight + 1
                                        FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                        FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next
                                        Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                        Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                        For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                            Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    Nowcols = n
                                                    If XHLJ(0) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(0))
                                                    End If
                                                Case "{CLF}"
                                                    If XHLJ(1) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(1))
                                                    End If
                                                Case "{JXF}"
                                                    If XHLJ(2) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(2))
                                                    End If
                                                Case "{QTZJF}"
                                                    If XHLJ(3) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(3))
                                                    End If
                                                Case "{XCJF}"
                                                    If XHLJ(4) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(4))
                                                    End If
                                                Case "{JJF}"
                                                    If XHLJ(5) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(5))
                                                    End If
                                                Case "{LR}"
                                                    If XHLJ(6) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(6))
                                                    End If
                                                Case "{BC}"
                                                    If XHLJ(7) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(7))
                                                    End If
                                                Case "{SJ}"
                                                    If XHLJ(8) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(8))
                                                    End If
                                                Case "{ZDY1}"
                                                    If XHLJ(9) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(9))
                                                    End If
                                                Case "{ZDY2}"
                                                    If XHLJ(10) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(10))
                                                    End If
                                                Case "{ZDY3}"
                                                    If XHLJ(11) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = .Cell(i, 12).DoubleValue * Val(XHLJ(11))
                                                    End If
                                            End Select
                                        Next
                                        ' Leaves the search at the first match, so later rows with
                                        ' the same key are ignored.
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End With
            End Select
            With Grid1
                ' The template row now sits just below the last inserted row, at m + Allheight,
                ' and is removed here. If nothing was inserted, Allheight is 0 and the row removed
                ' is the template at m itself.
                FCGXT.Grid1.Row(m + Allheight).Delete()
                ' m is reused as a plain row counter here, so it no longer marks the template.
                ' Every cell from row 1 and column 1 onward, generated or not, is replaced with
                ' what CGXTR returns for its text.
                For m = 1 To .Rows - 1 '行数循环
                    For n = 1 To .Cols - 1  '列数
                        .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                    Next
                Next
                ' Repainting resumes once every clone is filled and the template is gone. The
                ' money stage below switches it off again.
                .AutoRedraw = True
                .Refresh()
            End With
        ElseIf s = 2 Then
            '=================工料机汇总表======================
            '查找多少行读取出数据
            Zhaodaole = False
            ' The s = 2 path finds the template the same way. It fills one row per GridM row from
            ' the raw comma lists and skips the packing pass, so column 25 is left as it is.
            For m = 1 To FCGXT.Grid1.Rows - 1 '行数循环
                For n = 1 To FCGXT.Grid1.Cols - 1  '列数
                    If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                        Rowheight = FCGXT.Grid1.Row(m).Height
                        Zhaodaole = True
                        Exit For
                    End If
                Next
                If Zhaodaole = True Then Exit For
            Next
            '开始导入=======================================================
            Select Case XTGZMS
                ' For modes 1, 3 and 4, every row from 2 on with a non-empty column 2 produces
                ' exactly one output row. This holds whether DEMC returns True, the row is a
                ' "引用单价" row, or neither.
                Case 1, 3, 4
                    With FXMQD.GridM
                        For i = 2 To .Rows - 1
                            If .Cell(i, 2).Text <> "" Then
                                ' Rows for which DEMC returns True take their figures straight
                                ' from their own column 27 list, using the same slot numbers that
                                ' the s = 1 packing gathers.
                                If DEMC(.Cell(i, 23).Text) = True Then
                                    XHLJ = Split(.Cell(i, 27).Text, ",")
                                    Allheight = Allheight + 1
                                    FCGXT.Grid1.InsertRow(m + Allheight - 1, 1) '插入空行
                                    FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData() '复制当前空行
                                    For cf = 1 To 2
                                        FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData() '粘贴
                                    Next
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                    For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                        Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                            Case "{XH}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                            Case "{XMMC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                            Case "{DW}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                Nowcols = n
                                                ' A slot 0 of "0.00" or "非数字" leaves {RGF} blank.
                                                ' The other tokens test only for "0.00".
                                                If XHLJ(0) = "0.00" Or XHLJ(0) = "非数字" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    ' Each amount is column 12 times the slot divided by
                                                    ' column 28, rounded to two decimals with a leading
                                                    ' zero and no grouping. Example: column 12 = 4, slot
                                                    ' 0 = "3.5" and column 28 = 2 give "7.00". A result
                                                    ' of 1234.5 would show as "1234.50", without a
                                                    ' separator.
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(0)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{CLF}"
                                                If XHLJ(1) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(1)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{JXF}"
                                                If XHLJ(2) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(2)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{CSF}"
                                                ' Source slots are read directly: {CSF} uses slot 5,
                                                ' {JJF} slot 7, {LR} slot 9, {BC} slots 10 plus 29,
                                                ' and {SJ} slot 12. {ZDY1} to {ZDY3} use slots 14,
                                                ' 16 and 18.
                                                If XHLJ(5) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(5)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{JJF}"
                                                If XHLJ(7) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(7)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{LR}"
                                                If XHLJ(9) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(9)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{BC}"
                                                If XHLJ(10) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    ' Slots 10 and 29 are added before scaling, matching
                                                    ' the combined figure built in the s = 1 packing for
                                                    ' the same token.
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * (Val(XHLJ(10)) + Val(XHLJ(29))) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{SJ}"
                                                If XHLJ(12) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(12)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY1}"
                                                If XHLJ(14) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(14)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY2}"
                                                If XHLJ(16) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(16)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY3}"
                                                If XHLJ(18) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(18)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                        End Select
                                    Next
                                ' A "引用单价" row copies the referenced row's column 27 list and
                                ' divides by that row's column 28, but multiplies by its own
                                ' column 12. Example: a referenced slot of "3.5" with column 28 =
                                ' 2 and an own column 12 of 6 gives "10.50".
                                ElseIf .Cell(i, 23).Text = "引用单价" Then
                                    RowNum = .Cell(i, 15).Tag
                                    For row2 = 1 To .Rows - 1
                                        If .Cell(row2, 2).Tag = RowNum Then
                                            XHLJ = Split(.Cell(row2, 27).Text, ",")
                                            Allheight = Allheight + 1
                                            FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                            FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                            For cf = 1 To 2
                                                FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                            Next
                                            Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                            Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                            For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                                Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                                    Case "{XH}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                    Case "{XMMC}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                        FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                        If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                                    Case "{DW}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                    Case "{RGF}"
                                                        Nowcols = n
                                                        If XHLJ(0) = "0.00" Or XHLJ(0) = "非数字" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            ' The divisor is row2's column 28, not this row's.
                                                            ' The quantity multiplier is still this row's column
                                                            ' 12.
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(0)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{CLF}"
                                                        If XHLJ(1) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(1)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{JXF}"
                                                        If XHLJ(2) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(2)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{CSF}"
                                                        If XHLJ(5) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(5)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{JJF}"
                                                        If XHLJ(7) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(7)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{LR}"
                                                        If XHLJ(9) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(9)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{BC}"
                                                        If XHLJ(10) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * (Val(XHLJ(10)) + Val(XHLJ(29))) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{SJ}"
                                                        If XHLJ(12) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(12)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY1}"
                                                        If XHLJ(14) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(14)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY2}"
                                                        If XHLJ(16) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(16)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY3}"
                                                        If XHLJ(18) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(18)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                End Select
                                            Next
                                            ' Stops at the first match. If no row carries the key,
                                            ' this GridM row adds no output line and Allheight
                                            ' does not change.
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Any other row still gets a line carrying its {XH}, {XMMC}
                                    ' and {DW} texts. Every fee token in it is blanked, so no fee
                                    ' token survives in these lines.
                                    Allheight = Allheight + 1
                                    FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                    FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                    Next
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                    For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                        Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                            Case "{XH}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                            Case "{XMMC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                            Case "{DW}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                Nowcols = n
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{CLF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{JXF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{CSF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{JJF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{LR}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{BC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{SJ}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY1}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY2}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY3}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                        End Select
                                    Next
                                End If
                            End If
                        Next
                    End With
                ' Mode 2 of s = 2 selects rows by column 3 instead of column 2. It reads slots 0,
                ' 1, 2, 5, 7, 9, 11, 12, 14, 16, 18 and 20 for {RGF} through {ZDY3}.
                Case 2
                    With FXMQD.GridM
                        For i = 2 To .Rows - 1
                            If .Cell(i, 3).Text <> "" Then
                                If DEMC(.Cell(i, 23).Text) = True Then
                                    '从第二行开始，以0.00,引用单价结束
                                    XHLJ = Split(.Cell(i, 27).Text, ",")
                                    Allheight = Allheight + 1
                                    FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                    FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                    Next
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                    For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                        Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                            Case "{XH}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                            Case "{XMMC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                            Case "{DW}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                Nowcols = n
                                                ' This mode does not test for "非数字", so such a slot
                                                ' goes through Val and is cleared later only by the
                                                ' "非数字" sweep of any cell that still shows that
                                                ' text.
                                                If XHLJ(0) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(0)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{CLF}"
                                                If XHLJ(1) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(1)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{JXF}"
                                                If XHLJ(2) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(2)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{QTZJF}"
                                                ' {QTZJF} and {XCJF} read slots 5 and 7. This moves
                                                ' {JJF}, {LR}, {BC}, {SJ} and the three {ZDY} tokens
                                                ' to slots 9, 11, 12, 14, 16, 18 and 20. Slot 29 is
                                                ' not added to {BC} in this mode.
                                                If XHLJ(5) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(5)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{XCJF}"
                                                If XHLJ(7) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(7)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{JJF}"
                                                If XHLJ(9) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(9)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{LR}"
                                                If XHLJ(11) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(11)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{BC}"
                                                If XHLJ(12) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(12)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{SJ}"
                                                If XHLJ(14) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(14)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY1}"
                                                If XHLJ(16) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(16)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY2}"
                                                If XHLJ(18) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(18)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                            Case "{ZDY3}"
                                                If XHLJ(20) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(20)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                End If
                                        End Select
                                    Next
                                ElseIf .Cell(i, 23).Text = "引用单价" Then
                                    ' Referenced figures come from the first row whose column 2
                                    ' Tag equals this row's column 15 Tag. That row's column 28 is
                                    ' the divisor, and this row's column 12 is the multiplier.
                                    RowNum = .Cell(i, 15).Tag
                                    For row2 = 1 To .Rows - 1
                                        If .Cell(row2, 2).Tag = RowNum Then
                                            XHLJ = Split(.Cell(row2, 27).Text, ",")
                                            Allheight = Allheight + 1
                                            FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                            FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                            For cf = 1 To 2
                                                FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                            Next
                                            Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                            Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                            For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                                Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                                    Case "{XH}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                    Case "{XMMC}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                        FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                        If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                                    Case "{DW}"
                                                        FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                    Case "{RGF}"
                                                        Nowcols = n
                                                        If XHLJ(0) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            ' The referenced row2 supplies both the list and the
                                                            ' divisor, exactly as in the modes 1, 3 and 4
                                                            ' branch.
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(0)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{CLF}"
                                                        If XHLJ(1) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(1)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{JXF}"
                                                        If XHLJ(2) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(2)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{QTZJF}"
                                                        If XHLJ(5) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(5)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{XCJF}"
                                                        If XHLJ(7) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(7)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{JJF}"
                                                        If XHLJ(9) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(9)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{LR}"
                                                        If XHLJ(11) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(11)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{BC}"
                                                        If XHLJ(12) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(12)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{SJ}"
                                                        If XHLJ(14) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(14)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY1}"
                                                        If XHLJ(16) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(16)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY2}"
                                                        If XHLJ(18) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(18)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                    Case "{ZDY3}"
                                                        If XHLJ(20) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FormatNumber(.Cell(i, 12).DoubleValue * Val(XHLJ(20)) / .Cell(row2, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                        End If
                                                End Select
                                            Next
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Rows that are neither accepted by DEMC nor marked "引用单价" get
                                    ' a line with their texts and blank fee cells, so they still
                                    ' take part in the depth roll-up.
                                    Allheight = Allheight + 1
                                    FCGXT.Grid1.InsertRow(m + Allheight - 1, 1)
                                    FCGXT.Grid1.Range(m + Allheight, 1, m + Allheight, FCGXT.Grid1.Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        FCGXT.Grid1.Range(m + Allheight - 1, 1, m + Allheight - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                    Next
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 1).Text = FXMQD.GridM.Cell(i, 5).Tag
                                    Grid1.Cell(m + Allheight - 1, Grid1.Cols - 2).Text = FXMQD.GridM.Cell(i, 2).Tag
                                    For n = 1 To FCGXT.Grid1.Cols - 1 '列数循环
                                        Select Case FCGXT.Grid1.Cell(m + Allheight - 1, n).Text
                                            Case "{XH}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                            Case "{XMMC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                FCGXT.Grid1.Row(m + Allheight - 1).AutoFit()
                                                If FCGXT.Grid1.Row(m + Allheight - 1).Height < Rowheight Then FCGXT.Grid1.Row(m + Allheight - 1).Height = Rowheight
                                            Case "{DW}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                Nowcols = n
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{CLF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{JXF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{QTZJF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{XCJF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{JJF}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{LR}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{BC}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{SJ}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY1}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY2}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                            Case "{ZDY3}"
                                                FCGXT.Grid1.Cell(m + Allheight - 1, n).Text = ""
                                        End Select
                                    Next
                                End If
                            End If
                        Next
                    End With
            End Select
            '================================================================================================
            With Grid1
                ' Removes the template row that sits below the inserted rows, as in the s = 1
                ' path.
                FCGXT.Grid1.Row(m + Allheight).Delete()
                For m = 1 To .Rows - 1 '行数循环
                    For n = 1 To .Cols - 1  '列数
                        ' In this path, a cell reading "非数字" is emptied instead of being passed
                        ' through CGXTR. Every other cell goes through CGXTR.
                        If .Cell(m, n).Text = "非数字" Then
                            .Cell(m, n).Text = ""
                        Else
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        End If
                    Next
                Next
                .AutoRedraw = True
                .Refresh()
            End With
        End If
        '====================计算金额===========================
        With Grid1
            ' The roll-up and balancing below run for any s. If no {RGF} cell was filled, Nowcols
            ' is still 0 and the column range starts at column 0.
            .AutoRedraw = False
            AmountBank = 0 '导入数据的和
            Asum = 0 '补充材料的和
            ' Asum ends as the largest depth found in the last helper column. Example: depths 1,
            ' 2, 3, 3, 2 give Asum = 3, so k then runs 2 and 1.
            For j = 1 To .Rows - 1 '计算最大数
                If .Cell(j, .Cols - 1).DoubleValue > Asum Then Asum = .Cell(j, .Cols - 1).DoubleValue
            Next
            ' The loop covers every column from the {RGF} column through Cols - 3, the last
            ' template column. The two helper columns sit at Cols - 2 and Cols - 1 and are never
            ' summed.
            For col = Nowcols To .Cols - 3
                ' k walks from the second deepest level down to 1. A parent's children therefore
                ' already hold their own totals when the parent is summed.
                k = Asum - 1
                While k >= 1
                    For row2 = 1 To .Rows - 2
                        ' A row is a parent at depth k only when the very next row has depth k +
                        ' 1. A row whose next row is not one level deeper keeps the value it was
                        ' given.
                        If .Cell(row2, .Cols - 1).DoubleValue = k And .Cell(row2 + 1, .Cols - 1).DoubleValue = k + 1 Then
                            ' The child sum restarts for each parent found, so two parents at the
                            ' same depth never share a total.
                            AmountBank = 0
                            ' Scans downward, stopping at the first row of depth k or less and
                            ' adding only rows at depth k + 1, so grandchildren are not counted
                            ' twice. With depths 1, 2, 3, 3, 2: at k = 2, row 2 sums rows 3 and 4;
                            ' at k = 1, row 1 sums rows 2 and 5.
                            For l = 1 To .Rows - 1 - row2
                                If .Cell(row2 + l, .Cols - 1).DoubleValue <= k Then
                                    Exit For
                                ElseIf .Cell(row2 + l, .Cols - 1).DoubleValue = k + 1 Then
                                    AmountBank = AmountBank + .Cell(row2 + l, col).DoubleValue
                                End If
                            Next
                            ' Parent totals are rounded to whole units with banker's rounding, so
                            ' 2.5 becomes 2 and 3.5 becomes 4. Child rows keep their two decimals.
                            .Cell(row2, col).Text = Math.Round(AmountBank, 0)
                        End If
                    Next
                    k = k - 1
                End While
            Next
            ' MsgBox returns 6 for the Yes button. Any other answer keeps all rows.
            flk = MsgBox("点击确定，删除清单，只保留分别。请根据需要选择", MsgBoxStyle.YesNo, "系统提示")
            If flk = 6 Then
                ' Walks from the bottom up, so deleting a row never shifts a row still to be
                ' checked.
                i = .Rows - 1
                While i >= 1
                    ' Rows with an empty depth cell, such as rows the template already had, are
                    ' kept along with rows whose depth text is "2". Every other generated row is
                    ' deleted.
                    If .Cell(i, .Cols - 1).Text <> "" And .Cell(i, .Cols - 1).Text <> "2" Then '不等于分部
                        .Row(i).Delete()
                    End If
                    i = i - 1
                End While
            End If
            ' Drops the depth column. The row key column is now the last one, Cols - 1.
            .Cols = .Cols - 1
            For i = 1 To .Rows - 1 '行数循环
                ' n stops at Cols - 2, so the key column itself is never searched for "{HJ}".
                For n = 1 To .Cols - 2  '列数
                    Select Case .Cell(i, n).Text
                        Case "{HJ}"
                            ' col is reused as a GridM row index. The first GridM row whose column
                            ' 2 Tag equals this row's key supplies its column 17 text for the
                            ' "{HJ}" cell.
                            For col = 1 To FXMQD.GridM.Rows - 1
                                If FXMQD.GridM.Cell(col, 2).Tag = .Cell(i, .Cols - 1).Text Then
                                    .Cell(i, n).Text = FXMQD.GridM.Cell(col, 17).Text
                                    Exit For
                                End If
                            Next
                            AmountRow = 0
                            ' k is reused here as a column index. The range now reaches Cols - 2,
                            ' the last template column, because the depth column is gone.
                            For k = Nowcols To .Cols - 2
                                If k <> n Then AmountRow = AmountRow + .Cell(i, k).DoubleValue
                            Next
                            ' After this line the cells from Nowcols to Cols - 2, other than the
                            ' {HJ} cell, add up to the
                            ' GridM column 17 figure, because the whole gap is put into the
                            ' Nowcols cell. Example: column 17 holds 1000, the cells sum to 998
                            ' and the Nowcols cell holds 300, so it becomes 1000 - 998 + 300 =
                            ' 302. col still points at the matching GridM row because the search
                            ' loop left through Exit For.
                            .Cell(i, Nowcols).Text = FXMQD.GridM.Cell(col, 17).DoubleValue - AmountRow + .Cell(i, Nowcols).DoubleValue
                    End Select
                Next
            Next
            ' Drops the row key column, leaving only the template's own columns.
            .Cols = .Cols - 1
            ' Repainting resumes, and the grid is redrawn once with all totals and adjustments in
            ' place.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
End Class

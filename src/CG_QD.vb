' Fills the report template on FCGXT.Grid1 from the bill grid FXMQD.GridM. Each method finds the
' template row marked {XMMC} and clones it above itself once for each qualifying bill row,
' replacing placeholders with values scaled to the chosen amount unit. It then deletes the
' template row, fills summary placeholders anywhere on the sheet with the accumulated totals, and
' passes every cell through CGXTR. bjhzbcg reads one subtree at level le, while bjhzb0 reads the
' whole grid at level 2. Both share the class fields m, n, i, cf, pd, LSH and objNode as loop
' state, and m carries the template row from the scan into the insertion step.
Option Strict Off
Option Explicit On

Imports FlexCell.Grid

Partial Public Class CG_QD
    Private mb As Short '记录行位置
    ''' <summary>
    ''' Set True by the template scan when an {XMMC} cell is found, which also stops the outer row
    ''' loop so m keeps that row.
    ''' </summary>
    Private pd As Boolean = False '判断行是否插入
    ''' <summary>
    ''' Because each clone is inserted directly above the template, the template always sits at m +
    ''' LSH and the newest clone at m + LSH - 1.
    ''' </summary>
    Private LSH As Double = 0 '记录插入行的累加数
    Private dshdm As String
    Private ik As Short
    Private cf As Short
    Private DEZCBH() As String
    Private dezcbhsj As String
    ''' <summary>
    ''' Holds the node found for the row after ksrow, and its ChildrenCount bounds the GridM rows
    ''' that bjhzbcg reads.
    ''' </summary>
    Private objNode As Node
    ''' <summary>
    ''' These are fields rather than locals, so a later loop that reuses m or n overwrites the
    ''' position an earlier step left there.
    ''' </summary>
    Private i, j, k, l, m, n, ic As Short

    '复制汇总表内容至报表主页
    Public Sub bjhzbcg(ByVal ksrow As Short, ByRef le As Short)
        ' A failing statement is skipped and the later steps still run, so the sheet can be left
        ' partly filled instead of an exception reaching the caller.
        On Error Resume Next '当代码运行时发生错误，控制转到下一语句继续执行，并且不改变过程的控制范围,不支持Try...Catch结构

        Dim t As Double
        Dim e As Short
        Dim a, b, f, o, r, s, z, x, y As Double '定义变量

        z = 0
        x = 0

        r = 0
        o = 0
        s = 0

        FCGXT.Grid1.AutoRedraw = False '暂停表格刷新

        pd = False '让判断行插入标志为“否”

        ' Finds the first {XMMC} cell, whose row is the template to clone; if none exists pd stays
        ' False and the finished For loop leaves m equal to Rows.
        For m = 1 To FCGXT.Grid1.Rows - 1 '限制行数循环范围
            For n = 1 To FCGXT.Grid1.Cols - 1 '限制列数循环范围
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then

                    pd = True '判断行插入标志为“是”
                    Exit For
                End If
            Next n
            If pd = True Then Exit For
        Next m


        LSH = 0 '设置CG_QD数变量LSH=0

        ' t converts the yuan amounts in GridM into the selected unit; any other text leaves t at
        ' 0.
        Select Case FCGXT.ComboBox8.Text '选择金额单位中的所选内容
            Case Is = "元"
                t = 1 '使t等于1
            Case Is = "万元"
                t = 10000 '使t等于10000
        End Select

        With FXMQD.GridM '将表格赋给变量
            objNode = m_Root.FindNode(ksrow + 1)
            ' Reads the node's row plus ChildrenCount following rows, treating the children as the
            ' rows directly after ksrow.
            For e = ksrow To ksrow + objNode.ChildrenCount
                FCGXT.Grid1.AutoRedraw = False
                ' And binds tighter than Or, so a row qualifies when it is not 暂列金额 and either its
                ' column-5 tag equals le or its column-32 tag is "True".
                If Val(.Cell(e, 5).Tag) = le And .Cell(e, 23).Text <> "暂列金额" Or .Cell(e, 32).Tag = "True" And .Cell(e, 23).Text <> "暂列金额" Then '条件判断
                    Dim jcsz As Short
                    ' jcsz marks rows flagged in column 32; each placeholder cell filled for them
                    ' is then shrunk by two font points.
                    If .Cell(e, 32).Tag = "True" Then
                        jcsz = 1
                    Else
                        jcsz = 0
                    End If

                    LSH = LSH + 1 '使变量LSH自加1
                    ' With the template at row 5, the first pass inserts at 5 and pushes the
                    ' template to 6; the second inserts at 6 and pushes it to 7, so the clones
                    ' stay in bill order above the template.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1) '插入一行表格内容


                    ' Copying the template row into the new row gives the clone the placeholders
                    ' and formatting that the Select below replaces.
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData() '复制表格内容


                    For cf = 1 To 2 '使变量cf在1至2之间循环
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData() '将复制的表格内容粘贴
                    Next cf
                    For n = 1 To FCGXT.Grid1.Cols - 1 '限定列的循环范围
                        ' Dispatches on the placeholder text the clone copied from the template;
                        ' cells with any other text stay as copied.
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text '定义条件选择内容
                            Case Is = "{XH}" '条件为子目序号
                                If .Cell(e, 3).Text = "*" Then '如果子目序号为“*”，则清空
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(e, 3).Text

                                End If
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If

                            Case Is = "{XMMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(e, 6).Text
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If

                            Case Is = "{JE}"

                                ' The formatted string is converted back into the Double b, so
                                ' totals add rounded values; for example 12345 + 5000 yuan in 万元
                                ' with 2 decimals gives 1.7345, shown and summed as 1.73.
                                b = FormatNumber(((.Cell(e, 17).DoubleValue + .Cell(e, 18).DoubleValue) / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse) '实现表格数据保留整数或小数点后几位，将结果赋给变量b


                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = b '将变量b赋给表格对应的单元格
                                ' Only rows at level le feed the totals, so a row admitted through
                                ' the column-32 flag alone is shown but not summed; with Option
                                ' Strict Off the tag text is compared as a number.
                                If .Cell(e, 5).Tag = le Then
                                    r = r + b
                                End If
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If

                            Case Is = "{JAJE}"

                                a = FormatNumber((.Cell(e, 17).DoubleValue / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse) '将数值保留小数点后几位

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = a
                                If .Cell(e, 5).Tag = le Then
                                    o = o + a
                                End If
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If
                            Case Is = "{SBJE}"

                                f = FormatNumber((.Cell(e, 18).DoubleValue / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse)

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = f
                                If .Cell(e, 5).Tag = le Then
                                    s = s + f
                                End If
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If
                            Case Is = "{BZ}" '条件为备注
                                Dim bz1 As String
                                ' For rows whose column-21 tag is "1", a positive bxxmcost is
                                ' appended to the remark as a yuan amount.
                                If bxxmcost > 0 And .Cell(e, 21).Tag = "1" Then
                                    bz1 = .Cell(e, 20).Text & "其中：备选项目" & bxxmcost & "元"
                                Else
                                    bz1 = .Cell(e, 20).Text
                                End If
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = bz1
                                If jcsz = 1 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize = FCGXT.Grid1.Cell(m + LSH - 1, n).FontSize - 2
                                End If

                        End Select
                    Next n '循环范围内取n值
                End If
            Next e
            ' A second pass over the same rows picks the provisional or reserve amount into z and
            ' the discount into x; each match overwrites the earlier one, and both stay in yuan.
            For i = ksrow To ksrow + objNode.ChildrenCount
                If Val(.Cell(i, 5).Tag) = le Then

                    If .Cell(i, 23).Text = "暂列金额" Or .Cell(i, 23).Text = "备用金" Then

                        z = .Cell(i, 17).DoubleValue
                    ElseIf .Cell(i, 23).Text = "优惠金额" Then

                        x = Math.Abs(.Cell(i, 17).DoubleValue)

                    End If

                End If
            Next

            ' The template is removed from m + LSH; with no qualifying rows LSH is 0 and row m
            ' itself is deleted.
            FCGXT.Grid1.Row(m + LSH).Delete() '删除主界面表格"模板"行
            ' r stays 0 when the template has no {JE} cell, so the total is then built from the
            ' part sums; for example o = 1.2 and s = 0.5 give y = 1.7.
            If r = 0 Then
                y = o + s
            Else
                y = r
            End If
            ' Scans the whole sheet, including cells outside the cloned rows, for summary
            ' placeholders; reusing m here discards the template row index.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case Is = "{JEDW}"

                            FCGXT.Grid1.Cell(m, n).Text = FCGXT.ComboBox8.Text '金额单位
                        Case Is = "{ZLJE}"

                            ' z is read from column 17 and written after division by t.
                            FCGXT.Grid1.Cell(m, n).Text = z / t
                        Case Is = "{TBZBJ}"

                            ' Here the bid total is rounded to the chosen decimals. bjhzb0 writes it
                            ' unformatted.
                            FCGXT.Grid1.Cell(m, n).Text = FormatNumber(y, FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse) '投标合计
                        Case Is = "{JATBZBJ}"

                            FCGXT.Grid1.Cell(m, n).Text = o '投标合计

                        Case Is = "{SBTBZBJ}"

                            FCGXT.Grid1.Cell(m, n).Text = s '投标合计

                        Case Is = "{TBZBJDX}" '投标合计大写
                            ' The totals are in the selected unit, so multiplying by t hands yuan
                            ' to CLDX.DaXie; y = 1.73 in 万元 passes 17300.
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(y * t)
                        Case Is = "{JATBZBJDX}" '投标合计大写
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(o * t)
                        Case Is = "{SBTBZBJDX}" '投标合计大写
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(s * t)
                        Case Is = "{TBRHJ}" '投标比暂列增加

                            ' y is in the selected unit, so z from column 17 is divided by t too.
                            FCGXT.Grid1.Cell(m, n).Text = y - z / t

                        Case Is = "{ZHYHL}" '综合优惠率

                            ' The rate uses the ksrow row's yuan totals with the provisional
                            ' amount removed and the discount added back; totals of 95000 + 0, z =
                            ' 5000 and x = 10000 give 10000 / 100000, shown as 10.00%.
                            FCGXT.Grid1.Cell(m, n).Text = FormatNumber(x / (.Cell(ksrow, 17).DoubleValue + .Cell(ksrow, 18).DoubleValue - z + x) * 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                    End Select
                Next
            Next m
        End With

        ' Runs only after every placeholder is replaced, writing each cell's text back through
        ' CGXTR.
        For m = 1 To FCGXT.Grid1.Rows - 1 '新建循环，从第1至行数减去1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next

        ' Redraw was held off through all the inserts and edits, so the finished sheet is drawn
        ' once here.
        FCGXT.Grid1.AutoRedraw = True '启动表格刷新

        FCGXT.Grid1.Refresh()

    End Sub

    ''' <summary>
    ''' Performs the same fill as bjhzbcg over all GridM rows with the level fixed at 2, and it
    ''' applies no font shrinking and no bxxmcost remark; ksrow only feeds FindNode, and le is not
    ''' read.
    ''' </summary>
    Public Sub bjhzb0(ByVal ksrow As Short, ByRef le As Short)
        On Error Resume Next '当代码运行时发生错误，控制转到下一语句继续执行，并且不改变过程的控制范围,不支持Try...Catch结构

        Dim t As Double
        Dim e As Short

        Dim a, b, f, o, r, s, z, x, y As Double '定义变量

        z = 0
        x = 0

        r = 0
        o = 0
        s = 0


        FCGXT.Grid1.AutoRedraw = False '暂停表格刷新

        pd = False '让判断行插入标志为“否”

        For m = 1 To FCGXT.Grid1.Rows - 1 '限制行数循环范围
            For n = 1 To FCGXT.Grid1.Cols - 1 '限制列数循环范围
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then

                    pd = True '判断行插入标志为“是”
                    Exit For
                End If
            Next n
            If pd = True Then Exit For
        Next m


        LSH = 0 '设置CG_QD数变量LSH=0

        Select Case FCGXT.ComboBox8.Text '选择金额单位中的所选内容
            Case Is = "元"
                t = 1 '使t等于1
            Case Is = "万元"
                t = 10000 '使t等于10000
        End Select

        With FXMQD.GridM '将表格赋给变量
            objNode = m_Root.FindNode(ksrow + 1)
            ' Starts at GridM row 2 and covers every row, so no subtree limits what gets cloned.
            For e = 2 To .Rows - 1
                FCGXT.Grid1.AutoRedraw = False
                ' A row qualifies when it is not 暂列金额 and either its level tag is 2 or its
                ' column-32 tag is "True".
                If Val(.Cell(e, 5).Tag) = 2 And .Cell(e, 23).Text <> "暂列金额" Or .Cell(e, 32).Tag = "True" And .Cell(e, 23).Text <> "暂列金额" Then '条件判断


                    LSH = LSH + 1 '使变量LSH自加1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1) '插入一行表格内容


                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData() '复制表格内容


                    For cf = 1 To 2 '使变量cf在1至2之间循环
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData() '将复制的表格内容粘贴
                    Next cf
                    For n = 1 To FCGXT.Grid1.Cols - 1 '限定列的循环范围
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text '定义条件选择内容
                            Case Is = "{XH}" '条件为子目序号
                                If .Cell(e, 3).Text = "*" Then '如果子目序号为“*”，则清空
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(e, 3).Text

                                End If
                            Case Is = "{XMMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(e, 6).Text

                            Case Is = "{JE}"

                                b = FormatNumber(((.Cell(e, 17).DoubleValue + .Cell(e, 18).DoubleValue) / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse) '实现表格数据保留整数或小数点后几位，将结果赋给变量b


                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = b '将变量b赋给表格对应的单元格
                                ' Only level-2 rows add to the totals, so a row present through
                                ' the column-32 flag alone is listed but not summed.
                                If .Cell(e, 5).Tag = 2 Then
                                    r = r + b
                                End If

                            Case Is = "{JAJE}"

                                a = FormatNumber((.Cell(e, 17).DoubleValue / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse) '将数值保留小数点后几位

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = a
                                If .Cell(e, 5).Tag = 2 Then
                                    o = o + a
                                End If
                            Case Is = "{SBJE}"

                                f = FormatNumber((.Cell(e, 18).DoubleValue / t), FCGXT.NumericUpDown3.Value, vbTrue, vbFalse, vbFalse)

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = f
                                If .Cell(e, 5).Tag = 2 Then
                                    s = s + f
                                End If
                            Case Is = "{BZ}" '条件为备注

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(e, 20).Text

                        End Select
                    Next n '循环范围内取n值
                End If
            Next e
            ' This pass starts at row 1 and the last matching row wins for z and for x, which stay
            ' in yuan.
            For i = 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) = 2 Then

                    If .Cell(i, 23).Text = "暂列金额" Or .Cell(i, 23).Text = "备用金" Then

                        z = .Cell(i, 17).DoubleValue
                    ElseIf .Cell(i, 23).Text = "优惠金额" Then

                        x = Math.Abs(.Cell(i, 17).DoubleValue)

                    End If

                End If
            Next

            ' Deletes the template now at m + LSH, or row m itself when nothing was cloned.
            FCGXT.Grid1.Row(m + LSH).Delete() '删除主界面表格"模板"行
            If r = 0 Then
                y = o + s
            Else
                y = r
            End If

            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case Is = "{JEDW}"

                            FCGXT.Grid1.Cell(m, n).Text = FCGXT.ComboBox8.Text '金额单位
                        Case Is = "{ZLJE}"

                            FCGXT.Grid1.Cell(m, n).Text = z / t
                        Case Is = "{TBZBJ}"

                            FCGXT.Grid1.Cell(m, n).Text = y '投标合计
                        Case Is = "{JATBZBJ}"

                            FCGXT.Grid1.Cell(m, n).Text = o '投标合计

                        Case Is = "{SBTBZBJ}"

                            FCGXT.Grid1.Cell(m, n).Text = s '投标合计
                        Case Is = "{TBZBJDX}" '投标合计大写
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(y * t)
                        Case Is = "{JATBZBJDX}" '投标合计大写
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(o * t)
                        Case Is = "{SBTBZBJDX}" '投标合计大写
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(s * t)
                        Case Is = "{TBRHJ}" '投标比暂列增加

                            FCGXT.Grid1.Cell(m, n).Text = y - z / t

                        Case Is = "{ZHYHL}" '综合优惠率

                            ' The discount rate is based on the yuan totals in GridM row 1 rather
                            ' than a subtree row.
                            FCGXT.Grid1.Cell(m, n).Text = FormatNumber(x / (.Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue - z + x) * 100, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"

                    End Select
                Next
            Next m
        End With

        For m = 1 To FCGXT.Grid1.Rows - 1 '新建循环，从第1至行数减去1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next

        FCGXT.Grid1.AutoRedraw = True '启动表格刷新

        FCGXT.Grid1.Refresh()
    End Sub
End Class

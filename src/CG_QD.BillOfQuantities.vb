' Expands a print template held in FCGXT.Grid1 into a bill listing built from the rows of
' FXMQD.GridM that belong to the node after row kr. The template row, found by its "{QDXH}" cell,
' is copied once for each qualifying item. The "{...}" placeholders in each copy are then replaced
' with that item's column values. Afterwards the template row is deleted, summary placeholders are
' filled from row kr, and recorded page breaks are applied. Every cell then passes through CGXTR.
' Several working variables (pd, m, n, k, LSH, objNode, ik) are not declared in this method, so
' their values persist outside it.
Option Strict Off
Option Explicit On
Imports FlexCell

Partial Public Class CG_QD
    Public Sub scqd(ByVal kr As Short)
        '清单列扩展,用户自己设定的一些数据安装到此列就在清单中显示
        'kr是第几层
        On Error Resume Next
        Dim ARR2(), HPageBreaks As String
        HPageBreaks = ""
        FrmMAIN.ToolStripProgressBar1.Visible = True
        freshDeIndex()
        Dim col As Short
        Dim isAdd As Boolean
        Dim sgscz As String
        Dim GridM As Grid = FXMQD.GridM
        FrmMAIN.ToolStripProgressBar1.Visible = True
        Dim hz As Short
        ' Redraw stays off while rows are inserted and filled, and is switched back on with a
        ' Refresh at the end.
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        ' After this search, m is the template row and hz is its height. hz later serves as the
        ' minimum height for rows whose text is auto-fitted.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{QDXH}" Then
                    hz = FCGXT.Grid1.Row(m).Height
                    pd = True
                    Exit For
                End If
            Next
            If pd Then Exit For
        Next
        ' k is used only as the denominator of the progress bar. For example, ik = 50 with k = 200
        ' shows Int(0.25 * 100) = 25.
        k = GridM.Rows - 1
        LSH = 0
        objNode = m_Root.FindNode(kr + 1)
        ' Items are taken as the ChildrenCount rows that follow kr in GridM.
        For ik = kr + 1 To kr + objNode.ChildrenCount
            isAdd = False
            FrmMAIN.ToolStripProgressBar1.Value = Int(ik / k * 100)
            '设置一个返回值给欲插入列的空行所属行
            Dim gscz As String
            gscz = ""
            ' With CheckBox20 on, a row qualifies if it is a subtotal row ("小计行"), or if column 3
            ' or 5 is non-empty, column 3 does not start with "#", and DEMC rejects column 23. And
            ' binds tighter than Or, so subtotal rows always qualify.
            If FrmMAIN.CheckBox20.Checked Then
                If GridM.Cell(ik, 3).Text & GridM.Cell(ik, 5).Text <> "" And Left(GridM.Cell(ik, 3).Text, 1) <> "#" And Not DEMC(GridM.Cell(ik, 23).Text) _
                    Or GridM.Cell(ik, 23).Text = "小计行" Then
                    isAdd = True
                    If GridM.Cell(ik, 23).Text = "小计行" Then
                        ' gscz packs GridM columns 3..23 as fields 0..20, then column 42, column
                        ' 33 and the Tag of column 17 as fields 21, 22 and 23. For example, field
                        ' 12 is column 15 and field 17 is column 20. All four assembly loops
                        ' produce the same layout.
                        For col = 3 To 23
                            If col = 3 Then
                                gscz = GridM.Cell(ik, col).Text
                            Else
                                gscz += "┊" & GridM.Cell(ik, col).Text
                            End If
                        Next
                        gscz += "┊" & GridM.Cell(ik, 42).Text & "┊" & GridM.Cell(ik, 33).Text & "┊" & GridM.Cell(ik, 17).Tag
                    Else
                        For col = 3 To 23
                            If col = 3 Then
                                gscz = GridM.Cell(ik, col).Text
                            Else
                                gscz += "┊" & GridM.Cell(ik, col).Text
                            End If
                        Next
                        gscz += "┊" & GridM.Cell(ik, 42).Text & "┊" & GridM.Cell(ik, 33).Text & "┊" & GridM.Cell(ik, 17).Tag
                    End If
                End If
            Else
                If Not DEMC(GridM.Cell(ik, 23).Text) Then
                    For col = 3 To 23
                        If col = 3 Then
                            gscz = GridM.Cell(ik, col).Text
                        Else
                            gscz += "┊" & GridM.Cell(ik, col).Text
                        End If
                    Next
                    gscz += "┊" & GridM.Cell(ik, 42).Text & "┊" & GridM.Cell(ik, 33).Text & "┊" & GridM.Cell(ik, 17).Tag
                    isAdd = True
                ElseIf GridM.Cell(ik, 23).Text = "小计行" Then
                    For col = 3 To 23
                        If col = 3 Then
                            gscz = GridM.Cell(ik, col).Text
                        Else
                            gscz += "┊" & GridM.Cell(ik, col).Text
                        End If
                    Next
                    gscz += "┊" & GridM.Cell(ik, 42).Text & "┊" & GridM.Cell(ik, 33).Text & "┊" & GridM.Cell(ik, 17).Tag
                End If
            End If
            ' The break position is m + LSH before any insert for this item, which is the row this
            ' item's copy will occupy.
            If GridM.Cell(ik, 30).Tag = "True" Then
                If HPageBreaks = "" Then
                    HPageBreaks = CStr(m + LSH)
                Else
                    HPageBreaks = HPageBreaks & "," & CStr(m + LSH)
                End If
            End If
            If isAdd = True Then
                ' LSH counts the rows inserted so far. Each insert goes above the template, so the
                ' template moves down to m + LSH and the new row is m + LSH - 1. For example, with
                ' the template at row 5, the first item goes in row 5 and the template moves to 6.
                LSH = LSH + 1 '统计是否增行
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                ' The template row, placeholders included, is copied into the new row. The Select
                ' below then recognises each cell by its placeholder text and overwrites it.
                FCGXT.Grid1.Range((m + LSH), 1, (m + LSH), FCGXT.Grid1.Cols - 1).CopyData() '复制格式
                For cf = 1 To 2
                    FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                Next
                Dim gscz1() As String '定额列的附加数据
                gscz1 = gscz.Split("┊"c)
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        Case "{QDXH}" '序号
                            ' A "*" sequence value is printed as an empty cell.
                            If gscz1(0) = "*" Then
                                gscz1(0) = ""
                            End If
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(0)
                        Case "{QDBM}" '代码
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(2)
                        Case "{QDMC}" '名称
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(3)
                            ' The name can wrap, so the row is auto-fitted and then kept no
                            ' shorter than the template row.
                            FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                            If FCGXT.Grid1.Row(m + LSH - 1).Height < hz Then FCGXT.Grid1.Row(m + LSH - 1).Height = hz
                        Case "{XMTZ}" '项目特征
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(6)
                        Case "{QDZH}" '汇总公式
                            If RJDQ = "安吉" Or FrmMAIN.CheckBox13.Checked = True Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = GetCom_Formula_HZAJ((ik))
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = GetCom_Formula((ik))
                            End If
                        Case "{QDDW}" '单位
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(7)
                        Case "{QDGCL}" '工程量
                            ' Quantity text has its curly braces removed. The totals below have
                            ' their square brackets removed.
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(9).Replace("{", "").Replace("}", "")
                        Case "{QDDJ}" '单价全价
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(12)
                        Case "{QDDJZDJ}" '单价暂定价
                            ' The provisional-price columns are filled only for rows whose column
                            ' 23 is "暂定价项目" or "备用金". The equipment unit-price variant accepts
                            ' only the first of these.
                            If FXMQD.GridM.Cell(ik, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(ik, 23).Text = "备用金" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(12)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{SBDJ}" '设备单价
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(13)
                        Case "{SBDJZDJ}" '设备单价暂定价
                            If FXMQD.GridM.Cell(ik, 23).Text = "暂定价项目" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(13)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{DJZHDJ}" '单价汇总单价=建安+设备
                            ' When the equipment price is non-zero, both prices are shown on two
                            ' lines and the row is re-fitted. Otherwise only the construction
                            ' price is shown.
                            If Val(gscz1(13)) <> 0 Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "建安单价：" & gscz1(12) & vbCr & "设备单价：" & gscz1(13)
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < hz Then FCGXT.Grid1.Row(m + LSH - 1).Height = hz
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(12)
                            End If
                        Case "{QDHJ}" '全价合价
                            ' When column 16's Tag is "True" and FCGXT.CheckBox5 is ticked, the
                            ' total cells are left blank.
                            If GridM.Cell(ik, 16).Tag = "True" And FCGXT.CheckBox5.Checked Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(14).Replace("[", "").Replace("]", "")
                            End If
                        Case "{QDHJZDJ}" '暂定价合价
                            If FXMQD.GridM.Cell(ik, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(ik, 23).Text = "备用金" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(14)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{SBHJ}" '设备合价
                            If GridM.Cell(ik, 16).Tag = "True" And FCGXT.CheckBox5.Checked Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(15).Replace("[", "").Replace("]", "")
                            End If
                        Case "{SBHJZDJ}" '设备合价暂定价
                            If FXMQD.GridM.Cell(ik, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(ik, 23).Text = "备用金" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(15)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{JSTKBM}" '基石条款编码
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(16)
                        Case "{QDBZ}" '备注
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(17)
                            If gscz1(17) <> "" Then
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                ' A non-empty remark forces a row height of at least 32,
                                ' independent of hz.
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < 32 Then FCGXT.Grid1.Row(m + LSH - 1).Height = 32
                            End If
                        Case "{DELB}" '定额类别
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(20)
                        Case "{DEBH}" '定额编号
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(2)
                        Case "{DELBBH}" '定额类别(编号)
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(20) & gscz1(2)
                        Case "{DJBTBBS}" '定价不调标标识
                            ' Field 21 (GridM column 42) equal to "1" is shown as "*". Any other
                            ' value gives an empty cell.
                            If gscz1(21) = "1" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "*"
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{DEZC}" '定额子目编号
                            dezcbhsj = "" '把它设为空
                            ' Column 33 is split on commas and element 0 is dropped. The rest are
                            ' joined with "+", so "a,b,c" becomes "b+c", and a value without a
                            ' comma gives an empty cell.
                            DEZCBH = gscz1(22).Split(","c)
                            For kz As Integer = 1 To DEZCBH.Length - 1
                                If kz = 1 Then
                                    dezcbhsj = DEZCBH(kz)
                                Else
                                    dezcbhsj = dezcbhsj & "+" & DEZCBH(kz)
                                End If
                            Next
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dezcbhsj
                        Case "{XJ_ZG}" '限价最高
                            If gscz1(23) <> "" Then
                                ' Field 23 (the Tag of column 17) holds the limits as "max,min".
                                ' The first part goes to "{XJ_ZG}" and the second to "{XJ_ZD}".
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(23).Split(","c).GetValue(0)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{XJ_ZD}" '限价最低
                            If gscz1(23) <> "" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = gscz1(23).Split(","c).GetValue(1)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Case "{XJBZ}" '限价备注
                            If gscz1(23) <> "" Then
                                sgscz = ""
                                ' Only limits whose Val is above zero are written. For example,
                                ' "120,80" gives the maximum line, a line feed and the minimum
                                ' line, while "120,0" gives only the maximum line.
                                If Val(gscz1(23).Split(","c).GetValue(0)) > 0 Then
                                    sgscz = "最高限价：" & Val(gscz1(23).Split(","c).GetValue(0)) & "元"
                                End If
                                If Val(gscz1(23).Split(","c).GetValue(1)) > 0 Then
                                    sgscz += vbLf & "最低限价：" & Val(gscz1(23).Split(","c).GetValue(1)) & "元"
                                End If
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = sgscz
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                    End Select
                Next
            End If
        Next
        ' After the loop the template row sits at m + LSH, just below the last inserted row. It is
        ' removed here, so 3 inserts from row 5 delete row 8.
        FCGXT.Grid1.Row(m + LSH).Delete()
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                Select Case FCGXT.Grid1.Cell(m, n).Text
                    Case "{ZJ}" '直接费+间接费
                        ' "{ZJ}" receives the numeric sum of columns 17 and 18 of the parent row
                        ' kr. "{ZJ_JA}" and "{ZJ_SB}" receive those two cells' text separately.
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(kr, 17).DoubleValue + FXMQD.GridM.Cell(kr, 18).DoubleValue
                    Case "{ZJ_JA}" '直接费+间接费建安
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(kr, 17).Text
                    Case "{ZJ_SB}" '直接费+间接费设备
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(kr, 18).Text
                End Select
            Next
        Next
        ' Only this local reference is cleared. FXMQD.GridM itself is not affected.
        GridM = Nothing
        ' When no row was flagged, the split yields one empty entry. CInt on that entry raises an
        ' error, which the handler skips, so no break is added.
        ARR2 = HPageBreaks.Split(","c)
        For m = 0 To ARR2.Length - 1
            FCGXT.Grid1.HPageBreaks.Add(CInt(ARR2(m)))
        Next
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' CGXTR runs over every cell's final text, including template cells outside the
                ' inserted rows.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
        FrmMAIN.ToolStripProgressBar1.Visible = False
    End Sub


End Class

' Computes derived values in the bill-of-quantities grid (FXMQD.GridM) and pushes rolled-up
' resource usage into the material, machinery and concrete grids. Grid row r maps to tree node
' m_Root.FindNode(r + 1), and a node's AbsIndex - 1 maps back to its grid row, so parent and child
' rows are reached through m_Root. Level totals are built bottom-up, deepest level first, so each
' parent sums totals its children already hold. SUMA and SUMB are shared accumulators that jjj,
' Jszj432 and Jszj each reset before use. Every routine runs under On Error Resume Next, so a
' failing statement is skipped and the loop goes on.
Option Strict Off
Option Explicit On
Imports ADODB.DataTypeEnum
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports FlexCell.Constants

Partial Public Class CXJS

    ''' <summary>
    ''' Evaluates per-row quantity formulas and writes the rounded result into column 12; LX picks
    ''' the grid ("XMQD" or "JCDJ"), and any other value does nothing.
    ''' </summary>
    Public Sub gclexcel(ByRef LX As String)
        On Error Resume Next

        Dim str As String = ""
        Dim secnum As Double, temp As Double, srt As Double

        Select Case LX
            Case "XMQD"
                With FXMQD.GridM
                    For m = 1 To .Rows - 1                '遍历清单表所有单元格
                        secnum = 0
                        temp = 0
                        '修改代码2008年5月28日
                        If .Cell(m, 38).Text = "" Then
                            ' The "┊┊" placeholder makes the splits below yield elements, so
                            ' splitCell(0) exists and its empty text skips the row.
                            .Cell(m, 38).Text = "┊┊"
                        End If
                        Dim splitCell() As String
                        splitCell = .Cell(m, 38).Text.Split("┊")

                        Dim splitstr() As String
                        ' Column 38 part 0 has the form "expression┆decimals". Before evaluation,
                        ' named totals become their current values, and Q becomes the column 12
                        ' quantity of this row's parent node.
                        splitstr = splitCell(0).Split("┆")
                        '修改代码
                        If splitstr(0) <> "" Then
                            '把变量代入到RPN
                            str = splitstr(0).Trim.Replace("RGF", SZJ_RG).Replace("CLF", SZJ_CL).Replace("JXF", SZJ_JX).Replace("Q", CStr(.Cell(m_Root.FindNode(m + 1).Parent.AbsIndex - 1, 12).DoubleValue))
                            str = str.Replace("Y2SSFBHJ", Y2SSFBHJ)
                            str = str.Replace("YZSFBHJ", YZSFBHJ).Replace("SBFHJ", SBFHJ).Replace("LSGCJS", LSGCJS).Replace("JZGCHJ", ZJ_JZGC)
                            str = str.Replace("江山其他临时工程", BELBENIX_LS)
                            '判断是哪种计算模式
                            If splitstr(0) = "JDJS" Then
                                ' JDJS mode applies only when the whole expression is exactly
                                ' "JDJS"; its value comes from JDJSJS for this row.
                                srt = JDJSJS(m)
                                str = str.Replace("JDJS", srt)
                            End If
                            ' The substituted expression passes through WZFZ, then EXCEL, and
                            ' SimpleRPN evaluates the result.
                            secnum = SimpleRPN.ComputeRPN(EXCEL(WZFZ(str)))

                            '将运算结果传入数量
                            Dim dec As Short
                            ' Val of an empty or non-numeric decimals part gives 0, so the
                            ' quantity is rounded to a whole number. For example, "10/3┆2" writes
                            ' 3.33.
                            dec = Val(splitstr(1))
                            temp = FormatNumber(secnum, dec)
                            .Cell(m, 12).Text = temp
                        End If
                    Next
                End With
            ' Same formula layout on the FJCDJ grid, but with no variable substitution and with
            ' EXCEL_JCDJ as the converter.
            Case "JCDJ"
                With FJCDJ.GridM
                    For m = 1 To .Rows - 1            '遍历清单表所有单元格
                        If .Cell(m, 38).Text = "" Then
                            .Cell(m, 38).Text = "┊┊"
                        End If
                        Dim splitCell() As String
                        splitCell = .Cell(m, 38).Text.Split("┊")

                        Dim splitstr() As String
                        splitstr = splitCell(0).Split("┆")
                        If splitstr(0) <> "" Then
                            secnum = 0
                            secnum = SimpleRPN.ComputeRPN(EXCEL_JCDJ(WZFZ(splitstr(0))))
                            Dim dec As Short
                            dec = Val(splitstr(1))
                            temp = FormatNumber(secnum, dec)
                            .Cell(m, 12).Text = temp
                        End If
                    Next
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Recomputes reference-base rows and rolls columns 9 and 10 up to parent rows, one branch
    ''' under the root item at a time.
    ''' </summary>
    Public Sub jjj()
        On Error Resume Next

        Dim code1 As Node, i1 As Short, j1 As Short, K2 As Short, m1 As Short, n1 As Short
        Dim data As Double
        Dim m2 As Short
        ' Node 2 is grid row 1; its direct children are the top-level branches processed one by
        ' one.
        code1 = m_Root.FindNode(2)
        With FXMQD.GridM
            .AutoRedraw = False
            For j1 = 1 To code1.Nodes.Count
                m1 = les(code1.Nodes(j1).AbsIndex - 1)
                ' Levels run from the deepest one that les reports down to 2. Every row at a
                ' deeper level is therefore totalled before its parent sums it.
                For i1 = m1 To 2 Step -1
                    ' The scan covers the branch row itself plus ChildrenCount following rows, and
                    ' only rows whose column 29 level equals i1 are handled in this pass.
                    For K2 = code1.Nodes(j1).AbsIndex - 1 To code1.Nodes(j1).AbsIndex - 1 + code1.Nodes(j1).ChildrenCount
                        If .Cell(K2, 29).Text = i1 Then
                            If .Cell(K2, 15).Text = "引用基数" Then
                                data = 0
                                Dim arrdata()
                                Dim arrdata1()
                                ' Column 27 holds "prefix-id1-id2...,flag". For example,
                                ' "0-A1-B2,1" gives ids A1 and B2, index 0 is skipped, and flag
                                ' "1" adds column 10 to column 9 for each matched row.
                                arrdata = Split(.Cell(K2, 27).Text, ",")
                                arrdata1 = Split(arrdata(0), "-")
                                If arrdata(1) = "1" Then
                                    For n1 = 1 To arrdata1.Length - 1
                                        If arrdata1(n1) = "" Then Exit For
                                        For l = 1 To .Rows - 1
                                            ' Only the first row whose column 25 equals the id
                                            ' counts; an id with no matching row adds nothing.
                                            If .Cell(l, 25).Text = arrdata1(n1) Then
                                                data = data + .Cell(l, 9).DoubleValue + .Cell(l, 10).DoubleValue
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    ' The base becomes the quantity in column 6, and column 9 =
                                    ' column 6 × column 7, rounded to the digits set in
                                    ' DomainUpDown4.
                                    .Cell(K2, 6).Text = data
                                    .Cell(K2, 9).Text = FormatNumber(.Cell(K2, 6).DoubleValue * .Cell(K2, 7).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                                ElseIf .Cell(K2, 15).Text = "引用单价" Then
                                    JSYYDJ()
                                Else
                                    For n1 = 1 To arrdata1.Length - 1
                                        If arrdata1(n1) = "" Then Exit For
                                        For l = 1 To .Rows - 1
                                            If .Cell(l, 25).Text = arrdata1(n1) Then
                                                data = data + .Cell(l, 9).DoubleValue
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    .Cell(K2, 6).Text = data
                                    .Cell(K2, 9).Text = FormatNumber(.Cell(K2, 6).DoubleValue * .Cell(K2, 7).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                                End If
                            Else
                                ' A row with no quantity in column 6 is a heading, so its columns
                                ' 9 and 10 become the sums of its direct children.
                                If .Cell(K2, 6).Text = "" Then
                                    SUMA = 0
                                    SUMB = 0
                                    For l = 1 To m_Root.FindNode(K2 + 1).Nodes.Count
                                        SUMA = SUMA + .Cell(m_Root.FindNode(K2 + 1).Nodes(l).AbsIndex - 1, 9).DoubleValue
                                        SUMB = SUMB + .Cell(m_Root.FindNode(K2 + 1).Nodes(l).AbsIndex - 1, 10).DoubleValue
                                    Next
                                    .Cell(K2, 9).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                                    .Cell(K2, 10).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                                End If
                            End If
                            ' After each handled row, its parent row is re-totalled from all of
                            ' the parent's direct children, unless the parent has its own
                            ' quantity.
                            m2 = m_Root.FindNode(K2 + 1).Parent.AbsIndex - 1
                            SUMA = 0
                            SUMB = 0
                            If .Cell(m2, 6).Text = "" Then
                                For l = 1 To m_Root.FindNode(K2 + 1).Parent.Nodes.Count
                                    SUMA = SUMA + .Cell(m_Root.FindNode(m2 + 1).Nodes(l).AbsIndex - 1, 9).DoubleValue
                                    SUMB = SUMB + .Cell(m_Root.FindNode(m2 + 1).Nodes(l).AbsIndex - 1, 10).DoubleValue
                                Next
                                .Cell(m2, 9).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                                .Cell(m2, 10).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next
                Next
            Next
            ' Redraw is held off during the nested loops and restored here, so the grid repaints
            ' once.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Copies the unit price of a referenced row into every "引用单价" row, then recomputes that row's
    ''' amount.
    ''' </summary>
    Public Sub JSYYDJ()
        On Error Resume Next

        Dim i As Short
        Dim sourceFound As Boolean
        With FXMQD.GridM
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                If .Cell(i, 23).Text = "引用单价" Then
                    sourceFound = False
                    For l = 1 To .Rows - 1
                        ' The source row is the first row whose column 2 tag equals this row's
                        ' column 15 tag.
                        If .Cell(l, 2).Tag = .Cell(i, 15).Tag Then
                            sourceFound = True
                            ' A source that is itself a reference is still copied, but the user is
                            ' warned to re-pick it, because its price may be stale.
                            If .Cell(l, 23).Text = "引用单价" Then
                                MsgBox("第" & i & "清单，引用了" & l & "行清单，但是该清单现在已经变成引用单价项目，请将" & i & "行清单重新引用源单价。")
                            End If
                            ' Column 17 = quantity (column 12) × the copied price, rounded to the
                            ' DomainUpDown4 digit count.
                            .Cell(i, 15).Text = .Cell(l, 15).Text
                            .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                            Exit For
                        End If
                    Next
                    ' When no row carries the tag, the price is left unchanged and the user is
                    ' only told that the source was deleted.
                    If Not sourceFound Then
                        MsgBox("第" & i & "行清单引用的源单价已经删除，请重新引用单价或套取定额。")
                    End If
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    '防止顶级章节层数超过4部分的重新汇总子目单价
    Public Sub Jszj432()
        ' Rebuilds columns 17 and 18 of heading rows for every level from TREELevel - 1 down to 2,
        ' so deeper headings are complete before shallower ones read them.
        On Error Resume Next
        Dim BG_Qd As FlexCell.Grid
        Dim nodes As Double

        BG_Qd = FXMQD.GridM
        ' 先求出所有子目单价:从顶级层的树枝往低层求
        For k = TREELevel - 1 To 2 Step -1
            For i = 1 To BG_Qd.Rows - 1
                ' The column 5 tag holds the row's level. Only rows with zero quantity count as
                ' headings, and day-labour ("计日工项目") rows are left alone.
                If CDbl(BG_Qd.Cell(i, 5).Tag) = k And BG_Qd.Cell(i, 12).DoubleValue = 0 And Not (BG_Qd.Cell(i, 6).Tag = "计日工项目") Then
                    SUMA = 0
                    SUMB = 0
                    nodes = m_Root.FindNode(i + 1).ChildrenCount
                    If nodes > 0 Then
                        jbms = Val(BG_Qd.Cell(i, 5).Tag)
                        ' Rows are laid out in tree order, so the subtree is the run of rows after
                        ' i. For example, a level-3 row followed by rows at levels 4, 5, 4 and 3
                        ' sums the two level-4 rows and stops at the level-3 row.
                        For j = i + 1 To BG_Qd.Rows - 1
                            If Val(BG_Qd.Cell(j, 5).Tag) <= jbms Then Exit For
                            If Val(BG_Qd.Cell(j, 5).Tag) = jbms + 1 Then
                                SUMA = SUMA + BG_Qd.Cell(j, 17).DoubleValue
                                SUMB = SUMB + BG_Qd.Cell(j, 18).DoubleValue
                            End If
                        Next
                        BG_Qd.Cell(i, 17).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                        ' A zero column 18 total is shown blank rather than as 0.
                        If SUMB = 0 Then
                            BG_Qd.Cell(i, 18).Text = ""
                        Else
                            BG_Qd.Cell(i, 18).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Recomputes "引用基数" rows from the column 17 amounts of the referenced rows, then calls
    ''' jsyzsfbhj.
    ''' </summary>
    Public Sub JSJSDJ()
        On Error Resume Next
        Dim j As Short
        Dim data As Double
        Dim Objarr(), Objarr2()

        '计算基数
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 23).Text = "引用基数" Then
                    data = 0
                    ' The column 15 tag uses the same "prefix-id1-id2,flag" layout as column 27 in
                    ' jjj. Ids are matched against column 2 tags, and flag "1" also adds column
                    ' 18.
                    Objarr = Split(.Cell(i, 15).Tag, ",")
                    Objarr2 = Split(Objarr(0), "-")
                    If Objarr(1) = "1" Then
                        For j = 1 To Objarr2.Length - 1
                            If Objarr2(j) = "" Then Exit For
                            For l = 1 To .Rows - 1
                                If .Cell(l, 2).Tag = Objarr2(j) Then
                                    data = data + .Cell(l, 17).DoubleValue + .Cell(l, 18).DoubleValue
                                    Exit For
                                End If
                            Next
                        Next
                        ' The base becomes the quantity, and the amount becomes base × the column
                        ' 15 rate.
                        .Cell(i, 12).Text = data
                        .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                    Else
                        For j = 1 To Objarr2.Length - 1
                            If Objarr2(j) = "" Then Exit For
                            For l = 1 To .Rows - 1
                                If .Cell(l, 2).Tag = Objarr2(j) Then
                                    data = data + .Cell(l, 17).DoubleValue
                                    Exit For
                                End If
                            Next
                        Next
                        .Cell(i, 12).Text = data
                        .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                    End If

                End If
            Next

            ' jsyzsfbhj runs only after every base row has been updated.
            jsyzsfbhj()

        End With
    End Sub
    ''' <summary>
    ''' Sums the level-2 rows into row 1 and stores the grand total in ZBJCOST before calling
    ''' jsyzsfbhj.
    ''' </summary>
    Public Sub Jszj()
        On Error Resume Next
        Dim BG_Qd As FlexCell.Grid

        BG_Qd = FXMQD.GridM
        SUMA = 0
        SUMB = 0
        Dim syna As Double = 0
        For i = 1 To BG_Qd.Rows - 1
            ' Only level "2" rows are added; deeper rows already reach them through Jszj432 and
            ' would be counted twice.
            If BG_Qd.Cell(i, 5).Tag = "2" Then
                SUMA = SUMA + BG_Qd.Cell(i, 17).DoubleValue
                SUMB = SUMB + BG_Qd.Cell(i, 18).DoubleValue
                syna = syna + BG_Qd.Cell(i, 46).DoubleValue
            End If
        Next
        ' Row 1 is the whole-project line; as in Jszj432, a zero column 18 total is shown blank.
        BG_Qd.Cell(1, 17).Text = SUMA
        If SUMB = 0 Then
            BG_Qd.Cell(1, 18).Text = ""
        Else
            BG_Qd.Cell(1, 18).Text = SUMB
        End If
        BG_Qd.Cell(1, 46).Text = syna  '深埋与免赔合价
        ' ZBJCOST covers columns 17 and 18 only; the column 46 total is kept apart from it.
        ZBJCOST = SUMA + SUMB
        jsyzsfbhj()
    End Sub
    ''' <summary>
    ''' Pushes each positive usage in BG_SJCL into the matching library grid, with the category
    ''' chosen by DM.gljfl of the resource code in column 3.
    ''' </summary>
    Public Sub Gljxhl()
        '三材用量正负无穷大
        '改变二类费用
        On Error Resume Next
        With My.Forms.FrmMAIN.BG_SJCL
            For i = 1 To .Rows - 1
                ' Rows with zero or negative usage are skipped, so the target grid keeps whatever
                ' value it held before.
                If .Cell(i, 4).DoubleValue > 0 Then
                    Select Case DM.gljfl(.Cell(i, 3).Text)
                        ' The codes matched by this Case, 10, 20 to 23 and 50, go to FCLK.GRID1,
                        ' where the first row with the same code in column 1 receives the usage
                        ' rounded to 2 decimals in its "用量" column.
                        Case 10, 20, 21, 22, 23, 50  '材料
                            For j = 1 To FCLK.GRID1.Rows - 1
                                If FCLK.GRID1.Cell(j, 1).Text = .Cell(i, 3).Text Then
                                    '增加修改数据实时性
                                    '2008年4月7日
                                    FCLK.GRID1.Cell(j, GRID_COL("用量")).Text = Math.Round(.Cell(i, 4).DoubleValue, 2)
                                    ' A usage of infinity turns into the text "正无穷大" or "负无穷大",
                                    ' which is cleared so that no infinity stays in the material
                                    ' grid.
                                    If FCLK.GRID1.Cell(j, GRID_COL("用量")).Text = "正无穷大" Or FCLK.GRID1.Cell(j, GRID_COL("用量")).Text = "负无穷大" Then
                                        FCLK.GRID1.Cell(j, GRID_COL("用量")).Text = ""
                                        Exit For
                                    End If
                                    Exit For
                                End If
                            Next
                        ' Codes 30 to 33 go to column 15 of the first matching row of FJXK.GRID1,
                        ' with no check for infinity.
                        Case 30, 31, 32, 33 '机械
                            For j = 1 To FJXK.GRID1.Rows - 1
                                If FJXK.GRID1.Cell(j, 1).Text = .Cell(i, 3).Text Then
                                    FJXK.GRID1.Cell(j, 15).Text = Math.Round(.Cell(i, 4).DoubleValue, 2)
                                    Exit For
                                End If
                            Next
                        ' Codes 40 and 41 go to column 15 of FHNTK.BG_HNT; other codes update no
                        ' grid.
                        Case 40, 41  '混凝土
                            For j = 1 To FHNTK.BG_HNT.Rows - 1
                                If FHNTK.BG_HNT.Cell(j, 1).Text = .Cell(i, 3).Text Then
                                    FHNTK.BG_HNT.Cell(j, 15).Text = Math.Round(.Cell(i, 4).DoubleValue, 2)
                                    Exit For
                                End If
                            Next
                    End Select
                End If
            Next
        End With
    End Sub
End Class

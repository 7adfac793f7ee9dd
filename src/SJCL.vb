''' <summary>
''' Builds per-code quantity lists in FrmMAIN.BG_SJCL from the items of FXMQD.GridM and FJCDJ.GridM,
''' then rolls child fees up into the item grids. p runs the steps in a fixed order. DRSJ adds one
''' code/quantity row per use of a code, px removes duplicate codes, and px1 and px2 put them in
''' order. jszl1 totals the quantities per code, jsjxhl adds machine-table figures into placeholder
''' codes, djfx sums child fees onto their items, and QDxh numbers the items. Each BG_SJCL step
''' reads the columns the step before it wrote, so those calls cannot be reordered. The class fields
''' i, j, k, l and n are loop counters shared by several methods.
''' </summary>
Public Class sjcl
    '  定义加密变量
    Private NetDog As Dog = New Dog()

    Dim Rtn As Long
    Dim HardwareID(32) As Byte
    Dim address As Long
    Dim Length As Long = 8
    ''' <summary>
    ''' These are shared loop counters, since none of the methods that use them declares a local of
    ''' the same name. px1 uses i, j and k, jszl1 uses j and k, qddjfxb uses i, j, k and l, djfx
    ''' uses i and j, and DRSJ's mixture loop uses n. A call made from inside another method's loop
    ''' over one of these names would therefore overwrite its counter. Being Short, they overflow on
    ''' grids with more than 32767 rows.
    ''' </summary>
    Dim i, j, k, l, m, n As Short

    Public Sub p()
        ' Any statement that fails here is skipped and the next step still runs. An exception
        ' thrown inside a called step that has no handler of its own, such as QDxh, also returns
        ' control to the statement after that call. So the finishing status text and YNCX = True
        ' are reached even after a step stopped partway.
        On Error Resume Next
        ' YNCX is False while the pipeline is rewriting the grids and is set back to True only
        ' after the last step.
        YNCX = False
        FrmMAIN.ToolStripProgressBar1.Visible = True
        Dim dalta As Long
        ' DateAndTime.Timer counts seconds since midnight, so the difference taken after QDxh is
        ' the run time in seconds. A run that crosses midnight produces a negative figure.
        dalta = DateAndTime.Timer
        ' Keeping only the header row discards the previous run's list before DRSJ refills it with
        ' AddItem.
        FrmMAIN.BG_SJCL.Rows = 1


        ' With DFA = "YES", only the item picked in ComboBox4 and its children are processed. The
        ' text before the first "-" is converted to a number and added to the ChildrenCount of the
        ' node one higher. For example, "12-…" with node 13 having 4 children gives DRSJ(12, 16),
        ' which covers grid rows 12 to 16.
        If DFA = "YES" Then
            DRSJ(FCGXT.ComboBox4.Text.Split("-").GetValue(0), FCGXT.ComboBox4.Text.Split("-").GetValue(0) + m_Root.FindNode(FCGXT.ComboBox4.Text.Split("-").GetValue(0) + 1).ChildrenCount)
        Else
            ' Otherwise every data row of FXMQD.GridM, from 1 to Rows - 1, is listed.
            DRSJ(1, FXMQD.GridM.Rows - 1)
        End If

        ' Progress advances in sevenths of 100. Int truncates each step, so the bar shows 14, 28,
        ' 42, 57, 71, 85 and finally 100.
        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143)
        ' px reads column 1 as DRSJ left it, after the sort, and writes the distinct codes to
        ' column 4.
        Call px()
        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 2)

        ' gy receives a fresh value from Rnd scaled into the range [0, 1.03) on every run.
        gy = 1.03 * Rnd()

        ' px1 must run before px2: px1 moves column 4 into column 3 in numeric order and clears
        ' column 4, and px2 regroups column 3 by class.
        Call px1()


        Call px2()

        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 3)
        ' jszl1 writes into column 4, next to each column-3 code, the sum of its column-2
        ' quantities. jsjxhl then reads those totals.
        Call jszl1()
        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 4)

        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 5)
        Call jsjxhl()
        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 6)

        ' djfx does not read BG_SJCL. It works on the child rows' columns 27 and 28 in FXMQD.GridM
        ' and writes columns 25 and 39 and the FYTJ_ totals.
        Call djfx()


        Call QDxh()
        FrmMAIN.ToolStripProgressBar1.Value = Int(14.2857142857143 * 7)

        dalta = DateAndTime.Timer - dalta
        FrmMAIN.ToolStripStatusLabel5.Text = "数据处理完成,耗时：" & dalta & "秒"
        FrmMAIN.ToolStripProgressBar1.Visible = False
        YNCX = True

    End Sub

    ''' <summary>
    ''' Lists FXMQD.GridM rows ksrow to zd inclusive, then every row of FJCDJ.GridM, as
    ''' code/quantity rows in BG_SJCL, then appends the placeholder codes and sorts. The loop ends
    ''' only when x equals zd, so zd must be at least ksrow - 1. Each quantity is a per-unit amount
    ''' from column 31, scaled by coefficients from column 26, divided by the row's column 28 and
    ''' multiplied by its column 12.
    ''' </summary>
    Public Sub DRSJ(ByVal ksrow As Short, ByVal zd As Short)
        Dim k, x, y, z, q, yl, hj, xhl(0 To 19), rgftemp, clftemp, jxftemp, xhltemp As Double
        Dim a() As String = Nothing
        Dim HJHL As Double
        Dim parentNode As Node
        ' A failing statement is skipped on its own. For example, if a(5) is missing from a short
        ' column-26 list, that assignment is skipped, and the AddItem after it still runs with the
        ' variable's earlier value.
        On Error Resume Next
        ' AutoRedraw stays off while rows are added one by one. It is switched back on before the
        ' final Refresh.
        FrmMAIN.BG_SJCL.AutoRedraw = False
        FrmMAIN.BG_SJCL.Refresh()

        FrmMAIN.BG_SJCL.Rows = 2
        FrmMAIN.BG_SJCL.Rows = 1
        ' x is zero-based: the row read is x + 1. For DRSJ(12, 16), x runs from 11 to 15, so rows
        ' 12 to 16 are read.
        x = ksrow - 1
        While x <> zd
            ' Rows are read only when DEMC accepts their column 23 and their column-12 quantity is
            ' nonzero. Parent rows and zero-quantity rows add nothing here.
            If DEMC(FXMQD.GridM.Cell(x + 1, 23).Text) And FXMQD.GridM.Cell(x + 1, 12).DoubleValue <> 0 Then

                ' Column 31 holds groups of five comma-separated fields. Field 0 is the code, and
                ' fields 2 and 3 are the two factors multiplied into every formula below. Fields 1
                ' and 4 are not read. Column 26 supplies the coefficients a(0) to a(5).
                Dim strtemp1() As String = Split(FXMQD.GridM.Cell(x + 1, 31).Text, ",")
                a = Split(FXMQD.GridM.Cell(x + 1, 26).Text, ",")
                ' The bound is floating-point. Ten fields give q = 0 and 1. An empty column 31
                ' splits into one field, which gives a bound of -0.8, so no row is added.
                For q = 0 To (strtemp1.Length / 5 - 1)

                    ' DM.gljfl classifies the code, and each class has its own formula. Every
                    ' formula divides by the row's column 28 and multiplies by its column 12,
                    ' which turns a per-unit amount into the amount for the row's quantity.
                    ' Classes not listed below, and class 36 whose case is empty, add nothing.
                    Select Case DM.gljfl(strtemp1(q * 5))
                        Case 10

                            ' Class 10 also multiplies by a(0), a(1), a(4), HBRG and the number in
                            ' TextBox19. Example: factors 1.5 and 2, all coefficients 1, column 28
                            ' = 100 and column 12 = 50 give 1.5 × 2 / 100 × 50 = 1.5. An empty
                            ' TextBox19 has Val 0, which makes the result 0.
                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                            ' The tab separates the cells, so the code lands in column 1 and the
                            ' quantity, rounded to three places, in column 2.
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 20 '用户自定义
                            Dim CLXS As Double
                            ' CLXS is 1 only when field 6 of the pipe-separated GetTenderBasicInfo
                            ' text is "1" and TYXS_CL_YN is True. Otherwise it is TYXS_CL. With
                            ' And, both sides are always evaluated.
                            If GetTenderBasicInfo(strtemp1(q * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                CLXS = 1
                            Else
                                CLXS = TYXS_CL
                            End If

                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * CLXS / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)

                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 21, 22, 23
                            '人 材 机
                            rgftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(rgftemp))
                        Case 30
                            ' Class 30 multiplies by a(0), a(3), a(5), HBJX and the number in
                            ' TextBox21.
                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 31, 32, 33  '机械费
                            jxftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(jxftemp))
                        Case 36 '长大临时设施费

                            '材料费
                        Case 40, 41
                            ' xhl(15) is only scratch space for the material coefficient: 1 when
                            ' TYXS_CL_YN is True, otherwise TYXS_CL. Unlike class 20, this case
                            ' does not consult GetTenderBasicInfo.
                            If TYXS_CL_YN = True Then
                                xhl(15) = 1
                            Else
                                xhl(15) = TYXS_CL
                            End If
                            ' clftemp is kept because the mixture expansion below scales every
                            ' component by this quantity.
                            clftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / FXMQD.GridM.Cell(x + 1, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                            HJHL = clftemp
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                    End Select
                    ' A class 40 or 41 code is listed itself and also expanded into components.
                    ' The first BG_HNT row with the same code in column 1 supplies column 12 as
                    ' groups of three fields: component code, factor, factor. Example: clftemp 10
                    ' with factors 0.3 and 1.02 adds the component with quantity 3.06.
                    If DM.gljfl(strtemp1(q * 5)) = 40 Or DM.gljfl(strtemp1(q * 5)) = 41 Then
                        For k = 1 To FHNTK.BG_HNT.Rows - 1
                            If FHNTK.BG_HNT.Cell(k, 1).Text = strtemp1(q * 5) Then
                                Dim strtemp() As String = Split(FHNTK.BG_HNT.Cell(k, 12).Text, ",")
                                For n = 0 To strtemp.Length / 3 - 1

                                    FrmMAIN.BG_SJCL.AddItem(strtemp(3 * n) & vbTab & CDbl(Val(strtemp(3 * n + 1)) * Val(strtemp(3 * n + 2)) * clftemp))

                                Next
                                Exit For
                            End If
                        Next
                    End If
                Next
            ElseIf FXMQD.GridM.Cell(x + 1, 23).Text.Trim = "引用单价" Then
                Select Case FrmMAIN.RJCSGRID.Cell(9, 2).Text
                    Case 1
                        '查找引用单价
                        Dim strtemp12 As String
                        ' This row's column-15 Tag names the source. The source is the first row
                        ' whose column-2 Tag matches it and whose column 12 is nonzero. Only that
                        ' first match is used.
                        strtemp12 = FXMQD.GridM.Cell(x + 1, 15).Tag
                        For k = 1 To FXMQD.GridM.Rows - 1
                            If FXMQD.GridM.Cell(k, 2).Tag = strtemp12 And FXMQD.GridM.Cell(k, 12).DoubleValue <> 0 Then
                                ' t steps through the rows directly under the source while DEMC
                                ' accepts their column 23. The walk stops at the first row DEMC
                                ' rejects, or after 100 rows, since the loop has no other exit.
                                t = 1
                                Do While 1
                                    If DEMC(FXMQD.GridM.Cell(k + t, 23).Text) = False Then
                                        Exit Do
                                    End If
                                    If DEMC(FXMQD.GridM.Cell(k + t, 23).Text) Then
                                        Dim strtemp1() As String = Split(FXMQD.GridM.Cell(k + t, 31).Text, ",")
                                        a = Split(FXMQD.GridM.Cell(k + t, 26).Text, ",")
                                        For q = 0 To (strtemp1.Length / 5 - 1)

                                            Select Case DM.gljfl(strtemp1(q * 5))
                                                Case 10

                                                    ' On top of the normal per-row scaling, each child's
                                                    ' amount is multiplied by child quantity / source
                                                    ' quantity × this row's quantity. Example: source
                                                    ' quantity 200, child 50, this row 20 gives a
                                                    ' further factor of 50 / 200 × 20 = 5.
                                                    HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                                Case 20 '用户自定义
                                                    Dim CLXS As Double
                                                    If GetTenderBasicInfo(strtemp1(q * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                                        CLXS = 1
                                                    Else
                                                        CLXS = TYXS_CL
                                                    End If
                                                    HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (CLXS) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)

                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                                Case 21, 22, 23
                                                    '人 材 机
                                                    rgftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(rgftemp))
                                                Case 30
                                                    HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                                Case 31, 32, 33 '机械费
                                                    jxftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(jxftemp))

                                                    '材料费

                                                Case 40, 41
                                                    If TYXS_CL_YN = True Then
                                                        xhl(15) = 1
                                                    Else
                                                        xhl(15) = TYXS_CL
                                                    End If
                                                    clftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / FXMQD.GridM.Cell(k + t, 28).DoubleValue * FXMQD.GridM.Cell(k + t, 12).DoubleValue / FXMQD.GridM.Cell(k, 12).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                                    HJHL = clftemp
                                                    FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                            End Select
                                            If DM.gljfl(strtemp1(q * 5)) = 40 Or DM.gljfl(strtemp1(q * 5)) = 41 Then
                                                For n = 1 To FHNTK.BG_HNT.Rows - 1
                                                    If FHNTK.BG_HNT.Cell(n, 1).Text = strtemp1(q * 5) Then
                                                        Dim strtemp() As String = Split(FHNTK.BG_HNT.Cell(n, 12).Text, ",")
                                                        For y = 0 To strtemp.Length / 3 - 1

                                                            FrmMAIN.BG_SJCL.AddItem(strtemp(3 * y) & vbTab & CDbl(Val(strtemp(3 * y + 1)) * Val(strtemp(3 * y + 2)) * clftemp))
                                                        Next
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    t = t + 1
                                    If t > 100 Then Exit Do
                                Loop

                                Exit For
                            End If
                        Next '100条内循环


                    ' Mode 2 reads column 31 and column 26 from the source row itself. It divides
                    ' by the source's column 28 and multiplies by this row's column 12; the
                    ' source's own quantity plays no part.
                    Case 2
                        '查找引用单价
                        Dim strtemp12 As String
                        strtemp12 = FXMQD.GridM.Cell(x + 1, 15).Tag
                        For k = 1 To FXMQD.GridM.Rows - 1
                            If FXMQD.GridM.Cell(k, 2).Tag = strtemp12 And FXMQD.GridM.Cell(k, 12).DoubleValue <> 0 Then

                                Dim strtemp1() As String = Split(FXMQD.GridM.Cell(k, 31).Text, ",")
                                a = Split(FXMQD.GridM.Cell(k, 26).Text, ",")
                                For q = 0 To (strtemp1.Length / 5 - 1)

                                    Select Case DM.gljfl(strtemp1(q * 5))
                                        Case 10

                                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                        Case 20 '用户自定义
                                            Dim CLXS As Double
                                            If GetTenderBasicInfo(strtemp1(q * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                                CLXS = 1
                                            Else
                                                CLXS = TYXS_CL
                                            End If
                                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (CLXS) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)

                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                        Case 21, 22, 23
                                            '人 材 机
                                            rgftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)

                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(rgftemp))
                                        Case 30
                                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                        Case 31, 32, 33  '机械费
                                            jxftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(jxftemp))
                                        Case 36 '长大临时设施费

                                            '材料费
                                        Case 40, 41
                                            If TYXS_CL_YN = True Then
                                                xhl(15) = 1
                                            Else
                                                xhl(15) = TYXS_CL
                                            End If
                                            clftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / FXMQD.GridM.Cell(k, 28).DoubleValue * FXMQD.GridM.Cell(x + 1, 12).DoubleValue, 3)
                                            HJHL = clftemp
                                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                                    End Select
                                    If DM.gljfl(strtemp1(q * 5)) = 40 Or DM.gljfl(strtemp1(q * 5)) = 41 Then
                                        For n = 1 To FHNTK.BG_HNT.Rows - 1
                                            If FHNTK.BG_HNT.Cell(n, 1).Text = strtemp1(q * 5) Then
                                                Dim strtemp() As String = Split(FHNTK.BG_HNT.Cell(n, 12).Text, ",")
                                                For y = 0 To strtemp.Length / 3 - 1

                                                    FrmMAIN.BG_SJCL.AddItem(strtemp(3 * y) & vbTab & CDbl(Val(strtemp(3 * y + 1)) * Val(strtemp(3 * y + 2)) * clftemp))
                                                Next
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next

                            End If
                        Next
                End Select
            End If
            x = x + 1
        End While

        ' The second pass covers every row of FJCDJ.GridM, whatever range was passed in. Its rows
        ' use the same formulas, plus an extra factor sgtemp for some classes.
        y = 0
        While y <> FJCDJ.GridM.Rows - 1
            If DEMC(FJCDJ.GridM.Cell(y + 1, 23).Text) And FJCDJ.GridM.Cell(y + 1, 12).DoubleValue <> 0 Then
                ' sgtemp is the "用量" cell of the first FCLK.GRID1 row whose "引用单价数据保存" cell equals
                ' the column-2 Tag of the FJCDJ row at parentNode.AbsIndex - 1. It stays 0 when no
                ' row matches.
                parentNode = m_Tree2.FindNode(y + 1).Parent
                Dim sgtemp As Double = 0
                For k = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(k, GRID_COL("引用单价数据保存")).Text = FJCDJ.GridM.Cell(parentNode.AbsIndex - 1, 2).Tag Then
                        sgtemp = FCLK.GRID1.Cell(k, GRID_COL("用量")).DoubleValue
                        Exit For
                    End If
                Next

                Dim strtemp1() As String = Split(FJCDJ.GridM.Cell(y + 1, 31).Text, ",")
                a = Split(FJCDJ.GridM.Cell(y + 1, 26).Text, ",")
                For q = 0 To (strtemp1.Length / 5 - 1)

                    Select Case DM.gljfl(strtemp1(q * 5))
                        Case 10

                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 20 '用户自定义
                            Dim CLXS As Double
                            If GetTenderBasicInfo(strtemp1(q * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                CLXS = 1
                            Else
                                CLXS = TYXS_CL
                            End If
                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (CLXS) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)

                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 21, 22, 23
                            '人 材 机
                            rgftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)

                            ' Only classes 21 to 23 and 40/41, together with the mixture
                            ' components, are multiplied by sgtemp. Classes 10, 20, 30 and 31 to
                            ' 33 are added unscaled. When sgtemp is 0, the scaled rows are added
                            ' with quantity 0.
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(rgftemp * sgtemp))
                        Case 30
                            HJHL = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL))
                        Case 31, 32, 33  '机械费
                            jxftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(jxftemp))
                        Case 36 '长大临时设施费

                            '材料费
                        Case 40, 41
                            If TYXS_CL_YN = True Then
                                xhl(15) = 1
                            Else
                                xhl(15) = TYXS_CL
                            End If
                            clftemp = FormatNumber(Val(strtemp1(q * 5 + 2)) * Val(strtemp1(q * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / FJCDJ.GridM.Cell(y + 1, 28).DoubleValue * FJCDJ.GridM.Cell(y + 1, 12).DoubleValue, 3)
                            HJHL = clftemp
                            FrmMAIN.BG_SJCL.AddItem(strtemp1(q * 5) & vbTab & CDbl(HJHL * sgtemp))
                    End Select
                    If DM.gljfl(strtemp1(q * 5)) = 40 Or DM.gljfl(strtemp1(q * 5)) = 41 Then
                        For k = 1 To FHNTK.BG_HNT.Rows - 1
                            If FHNTK.BG_HNT.Cell(k, 1).Text = strtemp1(q * 5) Then
                                Dim strtemp() As String = Split(FHNTK.BG_HNT.Cell(k, 12).Text, ",")
                                For n = 0 To strtemp.Length / 3 - 1

                                    FrmMAIN.BG_SJCL.AddItem(strtemp(3 * n) & vbTab & CDbl(Val(strtemp(3 * n + 1)) * Val(strtemp(3 * n + 2)) * clftemp * sgtemp))

                                Next
                                Exit For
                            End If
                        Next
                    End If
                Next


            End If
            y = y + 1
        End While
        ' Placeholder codes are added with no quantity. jsjxhl later adds machine-table sums into
        ' them, so the codes chosen here for each XTGZMS must match the ones jsjxhl searches for.
        If XTGZMS = 1 Then
            FrmMAIN.BG_SJCL.AddItem("C0002")
            FrmMAIN.BG_SJCL.AddItem("C0106")
        ElseIf XTGZMS = 2 Then
            FrmMAIN.BG_SJCL.AddItem("C0005")
        ElseIf XTGZMS = 3 Then
            FrmMAIN.BG_SJCL.AddItem("C0005")
            FrmMAIN.BG_SJCL.AddItem("C0006")
            FrmMAIN.BG_SJCL.AddItem("C0007")
        ElseIf XTGZMS = 4 Then
            FrmMAIN.BG_SJCL.AddItem("C0005")
        End If

        ' This test must stay identical to the one in jsjxhl. The B codes and the C0100 to C0105
        ' codes are the two alternative targets of the same sums.
        If XTGZMS = 2 And FrmMAIN.RJCSGRID.Cell(6, 2).Text = "1" Then
            FrmMAIN.BG_SJCL.AddItem("B0005")
            FrmMAIN.BG_SJCL.AddItem("B0100")
            FrmMAIN.BG_SJCL.AddItem("B0101")
            FrmMAIN.BG_SJCL.AddItem("B0102")
            FrmMAIN.BG_SJCL.AddItem("B0103")
            FrmMAIN.BG_SJCL.AddItem("B0104")
            FrmMAIN.BG_SJCL.AddItem("B0105")
        Else
            FrmMAIN.BG_SJCL.AddItem("C0100")
            FrmMAIN.BG_SJCL.AddItem("C0101")
            FrmMAIN.BG_SJCL.AddItem("C0102")
            FrmMAIN.BG_SJCL.AddItem("C0103")
            FrmMAIN.BG_SJCL.AddItem("C0104")
            FrmMAIN.BG_SJCL.AddItem("C0105")
        End If

        ' px2's scans stop at the column-3 row "Z8", and px1 stops at the first code starting with
        ' Z, s or g. Codes placed after that point skip their grouping.
        FrmMAIN.BG_SJCL.AddItem("Z8")
        FrmMAIN.BG_SJCL.AddItem("")
        ' The ascending sort on column 1 fixes the order in which px meets the codes, and so the
        ' order of the distinct list it writes to column 4.
        FrmMAIN.BG_SJCL.Column(1).Sort(FlexCell.SortEnum.Ascending)
        FrmMAIN.BG_SJCL.AutoRedraw = True

        FrmMAIN.BG_SJCL.Refresh()
    End Sub

    ''' <summary>
    ''' Copies the distinct codes of column 1 into column 4 in the order they first appear. Example:
    ''' A, B, A, C gives A, B, C. Each code is compared with every earlier one, so adjacent
    ''' duplicates are not required.
    ''' </summary>
    Public Sub px()
        On Error Resume Next
        ' The upper bound Rows - 2 leaves index 0 unfilled, and the loop never reads the grid's
        ' last row (Rows - 1).
        Dim iArr(FrmMAIN.BG_SJCL.Rows - 2) As Object
        Dim i, j, k, m As Short
        For k = 1 To FrmMAIN.BG_SJCL.Rows - 2
            iArr(k) = FrmMAIN.BG_SJCL.Cell(k, 1).Text
        Next

        Dim iTemp(0) As Object
        ' 临时数组
        iTemp(0) = iArr(0)


        ' 筛选出数组中互不相同的数
        For j = 1 To UBound(iArr, 1)
            ' After a For loop that runs to completion, k equals j. So k = j on the next test
            ' means no earlier entry, including slot 0, matched.
            For k = 0 To j - 1
                If iArr(k) = iArr(j) Then Exit For
            Next k
            If k = j Then
                ' ReDim Preserve grows iTemp by one slot for each new code.
                m = UBound(iTemp, 1) + 1
                ReDim Preserve iTemp(m)
                iTemp(m) = iArr(k)
            End If
        Next j
        With FrmMAIN.BG_SJCL
            .AutoRedraw = False
            For k = 1 To UBound(iTemp)
                .Cell(k, 4).Text = iTemp(k)
            Next k
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Moves column 4 into column 3. The leading block of rows, ending before the first code that
    ''' starts with s, g or Z, is sorted by its numeric value on the way. Column 4 is then cleared
    ''' for jszl1.
    ''' </summary>
    Public Sub px1()
        On Error Resume Next
        With FrmMAIN.BG_SJCL
            .AutoRedraw = False
            .Refresh()

            Dim sjtemp As String
            Dim xiu As Short
            ' xiu counts the rows before the first code starting with s, g or Z. The loop uses the
            ' shared field i. If no such code exists, xiu stays 0: nothing is sorted and every row
            ' is copied as it is.
            For i = 1 To .Rows - 2
                If Left(.Cell(i, 4).Text, 1) = "s" Or Left(.Cell(i, 4).Text, 1) = "g" Or Left(.Cell(i, 4).Text, 1) = "Z" Then
                    xiu = i - 1
                    Exit For
                End If
            Next

            Dim str1(xiu) As Object
            Dim x As Short
            For i = 1 To xiu
                str1(i) = .Cell(i, 4).Text


            Next i
            For j = 1 To xiu
                For k = j + 1 To xiu
                    ' Val reads only the leading number, so a code like C0005 counts as 0 and
                    ' sorts ahead of numeric codes. Example: 30, 4, C0102 becomes C0102, 4, 30
                    ' after this exchange sort, which does not keep the order of equal values.
                    If Val(str1(j)) > Val(str1(k)) Then
                        sjtemp = str1(j)
                        str1(j) = str1(k)
                        str1(k) = sjtemp
                    End If
                Next
            Next

            For x = 1 To xiu
                .Cell(x, 3).Text = str1(x)
            Next

            ' Rows after the sorted block are copied across unchanged.
            For j = xiu + 1 To FrmMAIN.BG_SJCL.Rows - 2
                .Cell(j, 3).Text = .Cell(j, 4).Text
            Next j
            ' Clearing column 4 matters: jszl1 writes totals there only for codes that match a
            ' column-1 row.
            .Range(1, 4, .Rows - 1, 4).ClearText()
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Regroups the column-3 codes in two stages. First it splits them into working columns 5 to 8
    ''' by prefix. Then it merges them into column 9 by DM.gljfl class, in a fixed class order, and
    ''' copies column 9 back over column 3. Codes that are neither numeric nor start with a, g or s
    ''' never reach columns 5 to 8, and so drop out of the merged list.
    ''' </summary>
    Public Sub px2()
        On Error Resume Next
        With FrmMAIN.BG_SJCL
            .AutoRedraw = False
            Dim xiu As Short
            Dim sjtemp As String
            Dim str1(), str2(), str3(), str4() As Object
            Dim Rowi, Rowk, RowII, jsjxhlm As Short
            Dim k, i, j As Short
            ' In XTGZMS 1, numeric codes go to column 5 and a-codes to column 6. In XTGZMS 2 the
            ' two columns are swapped. Any other mode leaves columns 5 and 6 empty, so only g and
            ' s codes are merged.
            If XTGZMS = 1 Then
                '人工
                Rowi = 1
                For k = 1 To .Rows - 1
                    ' Each scan stops at the "Z8" row DRSJ added, so nothing below it is picked
                    ' up.
                    If .Cell(k, 3).Text = "Z8" Then Exit For
                    If IsNumeric(.Cell(k, 3).Text) Then
                        .Cell(Rowi, 5).Text = .Cell(k, 3).Text
                        Rowi = Rowi + 1
                    End If
                Next
                Rowi = 1
                For k = 1 To .Rows - 1
                    If .Cell(k, 3).Text = "Z8" Then Exit For
                    If Left(.Cell(k, 3).Text, 1) = "a" Then
                        ' Replace removes every "a" in the code, not only the first character. The
                        ' "a" is added back in front after sorting.
                        .Cell(Rowi, 6).Text = Replace(.Cell(k, 3).Text, "a", "")
                        Rowi = Rowi + 1
                    End If
                Next

                ' xiu becomes the number of filled cells in the column, found at the first empty
                ' cell. If no cell in rows 1 to Rows - 2 is empty, xiu keeps its earlier value.
                For k = 1 To .Rows - 2
                    If .Cell(k, 6).Text = "" Then
                        xiu = k - 1
                        Exit For
                    End If
                Next
                ReDim str1(xiu)
                For i = 1 To xiu
                    str1(i) = .Cell(i, 6).Text


                Next i
                For j = 1 To xiu
                    For k = j + 1 To xiu
                        ' The stripped codes sort by numeric value. Example: a12 and a3 become 3
                        ' and 12 and are written back as a3, a12.
                        If Val(str1(j)) > Val(str1(k)) Then
                            sjtemp = str1(j)
                            str1(j) = str1(k)
                            str1(k) = sjtemp
                        End If
                    Next
                Next
                For k = 1 To xiu
                    .Cell(k, 6).Text = "a" & str1(k)
                Next
            ElseIf XTGZMS = 2 Then
                '人工
                Rowi = 1
                For k = 1 To .Rows - 1
                    If .Cell(k, 3).Text = "Z8" Then Exit For
                    If Left(.Cell(k, 3).Text, 1) = "a" Then
                        .Cell(Rowi, 5).Text = Replace(.Cell(k, 3).Text, "a", "")
                        Rowi = Rowi + 1
                    End If
                Next

                For k = 1 To .Rows - 2
                    If .Cell(k, 5).Text = "" Then
                        xiu = k - 1
                        Exit For
                    End If
                Next
                ReDim str1(xiu)
                For i = 1 To xiu
                    str1(i) = .Cell(i, 5).Text


                Next i
                For j = 1 To xiu
                    For k = j + 1 To xiu
                        If Val(str1(j)) > Val(str1(k)) Then
                            sjtemp = str1(j)
                            str1(j) = str1(k)
                            str1(k) = sjtemp
                        End If
                    Next
                Next
                For k = 1 To xiu
                    .Cell(k, 5).Text = "a" & str1(k)
                Next
                Rowi = 1
                For k = 1 To .Rows - 1
                    If .Cell(k, 3).Text = "Z8" Then Exit For
                    If IsNumeric(.Cell(k, 3).Text) Then
                        .Cell(Rowi, 6).Text = .Cell(k, 3).Text
                        Rowi = Rowi + 1
                    End If
                Next
            End If

            '机械
            Rowi = 1
            For k = 1 To .Rows - 1
                If .Cell(k, 3).Text = "Z8" Then Exit For
                ' Codes starting with g go to column 7, numerically sorted, by the same steps as
                ' the a-codes.
                If Left(.Cell(k, 3).Text, 1) = "g" Then
                    .Cell(Rowi, 7).Text = Replace(.Cell(k, 3).Text, "g", "")
                    Rowi = Rowi + 1
                End If
            Next

            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then
                    xiu = k - 1
                    Exit For
                End If
            Next
            ReDim str1(xiu)
            ReDim str1(xiu)
            For i = 1 To xiu
                str1(i) = .Cell(i, 7).Text


            Next i
            For j = 1 To xiu
                For k = j + 1 To xiu
                    If Val(str1(j)) > Val(str1(k)) Then
                        sjtemp = str1(j)
                        str1(j) = str1(k)
                        str1(k) = sjtemp
                    End If
                Next
            Next
            For k = 1 To xiu
                .Cell(k, 7).Text = "g" & str1(k)
            Next
            '设备
            Rowi = 1
            For k = 1 To .Rows - 1
                If .Cell(k, 3).Text = "Z8" Then Exit For
                ' Codes starting with s go to column 8, numerically sorted, by the same steps.
                If Left(.Cell(k, 3).Text, 1) = "s" Then
                    .Cell(Rowi, 8).Text = Replace(.Cell(k, 3).Text, "s", "")
                    Rowi = Rowi + 1
                End If
            Next

            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then
                    xiu = k - 1
                    Exit For
                End If
            Next
            ReDim str1(xiu)
            ReDim str2(xiu)
            ReDim str3(xiu)
            ReDim str4(xiu)
            For i = 1 To xiu
                str2(i) = .Cell(i, 8).Text


            Next i
            For j = 1 To xiu
                For k = j + 1 To xiu
                    If Val(str2(j)) > Val(str2(k)) Then
                        sjtemp = str2(j)
                        str2(j) = str2(k)
                        str2(k) = sjtemp
                    End If
                Next
            Next
            For k = 1 To xiu
                .Cell(k, 8).Text = "s" & str2(k)
            Next
            '正在处理
            Rowi = 1
            For k = 1 To .Rows - 2
                ' Each column is read from the top down to its first empty cell.
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 10 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next

            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 10 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 10 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 10 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next
            '中动填充回
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 20 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 20 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 20 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 20 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next
            '商混
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 40 Or DM.gljfl(.Cell(k, 5).Text) = 41 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 40 Or DM.gljfl(.Cell(k, 6).Text) = 41 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 40 Or DM.gljfl(.Cell(k, 7).Text) = 41 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 40 Or DM.gljfl(.Cell(k, 8).Text) = 41 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next
            '混凝土
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 21 Or DM.gljfl(.Cell(k, 5).Text) = 22 Or DM.gljfl(.Cell(k, 5).Text) = 23 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 21 Or DM.gljfl(.Cell(k, 6).Text) = 22 Or DM.gljfl(.Cell(k, 6).Text) = 23 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 21 Or DM.gljfl(.Cell(k, 7).Text) = 22 Or DM.gljfl(.Cell(k, 7).Text) = 23 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 21 Or DM.gljfl(.Cell(k, 8).Text) = 22 Or DM.gljfl(.Cell(k, 8).Text) = 23 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next
            '安装
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 50 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 50 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 50 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 50 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next
            ' 挖方
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                Select Case DM.gljfl(.Cell(k, 5).Text)
                    Case 30, 39
                        .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                        Rowi = Rowi + 1
                End Select
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                Select Case DM.gljfl(.Cell(k, 6).Text)
                    Case 30, 39
                        .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                        Rowi = Rowi + 1
                End Select
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                Select Case DM.gljfl(.Cell(k, 7).Text)
                    Case 30, 39
                        .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                        Rowi = Rowi + 1
                End Select
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                Select Case DM.gljfl(.Cell(k, 8).Text)
                    Case 30, 39
                        .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                        Rowi = Rowi + 1
                End Select
            Next

            '机械费
            For k = 1 To .Rows - 2
                If .Cell(k, 5).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 5).Text) = 31 Or DM.gljfl(.Cell(k, 5).Text) = 32 Or DM.gljfl(.Cell(k, 5).Text) = 33 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 5).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 6).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 6).Text) = 31 Or DM.gljfl(.Cell(k, 6).Text) = 32 Or DM.gljfl(.Cell(k, 6).Text) = 33 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 6).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 7).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 7).Text) = 31 Or DM.gljfl(.Cell(k, 7).Text) = 32 Or DM.gljfl(.Cell(k, 7).Text) = 33 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 7).Text
                    Rowi = Rowi + 1
                End If
            Next
            For k = 1 To .Rows - 2
                If .Cell(k, 8).Text = "" Then Exit For
                If DM.gljfl(.Cell(k, 8).Text) = 31 Or DM.gljfl(.Cell(k, 8).Text) = 32 Or DM.gljfl(.Cell(k, 8).Text) = 33 Then
                    .Cell(Rowi, 9).Text = .Cell(k, 8).Text
                    Rowi = Rowi + 1
                End If
            Next

            ' Only rows 1 to Rowi - 1 of column 3 are overwritten. Below that, column 3 keeps the
            ' text px1 wrote there.
            For k = 1 To Rowi - 1
                .Cell(k, 3).Text = .Cell(k, 9).Text
            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Sums, for each column-3 code, the column-2 quantities of every row whose column-1 code
    ''' matches, and writes the total to column 4. Example: column-1 rows 2001 with 1.5 and 2001
    ''' with 0.25 give 1.75. Column 4 is written only when some row matches, and the scan stops at
    ''' the first empty column-3 cell. It compares every pair of rows.
    ''' </summary>
    Public Sub jszl1()
        On Error Resume Next
        Dim HJHL, hj As Double
        Dim zjtemp, yy, sjhl, yscl As Double

        With FrmMAIN.BG_SJCL
            .AutoRedraw = False
            .Refresh()

            For k = 1 To .Rows - 1

                If .Cell(k, 3).Text = "" Then
                    Exit For
                End If
                hj = 0
                For j = 1 To .Rows - 1
                    If .Cell(j, 1).Text = .Cell(k, 3).Text Then
                        hj = hj + .Cell(j, 2).DoubleValue
                        .Cell(k, 4).Text = hj
                    End If

                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Adds each mixture's components to BG_SJCL column 4. The BG_HNT column 12 groups (code,
    ''' factor, factor) are scaled by the mixture's own column-4 total. Example: a mixture total of
    ''' 10 with factors 0.3 and 1.02 adds 3.06 to the component's total.
    ''' </summary>
    Public Sub jshnthl00()
        On Error Resume Next
        Dim k, x, y, z, q, yl, hj, xhl(0 To 19) As Double
        Dim a() As String = Nothing

        With FHNTK.BG_HNT
            For y = 1 To .Rows - 1
                Dim strtemp() As String = Split(.Cell(y, 12).Text, ",")
                For z = 0 To strtemp.Length / 3 - 1

                    Dim temp As String = strtemp(z * 3)
                    For k = 1 To FrmMAIN.BG_SJCL.Rows - 1
                        ' hj is the column-4 total of the first row whose column-3 code is the
                        ' mixture itself.
                        If FrmMAIN.BG_SJCL.Cell(k, 3).Text = FHNTK.BG_HNT.Cell(y, 1).Text Then
                            hj = FrmMAIN.BG_SJCL.Cell(k, 4).DoubleValue
                            Exit For
                        End If
                    Next
                    For k = 1 To FrmMAIN.BG_SJCL.Rows - 1

                        If FrmMAIN.BG_SJCL.Cell(k, 3).Text = temp Then

                            ' Only the first row with the component's code receives the addition.
                            ' A component missing from column 3 gets nothing.
                            FrmMAIN.BG_SJCL.Cell(k, 4).Text = FrmMAIN.BG_SJCL.Cell(k, 4).DoubleValue + (hj * Val(strtemp(z * 3 + 1)) * Val(strtemp(z * 3 + 2)))
                            Exit For
                        End If
                    Next
                Next
            Next

        End With

    End Sub

    ''' <summary>
    ''' Multiplies each code found in the machine table FJXK.GRID1 by its column-4 total, sums the
    ''' products into fee totals, and adds those totals into the placeholder codes DRSJ appended.
    ''' The layout of the column-12 fields depends on XTGZMS. Modes other than 1, 2 and 3 add zeros.
    ''' </summary>
    Public Sub jsjxhl()
        On Error Resume Next
        Dim strtemp() As String, x, y, z As Short
        Dim strtemp1() As String, rgftemp, rgf, clf, jxf, qt, zjf, sjf, dem, fdf, csf, jjf, rglx, dsj, fzt As Double
        Dim dljxhl, dsjxhl, jxSX(0 To 51) As Double

        With FJXK.GRID1
            qt = 0
            zjf = 0
            rgf = 0
            clf = 0
            jxf = 0
            dem = 0
            sjf = 0
            rglx = 0
            csf = 0
            jjf = 0
            fzt = 0
            Select Case XTGZMS
                Case 1, 2
                    For x = 1 To .Rows - 1
                        For y = 1 To FrmMAIN.BG_SJCL.Rows - 2
                            ' Each machine-table code is matched to the first BG_SJCL row (1 to
                            ' Rows - 2) with the same column-3 code, and that row's column 4 is
                            ' the quantity.
                            If FrmMAIN.BG_SJCL.Cell(y, 3).Text = .Cell(x, 1).Text Then
                                strtemp1 = Split(FJXK.GRID1.Cell(x, 12).Text, ",")
                                rgftemp = FrmMAIN.BG_SJCL.Cell(y, 4).DoubleValue
                                '人
                                rgf = rgf + Val(strtemp1(1)) * rgftemp
                                '材
                                clf = clf + Val(strtemp1(3)) * rgftemp
                                '机
                                jxf = jxf + Val(strtemp1(5)) * rgftemp
                                '设
                                sjf = sjf + Val(strtemp1(7)) * rgftemp
                                '其他
                                qt = qt + Val(strtemp1(9)) * rgftemp
                                '费综
                                fzt = fzt + Val(strtemp1(11)) * rgftemp
                                '临时设施费
                                fdf = fdf + Val(strtemp1(13)) * rgftemp
                                '总价费
                                zjf = zjf + Val(strtemp1(15)) * rgftemp / 1000
                                Exit For
                            End If
                        Next
                    Next
                Case 3
                    For x = 1 To .Rows - 1
                        For y = 1 To FrmMAIN.BG_SJCL.Rows - 2
                            If FrmMAIN.BG_SJCL.Cell(y, 3).Text = .Cell(x, 1).Text Then
                                strtemp1 = Split(FJXK.GRID1.Cell(x, 12).Text, ",")
                                rgftemp = FrmMAIN.BG_SJCL.Cell(y, 4).DoubleValue
                                ' In mode 3 the fields shift: the first three odd fields feed csf,
                                ' rglx and jjf, and the other sums move up accordingly, ending at
                                ' field 17.
                                csf = csf + Val(strtemp1(1)) * rgftemp
                                rglx = rglx + Val(strtemp1(3)) * rgftemp
                                jjf = jjf + Val(strtemp1(5)) * rgftemp
                                '人
                                rgf = rgf + Val(strtemp1(7)) * rgftemp
                                '材
                                clf = clf + Val(strtemp1(9)) * rgftemp
                                '机
                                jxf = jxf + Val(strtemp1(11)) * rgftemp
                                '其他
                                qt = qt + Val(strtemp1(13)) * rgftemp
                                '费综
                                fzt = fzt + Val(strtemp1(15)) * rgftemp
                                '临时设施
                                fdf = fdf + Val(strtemp1(17)) * rgftemp
                                Exit For
                            End If
                        Next
                    Next
            End Select
        End With
        With FrmMAIN.BG_SJCL
            ' The sums are added to what the placeholder row already holds in column 4. Each code
            ' takes only its first matching row, and a missing placeholder row receives nothing.
            If XTGZMS = 1 Then
                For y = 1 To FrmMAIN.BG_SJCL.Rows - 1
                    If FrmMAIN.BG_SJCL.Cell(y, 3).Text = "C0002" Then
                        FrmMAIN.BG_SJCL.Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(rgf)
                        Exit For
                    End If
                Next

                For y = 1 To FrmMAIN.BG_SJCL.Rows - 1
                    If FrmMAIN.BG_SJCL.Cell(y, 3).Text = "C0106" Then
                        FrmMAIN.BG_SJCL.Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(zjf)
                        Exit For
                    End If
                Next
            ElseIf XTGZMS = 2 Then
                If FrmMAIN.RJCSGRID.Cell(6, 2).Text = "1" Then
                    For y = 1 To .Rows - 1
                        If .Cell(y, 3).Text = "B0005" Then
                            .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(rgf)
                            Exit For
                        End If
                    Next
                Else
                    For y = 1 To .Rows - 1
                        If .Cell(y, 3).Text = "C0005" Then
                            .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(rgf)
                            Exit For
                        End If
                    Next
                End If
            ElseIf XTGZMS = 3 Then
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0005" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(csf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0006" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(rglx)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0007" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(jjf)
                        Exit For
                    End If
                Next
            End If
            ' The same test as in DRSJ picks between the B0100 to B0105 targets and the C0100 to
            ' C0105 targets.
            If XTGZMS = 2 And FrmMAIN.RJCSGRID.Cell(6, 2).Text = "1" Then
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0100" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(sjf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0101" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(clf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0102" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(jxf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0103" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(qt)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0104" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + (fdf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "B0105" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + (fzt)
                        Exit For
                    End If
                Next

            Else
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0100" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(sjf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0101" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(clf)
                        Exit For
                    End If
                Next
                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0102" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(jxf)
                        Exit For
                    End If
                Next

                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0103" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + Val(qt)
                        Exit For
                    End If
                Next

                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0104" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + (fdf)
                        Exit For
                    End If
                Next

                For y = 1 To .Rows - 1
                    If .Cell(y, 3).Text = "C0105" Then
                        .Cell(y, 4).Text = .Cell(y, 4).DoubleValue + (fzt)
                        Exit For
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Numbers the item rows of FXMQD.GridM in column 35 from 1 upward in grid order. The method
    ''' has no error handler, so an exception ends it early and returns control to the caller; p
    ''' resumes after the call.
    ''' </summary>
    Public Sub QDxh()
        Dim node As Node
        With FXMQD.GridM
            Dim x, y, k As Short
            Dim x1 As Short = 0
            Dim sb As String
            For x = 1 To .Rows - 1
                ' Column 35 is cleared on every row first, so rows that no longer qualify end up
                ' blank.
                .Cell(x, 35).Text = ""
                node = m_Root.FindNode(x + 1)
                ' A row is numbered only if DEMC rejects its column 23, the row is not "引用单价", its
                ' node has children, its quantity is nonzero, its column 3 is filled, and DEMC
                ' accepts the next row. With And, every test is evaluated, including
                ' node.ChildrenCount.
                If Not DEMC(.Cell(x, 23).Text) And Not .Cell(x, 23).Text = "引用单价" And node.ChildrenCount > 0 And .Cell(x, 12).DoubleValue <> 0 And .Cell(x, 3).Text <> "" Then
                    If DEMC(.Cell(x + 1, 23).Text) Then x1 = x1 + 1 : .Cell(x, 35).Text = x1
                ' A "引用单价" row takes the column-35 value of its source, the first row with a
                ' matching column-2 Tag and a nonzero quantity. Sources further down the grid have
                ' not yet been renumbered at this point in the pass.
                ElseIf .Cell(x, 23).Text = "引用单价" Then
                    sb = .Cell(x, 15).Tag
                    For k = 1 To .Rows - 1

                        If .Cell(k, 2).Tag = sb And .Cell(k, 12).DoubleValue <> 0 Then
                            .Cell(x, 35).Text = .Cell(k, 35).Text : Exit For
                        End If
                    Next
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds each parent item's summary columns from its children. Column 31 gets merged
    ''' code/quantity pairs, column 27 the summed fees per unit of the parent, column 28 a unit
    ''' text, and columns 29, 30, 32 and 33 joined child texts. The same steps then run, with small
    ''' differences, over level-1 nodes of FJCDJ.GridM.
    ''' </summary>
    Public Sub qddjfxb()
        On Error Resume Next
        Dim strtemp1() As String, rgftemp, rgf, clf, jxf, QT, zjf, sjf, fdf, csf, jjf, rglx, qtxhl, HJHL, dsj, clftemp, jxftemp As Double
        Dim a() As String, yscl, jxSX(0 To 51), xhl(0 To 50), sgtj(0 To 20) As Double
        ' NX = 33, so scjl holds fee slots 0 to 33.
        Dim NX As Short = 33
        Dim jsgz As Boolean = False
        Dim tmpljxk As String = ""
        Dim sb As String = ""
        Dim gynew As String
        Dim NodeTemp As Node
        Dim CSsr1 As String
        Dim scjl() As String = New String(33) {}
        ' QDxh runs first so that column 35 is current before the summaries are rebuilt.
        QDxh()
        With FXMQD.GridM

            For i = 1 To .Rows - 2
                NodeTemp = m_Root.FindNode(i + 1)
                ' Leaf rows that are neither DEMC rows nor "引用单价" rows lose columns 25 to 37.
                If Not DEMC(.Cell(i, 23).Text) And Not .Cell(i, 23).Text = "引用单价" And NodeTemp.ChildrenCount = 0 Then
                    For j = 25 To 37
                        .Cell(i, j).Text = ""
                    Next
                End If
                ' Only parents whose first child row is accepted by DEMC are rebuilt. The children
                ' are taken to be the rows directly below, i + 1 to i + Nodes.Count.
                If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 12).Text <> "" Then
                    If DEMC(.Cell(i + 1, 23).Text) Then

                        ' yscl multiplies every fee in col 27. It is the first child's col 28 when
                        ' CheckBox1 is checked (the report then divides by it), otherwise 1: per
                        ' unit of the item, as col 31.
                        If FCGXT.CheckBox1.Checked = True Then
                            yscl = .Cell(i + 1, 28).DoubleValue
                        Else
                            yscl = 1
                        End If


                        ' The fee slots are reset only for XTGZMS 1 to 5, and fees are only
                        ' accumulated for those modes.
                        Select Case XTGZMS
                            Case 1, 2, 3, 4, 5

                                For l = 0 To NX
                                    scjl(l) = ""
                                Next l
                        End Select
                        '第二次应该清零
                        .Cell(i, 31).Text = ""
                        .Cell(i, 27).Text = ""
                        .Cell(i, 30).Text = ""
                        .Cell(i, 32).Text = ""
                        .Cell(i, 29).Text = ""
                        FrmMAIN.GridE.Visible = False
                        jsgz = False
                        tmpljxk = ""
                        sb = ""

                        Dim isjgz As Boolean = True
                        For j = 1 To NodeTemp.Nodes.Count
                            isjgz = True
                            If DEMC(.Cell(i + j, 23).Text) Then

                                ' A single child's column 25 becomes the parent's column 26.
                                If NodeTemp.Nodes.Count = 1 Then
                                    .Cell(i, 26).Text = .Cell(i + j, 25).Text
                                End If
                                ' With several children, jsgz is set, and column 26 ends up
                                ' holding the first child's column 25, because only children whose
                                ' column 25 equals the first one's write it.
                                If NodeTemp.Nodes.Count > 1 Then
                                    jsgz = True
                                    If j = 1 Then
                                        tmpljxk = .Cell(i + j, 25).Text
                                    Else
                                        If tmpljxk <> .Cell(i + j, 25).Text Then
                                            isjgz = False
                                        End If
                                    End If
                                    If isjgz = True Then
                                        .Cell(i, 26).Text = .Cell(i + j, 25).Text
                                    End If
                                End If
                                ' sb collects the child column-5 texts, each preceded by a comma.
                                ' It goes to column 33 with that leading comma.
                                sb = sb & "," & .Cell(i + j, 5).Text
                                a = Split(.Cell(i + j, 26).Text, ",")
                                strtemp1 = Split(.Cell(i + j, 31).Text, ",")
                                Dim tempstr(Int(strtemp1.Length / 5)) As Object
                                For x = 0 To (strtemp1.Length / 5 - 1)

                                    Select Case DM.gljfl(strtemp1(x * 5))
                                        Case 10
                                            ' The TriState arguments turn off digit grouping, so
                                            ' 1234.5678 becomes "1234.568" with no thousands comma
                                            ' that would split the comma-joined column 31. The
                                            ' amount is per unit of the parent: child column 28
                                            ' and child quantity, divided by the parent quantity.
                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / FXMQD.GridM.Cell(i + j, 28).DoubleValue * FXMQD.GridM.Cell(i + j, 12).DoubleValue / FXMQD.GridM.Cell(i, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                                        Case 20 '用户自定义
                                            Dim CLXS As Double
                                            If GetTenderBasicInfo(strtemp1(x * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                                CLXS = 1
                                            Else
                                                CLXS = TYXS_CL
                                            End If
                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(2)) * (CLXS) / FXMQD.GridM.Cell(i + j, 28).DoubleValue * FXMQD.GridM.Cell(i + j, 12).DoubleValue / FXMQD.GridM.Cell(i, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)

                                        ' Classes 21 to 23 and 27, like 31 to 33 below, keep the
                                        ' raw product of the two factors, without scaling to the
                                        ' parent.
                                        Case 21, 22, 23, 27

                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                            '人 材 机

                                        Case 50
                                            If TYXS_CL_YN = True Then
                                                xhl(15) = 1
                                            Else
                                                xhl(15) = TYXS_CL
                                            End If
                                            ' When CheckBox15 is checked, the number in TextBox21
                                            ' replaces the class-50 coefficient.
                                            If FrmMAIN.CheckBox15.Checked = True Then xhl(15) = Val(FrmMAIN.TextBox21.Text)
                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / FXMQD.GridM.Cell(i + j, 28).DoubleValue * FXMQD.GridM.Cell(i + j, 12).DoubleValue / FXMQD.GridM.Cell(i, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)

                                        ' A class not listed here leaves tempstr(x) empty. It is
                                        ' still appended, as ",code,", then reads as 0 and is
                                        ' dropped when Grid2 is filled.
                                        Case 30, 39
                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / FXMQD.GridM.Cell(i + j, 28).DoubleValue * FXMQD.GridM.Cell(i + j, 12).DoubleValue / FXMQD.GridM.Cell(i, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                                        Case 31, 32, 33  '机械费
                                            tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                    End Select
                                Next
                                For x = 0 To (strtemp1.Length / 5 - 1)
                                    .Cell(i, 31).Text = .Cell(i, 31).Text & "," & strtemp1(x * 5) & "," & tempstr(x)
                                Next
                                Dim strtemp2() As String = Split(.Cell(i + j, 27).Text, ",")
                                Select Case XTGZMS
                                    Case 1, 2, 3, 4, 5
                                        For l = 0 To NX
                                            ' Each fee is rounded in steps. It is divided by child
                                            ' column 28 (to 4 places), multiplied by the child
                                            ' quantity (to 3 places), then divided by the parent
                                            ' quantity and multiplied by yscl (to 2 places).
                                            ' Example: fee 800, column 28 = 100, child 50 and
                                            ' parent 200 give 8, 400, then 2.00.
                                            scjl(l) = Val(scjl(l)) + FormatNumber(FormatNumber(FormatNumber(Val(strtemp2(l)) / FXMQD.GridM.Cell(i + j, 28).DoubleValue, 4) * FXMQD.GridM.Cell(i + j, 12).DoubleValue, 3) / FXMQD.GridM.Cell(i, 12).DoubleValue * yscl, 2, TriState.True, TriState.False, TriState.False)
                                        Next
                                End Select
                                .Cell(i, 32).Text = .Cell(i, 32).Text & "+" & .Cell(i + j, 23).Text & .Cell(i + j, 5).Text
                                .Cell(i, 29).Text = .Cell(i, 29).Text & "、" & .Cell(i + j, 29).Text
                                .Cell(i, 30).Text = .Cell(i, 30).Text & "、" & .Cell(i + j, 30).Text
                            End If
                        Next

                        Select Case XTGZMS
                            Case 1, 2, 3, 4, 5

                                ' Only slots 0 to NX - 1 are joined, 33 values, followed by the
                                ' parent's column 15. scjl(33) is not written in this pass.
                                Dim strtemp As String = ""
                                For l = 0 To NX - 1
                                    If l = 0 Then
                                        strtemp = scjl(l)
                                    Else
                                        strtemp = strtemp & "," & scjl(l)
                                    End If
                                Next l
                                strtemp = strtemp & "," & .Cell(i, 15).Text
                                .Cell(i, 27).Text = strtemp
                                ' zjf is fee slot 19 divided by column 15 and rounded. Its range
                                ' picks the unit text for column 28. Example: 1000 / 10 = 100
                                ' falls in 95 to 105 and gives "100". A value outside every range
                                ' leaves gynew as it was for an earlier row.
                                zjf = Math.Round(Math.Round(Val(scjl(19)) / .Cell(i, 15).DoubleValue, 0), 0)
                                Select Case zjf
                                    Case 1 To 1
                                        gynew = ""
                                    Case 10 To 10
                                        gynew = "10"
                                    Case 95 To 105
                                        gynew = "100"
                                    Case 995 To 1005
                                        gynew = "1000"
                                    Case 9995 To 10010
                                        gynew = "10000"
                                End Select
                                .Cell(i, 28).Text = gynew
                        End Select
                        ' Right drops the leading separator. If a column is empty, the length
                        ' becomes -1, that statement fails and is skipped, and the column keeps
                        ' its text.
                        .Cell(i, 31).Text = Right(.Cell(i, 31).Text, Len(.Cell(i, 31).Text) - 1)
                        .Cell(i, 32).Text = Right(.Cell(i, 32).Text, Len(.Cell(i, 32).Text) - 1)
                        .Cell(i, 29).Text = Right(.Cell(i, 29).Text, Len(.Cell(i, 29).Text) - 1)
                        .Cell(i, 30).Text = Right(.Cell(i, 30).Text, Len(.Cell(i, 30).Text) - 1)
                        .Cell(i, 33).Text = sb
                        ' Each pair of separators is removed outright. Example: "x、、y" becomes
                        ' "xy", and three in a row shrink to one.
                        .Cell(i, 30).Text = .Cell(i, 30).Text.Replace("、、", "").Replace("、、、", "").Replace("、、、、", "").Replace("、、、、、", "")
                        If .Cell(i, 30).Text.Trim = "、" Then .Cell(i, 30).Text = ""
                        strtemp1 = Split(.Cell(i, 31).Text, ",")
                        ' Grid2 is used as a scratch table for merging the pairs in column 31.
                        ' Resetting it to one row clears the previous parent's pairs.
                        FrmMAIN.Grid2.AutoRedraw = False
                        FrmMAIN.Grid2.Rows = 1
                        FrmMAIN.Grid2.Cols = 3
                        Dim Rowi As Short = 1
                        ' With several children, classes 21 to 23, 27 and 31 to 33 are left out of
                        ' column 31. In every case, pairs whose value reads as 0 are dropped.
                        If jsgz = True Then
                            For x = 0 To (strtemp1.Length / 2 - 1)
                                Select Case DM.gljfl(strtemp1(x * 2))
                                    Case 21, 22, 23, 27, 31, 32, 33
                                    Case Else
                                        If Val(strtemp1(x * 2 + 1)) <> 0 Then FrmMAIN.Grid2.AddItem(strtemp1(x * 2) & vbTab & strtemp1(x * 2 + 1))
                                End Select
                            Next
                        Else
                            For x = 0 To (strtemp1.Length / 2 - 1)
                                If Val(strtemp1(x * 2 + 1)) <> 0 Then FrmMAIN.Grid2.AddItem(strtemp1(x * 2) & vbTab & strtemp1(x * 2 + 1))
                            Next
                        End If
                        ' Duplicate codes are summed into their first row, and the copies are
                        ' blanked. Example: two rows of 2001 with 1.5 and 0.5 become one row with
                        ' 2.
                        For k = 1 To FrmMAIN.Grid2.Rows - 1
                            For j = k + 1 To FrmMAIN.Grid2.Rows - 1
                                If FrmMAIN.Grid2.Cell(k, 1).Text = FrmMAIN.Grid2.Cell(j, 1).Text And FrmMAIN.Grid2.Cell(k, 1).Text <> "" Then
                                    FrmMAIN.Grid2.Cell(k, 2).Text = FrmMAIN.Grid2.Cell(k, 2).DoubleValue + FrmMAIN.Grid2.Cell(j, 2).DoubleValue
                                    FrmMAIN.Grid2.Cell(j, 1).Text = ""
                                End If
                            Next
                        Next
                        ' Blank rows are deleted from the bottom up so the indices still to be
                        ' visited do not shift.
                        For k = FrmMAIN.Grid2.Rows - 1 To 1 Step -1
                            If FrmMAIN.Grid2.Cell(k, 1).Text = "" Then
                                FrmMAIN.Grid2.Row(k).Delete()
                            End If
                        Next
                        Dim strnew As String = ""
                        For x = 1 To FrmMAIN.Grid2.Rows - 1
                            If FrmMAIN.Grid2.Cell(x, 1).Text = "" Then Exit For
                            strnew = strnew & "," & FrmMAIN.Grid2.Cell(x, 1).Text & "," & FormatNumber(FrmMAIN.Grid2.Cell(x, 2).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                        Next
                        ' If no pair survived, strnew is empty. Right then gets length -1 and
                        ' fails, so column 31 keeps the unmerged text built above.
                        .Cell(i, 31).Text = Right(strnew, Len(strnew) - 1)
                        FrmMAIN.Grid2.AutoRedraw = True
                        FrmMAIN.Grid2.Refresh()

                        ' With several children, the priced material and machine sums are compared
                        ' with fees 1 and 2 of the new column 27. Any shortfall is appended to
                        ' column 31 as C0031 or J0005.
                        If jsgz = True Then

                            Dim tempArr() As String = .Cell(i, 31).Text.Split(",")
                            clftemp = 0
                            jxftemp = 0
                            For k = 0 To (tempArr.Length / 2 - 1)

                                Select Case DM.gljfl(tempArr(k * 2))
                                    Case 20, 24
                                        ' Field 3 of the "┆"-separated CGCLCX text is multiplied
                                        ' by the quantity, and each product is rounded to 2 places
                                        ' before it is summed. Classes 40/41 use CGHNTCX in the
                                        ' same way.
                                        Dim fyhztm() As String = CGCLCX(tempArr(k * 2)).Split("┆")
                                        clftemp = clftemp + Val(FormatNumber(Val(tempArr(k * 2 + 1)) * Val(fyhztm(3)), 2, TriState.True, TriState.False, TriState.False))

                                    Case 40, 41
                                        Dim fyhztm() As String = CGHNTCX(tempArr(k * 2)).Split("┆")
                                        clftemp = clftemp + Val(FormatNumber(Val(tempArr(k * 2 + 1)) * Val(fyhztm(3)), 2, TriState.True, TriState.False, TriState.False))
                                End Select
                            Next
                            Dim strtemp() As String
                            Dim strtemp3 As String = ""
                            For k = 0 To (tempArr.Length / 2 - 1)

                                Select Case Val(Trim(DM.gljfl(tempArr(k * 2))))

                                    Case 30
                                        Dim fyhztm() As String = CGJXCX(tempArr(k * 2)).Split("┆")
                                        jxftemp = jxftemp + Val(FormatNumber(Val(Trim(tempArr(k * 2 + 1))) * Val(fyhztm(3)), 2, TriState.True, TriState.False, TriState.False))
                                    Case 50
                                        '人材机
                                        '中动安装
                                        Dim fyhztm() As String = CGCLCX(tempArr(k * 2)).Split("┆")

                                        jxftemp = jxftemp + Val(FormatNumber(Val(Trim(tempArr(k * 2 + 1))) * Val(fyhztm(3)), 2, TriState.True, TriState.False, TriState.False))
                                End Select
                            Next

                            ' Example: fee 1 = 120.50 and clftemp = 118.20 append C0031 with 2.3.
                            ' Nothing is appended when the fee is not larger than the sum. Fee 2
                            ' is compared with jxftemp after both are rounded to 2 places.
                            Dim scqd() As String = .Cell(i, 27).Text.Split(",")
                            If Val(scqd(1)) > clftemp Then
                                .Cell(i, 31).Text = .Cell(i, 31).Text & ",C0031," & Val(scqd(1)) - clftemp
                            End If

                            If Math.Round(Val(scqd(2)), 2) > Math.Round(jxftemp, 2) Then
                                .Cell(i, 31).Text = .Cell(i, 31).Text & ",J0005," & Math.Round(Val(scqd(2)), 2) - Math.Round(jxftemp, 2)
                            End If

                        End If


                    End If
                End If
                ' A "引用单价" row copies columns 33, 30 and 32 from the first row whose column-2 Tag
                ' equals its column-15 Tag. Unlike QDxh, no quantity test is made here.
                If .Cell(i, 23).Text = "引用单价" Then
                    For j = 1 To .Rows - 1
                        If .Cell(j, 2).Tag = .Cell(i, 15).Tag Then
                            .Cell(i, 33).Text = .Cell(j, 33).Text
                            .Cell(i, 30).Text = .Cell(j, 30).Text
                            .Cell(i, 32).Text = .Cell(j, 32).Text
                            Exit For
                        End If
                    Next
                End If

            Next

        End With

        '机械定额表处理
        With FJCDJ.GridM
            ' For FJCDJ.GridM, only level-1 nodes that have children are rebuilt. Amounts are not
            ' divided by the parent quantity, column 27 carries all 34 slots without column 15,
            ' and column 28 and the C0031/J0005 entries are not touched.
            For i = 1 To .Rows - 2
                NodeTemp = m_Tree2.FindNode(i + 1)
                If NodeTemp.Level = 1 And NodeTemp.ChildrenCount > 0 Then
                    Select Case XTGZMS
                        Case 1, 2, 3, 4, 5

                            For l = 0 To NX
                                scjl(l) = ""
                            Next l
                    End Select
                    '第二次应该清零
                    .Cell(i, 31).Text = ""
                    .Cell(i, 27).Text = ""
                    .Cell(i, 30).Text = ""
                    .Cell(i, 32).Text = ""
                    .Cell(i, 29).Text = ""
                    jsgz = False
                    tmpljxk = ""
                    If FCGXT.CheckBox1.Checked = True Then
                        yscl = .Cell(i + 1, 28).DoubleValue
                    Else
                        yscl = 1
                    End If

                    ' jscllx counts the children accepted by DEMC. Two or more set jsgz, which
                    ' filters classes out of column 31 just as in the first pass.
                    Dim jscllx As Short = 0
                    For j = 1 To NodeTemp.Nodes.Count
                        If DEMC(.Cell(i + j, 23).Text) Then
                            jscllx = jscllx + 1

                            CSsr1 = .Cell(i + j, 26).Text
                            a = Split(CSsr1, ",")
                            strtemp1 = Split(.Cell(i + j, 31).Text, ",")
                            Dim tempstr(Int(strtemp1.Length / 5)) As Object
                            For x = 0 To (strtemp1.Length / 5 - 1)
                                Select Case DM.gljfl(strtemp1(x * 5))
                                    Case 10
                                        ' Here the amount is the child's total, per child column
                                        ' 28 times the child quantity, with no division by the
                                        ' parent quantity.
                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(1)) * Val(a(4)) * HBRG * (Val(FrmMAIN.TextBox19.Text)) / .Cell(i + j, 28).DoubleValue * .Cell(i + j, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                                    Case 20 '用户自定义
                                        Dim CLXS As Double
                                        If GetTenderBasicInfo(strtemp1(x * 5), 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                            CLXS = 1
                                        Else
                                            CLXS = TYXS_CL
                                        End If
                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(2)) * (CLXS) / .Cell(i + j, 28).DoubleValue * .Cell(i + j, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)

                                    Case 21, 22, 23, 27

                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                        '人 材 机

                                    Case 50
                                        If TYXS_CL_YN = True Then
                                            xhl(15) = 1
                                        Else
                                            xhl(15) = TYXS_CL
                                        End If
                                        If FrmMAIN.CheckBox15.Checked = True Then xhl(15) = Val(FrmMAIN.TextBox21.Text)
                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(2)) * (xhl(15)) / .Cell(i + j, 28).DoubleValue * .Cell(i + j, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                                    Case 30, 39
                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)) * Val(a(0)) * Val(a(3)) * Val(a(5)) * HBJX * (Val(FrmMAIN.TextBox21.Text)) / .Cell(i + j, 28).DoubleValue * .Cell(i + j, 12).DoubleValue, 3, TriState.True, TriState.False, TriState.False)

                                    Case 31, 32, 33  '机械费

                                        tempstr(x) = FormatNumber(Val(strtemp1(x * 5 + 2)) * Val(strtemp1(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)

                                End Select
                            Next
                            For x = 0 To (strtemp1.Length / 5 - 1)
                                ' Val turns an empty tempstr entry into 0, so the pair is later
                                ' dropped as zero.
                                .Cell(i, 31).Text = .Cell(i, 31).Text & "," & strtemp1(x * 5) & "," & Val(tempstr(x))
                            Next
                            Dim strtemp2() As String = Split(.Cell(i + j, 27).Text, ",")
                            Select Case XTGZMS
                                Case 1, 2, 3, 4, 5
                                    For l = 0 To NX
                                        ' The fee slots use the same three-step rounding as in the
                                        ' first pass, including the division by the parent
                                        ' quantity and the yscl factor.
                                        scjl(l) = Val(scjl(l)) + FormatNumber(FormatNumber(FormatNumber(Val(strtemp2(l)) / .Cell(i + j, 28).DoubleValue, 4) * .Cell(i + j, 12).DoubleValue, 3) / .Cell(i, 12).DoubleValue * yscl, 2, TriState.True, TriState.False, TriState.False)
                                    Next
                            End Select

                            .Cell(i, 32).Text = .Cell(i, 32).Text & "+" & .Cell(i + j, 23).Text & .Cell(i + j, 5).Text
                            .Cell(i, 29).Text = .Cell(i, 29).Text & "、" & .Cell(i + j, 29).Text
                            .Cell(i, 30).Text = .Cell(i, 30).Text & "、" & .Cell(i + j, 30).Text
                        End If
                    Next
                    Select Case XTGZMS
                        Case 1, 2, 3, 4, 5
                            Dim strtemp As String = ""
                            ' All NX + 1 slots (0 to 33) are joined here, with no column 15 after
                            ' them.
                            For l = 0 To NX
                                If l = 0 Then
                                    strtemp = scjl(l)
                                Else
                                    strtemp = strtemp & "," & scjl(l)
                                End If
                            Next l

                            .Cell(i, 27).Text = strtemp
                    End Select
                    .Cell(i, 31).Text = Right(.Cell(i, 31).Text, Len(.Cell(i, 31).Text) - 1)
                    .Cell(i, 32).Text = Right(.Cell(i, 32).Text, Len(.Cell(i, 32).Text) - 1)
                    .Cell(i, 29).Text = Right(.Cell(i, 29).Text, Len(.Cell(i, 29).Text) - 1)
                    .Cell(i, 30).Text = Right(.Cell(i, 30).Text, Len(.Cell(i, 30).Text) - 1)
                    .Cell(i, 30).Text = .Cell(i, 30).Text.Replace("、、", "").Replace("、、、", "").Replace("、、、、", "").Replace("、、、、、", "")
                    If .Cell(i, 30).Text.Trim = "、" Then .Cell(i, 30).Text = ""
                    strtemp1 = Split(.Cell(i, 31).Text, ",")


                    If jscllx >= 2 Then
                        jsgz = True
                    End If
                    FrmMAIN.Grid2.AutoRedraw = False
                    FrmMAIN.Grid2.Rows = 1
                    FrmMAIN.Grid2.Cols = 3
                    Dim Rowi As Short = 1
                    If jsgz = True Then
                        For x = 0 To (strtemp1.Length / 2 - 1)
                            Select Case DM.gljfl(strtemp1(x * 2))
                                Case 21, 22, 23, 27, 31, 32, 33
                                Case Else
                                    If Val(strtemp1(x * 2 + 1)) <> 0 Then FrmMAIN.Grid2.AddItem(strtemp1(x * 2) & vbTab & strtemp1(x * 2 + 1))
                            End Select
                        Next
                    Else
                        For x = 0 To (strtemp1.Length / 2 - 1)
                            If Val(strtemp1(x * 2 + 1)) <> 0 Then FrmMAIN.Grid2.AddItem(strtemp1(x * 2) & vbTab & strtemp1(x * 2 + 1))
                        Next
                    End If
                    For k = 1 To FrmMAIN.Grid2.Rows - 1
                        For j = k + 1 To FrmMAIN.Grid2.Rows - 1
                            If FrmMAIN.Grid2.Cell(k, 1).Text = FrmMAIN.Grid2.Cell(j, 1).Text And FrmMAIN.Grid2.Cell(k, 1).Text <> "" Then
                                FrmMAIN.Grid2.Cell(k, 2).Text = FrmMAIN.Grid2.Cell(k, 2).DoubleValue + FrmMAIN.Grid2.Cell(j, 2).DoubleValue
                                FrmMAIN.Grid2.Cell(j, 1).Text = ""
                            End If
                        Next
                    Next
                    For k = FrmMAIN.Grid2.Rows - 1 To 1 Step -1
                        If FrmMAIN.Grid2.Cell(k, 1).Text = "" Then
                            FrmMAIN.Grid2.Row(k).Delete()
                        End If
                    Next
                    Dim strnew As String = ""
                    For x = 1 To FrmMAIN.Grid2.Rows - 1
                        If FrmMAIN.Grid2.Cell(x, 1).Text = "" Then Exit For
                        strnew = strnew & "," & FrmMAIN.Grid2.Cell(x, 1).Text & "," & FormatNumber(FrmMAIN.Grid2.Cell(x, 2).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                    Next
                    .Cell(i, 31).Text = Right(strnew, Len(strnew) - 1)
                    FrmMAIN.Grid2.AutoRedraw = True
                    FrmMAIN.Grid2.Refresh()
                End If
            Next
        End With

    End Sub


    ''' <summary>
    ''' Sums twelve fee fields from each child's column 27 into per-unit figures for the parent.
    ''' These go to the parent's column 25, which is copied to the rows that reference it. For
    ''' XTGZMS 1, 3 and 4, it also writes whole-number amounts to column 39 and sums them into the
    ''' FYTJ_ totals.
    ''' </summary>
    Public Sub djfx()
        On Error Resume Next
        Dim treeNode As Node
        ' sgtj has slots 0 to 99. The loop below zeroes 1 to 91, and each row resets the slots it
        ' uses.
        Dim sgtj(99), fl As Double
        Dim strtemp1() As String
        For j = 1 To 91
            sgtj(j) = 0
        Next j
        With FXMQD.GridM
            Select Case XTGZMS
                Case 1, 3, 4
                    ' The scan starts at row 2, so row 1 is never analysed, and it stops at Rows -
                    ' 2.
                    For i = 2 To .Rows - 2

                        treeNode = m_Root.FindNode(i + 1)
                        fl = 0
                        sgtj(1) = 0
                        sgtj(2) = 0
                        sgtj(3) = 0
                        sgtj(21) = 0
                        sgtj(22) = 0
                        sgtj(23) = 0
                        sgtj(25) = 0
                        sgtj(27) = 0
                        sgtj(48) = 0
                        sgtj(58) = 0
                        sgtj(73) = 0
                        sgtj(91) = 0
                        ' A parent must be rejected by DEMC, have columns 10 and 15 filled and
                        ' have children, and its first child must be accepted by DEMC.
                        If Not DEMC(.Cell(i, 23).Text) And Not .Cell(i, 10).Text = "" And Not .Cell(i, 15).Text = "" And treeNode.Nodes.Count > 0 And DEMC(.Cell(i + 1, 23).Text) Then
                            For j = 1 To treeNode.Nodes.Count
                                If DEMC(.Cell(i + j, 23).Text) And Not .Cell(i + j, 12).Text = "" Then
                                    fl = .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    strtemp1 = Split(.Cell(i + j, 27).Text, ",")

                                    ' Child fees 0, 1, 2, 5, 7, 9, 10, 12, 14, 16, 18 and 29 are
                                    ' each taken per col 28 unit times the child quantity. For
                                    ' example, fee 800 with quantity 50 and col 28 = 100 gives
                                    ' 400.
                                    sgtj(1) = sgtj(1) + Val(strtemp1(0)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(2) = sgtj(2) + Val(strtemp1(1)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(3) = sgtj(3) + Val(strtemp1(2)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(21) = sgtj(21) + Val(strtemp1(5)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(22) = sgtj(22) + Val(strtemp1(7)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(23) = sgtj(23) + Val(strtemp1(9)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(25) = sgtj(25) + Val(strtemp1(10)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(27) = sgtj(27) + Val(strtemp1(12)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(48) = sgtj(48) + Val(strtemp1(14)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(58) = sgtj(58) + Val(strtemp1(16)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(73) = sgtj(73) + Val(strtemp1(18)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(91) = sgtj(91) + Val(strtemp1(29)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue


                                End If
                            Next

                            ' Each sum is divided by the parent quantity and rounded to 2 places.
                            ' Example: 400 / 200 = 2.00. The formatted text is stored back into a
                            ' Double.
                            sgtj(1) = Format(FormatNumber(sgtj(1) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(2) = Format(FormatNumber(sgtj(2) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(3) = Format(FormatNumber(sgtj(3) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(21) = Format(FormatNumber(sgtj(21) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(22) = Format(FormatNumber(sgtj(22) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(23) = Format(FormatNumber(sgtj(23) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(25) = Format(FormatNumber(sgtj(25) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(27) = Format(FormatNumber(sgtj(27) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(48) = Format(FormatNumber(sgtj(48) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(58) = Format(FormatNumber(sgtj(58) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(73) = Format(FormatNumber(sgtj(73) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            sgtj(91) = Format(FormatNumber(sgtj(91) / .Cell(i, 12).DoubleValue, 2), "0.00")
                            ' Column 25 lists the 12 per-unit figures in the order of the sgtj
                            ' slots above. The final pass below and the column-39 write read them
                            ' back in that order.
                            .Cell(i, 25).Text = CStr(sgtj(1)) & "," & sgtj(2) & "," & sgtj(3) & "," & sgtj(21) & "," & sgtj(22) & "," & sgtj(23) & "," & sgtj(25) & "," & sgtj(27) & "," & sgtj(48) & "," & sgtj(58) & "," & sgtj(73) & "," & sgtj(91)
                            ' Every row whose column-15 Tag points at this parent's column-2 Tag
                            ' receives the same column 25. That is the "引用单价" link, seen from the
                            ' source's side.
                            For j = 1 To .Rows - 1
                                If .Cell(j, 15).Tag = .Cell(i, 2).Tag Then
                                    .Cell(j, 25).Text = .Cell(i, 25).Text
                                End If
                            Next
                            ' Each amount is the per-unit figure times the parent quantity,
                            ' rounded to a whole number. Math.Round rounds halves to even, so 1.25
                            ' × 2 = 2.5 gives 2, and 3.5 gives 4.
                            .Cell(i, 39).Text = CStr(Math.Round(sgtj(1) * .Cell(i, 12).DoubleValue)) & "," & Math.Round(sgtj(2) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(3) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(21) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(22) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(23) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(25) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(27) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(48) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(58) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(73) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(91) * .Cell(i, 12).DoubleValue)
                        End If
                    Next
                Case 2
                    For i = 2 To .Rows - 2

                        treeNode = m_Root.FindNode(i + 1)
                        sgtj(1) = 0
                        sgtj(2) = 0
                        sgtj(3) = 0
                        sgtj(21) = 0
                        sgtj(22) = 0
                        sgtj(23) = 0
                        sgtj(94) = 0
                        sgtj(95) = 0
                        sgtj(96) = 0
                        sgtj(97) = 0
                        sgtj(98) = 0
                        sgtj(99) = 0

                        sgtj(25) = 0

                        sgtj(58) = 0
                        sgtj(73) = 0

                        ' Rule set 2 tests column 12 instead of column 10 and does not require the
                        ' first child to be accepted by DEMC.
                        If Not DEMC(.Cell(i, 23).Text) And Not .Cell(i, 12).Text = "" And Not .Cell(i, 15).Text = "" And treeNode.Nodes.Count > 0 Then


                            For j = 1 To treeNode.Nodes.Count
                                If DEMC(.Cell(i + j, 23).Text) And Not .Cell(i + j, 12).Text = "" Then
                                    strtemp1 = Split(.Cell(i + j, 27).Text, ",")

                                    sgtj(1) = sgtj(1) + Val(strtemp1(0)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(2) = sgtj(2) + Val(strtemp1(1)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(3) = sgtj(3) + Val(strtemp1(2)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(21) = sgtj(21) + Val(strtemp1(5)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(22) = sgtj(22) + Val(strtemp1(7)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(23) = sgtj(23) + Val(strtemp1(9)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(94) = sgtj(94) + Val(strtemp1(11)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(95) = sgtj(95) + Val(strtemp1(12)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(96) = sgtj(96) + Val(strtemp1(14)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(97) = sgtj(97) + Val(strtemp1(16)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(98) = sgtj(98) + Val(strtemp1(18)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(99) = sgtj(99) + Val(strtemp1(20)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue


                                    sgtj(25) = sgtj(25) + Val(strtemp1(22)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue

                                    sgtj(58) = sgtj(58) + Val(strtemp1(27)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue
                                    sgtj(73) = sgtj(73) + Val(strtemp1(29)) * .Cell(i + j, 12).DoubleValue / .Cell(i + j, 28).DoubleValue

                                End If
                            Next
                            ' Math.Round to 2 places also rounds halves to even, for example 0.125
                            ' to 0.12.
                            sgtj(1) = Math.Round(sgtj(1) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(2) = Math.Round(sgtj(2) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(3) = Math.Round(sgtj(3) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(21) = Math.Round(sgtj(21) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(22) = Math.Round(sgtj(22) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(23) = Math.Round(sgtj(23) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(94) = Math.Round(sgtj(94) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(95) = Math.Round(sgtj(95) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(96) = Math.Round(sgtj(96) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(97) = Math.Round(sgtj(97) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(98) = Math.Round(sgtj(98) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(99) = Math.Round(sgtj(99) / .Cell(i, 12).DoubleValue, 2)

                            sgtj(25) = Math.Round(sgtj(25) / .Cell(i, 12).DoubleValue, 2)

                            sgtj(58) = Math.Round(sgtj(58) / .Cell(i, 12).DoubleValue, 2)
                            sgtj(73) = Math.Round(sgtj(73) / .Cell(i, 12).DoubleValue, 2)

                            ' Col 25 holds the 12 values in the order rule set 2 reads them back
                            ' (其他直接费 and 现场经费 after 机械费). Rule set 2 writes no col 39.
                            .Cell(i, 25).Text = CStr(sgtj(1)) & "," & sgtj(2) & "," & sgtj(3) & "," & sgtj(21) & "," & sgtj(22) & "," & sgtj(23) & "," & sgtj(94) & "," & sgtj(95) & "," & sgtj(96) & "," & sgtj(97) & "," & sgtj(98) & "," & sgtj(99)
                        End If
                    Next
            End Select


            Dim qdsr As String
            Select Case XTGZMS
                ' In a second pass, each "引用单价" row turns the column 25 copied from its source
                ' into column 39 using its own quantity. Example: a first figure of 2.00 with
                ' quantity 30 gives 60. This runs after the first loop so the copies are in place.
                Case 1, 3, 4
                    For i = 1 To .Rows - 1
                        qdsr = .Cell(i, 25).Text
                        If .Cell(i, 23).Text = "引用单价" Then
                            Dim strtemp() As String = .Cell(i, 25).Text.Split(",")
                            sgtj(1) = strtemp(0)
                            sgtj(2) = strtemp(1)
                            sgtj(3) = strtemp(2)
                            sgtj(21) = strtemp(3)
                            sgtj(22) = strtemp(4)
                            sgtj(23) = strtemp(5)
                            sgtj(25) = strtemp(6)
                            sgtj(27) = strtemp(7)
                            sgtj(48) = strtemp(8)
                            sgtj(58) = strtemp(9)
                            sgtj(73) = strtemp(10)
                            sgtj(91) = strtemp(11)
                            .Cell(i, 39).Text = CStr(Math.Round(sgtj(1) * .Cell(i, 12).DoubleValue)) & "," & Math.Round(sgtj(2) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(3) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(21) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(22) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(23) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(25) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(27) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(48) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(58) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(73) * .Cell(i, 12).DoubleValue) & "," & Math.Round(sgtj(91) * .Cell(i, 12).DoubleValue)
                        End If
                    Next
                    ' The FYTJ_ totals are zeroed and then summed over every row with a non-empty
                    ' column 39.
                    FYTJ_RGF = 0
                    FYTJ_CLF = 0
                    FYTJ_JXF = 0
                    FYTJ_CSF = 0
                    FYTJ_JJF = 0
                    FYTJ_LRF = 0
                    FYTJ_CLBC = 0
                    FYTJ_RGBC = 0
                    FYTJ_SJF = 0
                    For i = 1 To .Rows - 1
                        If .Cell(i, 39).Text <> "" Then
                            strtemp1 = .Cell(i, 39).Text.Split(",")
                            ' Field 11 goes into FYTJ_RGF and also, alone, into FYTJ_RGBC.
                            ' Example: field 0 = 400 and field 11 = 15 add 415 to RGF and 15 to
                            ' RGBC. Fields 8 to 10 are not added to any total.
                            FYTJ_RGF = FYTJ_RGF + Val(strtemp1(0)) + Val(strtemp1(11))
                            FYTJ_CLF = FYTJ_CLF + Val(strtemp1(1))
                            FYTJ_JXF = FYTJ_JXF + Val(strtemp1(2))
                            FYTJ_CSF = FYTJ_CSF + Val(strtemp1(3))
                            FYTJ_JJF = FYTJ_JJF + Val(strtemp1(4))
                            FYTJ_LRF = FYTJ_LRF + Val(strtemp1(5))
                            FYTJ_CLBC = FYTJ_CLBC + Val(strtemp1(6))
                            FYTJ_RGBC = FYTJ_RGBC + Val(strtemp1(11))
                            FYTJ_SJF = FYTJ_SJF + Val(strtemp1(7))
                        End If
                    Next
            End Select
        End With
    End Sub


End Class

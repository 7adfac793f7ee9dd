' Recomputes the unit price of one bill line stored in a grid row. lx 1 works on FXMQD.GridM and
' lx 2 on FJCDJ.GridM, and the row's own cells supply the resource list, the fee rates, the rate
' flags and the divisor. Jsqddj first totals the resources by their DM.gljfl category, using
' records from CGCLCX, CGHNTCX, CGJXCX and FCLK.GRID1. It then adds percentage items and runs a
' fee cascade chosen by XTGZMS, in which most fees are taken on a base that already includes the
' fees before them. The results go back into columns 15, 25, 26 and 27 of the same row, and for lx
' 2 also into column 17, while rows with a zero-priced resource are appended to XT_CLLJ1 or
' XT_CLLJ2.
Imports ADODB
Imports FlexCell.Grid
Partial Public Class CXJS
    ''' <summary>
    ''' row is only read here: it is copied into i, and i is the row the results are written back to
    ''' at the end.
    ''' </summary>
    Public Sub Jsqddj(ByVal lx As Integer, ByRef row As Int16)
        ' With On Error Resume Next a failing statement is skipped and the next one runs, so a bad
        ' index or conversion leaves its target at its earlier value instead of stopping the
        ' calculation.
        On Error Resume Next
        Dim bhcddj As Int16
        Dim gcmc, zjf, yehj, gChjweidaifl, rgcb, gdjdzjtpb, jxcbj, wbsqcl, zjfyrgcb As String
        Dim SJ As String
        Dim sl, ycldj As Double
        Dim msx(), shuzu1(), vf(), arr1(), shuzu(), jiax(), bgj() As String
        Dim zcj2, zcj, zcj1, zcj6, zcj3, jxf, yjje, zcj8, yj10, yj5, yj2, yj8, yj9, wcbgs As Double
        Dim BHCDHJ1, sbf, zjfy, yj, yj1, yj7, rgf, qtfy, yj3 As Double
        Dim fl1, fl2, fl3, fl4, fl5, fl6, aaaa As String
        Dim zjfyl, jhzjl, tzfl, zjfyk, jhzjk, tzfk, ycljsdj As String
        Dim jxcb, rgcb1 As Double
        Dim zjfhj, jsjs, jx, ycljsj, yclj, jhjs, jhje, tzjs, tzje, ttjs, tt, jsjs6, fy6, jsjs7, fy7, hj, cl, rgcbje As Double
        ' sjws is the number of decimals a quantity or percentage is rounded to before it is
        ' multiplied; every money amount is rounded to 2 decimals.
        Dim sjws As Integer = 3

        If lx = 1 Then
            bhcddj = FXMQD.GridM.Rows - 1
        ElseIf lx = 2 Then
            bhcddj = FJCDJ.GridM.Rows - 1
        End If
        i = row
        If lx = 1 Then
            gcmc = FXMQD.GridM.Cell(row, 23).Text
            zjf = FXMQD.GridM.Cell(row, 31).Text
        ElseIf lx = 2 Then
            gcmc = FJCDJ.GridM.Cell(row, 23).Text
            zjf = FJCDJ.GridM.Cell(row, 31).Text
        End If
        ' A row whose name makes DEMC return True, or whose resource list in column 31 is empty,
        ' is left untouched.
        If DEMC(gcmc) = False And zjf <> "" Then
            If lx = 1 Then
                ' Column 24 holds the fee category name, 25 the comma-separated fee rates, 27 the
                ' breakdown to be rebuilt, 28 the divisor of the unit price, 31 the resource pairs
                ' and 32 the flags choosing each rate's source.
                yehj = FXMQD.GridM.Cell(row, 15).Text
                gChjweidaifl = FXMQD.GridM.Cell(row, 24).Text
                rgcb = FXMQD.GridM.Cell(row, 25).Text
                gdjdzjtpb = FXMQD.GridM.Cell(row, 26).Text
                jxcbj = FXMQD.GridM.Cell(row, 27).Text
                wbsqcl = FXMQD.GridM.Cell(row, 28).Text
                zjf = FXMQD.GridM.Cell(row, 31).Text
                zjfyrgcb = FXMQD.GridM.Cell(row, 32).Text
            ElseIf lx = 2 Then
                yehj = FJCDJ.GridM.Cell(row, 15).Text
                gChjweidaifl = FJCDJ.GridM.Cell(row, 24).Text
                rgcb = FJCDJ.GridM.Cell(row, 25).Text
                gdjdzjtpb = FJCDJ.GridM.Cell(row, 26).Text
                jxcbj = FJCDJ.GridM.Cell(row, 27).Text
                wbsqcl = FJCDJ.GridM.Cell(row, 28).Text
                zjf = FJCDJ.GridM.Cell(row, 31).Text
                zjfyrgcb = FJCDJ.GridM.Cell(row, 32).Text
            End If
            ' zcj2, zcj and zcj1 total three resource groups (category 10; 20, 24, 40 and 41; 50,
            ' 30 and 39). zcj3, jxf and yjje total the same groups again and also take the
            ' percentage items, and zcj6 totals field 4 of every record.
            zcj2 = 0
            zcj = 0
            zcj1 = 0
            zcj6 = 0
            zcj3 = 0
            jxf = 0
            yjje = 0
            zcj8 = 0
            yj10 = 0
            yj5 = 0
            yj2 = 0
            yj8 = 0
            yj9 = 0
            wcbgs = 0
            msx = Split(gdjdzjtpb, ",")
            ' zjf is a flat list in which even indexes hold a resource code and odd indexes its
            ' amount, so four fields give two resources and the loop runs over half the field
            ' count.
            shuzu1 = Split(zjf, ",")
            For x = 0 To (shuzu1.Length) / 2 - 1
                SJ = shuzu1(x * 2)
                ' A resource missing from its list leaves these unread, so it is priced at 0 and its
                ' row listed, not at the price of the resource read before it.
                AA = Nothing : sl = 0 : ycldj = 0
                ' The category from DM.gljfl decides which lookup supplies the record and which
                ' totals it feeds; an unlisted category adds nothing in this pass. Each record is
                ' split on "┆", and fields 3 and 4 are read as two prices.
                Select Case DM.gljfl(SJ)
                    Case 10 '计价材料单价
                        AA = CGCLCX(SJ).Split("┆")
                        sl = Val(AA(3))
                        ycldj = Val(AA(4))
                        ' A zero price in field 3 appends "," and the row number to the list for
                        ' this grid; several zero-priced resources in one row append the row more
                        ' than once.
                        If Val(sl) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & CStr(i)
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & CStr(i)
                            End If
                        End If
                        ' Each amount is price times quantity, with the quantity first rounded to
                        ' sjws places. For example, price 12.5 and quantity 0.1236 give 12.5 ×
                        ' 0.124 = 1.55. GroupDigits False keeps the formatted text free of
                        ' separators, so it converts back to a number when added.
                        zcj2 = zcj2 + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj6 = zcj6 + FormatNumber(Val(ycldj) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj3 = zcj3 + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                    ' Categories 20 and 24 use the same lookup as category 10 but feed zcj and jxf
                    ' instead of zcj2 and zcj3.
                    Case 20, 24 '计价材料合价
                        AAA = CGCLCX(SJ)
                        AA = CGCLCX(SJ).Split("┆")
                        sl = Val(AA(3))
                        ycldj = Val(AA(4))
                        If Val(sl) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & CStr(i)
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & CStr(i)
                            End If
                        End If
                        zcj = zcj + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj6 = zcj6 + FormatNumber(Val(ycldj) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        jxf = jxf + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                    ' Categories 40 and 41 take their record from CGHNTCX and feed the same totals
                    ' as 20 and 24.
                    Case 40, 41 '含税材料
                        AAA = CGHNTCX(SJ)
                        AA = CGHNTCX(SJ).Split("┆")
                        sl = Val(AA(3))
                        ycldj = Val(AA(4))
                        If Val(sl) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & CStr(i)
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & CStr(i)
                            End If
                        End If
                        zcj = zcj + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj6 = zcj6 + FormatNumber(Val(ycldj) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        jxf = jxf + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                    ' Category 50 feeds zcj1 and yjje; these same resources are priced again from
                    ' FCLK.GRID1 in the next pass.
                    Case 50 '计价人工
                        AAA = CGCLCX(SJ)
                        AA = CGCLCX(SJ).Split("┆")
                        sl = Val(AA(3))
                        ycldj = Val(AA(4))
                        If Val(sl) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & CStr(i)
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & CStr(i)
                            End If
                        End If
                        zcj1 = zcj1 + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj6 = zcj6 + FormatNumber(Val(ycldj) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        yjje = yjje + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                    ' Categories 30 and 39 are not checked for a zero price, so they never add the
                    ' row to the XT_CLLJ lists.
                    Case 30, 39 '计价机械
                        AAA = CGJXCX(SJ)
                        AA = CGJXCX(SJ).Split("┆")
                        sl = Val(AA(3))
                        ycldj = Val(AA(4))
                        zcj1 = zcj1 + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        zcj6 = zcj6 + FormatNumber(Val(ycldj) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                        yjje = yjje + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                End Select
            Next x
            ' BHCDHJ1 re-prices only the category-50 resources, using FCLK.GRID1 column 5 of the
            ' row whose column 1 matches the code; a code not found there counts as 0. Several
            ' percentage items below subtract it from their bases.
            BHCDHJ1 = 0
            For x = 0 To (shuzu1.Length) / 2 - 1
                SJ = shuzu1(x * 2)
                If DM.gljfl(SJ) = 50 Then
                    sl = 0
                    For k = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(k, 1).Text = SJ Then
                            sl = FCLK.GRID1.Cell(k, 5).DoubleValue
                            ycldj = FCLK.GRID1.Cell(k, 6).DoubleValue
                            Exit For
                        End If
                    Next
                    BHCDHJ1 = BHCDHJ1 + FormatNumber(Val(sl) * FormatNumber(Val(shuzu1(x * 2 + 1)), sjws), 2, True, False, False)
                End If
            Next
            sbf = 0
            zjfy = 0
            yj = 0
            yj1 = 0
            yj7 = 0
            rgf = 0
            ' In this pass each pair's amount is a percent of a base built from the totals above.
            ' Pairs run in list order, so an item whose base is jxf sees only the percentage items
            ' listed before it, and zcj and zcj1 are raised only after the loop, so bases here use
            ' the resource totals alone.
            For x = 0 To (shuzu1.Length) / 2 - 1
                SJ = shuzu1(x * 2)
                Select Case DM.gljfl(SJ)
                    Case 21  '不含设备费
                        yj10 = Val(zcj1) + Val(zcj2) - Val(BHCDHJ1)
                        ' Example: zcj1 200, zcj2 300, BHCDHJ1 50 and amount 10 give yj10 450 and
                        ' zjfy 45.00.
                        zjfy = FormatNumber(Val(yj10) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        jxf = jxf + Val(zjfy)
                    Case 22  '设备费
                        ' Only the named project type takes this item on jxf, which already holds
                        ' any earlier items; all others take it on zcj.
                        Select Case gcmc
                            Case "浙江水利安装"
                                yj5 = jxf
                                sbf = FormatNumber(Val(yj5) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                                jxf = jxf + Val(sbf)
                            Case Else
                                yj5 = zcj
                                sbf = FormatNumber(Val(yj5) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                                jxf = jxf + Val(sbf)
                        End Select
                    Case 23   '人工费
                        yj2 = zcj2
                        rgf = FormatNumber(zcj2 * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        jxf = jxf + Val(rgf)
                    Case 26 '管理费
                        ' Cases 26 and 27 set qtfy and record their base in wcbgs but add to
                        ' neither jxf nor yjje; qtfy joins both zjfhj and jsjs later. If both
                        ' cases occur, the later pair's value is kept.
                        yj3 = zcj2 + zcj + zcj1
                        qtfy = FormatNumber(yj3 * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        wcbgs = yj3
                    Case 27
                        yj3 = zcj2 + zcj + zcj1 - BHCDHJ1
                        qtfy = FormatNumber(yj3 * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        wcbgs = yj3
                    Case 31
                        yj8 = Val(zcj1) - Val(BHCDHJ1)
                        yj = FormatNumber(Val(yj8) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        yjje = yjje + Val(yj)
                    Case 32
                        yj9 = Val(zcj2)
                        yj1 = FormatNumber(Val(yj9) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        yjje = yjje + yj1
                    Case 33 '按人材机
                        wcbgs = zcj + Val(zcj1) - Val(BHCDHJ1)
                        yj7 = FormatNumber(Val(wcbgs) * FormatNumber(Val(shuzu1(x * 2 + 1)) / 100, sjws), 2, True, False, False)
                        yjje = yjje + yj7
                End Select
            Next x
            ' zcj and zcj1 take only the last value of each percentage item, whereas jxf and yjje
            ' added every occurrence, so a category repeated in the list counts differently in the
            ' two sets of totals.
            zcj = Val(zcj) + Val(sbf) + Val(zjfy) + rgf
            zcj1 = Val(zcj1) + Val(yj) + Val(yj1) + Val(yj7)
            ' XTGZMS picks the rule set: 1, 3 and 4 share one cascade, and 2 and 5 share another.
            ' Any other value writes rgcb, jxcbj and yehj back exactly as they were read.
            If XTGZMS = 1 Or XTGZMS = 3 Or XTGZMS = 4 Then
                If gChjweidaifl <> "不计费" Then
                    ' Slots 0 to 2 and 4 to 6 of the stored list are six fee rates, and slot 3 is
                    ' a separate value. A flag "1" at the matching vf position replaces a stored
                    ' rate with the one from the FFLK.BG_FL row whose column 1 equals the
                    ' category.
                    arr1 = Split(rgcb, ",")
                    zjfyl = arr1(0)
                    jhzjl = arr1(1)
                    tzfl = arr1(2)
                    zjfyk = arr1(4)
                    jhzjk = arr1(5)
                    tzfk = arr1(6)
                    ycljsdj = arr1(3)
                    vf = Split(zjfyrgcb, ",")
                    Select Case XTGZMS
                        Case 1
                            ' Mode 1 compares trimmed names and reads columns 9 and 12 to 16;
                            ' modes 3 and 4 compare exactly and use their own columns. If no row
                            ' matches, fl1 to fl6 stay Nothing and the rebuilt list has empty
                            ' fields, which Val later reads as 0.
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text.Trim = gChjweidaifl.Trim Then
                                    If vf(0) = "1" Then
                                        fl1 = FFLK.BG_FL.Cell(j, 9).Text
                                    Else
                                        fl1 = zjfyl
                                    End If

                                    If vf(1) = "1" Then
                                        fl2 = FFLK.BG_FL.Cell(j, 12).Text
                                    Else
                                        fl2 = jhzjl
                                    End If

                                    If vf(2) = "1" Then
                                        fl3 = FFLK.BG_FL.Cell(j, 13).Text
                                    Else
                                        fl3 = tzfl
                                    End If
                                    If vf(3) = "1" Then
                                        fl4 = FFLK.BG_FL.Cell(j, 14).Text
                                    Else
                                        fl4 = zjfyk
                                    End If

                                    If vf(4) = "1" Then
                                        fl5 = FFLK.BG_FL.Cell(j, 15).Text
                                    Else
                                        fl5 = jhzjk
                                    End If
                                    If vf(5) = "1" Then
                                        fl6 = FFLK.BG_FL.Cell(j, 16).Text
                                    Else
                                        fl6 = tzfk
                                    End If
                                    Exit For
                                End If
                            Next

                        Case 3
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = gChjweidaifl Then
                                    If vf(0) = "1" Then
                                        fl1 = FFLK.BG_FL.Cell(j, 8).Text
                                    Else
                                        fl1 = zjfyl
                                    End If
                                    If vf(1) = "1" Then
                                        fl2 = FFLK.BG_FL.Cell(j, 9).Text
                                    Else
                                        fl2 = jhzjl
                                    End If
                                    If vf(2) = "1" Then
                                        fl3 = FFLK.BG_FL.Cell(j, 10).Text
                                    Else
                                        fl3 = tzfl
                                    End If
                                    If vf(3) = "1" Then
                                        fl4 = FFLK.BG_FL.Cell(j, 11).Text
                                    Else
                                        fl4 = zjfyk
                                    End If
                                    If vf(4) = "1" Then
                                        fl5 = FFLK.BG_FL.Cell(j, 12).Text
                                    Else
                                        fl5 = jhzjk
                                    End If
                                    If vf(5) = "1" Then
                                        fl6 = FFLK.BG_FL.Cell(j, 13).Text
                                    Else
                                        fl6 = tzfk
                                    End If
                                    Exit For
                                End If
                            Next

                        Case 4
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = gChjweidaifl Then

                                    If vf(0) = "1" Then
                                        fl1 = FFLK.BG_FL.Cell(j, 7).Text
                                    Else
                                        fl1 = zjfyl
                                    End If
                                    If vf(1) = "1" Then
                                        fl2 = FFLK.BG_FL.Cell(j, 8).Text
                                    Else
                                        fl2 = jhzjl
                                    End If

                                    If vf(2) = "1" Then
                                        fl3 = FFLK.BG_FL.Cell(j, 9).Text
                                    Else
                                        fl3 = tzfl
                                    End If

                                    If vf(3) = "1" Then
                                        fl4 = FFLK.BG_FL.Cell(j, 19).Text
                                    Else
                                        fl4 = zjfyk
                                    End If
                                    If vf(4) = "1" Then
                                        fl5 = FFLK.BG_FL.Cell(j, 11).Text
                                    Else
                                        fl5 = jhzjk
                                    End If
                                    If vf(5) = "1" Then
                                        fl6 = FFLK.BG_FL.Cell(j, 12).Text
                                    Else
                                        fl6 = tzfk
                                    End If
                                    Exit For
                                End If
                            Next
                    End Select
                    ' vf(6) decides whether slot 3 comes from GetPValuebyCode("GCSJ") or keeps its
                    ' stored value.
                    If Val(vf(6)) = 1 Then
                        aaaa = GetPValuebyCode("GCSJ")
                    Else
                        aaaa = ycljsdj
                    End If
                    ' jxcb and rgcb1 are never assigned in this method, so fields 7 and 8 are
                    ' written as 0, and cl and rgcbje below also come out as 0.
                    rgcb = fl1 & "," & fl2 & "," & fl3 & "," & aaaa & "," & fl4 & "," & fl5 & "," & fl6 & "," & jxcb & "," & rgcb1
                End If
                ' For the "不计费" category, the rates are used exactly as stored in column 25.
                jiax = Split(rgcb, ",")
                ' zjfhj adds qtfy to zcj2, zcj and zcj1, which are resources plus percentage
                ' items. jsjs adds qtfy to zcj3, jxf and yjje and is the base of the first fee.
                zjfhj = FormatNumber(CDbl(Val(zcj2) + Val(zcj) + Val(zcj1) + qtfy), 2, True, False, False)
                jsjs = FormatNumber(CDbl(Val(zcj3) + Val(jxf) + Val(yjje) + qtfy), 2, True, False, False)
                ' Example: jsjs 1000 and rate 5 give jx 50.00. Outside the named project types,
                ' the next fee's base is then 1050, and a rate of 2 gives yclj 21.00.
                jx = FormatNumber(CSng(FormatNumber(Val(jsjs) * Val(jiax(0)) / 100, 2)), 2, True, False, False)
                ' These checks run in order and each later one overrides the earlier: first the
                ' named project types, then any category containing "安装", and finally, under mode
                ' 4, the category test alone.
                If gcmc = "浙江水利安装" Or gcmc = "03水电安装预算" Then
                    ycljsj = zcj2
                    yclj = FormatNumber(CSng(FormatNumber(zcj2 * Val(jiax(1)) / 100, 2)), 2, True, False, False)
                Else
                    ycljsj = Val(jsjs) + Val(jx)
                    yclj = FormatNumber(CSng(FormatNumber(ycljsj * Val(jiax(1)) / 100, 2)), 2, True, False, False)
                    cl = FormatNumber(CSng(FormatNumber(ycljsj * jxcb / 100, 2)), 2, True, False, False)
                    rgcbje = FormatNumber(CSng(FormatNumber(ycljsj * rgcb1 / 100, 2)), 2, True, False, False)
                End If
                '20140913 解决冷热安装，要求不取安装费率二的费用
                If InStr(1, gChjweidaifl, "安装") <> 0 Then
                    ycljsj = zcj2
                    yclj = FormatNumber(CSng(FormatNumber(zcj2 * Val(jiax(1)) / 100, 2)), 2, True, False, False)
                End If
                If XTGZMS = 4 Then '华北东北规则下对于机械土石方工程取两遍安装费率一
                    Select Case gChjweidaifl
                        Case "机械土石方工程"
                            ycljsj = Val(jsjs) + Val(jx)
                            yclj = FormatNumber(CSng(FormatNumber(ycljsj * Val(jiax(1)) / 100, 2)), 2, True, False, False)
                        Case Else
                            ycljsj = zcj2
                            yclj = FormatNumber(CSng(FormatNumber(zcj2 * Val(jiax(1)) / 100, 2)), 2, True, False, False)
                    End Select
                End If

                ' Continuing the example, jhjs is 1000 + 50 + 21 = 1071, and a rate of 10 gives
                ' jhje 107.10.
                jhjs = Val(jsjs) + Val(jx) + Val(yclj)
                jhje = FormatNumber(CSng(FormatNumber(jhjs * Val(jiax(2)) / 100, 2)), 2, True, False, False)
                ' zcj6 is rounded here and then added whole into every later base, without a rate
                ' of its own.
                zcj6 = FormatNumber(CDbl(zcj6), 2, True, False, False)
                ' tzjs starts from zjfhj rather than jsjs and adds the fees so far; its rate is
                ' slot 3, the value chosen by vf(6).
                tzjs = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6)
                tzje = FormatNumber(CSng(FormatNumber(tzjs * Val(jiax(3)) / 100, 2)), 2, True, False, False)
                ttjs = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje)
                tt = FormatNumber(ttjs * Val(jiax(4)) / 100, 2, True, False, False)
                ' CheckBox8 adds tt to the base of fy6, and CheckBox9 adds fy6, but not tt, to the
                ' base of fy7.
                If FFLK.CheckBox8.Checked Then
                    jsjs6 = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje) + Val(tt)
                    fy6 = FormatNumber(jsjs6 * Val(jiax(5)) / 100, 2, True, False, False)
                Else
                    jsjs6 = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje)
                    fy6 = FormatNumber(jsjs6 * Val(jiax(5)) / 100, 2, True, False, False)
                End If
                If FFLK.CheckBox9.Checked Then
                    jsjs7 = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje) + Val(fy6)
                    fy7 = FormatNumber(jsjs7 * Val(jiax(6)) / 100, 2, True, False, False)
                Else
                    jsjs7 = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje)
                    fy7 = FormatNumber(jsjs7 * Val(jiax(6)) / 100, 2, True, False, False)
                End If

                hj = Val(zjfhj) + Val(jx) + Val(yclj) + Val(jhje) + Val(zcj6) + Val(tzje) + Val(tt) + Val(fy6) + Val(fy7)

                ' jxcbj is rebuilt as 28 comma-separated figures: the group totals, then each base
                ' and fee in cascade order, the total, and the percentage-item bases last.
                jxcbj = CStr(Val(zcj2)) & "," & zcj & "," & zcj1 & "," & zjfhj & "," & jsjs & "," & jx & "," & ycljsj & "," & yclj & "," & jhjs & "," & jhje & "," & zcj6 & "," & tzjs & "," & tzje & "," & ttjs & "," & tt & "," & jsjs6 & _
                "," & fy6 & "," & jsjs7 & "," & fy7 & "," & hj & "," & cl & "," & rgcbje & "," & yj10 & "," & yj5 & "," & yj2 & "," & yj8 & "," & yj9 & "," & wcbgs
                ' The unit price is the total divided by column 28. If that cell is empty, CDbl
                ' fails, the assignment is skipped and column 15 keeps its old value.
                yehj = FormatNumber(Val(hj) / CDbl(wbsqcl), 2, True, False, False)
            ElseIf XTGZMS = 2 Or XTGZMS = 5 Then
                ' Slot 4 is never taken from a flag: whenever the list is rebuilt it is
                ' GetPValuebyCode("GCSJ"), and the seven flags map slots 0 to 3 and 5 to 7 to
                ' columns 6 to 12.
                ReDim shuzu(7)
                If gChjweidaifl <> "不计费" Then
                    arr1 = Split(rgcb, ",")

                    vf = Split(zjfyrgcb, ",")
                    ' The search starts at row 2, so unlike the mode 1, 3 and 4 search, row 1 of
                    ' FFLK.BG_FL is never matched here.
                    For j = 2 To FFLK.BG_FL.Rows - 1
                        If FFLK.BG_FL.Cell(j, 1).Text = gChjweidaifl Then

                            If vf(0) = "1" Then
                                shuzu(0) = FFLK.BG_FL.Cell(j, 6).Text
                            Else
                                shuzu(0) = arr1(0)
                            End If
                            If vf(1) = "1" Then
                                shuzu(1) = FFLK.BG_FL.Cell(j, 7).Text
                            Else
                                shuzu(1) = arr1(1)
                            End If

                            If vf(2) = "1" Then
                                shuzu(2) = FFLK.BG_FL.Cell(j, 8).Text
                            Else
                                shuzu(2) = arr1(2)
                            End If
                            If vf(3) = "1" Then
                                shuzu(3) = FFLK.BG_FL.Cell(j, 9).Text
                            Else
                                shuzu(3) = arr1(3)
                            End If
                            If vf(4) = "1" Then
                                shuzu(5) = FFLK.BG_FL.Cell(j, 10).Text
                            Else
                                shuzu(5) = arr1(5)
                            End If
                            If vf(5) = "1" Then
                                shuzu(6) = FFLK.BG_FL.Cell(j, 11).Text
                            Else
                                shuzu(6) = arr1(6)
                            End If
                            If vf(6) = "1" Then
                                shuzu(7) = FFLK.BG_FL.Cell(j, 12).Text
                            Else
                                shuzu(7) = arr1(7)
                            End If

                            Exit For
                        End If
                    Next
                    rgcb = shuzu(0) & "," & shuzu(1) & "," & shuzu(2) & "," & shuzu(3) & "," & GetPValuebyCode("GCSJ") & "," & shuzu(5) & "," & shuzu(6) & "," & shuzu(7)
                End If

                ' yj4 holds the fees by position and bg their bases. bg(0) equals jsjs above but
                ' is not rounded, and bg(7) is the base of the second fee.
                Dim yj4(9), bg(7) As Double
                bgj = Split(rgcb, ",")
                yj4(0) = FormatNumber(CDbl(Val(zcj2) + Val(zcj) + Val(zcj1) + qtfy), 2, True, False, False)
                bg(0) = Val(zcj3) + Val(jxf) + Val(yjje) + qtfy
                yj4(1) = FormatNumber(CSng(bg(0) * Val(bgj(0)) / 100), 2, True, False, False)

                '20140912 按山东规则计算，四 五 六 七 费率以水安费为取值基准，
                If gcmc = "02部水安装预算" Or gcmc = "02部水安装概算" Then
                    bg(7) = zcj2
                    yj4(2) = FormatNumber(CSng(zcj2 * Val(bgj(1)) / 100), 2, True, False, False)
                Else
                    bg(7) = bg(0)
                    yj4(2) = FormatNumber(CSng(bg(0) * Val(bgj(1)) / 100), 2, True, False, False)
                End If
                ' For the two named project types, both the second and third fees are taken on
                ' zcj2; otherwise the third fee's base is bg(0) plus the first two fees.
                If gcmc = "02部水安装预算" Or gcmc = "02部水安装概算" Then
                    bg(1) = zcj2
                    yj4(3) = FormatNumber(CSng(FormatNumber(zcj2 * Val(bgj(2)) / 100, 2)), 2, True, False, False)
                Else
                    bg(1) = Val(bg(0)) + yj4(1) + yj4(2)
                    yj4(3) = FormatNumber(CSng(FormatNumber(bg(1) * Val(bgj(2)) / 100, 2)), 2, True, False, False)
                End If
                bg(2) = Val(bg(0)) + yj4(1) + yj4(2) + yj4(3)
                yj4(4) = FormatNumber(CSng(FormatNumber(bg(2) * Val(bgj(3)) / 100, 2)), 2, True, False, False)
                zcj6 = FormatNumber(CDbl(zcj6), 2, True, False, False)
                ' From here each base starts from yj4(0) rather than bg(0), adds zcj6, and
                ' includes the fee computed just before it.
                bg(3) = Val(yj4(0)) + yj4(1) + yj4(2) + yj4(3) + yj4(4) + zcj6
                yj4(5) = FormatNumber(CSng(FormatNumber(bg(3) * Val(bgj(4)) / 100, 2)), 2, True, False, False)
                bg(4) = Val(yj4(0)) + yj4(1) + yj4(2) + yj4(3) + yj4(4) + zcj6 + yj4(5)
                yj4(6) = FormatNumber(bg(4) * Val(bgj(5)) / 100, 2, True, False, False)

                ' As above, CheckBox8 adds yj4(6) to the base of yj4(7), and CheckBox9 adds yj4(7)
                ' to the base of yj4(8).
                If FFLK.CheckBox8.Checked Then
                    bg(5) = bg(4) + yj4(6)
                    yj4(7) = FormatNumber(bg(5) * Val(bgj(6)) / 100, 2, True, False, False)
                Else
                    bg(5) = bg(4)
                    yj4(7) = FormatNumber(bg(5) * Val(bgj(6)) / 100, 2, True, False, False)
                End If
                If FFLK.CheckBox9.Checked Then
                    bg(6) = bg(4) + yj4(7)
                    yj4(8) = FormatNumber(bg(6) * Val(bgj(7)) / 100, 2, True, False, False)
                Else
                    bg(6) = bg(4)
                    yj4(8) = FormatNumber(bg(6) * Val(bgj(7)) / 100, 2, True, False, False)
                End If
                yj4(9) = Val(yj4(0)) + yj4(1) + yj4(2) + yj4(3) + yj4(4) + zcj6 + yj4(5) + yj4(6) + yj4(7) + yj4(8)
                If XTGZMS = 2 Then
                    jxcbj = CStr(Val(zcj2)) & "," & zcj & "," & zcj1 & "," & yj4(0) & "," & bg(0) & "," & yj4(1) & "," & bg(7) & "," & yj4(2) & "," & bg(1) & "," & yj4(3) & "," & bg(2) & "," & yj4(4) & "," & zcj6 & "," & bg(3) & "," & yj4(5) & "," & bg(4) & "," & yj4(6) & "," & bg(5) & "," & yj4(7) & "," & bg(6) & "," & yj4(8) & "," & yj4(9) & "," & yj10 & "," & yj5 & "," & yj2 & "," & yj8 & "," & yj9 & "," & wcbgs
                ElseIf XTGZMS = 5 Then
                    ' Mode 5 stores zcj1 less BHCDHJ1 in the third field, although the cascade
                    ' itself used the full zcj1.
                    jxcbj = CStr(Val(zcj2)) & "," & zcj & "," & (zcj1 - BHCDHJ1) & "," & yj4(0) & "," & bg(0) & "," & yj4(1) & "," & bg(7) & "," & yj4(2) & "," & bg(1) & "," & yj4(3) & "," & bg(2) & "," & yj4(4) & "," & zcj6 & "," & bg(3) & "," & yj4(5) & "," & bg(4) & "," & yj4(6) & "," & bg(5) & "," & yj4(7) & "," & bg(6) & "," & yj4(8) & "," & yj4(9) & "," & yj10 & "," & yj5 & "," & yj2 & "," & yj8 & "," & yj9 & "," & wcbgs
                End If

                yehj = FormatNumber(Val(yj4(9)) / CDbl(wbsqcl), 2, True, False, False)
            End If
            ' gdjdzjtpb is written back unchanged; only columns 15, 25 and 27 carry new values.
            If lx = 1 Then
                With FXMQD.GridM
                    .Cell(i, 15).Text = yehj
                    .Cell(i, 25).Text = rgcb
                    .Cell(i, 26).Text = gdjdzjtpb
                    .Cell(i, 27).Text = jxcbj
                End With
            ElseIf lx = 2 Then
                With FJCDJ.GridM
                    .Cell(i, 15).Text = yehj
                    .Cell(i, 25).Text = rgcb
                    .Cell(i, 26).Text = gdjdzjtpb
                    .Cell(i, 27).Text = jxcbj
                    ' For lx 2, column 17 is refreshed as column 12 times the new unit price; the
                    ' grid used by lx 1 gets no such update here.
                    .Cell(i, 17).Text = .Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue
                End With

            End If
        End If
    End Sub


End Class

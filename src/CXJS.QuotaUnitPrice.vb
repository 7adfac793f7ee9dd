' Prices one quota row of either the FXMQD or the FJCDJ grid, chosen by lx, and writes the unit
' price, rate strings, fee breakdown and resource lists back into that row. The row's CZF cell is
' split into five-field groups, and three passes price the resource groups by their DM.gljfl
' category into the RGF, CLF and JXF totals. A fourth pass turns the percentage groups into fees
' on those finished totals, so the passes must run in this order. The fee table FFLK.BG_FL and the
' work mode XTGZMS then pick the rates and one of two fee chains, and the chain total divided by
' SSF_GF becomes the unit price. Missing resources start creation routines or a dialog, and
' zero-priced ones add the row index to XT_CLLJ1 or XT_CLLJ2.
Imports ADODB
Imports System.Math

Partial Public Class CXJS

    '计算定额的单价。其中lx表示单位工程列表(lx=1)还是分部工程列表(lx=2)
    Sub Jsdedj(ByVal lx As Integer, ByRef row As Int16)
        ' Every string read below is a cell of the chosen grid's row, and the comma lists JZF,
        ' JGF, CZF and RGSJGS are read by position, so their field order is what the later index
        ' reads rely on.
        Dim BZCS As String, FL As String, JGF As String, JZF As String, GDQS As String, SSF_GF As String, CZF As String, RGSJGS As String, ZJGY As String
        Dim CLJ As Double, XW2 As Double, XW1 As Double, WJF As Double
        Dim RGFFL As String, RGFHJJSFL As String, JXFHJJSFL As String, JXYZJFL As String, QJYTJZCSFL As String, JYJSKZXSJZJXCSFL As String
        Dim XW2F As Double, XW1F As Double
        ' With error resumption on, a statement that throws is skipped and its target keeps its
        ' earlier value, for example when indexing past the end of a short split list or when CDbl
        ' gets an empty cell, so a malformed row usually still reaches the write-back at the end.
        On Error Resume Next
        Dim XSZ() As String
        Dim CLY As Double, YHDJ As Double, JSDJ As Double
        Dim ZZM As String
        ' In each of these Dim lists only the last name is typed Double and the others are Object,
        ' so CLSL holds the string that FormatNumber returns and later arithmetic converts it.
        Dim CLSL, LJJS, CLJS, YSCLF, YSJXF, FLHJ, ASJS, WJJS, QTJS, RGJS As Double
        Dim FBLXSM As String, FBLXSM_CL As String
        Dim BBB() As String
        Dim YF, CLYF, JXYF, RGYF, CLF, BDF, DECLF, DEJXF, DERGF, JXF, LJF, CLFY, ASF, QTFY, RGFY, RGF, JXFY, JXJS As Double
        Dim JXS_WJRGF, JXS_WJRGFHJJS, JXS_WJJXFHJJS, JXS_JXYF, QJYTJZCS, JYJSKZXSJZJXCS As String
        Dim FLSZ() As String
        Dim JXS_JSCL As String, JSJBCS As String
        ' Resource quantities and percentage rates are rounded to r places, and money amounts to
        ' 2.
        Dim r As Integer = 3 '浮点数精度
        Dim CCM() As String
        Dim i1 As Short
        Dim JCSC As Double = 0 '甲材数量
        RGYF = 0
        JXYF = 0
        CLYF = 0
        FBLXSM = ""
        FBLXSM_CL = ""
        If lx = 1 Then
            i1 = FXMQD.GridM.Rows - 1
        ElseIf lx = 2 Then
            i1 = FJCDJ.GridM.Rows - 1
        End If

        ' The write-back and the XT_CLLJ lists use i, so it is set to row before any lookup.
        i = row

        ' Column 23 supplies BZCS, which later also picks install-style bases by name.
        If lx = 1 Then
            BZCS = FXMQD.GridM.Cell(row, 23).Text    '该子目所属的分部工程名称
        ElseIf lx = 2 Then
            BZCS = FJCDJ.GridM.Cell(row, 23).Text  '该子目所属的分部工程名称
        End If

        ' Only when DEMC accepts BZCS is anything computed; otherwise the method returns without
        ' touching the row.
        If DEMC(BZCS) Then
            Dim JXY_HNT, HNTXS, CLXS, CLXS2, JXS, CLXS3, FY1 As Double
            Dim FLZ() As String
            Dim FY2, JS2, ZJF, HJ, HJ0, FY5, JS5, FY6, JS6, FY7, JS7, FY3, JS3, JS4, FY4 As Double
            Dim FLZ2() As String
            Dim HJ2 As Double
            Dim FSCL As String
            If lx = 1 Then
                ZJGY = FXMQD.GridM.Cell(row, 15).Text
                FL = FXMQD.GridM.Cell(row, 24).Text  '费率标识
                JGF = FXMQD.GridM.Cell(row, 25).Text
                JZF = FXMQD.GridM.Cell(row, 26).Text
                GDQS = FXMQD.GridM.Cell(row, 27).Text
                SSF_GF = FXMQD.GridM.Cell(row, 28).Text
                CZF = FXMQD.GridM.Cell(row, 31).Text
                RGSJGS = FXMQD.GridM.Cell(row, 32).Text

                ' In mode 1, XW1 and XW2 come from columns 10 and 11 of the first fee-table row
                ' whose column 1 equals this row's FL. With no match they stay 0, and so do XW1F
                ' and XW2F.
                If XTGZMS = 1 Then '广东工作模式
                    For j = 1 To FFLK.BG_FL.Rows - 1
                        If FFLK.BG_FL.Cell(j, 1).Text = FXMQD.GridM.Cell(i, 24).Text Then
                            XW1 = FFLK.BG_FL.Cell(j, 10).Text
                            XW2 = FFLK.BG_FL.Cell(j, 11).Text
                            Exit For
                        End If
                    Next
                End If

            ElseIf lx = 2 Then
                ZJGY = FJCDJ.GridM.Cell(row, 15).Text
                FL = FJCDJ.GridM.Cell(row, 24).Text  '费率标识
                JGF = FJCDJ.GridM.Cell(row, 25).Text
                JZF = FJCDJ.GridM.Cell(row, 26).Text
                GDQS = FJCDJ.GridM.Cell(row, 27).Text
                SSF_GF = FJCDJ.GridM.Cell(row, 28).Text
                CZF = FJCDJ.GridM.Cell(row, 31).Text
                RGSJGS = FJCDJ.GridM.Cell(row, 32).Text

                If XTGZMS = 1 Then '广东工作模式
                    ' For lx 2 a '不计费' row forces XW1 and XW2 to 0 without a search, and the table
                    ' cells are read with DoubleValue rather than through text conversion.
                    If FJCDJ.GridM.Cell(row, 24).Text = "不计费" Then
                        XW1 = 0
                        XW2 = 0
                    Else
                        For j = 1 To FFLK.BG_FL.Rows - 1
                            If FFLK.BG_FL.Cell(j, 1).Text = FJCDJ.GridM.Cell(row, 24).Text Then
                                XW1 = FFLK.BG_FL.Cell(j, 10).DoubleValue
                                XW2 = FFLK.BG_FL.Cell(j, 11).DoubleValue
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            ' For a charged row, field 0 of JZF is replaced by the JDXS parameter and fields 1 to
            ' 6 are kept. Field 0 later multiplies the fee total, fields 1 and 4 scale category 10
            ' quantities, field 2 scales categories 20, 24, 40, 41 and 50, and fields 3 and 5
            ' scale 30 and 39. A JZF with fewer than seven fields makes this statement fail, and
            ' JZF keeps its old text.
            If FL <> "不计费" Then '只要不是不计费：都是按照规则文件中的计费系数为准
                XSZ = Split(JZF, ",")
                JZF = GetPValuebyCode("JDXS") & "," & XSZ(1) & "," & XSZ(2) & "," & XSZ(3) & "," & XSZ(4) & "," & XSZ(5) & "," & XSZ(6)
            End If
            RGF = 0
            CLF = 0
            JXF = 0
            YF = 0
            DERGF = 0
            DECLF = 0
            DEJXF = 0
            BDF = 0
            LJJS = 0
            ASJS = 0
            JXJS = 0
            RGJS = 0
            CLJS = 0
            QTJS = 0

            ' CCM is read in groups of five: the code sits at offset 0, and offsets 2 and 3
            ' multiply to the consumption, or to the percentage for surcharge codes. Offset 4
            ' weights only the DE totals, and offset 1 is not read here.
            XSZ = Split(JZF, ",")
            CCM = Split(CZF, ",") '含有材料定额编号、消耗量等的数组

            ' This first pass handles categories 10, 20, 24, 40, 41, 30 and 39 and leaves other
            ' codes to later passes. For example, a category 10 group with offsets 2, 3 and 4 of
            ' 2, 1.5 and 1, where XSZ(1), XSZ(4), TextBox19 and HBRG are all 1, gives CLSL 3.000,
            ' and a price CLJ of 10 then adds 30.00 to both RGF and DERGF.
            For x = 0 To CCM.Length / 5 - 1
                ZZM = CCM(x * 5)
                ' A material still missing after ZJCL leaves these unread, so it is priced at 0 and its
                ' row listed, not at the price of the item read before it.
                AA = Nothing : CLJ = 0 : CLY = 0
                ' Each looked-up record is split on '┆'. Field 3 is the price CLJ, and field 4
                ' gives CLY, whose product with CLSL feeds YF and the category's part sum.
                Select Case DM.gljfl(ZZM)
                    Case 10
                        ' A code that is not found is created through ZJCL with this row's BZCS
                        ' and row, then looked up a second time.
                        AAA = CGCLCX(ZZM)
                        If AAA Is Nothing Then    '材料不存在
                            ZJCL(ZZM, BZCS, row)
                        End If
                        AA = CGCLCX(ZZM).Split("┆"c)
                        CLJ = Val(AA(3))
                        CLY = Val(AA(4))
                        ' A zero price appends a comma and the row index to XT_CLLJ1 or XT_CLLJ2,
                        ' chosen by lx, so a row with several zero-priced items is listed once per
                        ' item.
                        If Val(CLJ) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & i
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & i
                            End If
                        End If
                        ' Category 10 quantities also use TextBox19 on the main form and HBRG.
                        ' Each line amount is rounded to cents before it is added, with digit
                        ' grouping off so that CDbl can read the text back.
                        CLSL = FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(1)) * Val(XSZ(4)) * Val(My.Forms.FrmMAIN.TextBox19.Text) * HBRG, r)
                        RGF += CDbl(FormatNumber(Val(CLJ) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        YF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        ' DERGF weights the same amount by offset 4 of the group, so a factor of 0
                        ' leaves the line out of the DE total while RGF still counts it.
                        DERGF += CDbl(FormatNumber(Val(CLJ) * CLSL * Val(CCM(x * 5 + 4)), 2, TriState.True, TriState.False, TriState.False))
                        RGYF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        ' Only items with a non-zero quantity are listed, each as a triple of
                        ' code, quantity and 1.
                        If CLSL <> 0 Then
                            FBLXSM = FBLXSM & "," & ZZM & "," & CLSL & ",1"
                        End If
                    Case 20, 24
                        FSCL = GetTenderBasicInfo(ZZM, 0)
                        ' The factor stays 1 only when field 6 of the tender info is '1' and
                        ' TYXS_CL_YN is set; otherwise TYXS_CL scales the quantity. Category 24
                        ' always uses 1.
                        If FSCL.Split("|"c).GetValue(6) = "1" And TYXS_CL_YN Then
                            CLXS = 1
                        Else
                            CLXS = TYXS_CL
                        End If
                        If DM.gljfl(ZZM) = 24 Then
                            CLXS = 1
                        End If
                        AAA = CGCLCX(ZZM)
                        If AAA Is Nothing Then    '材料不存在
                            ZJCL(ZZM, BZCS, row)
                        End If
                        AA = CGCLCX(ZZM).Split("┆"c)
                        CLJ = Val(AA(3))
                        CLY = Val(AA(4))
                        If Val(CLJ) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & i
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & i
                            End If
                        End If
                        ' Quantities for categories 20 and 24 use field 2 of JZF and CLXS, but not
                        ' the form-level factor used for category 10.
                        CLSL = FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(2) * CLXS), r)
                        CLF += CDbl(FormatNumber(Val(CLJ) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        YF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        DECLF += CDbl(FormatNumber(Val(CLJ) * CLSL * Val(CCM(x * 5 + 4)), 2, TriState.True, TriState.False, TriState.False))
                        CLYF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        If CLSL <> 0 Then
                            FBLXSM = FBLXSM & "," & ZZM & "," & CLSL & ",1"
                        End If
                    Case 40, 41
                        ' For category 41 a missing record is created by ZJHNT. For category 40
                        ' the user must create it in the F_HNTZJ dialog, opened with qdlx 1 and
                        ' the code filled in, and the method then ends with the row unchanged, so
                        ' the row has to be recalculated afterwards.
                        AAA = CGHNTCX(ZZM)
                        If AAA Is Nothing Then
                            If DM.gljfl(ZZM) = 41 Then
                                ZJHNT(ZZM, "浙江建筑")
                            Else
                                MsgBox("第" & row & "行没有电算号为" & ZZM & "的混凝土，请去混凝土库新建一个电算号为" & ZZM & "的混凝土数据", MsgBoxStyle.Information)
                                My.Forms.F_HNTZJ.qdlx = 1
                                My.Forms.F_HNTZJ.TextBox2.Text = ZZM
                                My.Forms.F_HNTZJ.ShowDialog()
                                Exit Sub
                            End If
                        End If
                        AA = CGHNTCX(ZZM).Split("┆"c)
                        CLJ = Val(AA(3))
                        CLY = Val(AA(4))
                        If Val(CLJ) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & i
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & i
                            End If
                        End If
                        ' Categories 40 and 41 take TYXS_CL unless TYXS_CL_YN is set, without the
                        ' tender-info check used for 20 and 24.
                        If TYXS_CL_YN Then
                            CLXS2 = 1
                        Else
                            CLXS2 = TYXS_CL
                        End If
                        CLSL = FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(2)) * CLXS2, r)
                        CLF += CDbl(FormatNumber(Val(CLJ) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        YF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        DECLF += CDbl(FormatNumber(Val(CLJ) * CLSL * Val(CCM(x * 5 + 4)), 2, TriState.True, TriState.False, TriState.False))
                        CLYF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        If CLSL <> 0 Then
                            FBLXSM = FBLXSM & "," & ZZM & "," & CLSL & ",1"
                        End If
                    Case 30, 39
                        ' A missing machine record is created by ZJJX. A blank row is first
                        ' appended to FJXK.GRID1 unless that grid's last row is already empty in
                        ' column 1.
                        AAA = CGJXCX(ZZM)
                        If AAA Is Nothing Then  '机械不存在
                            If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text <> "" Then
                                FJXK.GRID1.AddItem("", True)
                            End If
                            ZJJX(Trim(ZZM), BZCS)
                        End If

                        AA = CGJXCX(ZZM).Split("┆"c)
                        CLJ = Val(AA(3))
                        ' For categories 30 and 39, field 7 is split out of field 4. Field 7 times
                        ' CLSL goes to RGYF, and the remainder goes to both YF and JXYF. For
                        ' example, fields 4 and 7 of 12 and 5 with CLSL 2 add 10.00 to RGYF and
                        ' 14.00 to JXYF and YF. Zero prices here are not added to the XT_CLLJ
                        ' lists.
                        CLY = Val(AA(4)) - Val(AA(7))
                        JXS = Val(AA(7))
                        ' Machine quantities use fields 3 and 5 of JZF, TextBox21 and HBJX.
                        CLSL = FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(3)) * Val(XSZ(5)) * Val(My.Forms.FrmMAIN.TextBox21.Text) * HBJX, r)
                        JXF += CDbl(FormatNumber(Val(CLJ) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        YF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        DEJXF += CDbl(FormatNumber(Val(CLJ) * CLSL * Val(CCM(x * 5 + 4)), 2, TriState.True, TriState.False, TriState.False))
                        JXYF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        RGYF += CDbl(FormatNumber(Val(JXS) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        If CLSL <> 0 Then
                            FBLXSM = FBLXSM & "," & ZZM & "," & CLSL & ",1"
                        End If
                End Select
            Next

            ' Category 50 is priced in this second pass from the same lookup as materials, but its
            ' amounts go to JXF, DEJXF and JXYF. A missing record ends the method with a message
            ' and leaves the row as it was.
            For x = 0 To CCM.Length / 5 - 1
                ZZM = CCM(x * 5)
                Select Case DM.gljfl(ZZM)
                    Case 50
                        AAA = CGCLCX(ZZM)
                        If AAA = Nothing Then
                            MsgBox("没有电算号为" & ZZM & "的混凝土，请去混凝土库新建一个电算号为" & ZZM & "的混凝土数据", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                        AA = CGCLCX(ZZM).Split("┆"c)
                        CLJ = Val(AA(3))
                        CLY = Val(AA(4))
                        If Val(CLJ) = 0 Then
                            If lx = 1 Then
                                XT_CLLJ1 = XT_CLLJ1 & "," & i
                            ElseIf lx = 2 Then
                                XT_CLLJ2 = XT_CLLJ2 & "," & i
                            End If
                        End If
                        If TYXS_CL_YN Then
                            CLXS3 = 1
                        Else
                            CLXS3 = TYXS_CL
                        End If
                        CLSL = FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(2)) * CLXS3, r)
                        JXF += CDbl(FormatNumber(Val(CLJ) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        YF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        DEJXF += CDbl(FormatNumber(Val(CLJ) * CLSL * Val(CCM(x * 5 + 4)), 2, TriState.True, TriState.False, TriState.False))
                        JXYF += CDbl(FormatNumber(Val(CLY) * CLSL, 2, TriState.True, TriState.False, TriState.False))
                        If CLSL <> 0 Then
                            FBLXSM = FBLXSM & "," & ZZM & "," & CLSL & ",1"
                        End If
                End Select
            Next

            '记录混凝土量汇总
            JXY_HNT = 0
            ' JXY_HNT sums the category 50 amounts again, this time with prices from column 5 of
            ' FCLK.GRID1 and with fields 3 and 5 of JZF, and CheckBox15 swaps the factor for
            ' TextBox21. Several surcharge bases below subtract JXY_HNT.
            HNTXS = 0
            For x = 0 To CCM.Length / 5 - 1
                ZZM = CCM(x * 5)
                If DM.gljfl(ZZM) = 50 Then
                    For k = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(k, 1).Text = ZZM Then
                            CLJ = FCLK.GRID1.Cell(k, 5).DoubleValue
                            CLY = FCLK.GRID1.Cell(k, 6).DoubleValue
                            Exit For
                        End If
                    Next
                    If TYXS_CL_YN Then
                        HNTXS = 1
                    Else
                        HNTXS = TYXS_CL
                    End If
                    If My.Forms.FrmMAIN.CheckBox15.Checked Then
                        HNTXS = Val(My.Forms.FrmMAIN.TextBox21.Text)
                    End If
                    ' Example: CLJ 300, offsets 2 and 3 of 1 and 0.5, fields 3 and 5 of 1 and
                    ' HNTXS 1 give a quantity of 0.500 and add 150.00 to JXY_HNT.
                    JXY_HNT += CDbl(FormatNumber(Val(CLJ) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) * Val(XSZ(3)) * Val(XSZ(5)) * HNTXS, r)), 2, TriState.True, TriState.False, TriState.False))
                End If
            Next
            '混凝土量汇总结束
            FBLXSM_CL = FBLXSM
            ' FBLXSM_CL was copied from FBLXSM just above, before any surcharge entry. The two
            ' lists therefore differ only in the surcharges below: FBLXSM gets code, percentage
            ' and base, while FBLXSM_CL gets C0030 or J0005 with the fee as the amount and 1.
            ASF = 0
            LJF = 0
            RGFY = 0
            CLFY = 0
            QTFY = 0
            JXFY = 0

            ' The percentage is offset 2 times offset 3 divided by 100, rounded to r places.
            ' Groups run in CZF order, so a fee added to DECLF here is already included when a
            ' later '浙江水利安装' category 22 group reads DECLF.
            For x = 0 To CCM.Length / 5 - 1 '一个定额号占5个数组元素
                ZZM = CCM(x * 5)
                Select Case DM.gljfl(ZZM)
                    Case 21
                        ' Example: JXF 100, RGF 200 and JXY_HNT 50 give LJJS 250, and offsets of 5
                        ' and 1 give a rate of 0.050 and LJF 12.50, which is added to DECLF.
                        LJJS = Val(JXF) + Val(RGF) - Val(JXY_HNT)
                        LJF = FormatNumber(Val(LJJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        DECLF += Val(LJF)
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & LJJS
                        ' The C0030 amount is LJF itself, so it uses the same rounded rate and
                        ' the same rounding as the fee.
                        FBLXSM_CL = FBLXSM_CL & ",C0030," & LJF & ",1"
                    Case 22
                        ' Category 22 takes DECLF as its base for '浙江水利安装' and CLF otherwise, and
                        ' in either case the fee is added to DECLF.
                        Select Case BZCS
                            Case "浙江水利安装"
                                ASJS = DECLF
                                ASF = FormatNumber(Val(ASJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                                DECLF += Val(ASF)
                            Case Else
                                ASJS = CLF
                                ASF = FormatNumber(Val(ASJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                                DECLF += Val(ASF)
                        End Select
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & ASJS
                        FBLXSM_CL = FBLXSM_CL & ",C0030," & ASF & ",1"
                    Case 23
                        ' Category 23 is charged on RGF and also adds its fee to DECLF.
                        JXJS = RGF
                        JXFY = FormatNumber(RGF * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        DECLF += Val(JXFY)
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & JXJS
                        FBLXSM_CL = FBLXSM_CL & ",C0030," & JXFY & ",1"
                    Case 26
                        ' Categories 26 and 27 set WJF, which is not added to CLF or JXF but
                        ' enters ZJGCF and ZJF directly. Category 27 deducts JXY_HNT from its base
                        ' and adds no C0030 entry. A later 26 or 27 group replaces WJF rather than
                        ' adding to it.
                        WJJS = RGF + CLF + JXF
                        WJF = FormatNumber(WJJS * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        QTJS = WJJS
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & WJJS
                        FBLXSM_CL = FBLXSM_CL & ",C0030," & WJF & ",1"
                    Case 27
                        WJJS = RGF + CLF + JXF - JXY_HNT
                        WJF = FormatNumber(WJJS * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        QTJS = WJJS
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & WJJS
                    Case 31
                        ' Categories 31, 32 and 33 add their fees to DEJXF and list them as J0005.
                        ' Their bases are JXF less JXY_HNT, RGF, and CLF plus JXF less JXY_HNT.
                        RGJS = Val(JXF) - Val(JXY_HNT)
                        RGFY = FormatNumber(Val(RGJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        DEJXF += Val(RGFY)
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & RGJS
                        FBLXSM_CL = FBLXSM_CL & ",J0005," & RGFY & ",1"
                    Case 32
                        CLJS = Val(RGF)
                        CLFY = FormatNumber(Val(CLJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        DEJXF += CLFY
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & CLJS
                        FBLXSM_CL = FBLXSM_CL & ",J0005," & CLFY & ",1"
                    Case 33
                        QTJS = CLF + Val(JXF) - Val(JXY_HNT)
                        QTFY = FormatNumber(Val(QTJS) * CDbl(FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)) / 100, r)), 2, TriState.True, TriState.False, TriState.False)
                        DEJXF += QTFY
                        FBLXSM = FBLXSM & "," & ZZM & "," & FormatNumber(Val(CCM(x * 5 + 2)) * Val(CCM(x * 5 + 3)), r) & "," & QTJS
                        FBLXSM_CL = FBLXSM_CL & ",J0005," & QTFY & ",1"
                End Select
            Next

            ' YSCLF and YSJXF keep CLF and JXF as they were before surcharges. CLF then absorbs
            ' the C0030 fees ASF, LJF and JXFY, and JXF absorbs the J0005 fees, while FLHJ sums
            ' all six fees; WJF is in none of them.
            YSCLF = Val(CLF)
            YSJXF = Val(JXF)
            FLHJ = Val(ASF) + Val(LJF) + JXFY + Val(RGFY) + Val(CLFY) + Val(QTFY)
            CLF = Val(CLF) + Val(ASF) + Val(LJF) + JXFY
            JXF = Val(JXF) + Val(RGFY) + Val(CLFY) + Val(QTFY)

            ' Modes 1, 3 and 4 share one fee chain, and modes 2 and 5 share another. Any other
            ' XTGZMS value writes back JGF, GDQS and ZJGY as they were read, along with the
            ' updated JZF and lists.
            If XTGZMS = 1 Or XTGZMS = 3 Or XTGZMS = 4 Then
                If FL <> "不计费" Then
                    ' Flags 0 to 5 of RGSJGS choose, for JGF positions 0, 1, 2, 4, 5 and 6,
                    ' between the row's own value and a fee-table column, with '1' meaning the
                    ' table. Flag 6 chooses the GCSJ parameter over field 3. The rebuilt JGF has
                    ' nine fields, the last two being XW1 and XW2.
                    FLSZ = Split(JGF, ",")
                    JXS_WJRGF = FLSZ(0)
                    JXS_WJRGFHJJS = FLSZ(1)
                    JXS_WJJXFHJJS = FLSZ(2)
                    JXS_JXYF = FLSZ(4)
                    QJYTJZCS = FLSZ(5)
                    JYJSKZXSJZJXCS = FLSZ(6)
                    JXS_JSCL = FLSZ(3)
                    BBB = Split(RGSJGS, ",")
                    ' Each mode reads the six rates from different fee-table columns, and mode 1
                    ' also trims both names before comparing. When no table row matches FL, the
                    ' rates stay empty and count as 0.
                    Select Case XTGZMS
                        Case 1
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text.Trim = FL.Trim Then
                                    If BBB(0) = "1" Then RGFFL = FFLK.BG_FL.Cell(j, 9).Text Else RGFFL = JXS_WJRGF
                                    If BBB(1) = "1" Then RGFHJJSFL = FFLK.BG_FL.Cell(j, 12).Text Else RGFHJJSFL = JXS_WJRGFHJJS
                                    If BBB(2) = "1" Then JXFHJJSFL = FFLK.BG_FL.Cell(j, 13).Text Else JXFHJJSFL = JXS_WJJXFHJJS
                                    If BBB(3) = "1" Then JXYZJFL = FFLK.BG_FL.Cell(j, 14).Text Else JXYZJFL = JXS_JXYF
                                    If BBB(4) = "1" Then QJYTJZCSFL = FFLK.BG_FL.Cell(j, 15).Text Else QJYTJZCSFL = QJYTJZCS
                                    If BBB(5) = "1" Then JYJSKZXSJZJXCSFL = FFLK.BG_FL.Cell(j, 16).Text Else JYJSKZXSJZJXCSFL = JYJSKZXSJZJXCS
                                    Exit For
                                End If
                            Next
                        Case 3
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = FL Then
                                    If BBB(0) = "1" Then RGFFL = FFLK.BG_FL.Cell(j, 8).Text Else RGFFL = JXS_WJRGF
                                    If BBB(1) = "1" Then RGFHJJSFL = FFLK.BG_FL.Cell(j, 9).Text Else RGFHJJSFL = JXS_WJRGFHJJS
                                    If BBB(2) = "1" Then JXFHJJSFL = FFLK.BG_FL.Cell(j, 10).Text Else JXFHJJSFL = JXS_WJJXFHJJS
                                    If BBB(3) = "1" Then JXYZJFL = FFLK.BG_FL.Cell(j, 11).Text Else JXYZJFL = JXS_JXYF
                                    If BBB(4) = "1" Then QJYTJZCSFL = FFLK.BG_FL.Cell(j, 12).Text Else QJYTJZCSFL = QJYTJZCS
                                    If BBB(5) = "1" Then JYJSKZXSJZJXCSFL = FFLK.BG_FL.Cell(j, 13).Text Else JYJSKZXSJZJXCSFL = JYJSKZXSJZJXCS
                                    Exit For
                                End If
                            Next
                        Case 4
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = FL Then
                                    If BBB(0) = "1" Then RGFFL = FFLK.BG_FL.Cell(j, 7).Text Else RGFFL = JXS_WJRGF
                                    If BBB(1) = "1" Then RGFHJJSFL = FFLK.BG_FL.Cell(j, 8).Text Else RGFHJJSFL = JXS_WJRGFHJJS
                                    If BBB(2) = "1" Then JXFHJJSFL = FFLK.BG_FL.Cell(j, 9).Text Else JXFHJJSFL = JXS_WJJXFHJJS
                                    If BBB(3) = "1" Then JXYZJFL = FFLK.BG_FL.Cell(j, 19).Text Else JXYZJFL = JXS_JXYF
                                    If BBB(4) = "1" Then QJYTJZCSFL = FFLK.BG_FL.Cell(j, 11).Text Else QJYTJZCSFL = QJYTJZCS
                                    If BBB(5) = "1" Then JYJSKZXSJZJXCSFL = FFLK.BG_FL.Cell(j, 12).Text Else JYJSKZXSJZJXCSFL = JYJSKZXSJZJXCS
                                    Exit For
                                End If
                            Next
                    End Select
                    If Val(BBB(6)) = 1 Then JSJBCS = GetPValuebyCode("GCSJ") Else JSJBCS = JXS_JSCL
                    JGF = RGFFL & "," & RGFHJJSFL & "," & JXFHJJSFL & "," & JSJBCS & "," & JXYZJFL & "," & QJYTJZCSFL & "," & JYJSKZXSJZJXCSFL & "," & XW1 & "," & XW2
                End If
                ' Positions 0 to 6 of FLZ are the rates of the chain below; a '不计费' row skips the
                ' rebuild and uses its stored JGF.
                FLZ = Split(JGF, ",") '分部费率
                ' The sum is kept as Double before rounding, so large totals keep their cents.
                ZJGCF = FormatNumber(CDbl(Val(RGF) + Val(CLF) + Val(JXF) + WJF), 2, TriState.True, TriState.False, TriState.False)
                ' ZJGCF totals the actual amounts and ZJF the DE-weighted ones. Example: ZJF 100
                ' at rate 10 gives FY1 10.00, and with rate 1 set to 5 the default base JS2 of 110
                ' gives FY2 5.50.
                ZJF = FormatNumber(CDbl(Val(DERGF) + Val(DECLF) + Val(DEJXF) + WJF), 2, TriState.True, TriState.False, TriState.False)
                FY1 = FormatNumber(CSng(FormatNumber(Val(ZJF) * Val(FLZ(0)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)

                ' For these three install names JS2 is RGF and XW1F and XW2F stay 0. Otherwise JS2
                ' is ZJF plus FY1, and XW1 and XW2 are applied to it. The later tests can replace
                ' JS2 and FY2, first for any FL containing '安装' and then by FL in mode 4, so the
                ' last matching rule wins.
                If BZCS = "浙江水利安装" Or BZCS = "03水电安装预算" Or BZCS = "浙江安装" Then
                    JS2 = RGF
                    FY2 = FormatNumber(CSng(FormatNumber(RGF * Val(FLZ(1)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                Else
                    JS2 = Val(ZJF) + Val(FY1)
                    FY2 = FormatNumber(CSng(FormatNumber(JS2 * Val(FLZ(1)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                    XW1F = FormatNumber(CSng(FormatNumber(JS2 * XW1 / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                    XW2F = FormatNumber(CSng(FormatNumber(JS2 * XW2 / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                End If
                If InStr(1, FL, "安装") <> 0 Then
                    JS2 = RGF
                    FY2 = FormatNumber(CSng(FormatNumber(RGF * Val(FLZ(1)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                End If
                If XTGZMS = 4 Then
                    Select Case FL
                        Case "机械土石方工程"
                            JS2 = Val(ZJF) + Val(FY1)
                            FY2 = FormatNumber(CSng(FormatNumber(JS2 * Val(FLZ(1)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                        Case Else
                            JS2 = RGF
                            FY2 = FormatNumber(CSng(FormatNumber(RGF * Val(FLZ(1)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                    End Select
                End If
                ' Each later base adds the earlier fees; continuing the example, rate 2 on 115.50
                ' gives FY3 2.31. From JS4 on, the bases use ZJGCF instead of ZJF and include YF,
                ' which is rebuilt from RGYF, CLYF and JXYF.
                JS3 = Val(ZJF) + Val(FY1) + Val(FY2)
                FY3 = FormatNumber(CSng(FormatNumber(JS3 * Val(FLZ(2)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                YF = FormatNumber(CSng(RGYF + CLYF + JXYF), 2, TriState.True, TriState.False, TriState.False)
                JS4 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF)
                FY4 = FormatNumber(CSng(FormatNumber(JS4 * Val(FLZ(3)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                JS5 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4)
                FY5 = FormatNumber(JS5 * Val(FLZ(4)) / 100, 2, TriState.True, TriState.False, TriState.False)
                ' CheckBox8 adds FY5 to the base of FY6, and CheckBox9 adds FY5 and FY6 to the
                ' base of FY7; when unchecked, both bases stop at FY4.
                If FFLK.CheckBox8.Checked Then
                    JS6 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4) + Val(FY5)
                    FY6 = FormatNumber(JS6 * Val(FLZ(5)) / 100, 2, TriState.True, TriState.False, TriState.False)
                Else
                    JS6 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4)
                    FY6 = FormatNumber(JS6 * Val(FLZ(5)) / 100, 2, TriState.True, TriState.False, TriState.False)
                End If
                If FFLK.CheckBox9.Checked Then
                    JS7 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4) + Val(FY5) + Val(FY6)
                    FY7 = FormatNumber(JS7 * Val(FLZ(6)) / 100, 2, TriState.True, TriState.False, TriState.False)
                Else
                    JS7 = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4)
                    FY7 = FormatNumber(JS7 * Val(FLZ(6)) / 100, 2, TriState.True, TriState.False, TriState.False)
                End If
                ' HJ0 keeps the total before field 0 of JZF scales it. JSDJ divides the scaled
                ' total by SSF_GF, so HJ 200 with SSF_GF 10 gives 20.00, and YHDJ applies DJYHXS.
                ' An empty or non-numeric SSF_GF makes CDbl throw, so the division is skipped and
                ' JSDJ stays 0.
                HJ = Val(ZJGCF) + Val(FY1) + Val(FY2) + Val(FY3) + Val(YF) + Val(FY4) + Val(FY5) + Val(FY6) + Val(FY7)
                HJ0 = HJ
                HJ = FormatNumber(HJ * Val(XSZ(0)), 2, TriState.True, TriState.False, TriState.False)
                JSDJ = FormatNumber(Val(HJ) / CDbl(SSF_GF), 2, TriState.True, TriState.False, TriState.False)
                YHDJ = FormatNumber(DJYHXS * JSDJ, 2, TriState.True, TriState.False, TriState.False)
                ' YF is reset to CLYF plus JXYF for the report, so the YF field of GDQS leaves out
                ' RGYF although JS4 included it.
                YF = CLYF + JXYF
                ' GDQS becomes a 37-field comma list, and readers of column 27 depend on its field
                ' order; field 20 is the scaled total HJ and field 29 the unscaled HJ0.
                GDQS = Val(RGF) & "," & CLF & "," & JXF & "," & ZJGCF & "," & ZJF & "," & FY1 & "," & JS2 & "," & FY2 & "," &
                    JS3 & "," & FY3 & "," & YF & "," & JS4 & "," & FY4 & "," & JS5 & "," & FY5 & "," & JS6 & "," & FY6 & "," &
                    JS7 & "," & FY7 & "," & HJ & "," & XW1F & "," & XW2F & "," & LJJS & "," & ASJS & "," & JXJS & "," & RGJS & "," &
                    CLJS & "," & QTJS & "," & HJ0 & "," & RGYF & "," & CLYF & "," & JXYF & "," & JSDJ & "," & YHDJ & "," &
                    YSCLF & "," & YSJXF & "," & FLHJ
                ' Column 15 receives the DJYHXS-adjusted price with two fixed decimals.
                ZJGY = Format(YHDJ, "0.00")

            ElseIf XTGZMS = 2 Or XTGZMS = 5 Then
                ' Modes 2 and 5 rebuild JGF as eight fields. Flags 0 to 6 pick table columns 6 to
                ' 12 or the row's fields 0 to 3 and 5 to 7, and position 4 always becomes the GCSJ
                ' parameter. The fee-table search here starts at row 2.
                Dim FLZ3(7) As String
                If FL <> "不计费" Then
                    FLSZ = Split(JGF, ",")
                    BBB = Split(RGSJGS, ",")
                    For j = 2 To FFLK.BG_FL.Rows - 1
                        If FFLK.BG_FL.Cell(j, 1).Text = FL Then
                            If BBB(0) = "1" Then FLZ3(0) = FFLK.BG_FL.Cell(j, 6).Text Else FLZ3(0) = FLSZ(0)
                            If BBB(1) = "1" Then FLZ3(1) = FFLK.BG_FL.Cell(j, 7).Text Else FLZ3(1) = FLSZ(1)
                            If BBB(2) = "1" Then FLZ3(2) = FFLK.BG_FL.Cell(j, 8).Text Else FLZ3(2) = FLSZ(2)
                            If BBB(3) = "1" Then FLZ3(3) = FFLK.BG_FL.Cell(j, 9).Text Else FLZ3(3) = FLSZ(3)
                            If BBB(4) = "1" Then FLZ3(5) = FFLK.BG_FL.Cell(j, 10).Text Else FLZ3(5) = FLSZ(5)
                            If BBB(5) = "1" Then FLZ3(6) = FFLK.BG_FL.Cell(j, 11).Text Else FLZ3(6) = FLSZ(6)
                            If BBB(6) = "1" Then FLZ3(7) = FFLK.BG_FL.Cell(j, 12).Text Else FLZ3(7) = FLSZ(7)
                            Exit For
                        End If
                    Next
                    JGF = FLZ3(0) & "," & FLZ3(1) & "," & FLZ3(2) & "," & FLZ3(3) & "," & GetPValuebyCode("GCSJ") & "," & FLZ3(5) & "," & FLZ3(6) & "," & FLZ3(7)
                End If
                ' FYZ holds the fees and JSZ the bases. JSZ(0) is the unrounded DE total, while
                ' FYZ(0) is the rounded actual total. FYZ(1) and FYZ(2) are both charged on
                ' JSZ(0), except that the four install names below use RGF for FYZ(2) and FYZ(3).
                Dim FYZ(9) As Double
                Dim JSZ(7) As Double
                FLZ2 = Split(JGF, ",")
                FYZ(0) = FormatNumber(CDbl(Val(RGF) + Val(CLF) + Val(JXF) + WJF), 2, TriState.True, TriState.False, TriState.False)
                JSZ(0) = Val(DERGF) + Val(DECLF) + Val(DEJXF) + WJF
                FYZ(1) = FormatNumber(CSng(JSZ(0) * Val(FLZ2(0)) / 100), 2, TriState.True, TriState.False, TriState.False)
                If BZCS = "02部水安装预算" Or BZCS = "02部水安装概算" Or BZCS = "浙江水利安装" Or BZCS = "浙江安装" Then
                    JSZ(7) = RGF
                    FYZ(2) = FormatNumber(CSng(RGF * Val(FLZ2(1)) / 100), 2, TriState.True, TriState.False, TriState.False)
                Else
                    JSZ(7) = JSZ(0)
                    FYZ(2) = FormatNumber(CSng(JSZ(0) * Val(FLZ2(1)) / 100), 2, TriState.True, TriState.False, TriState.False)
                End If
                If BZCS = "02部水安装预算" Or BZCS = "02部水安装概算" Or BZCS = "浙江水利安装" Or BZCS = "浙江安装" Then
                    JSZ(1) = RGF
                    FYZ(3) = FormatNumber(CSng(FormatNumber(RGF * Val(FLZ2(2)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                Else
                    JSZ(1) = Val(JSZ(0)) + FYZ(1) + FYZ(2)
                    FYZ(3) = FormatNumber(CSng(FormatNumber(JSZ(1) * Val(FLZ2(2)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                End If
                ' From JSZ(3) on, the bases start from FYZ(0) and include the rounded YF. Here YF
                ' is still the pass total, without the field 7 part that RGYF holds for categories
                ' 30 and 39.
                JSZ(2) = Val(JSZ(0)) + FYZ(1) + FYZ(2) + FYZ(3)
                FYZ(4) = FormatNumber(CSng(FormatNumber(JSZ(2) * Val(FLZ2(3)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                YF = FormatNumber(CSng(YF), 2, TriState.True, TriState.False, TriState.False)
                JSZ(3) = Val(FYZ(0)) + FYZ(1) + FYZ(2) + FYZ(3) + FYZ(4) + YF
                FYZ(5) = FormatNumber(CSng(FormatNumber(JSZ(3) * Val(FLZ2(4)) / 100, 2)), 2, TriState.True, TriState.False, TriState.False)
                JSZ(4) = Val(FYZ(0)) + FYZ(1) + FYZ(2) + FYZ(3) + FYZ(4) + YF + FYZ(5)
                FYZ(6) = FormatNumber(JSZ(4) * Val(FLZ2(5)) / 100, 2, TriState.True, TriState.False, TriState.False)
                ' CheckBox8 adds FYZ(6) to base JSZ(4) for FYZ(7), and CheckBox9 adds only FYZ(7),
                ' not FYZ(6), to JSZ(4) for FYZ(8).
                If FFLK.CheckBox8.Checked Then
                    JSZ(5) = JSZ(4) + FYZ(6)
                    FYZ(7) = FormatNumber(JSZ(5) * Val(FLZ2(6)) / 100, 2, TriState.True, TriState.False, TriState.False)
                Else
                    JSZ(5) = JSZ(4)
                    FYZ(7) = FormatNumber(JSZ(5) * Val(FLZ2(6)) / 100, 2, TriState.True, TriState.False, TriState.False)
                End If
                If FFLK.CheckBox9.Checked Then
                    JSZ(6) = JSZ(4) + FYZ(7)
                    FYZ(8) = FormatNumber(JSZ(6) * Val(FLZ2(7)) / 100, 2, TriState.True, TriState.False, TriState.False)
                Else
                    JSZ(6) = JSZ(4)
                    FYZ(8) = FormatNumber(JSZ(6) * Val(FLZ2(7)) / 100, 2, TriState.True, TriState.False, TriState.False)
                End If
                FYZ(9) = Val(FYZ(0)) + FYZ(1) + FYZ(2) + FYZ(3) + FYZ(4) + YF + FYZ(5) + FYZ(6) + FYZ(7) + FYZ(8)
                ' HJ2 keeps the total before the JZF field 0 multiplier is applied to FYZ(9).
                HJ2 = FYZ(9)
                FYZ(9) = FormatNumber(FYZ(9) * Val(XSZ(0)), 2, TriState.True, TriState.False, TriState.False)
                ' Mode 2 writes 29 fields ending with HJ2. Mode 5 writes 28 fields without HJ2 and
                ' reports JXF less JXY_HNT in the third field.
                If XTGZMS = 2 Then
                    GDQS = Val(RGF) & "," & CLF & "," & JXF & "," & FYZ(0) & "," & JSZ(0) & "," & FYZ(1) & "," & JSZ(7) & "," &
                        FYZ(2) & "," & JSZ(1) & "," & FYZ(3) & "," & JSZ(2) & "," & FYZ(4) & "," & YF & "," & JSZ(3) & "," &
                        FYZ(5) & "," & JSZ(4) & "," & FYZ(6) & "," & JSZ(5) & "," & FYZ(7) & "," & JSZ(6) & "," & FYZ(8) & "," &
                        FYZ(9) & "," & LJJS & "," & ASJS & "," & JXJS & "," & RGJS & "," & CLJS & "," & QTJS & "," & HJ2
                ElseIf XTGZMS = 5 Then
                    GDQS = Val(RGF) & "," & CLF & "," & (JXF - JXY_HNT) & "," & FYZ(0) & "," & JSZ(0) & "," & FYZ(1) & "," & JSZ(7) & "," &
                        FYZ(2) & "," & JSZ(1) & "," & FYZ(3) & "," & JSZ(2) & "," & FYZ(4) & "," & YF & "," & JSZ(3) & "," &
                        FYZ(5) & "," & JSZ(4) & "," & FYZ(6) & "," & JSZ(5) & "," & FYZ(7) & "," & JSZ(6) & "," & FYZ(8) & "," &
                        FYZ(9) & "," & LJJS & "," & ASJS & "," & JXJS & "," & RGJS & "," & CLJS & "," & QTJS
                End If
                ' Column 15 gets FYZ(9) divided by SSF_GF, with no DJYHXS factor in these modes.
                ZJGY = FormatNumber(Val(FYZ(9)) / CDbl(SSF_GF), 2, TriState.True, TriState.False, TriState.False)
            End If

            ' Both grids get the same cells. Column 17 is computed after column 15 is set, so it
            ' multiplies column 12 by the new price. Only the FXMQD grid also stores FBLXSM_CL in
            ' the Tag of column 41.
            If lx = 1 Then
                With FXMQD.GridM
                    .Cell(i, 15).Text = ZJGY
                    .Cell(i, 25).Text = JGF
                    .Cell(i, 26).Text = JZF
                    .Cell(i, 27).Text = GDQS
                    .Cell(i, 17).Text = .Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue
                    ' Mid(..., 2) strips the leading comma. An empty list gives an empty
                    ' cell.
                    .Cell(i, 41).Text = Mid(FBLXSM, 2)
                    .Cell(i, 41).Tag = Mid(FBLXSM_CL, 2)
                End With
            ElseIf lx = 2 Then
                With FJCDJ.GridM
                    .Cell(i, 15).Text = ZJGY
                    .Cell(i, 25).Text = JGF
                    .Cell(i, 26).Text = JZF
                    .Cell(i, 27).Text = GDQS
                    .Cell(i, 17).Text = .Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue
                    .Cell(i, 41).Text = Mid(FBLXSM, 2)
                End With
            End If
        End If
    End Sub
End Class

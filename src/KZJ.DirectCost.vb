Partial Public Class KZJ
    Inherits System.Windows.Forms.Form


    Public Sub deggjs()
        ' Under On Error Resume Next, a statement that raises an error is skipped and work goes
        ' on, so a faulty row keeps whatever its cells held before instead of stopping the
        ' recalculation.
        On Error Resume Next
        Dim YP As ADODB.Recordset
        Dim xsws As Integer
        Dim ztxx As String
        ' xsws is the number of decimals each unit price is rounded to before it is multiplied by
        ' a quantity. Non-numeric text gives 0, which rounds unit prices to whole numbers.
        xsws = Int(Val(FrmMAIN.DomainUpDown1.Text))
        YP = New ADODB.Recordset
        Dim ZTMXS As Double
        With Grid1
            ' Redraw is switched off while hundreds of cells may be written, and switched back on
            ' with a Refresh at the end.
            .AutoRedraw = False
            ' cljdj runs before any row is priced, so anything it changes in the grid is in place
            ' for the loop below.
            Call cljdj()
            ' Every loop here covers rows 1 to Rows-1 and leaves row 0 untouched.
            For i = 1 To .Rows - 1
                Select Case DM.GLJFL(.Cell(i, 1).Text)
                    Case 10
                        ' The unit price is rounded first and then multiplied by the column-4
                        ' quantity. For example, with xsws 2, column 6 at 3.456, column 7 at 1.1
                        ' and the other factors at 1, the price is 3.8016, which rounds to 3.80. A
                        ' quantity of 10 then gives 38.00.
                        Grid1.Cell(i, 10).Text = FormatNumber(.Cell(i, 4).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(3, 2).DoubleValue * Grid4.Cell(7, 2).DoubleValue * Val(FrmMAIN.TextBox19.Text) * HBRG, xsws)), 2, True, False, False)
                        ' Column 9 uses the column-8 quantity with the same rounded unit price.
                        Grid1.Cell(i, 9).Text = FormatNumber(.Cell(i, 8).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(3, 2).DoubleValue * Grid4.Cell(7, 2).DoubleValue * Val(FrmMAIN.TextBox19.Text) * HBRG, xsws)), 2, True, False, False)
                    ' These categories price into column 11. ZTMXS is a multiplier chosen per
                    ' category: it is 1 or TYXS_CL, and category 24 always gets 1.
                    Case 20, 24, 40, 41
                        Select Case DM.GLJFL(.Cell(i, 1).Text)
                            Case 20
                                ztxx = GetTenderBasicInfo(.Cell(i, 1).Text, 0)
                                ' The flag tested is the seventh pipe-separated field of the
                                ' string returned by GetTenderBasicInfo. ZTMXS is 1 only when that
                                ' field is "1" and TYXS_CL_YN is also set.
                                If ztxx.Split("|"c).GetValue(6) = "1" And TYXS_CL_YN Then
                                    ZTMXS = 1
                                Else
                                    ZTMXS = TYXS_CL
                                End If
                            Case 40, 41
                                If TYXS_CL_YN = True Then
                                    ZTMXS = 1
                                Else
                                    ZTMXS = TYXS_CL
                                End If
                            Case 24
                                ZTMXS = 1
                        End Select
                        Grid1.Cell(i, 11).Text = FormatNumber(Val(.Cell(i, 4).Text) * (FormatNumber(Val(Grid1.Cell(i, 6).Text) * Val(Grid1.Cell(i, 7).Text) * Grid4.Cell(4, 2).DoubleValue * ZTMXS, xsws)), 2, True, False, False)
                        Grid1.Cell(i, 9).Text = FormatNumber(Val(.Cell(i, 8).Text) * (FormatNumber(Val(Grid1.Cell(i, 6).Text) * Val(Grid1.Cell(i, 7).Text) * Grid4.Cell(4, 2).DoubleValue * ZTMXS, xsws)), 2, True, False, False)
                    Case 50
                        If TYXS_CL_YN Then
                            ZTMXS = 1
                        Else
                            ZTMXS = TYXS_CL
                        End If
                        ' When CheckBox15 is ticked, the TextBox21 value replaces whichever
                        ' multiplier was just chosen.
                        If FrmMAIN.CheckBox15.Checked Then ZTMXS = Val(FrmMAIN.TextBox21.Text)
                        Grid1.Cell(i, 12).Text = FormatNumber(.Cell(i, 4).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(4, 2).DoubleValue * ZTMXS, xsws)), 2, True, False, False)
                        Grid1.Cell(i, 9).Text = FormatNumber(.Cell(i, 8).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(4, 2).DoubleValue * ZTMXS, xsws)), 2, True, False, False)
                    Case 30, 39
                        ' Categories 30 and 39 price into column 12 using Grid4 rows 5 and 8,
                        ' TextBox21 and HBJX, with no ZTMXS multiplier.
                        Grid1.Cell(i, 12).Text = FormatNumber(.Cell(i, 4).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(5, 2).DoubleValue * Grid4.Cell(8, 2).DoubleValue * Val(FrmMAIN.TextBox21.Text) * HBJX, xsws)), 2, True, False, False)
                        Grid1.Cell(i, 9).Text = FormatNumber(.Cell(i, 8).DoubleValue * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(5, 2).DoubleValue * Grid4.Cell(8, 2).DoubleValue * Val(FrmMAIN.TextBox21.Text) * HBJX, xsws)), 2, True, False, False)
                        ' Only these categories also carry a parallel amount in the Tag of column
                        ' 9, built from the Tag of column 8.
                        Grid1.Cell(i, 9).Tag = FormatNumber(Val(.Cell(i, 8).Tag) * (FormatNumber(.Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue * Grid4.Cell(5, 2).DoubleValue * Grid4.Cell(8, 2).DoubleValue * Val(FrmMAIN.TextBox21.Text) * HBJX, xsws)), 2, True, False, False)
                End Select
            Next
            Dim TJ_ZHJ As Double
            Dim CL_HJ As Double '材料合计
            Dim JX_HJ As Double '机械合计
            Dim GLJJCL_ZHJ As Double '管理减机械总合
            Dim ZHJ_TZCLF As Double
            Dim QFJS As Double

            ' These three sums include only the priced columns 10 to 12. They become the bases of
            ' the percentage rows below.
            TJ_ZHJ = 0
            CL_HJ = 0
            JX_HJ = 0
            For i = 1 To .Rows - 1
                TJ_ZHJ = TJ_ZHJ + .Cell(i, 10).DoubleValue
                CL_HJ = CL_HJ + .Cell(i, 11).DoubleValue
                JX_HJ = JX_HJ + .Cell(i, 12).DoubleValue
            Next

            ZHJ_TZCLF = 0
            For i = 1 To .Rows - 1
                ' Rows flagged "0" in column 17 are totalled separately. The total is subtracted
                ' only in one branch of category 22.
                If .Cell(i, 17).Text = "0" Then
                    ZHJ_TZCLF = ZHJ_TZCLF + .Cell(i, 11).DoubleValue
                End If
            Next

            ' This is the column-12 amount of category-50 rows, which several bases subtract. For
            ' example, if JX_HJ is 500 and 120 of it comes from category 50, the base for category
            ' 31 is 380.
            GLJJCL_ZHJ = 0
            For i = 1 To .Rows - 1
                Select Case DM.GLJFL(.Cell(i, 1).Text)
                    Case 50
                        GLJJCL_ZHJ = GLJJCL_ZHJ + .Cell(i, 12).DoubleValue
                End Select
            Next

            For i = 1 To .Rows - 1
                Select Case DM.GLJFL(.Cell(i, 1).Text)
                    Case 27
                        QFJS = TJ_ZHJ + CL_HJ + JX_HJ - GLJJCL_ZHJ
                        ' Each percentage row stores its base in column 4, and its amount is base
                        ' × column 6 × column 7 / 100. For example, a base of 1000 with 5 and 1
                        ' gives 50.00.
                        Grid1.Cell(i, 4).Text = QFJS
                        Grid1.Cell(i, 15).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                End Select
            Next

            '材料相关
            For i = 1 To .Rows - 1
                Select Case DM.GLJFL(.Cell(i, 1).Text)
                    Case 21
                        Grid1.Cell(i, 4).Text = CStr(Val(JX_HJ) + Val(TJ_ZHJ) - GLJJCL_ZHJ)
                        Grid1.Cell(i, 14).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                        ' The tj* members keep each base after the call returns.
                        tjlxclf = Grid1.Cell(i, 4).DoubleValue
                    Case 22
                        ' Only for the exact TextBox3 value tested here does category 22 leave out
                        ' the material of rows flagged "0".
                        Select Case TextBox3.Text
                            Case "浙江水利安装"

                                Grid1.Cell(i, 4).Text = CStr(CL_HJ - ZHJ_TZCLF)
                                Grid1.Cell(i, 14).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                                tjqtclf = Grid1.Cell(i, 4).DoubleValue
                            Case Else

                                Grid1.Cell(i, 4).Text = CStr(CL_HJ)
                                Grid1.Cell(i, 14).Text = FormatNumber(CL_HJ * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                                tjqtclf = CL_HJ
                        End Select
                    Case 23

                        Grid1.Cell(i, 4).Text = CStr(Val(TJ_ZHJ))
                        Grid1.Cell(i, 14).Text = FormatNumber(TJ_ZHJ * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                        tjtzclf = Grid1.Cell(i, 4).DoubleValue
                    '机械相关
                    Case 31
                        Grid1.Cell(i, 4).Text = CStr(Val(JX_HJ) - GLJJCL_ZHJ)
                        Grid1.Cell(i, 15).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                        tjqtjxf = Grid1.Cell(i, 4).DoubleValue
                    Case 32
                        Grid1.Cell(i, 4).Text = CStr(Val(TJ_ZHJ))
                        Grid1.Cell(i, 15).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                        tjlxjcf = Grid1.Cell(i, 4).DoubleValue
                    Case 33
                        Grid1.Cell(i, 4).Text = CStr(CL_HJ + Val(JX_HJ) - GLJJCL_ZHJ)
                        Grid1.Cell(i, 15).Text = FormatNumber(Grid1.Cell(i, 4).DoubleValue * Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                        tjqtjcf = Grid1.Cell(i, 4).DoubleValue

                End Select
            Next

            For i = 1 To .Rows - 1
                If DM.GLJFL(.Cell(i, 1).Text) <> 26 Then
                    ' Category-26 rows get no row total here. Their column 16 is set only in mode
                    ' 4 below.
                    Grid1.Cell(i, 16).Text = .Cell(i, 10).DoubleValue + .Cell(i, 11).DoubleValue + .Cell(i, 12).DoubleValue + .Cell(i, 13).DoubleValue + .Cell(i, 14).DoubleValue + .Cell(i, 15).DoubleValue
                End If
            Next

            TJ_RGHJ = 0
            For i = 1 To .Rows - 1
                TJ_RGHJ = TJ_RGHJ + .Cell(i, 10).DoubleValue
            Next
            ' Each total is rounded to 2 decimals once, after summing, and not row by row.
            TJ_RGHJ = Val(FormatNumber(TJ_RGHJ, 2, True, False, False))  '计算人工合计
            TJ_CLHJ = 0
            For i = 1 To .Rows - 1
                ' The material total adds the column-14 percentage amounts to column 11. The
                ' machinery total below likewise adds column 15 to column 12.
                TJ_CLHJ = TJ_CLHJ + .Cell(i, 11).DoubleValue + .Cell(i, 14).DoubleValue
            Next
            TJ_CLHJ = Val(FormatNumber(TJ_CLHJ, 2, True, False, False))  '计算材料合计

            TJ_JXHJ = 0
            For i = 1 To .Rows - 1
                TJ_JXHJ = TJ_JXHJ + .Cell(i, 12).DoubleValue + .Cell(i, 15).DoubleValue
            Next
            TJ_JXHJ = Val(FormatNumber(Val(TJ_JXHJ), 2, True, False, False))  '计算机械合计

            TJ_ZJGCF = 0
            For i = 1 To .Rows - 1
                If DM.GLJFL(.Cell(i, 1).Text) <> 26 Then
                    TJ_ZJGCF = TJ_ZJGCF + .Cell(i, 16).DoubleValue
                End If
            Next
            ' In mode 4, every category-26 row is charged on the same direct total before any of
            ' them is added. Their sum is added to TJ_ZJGCF once, so no such row is counted in its
            ' own base.
            If XTGZMS = 4 Then
                TJ_QTFY = 0
                Dim QTFY_HJ As Double
                QTFY_HJ = 0
                For i = 1 To .Rows - 1
                    Select Case DM.GLJFL(.Cell(i, 1).Text)
                        Case 26 '主要材料费
                            .Cell(i, 4).Text = TJ_ZJGCF
                            TJ_QTFY = FormatNumber(TJ_ZJGCF * .Cell(i, 6).DoubleValue * .Cell(i, 7).DoubleValue / 100, 2, True, False, False)
                            .Cell(i, 15).Text = TJ_QTFY
                            .Cell(i, 16).Text = TJ_QTFY
                            QTFY_HJ = QTFY_HJ + .Cell(i, 16).DoubleValue

                    End Select
                Next i
                TJ_ZJGCF = TJ_ZJGCF + QTFY_HJ
            End If
            ' The grand direct total shown in Grid3 includes the category-26 amounts only in mode
            ' 4.
            Grid3.Cell(1, 6).Text = FormatNumber(Val(TJ_ZJGCF), 2, True, False, False) '计算直接工程费
            TJ_JRZJGCF = 0
            For i = 1 To .Rows - 1
                ' Rows flagged "1" in column 17 are summed from their column-16 totals, including
                ' any category-26 rows set above.
                If .Cell(i, 17).Text = "1" Then TJ_JRZJGCF = TJ_JRZJGCF + .Cell(i, 16).DoubleValue
            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
End Class

' Recomputes every row's cost breakdown in Grid1 and the form's cost totals, choosing each row's
' formula from the category code that DM.gljfl returns for the name in column 1. A first loop
' prices the direct rows: labour goes to column 10, material to 11 and machinery to 12, and column
' 9 gets the same unit price against the quantity in column 8. Later loops sum those columns and
' write the sums back as the base quantity in column 4 of percentage-charged rows, whose charges
' land in column 14 or 15. Column 16 then totals each row, and the class fields keep the totals
' and bases for other code in the class. The loops must run in this order because each one reads
' columns that the earlier ones write.
Imports ADODB

Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These three hold the grand totals, each rounded to two decimals: column 10, columns 11 plus
    ''' 14, and columns 12 plus 15.
    ''' </summary>
    Private TJ_RGHJ As Double
    Private TJ_CLHJ As Double
    Private TJ_JXHJ As Double
    ''' <summary>
    ''' Sum of column 16 over rows other than category 26, raised by the category 26 charges when
    ''' XTGZMS is 4.
    ''' </summary>
    Private TJ_ZJGCF As Double
    Private TJ_JRZJGCF As Double
    ''' <summary>
    ''' Holds only the charge of the last category 26 row that was processed.
    ''' </summary>
    Private TJ_QTFY As Double
    ''' <summary>
    ''' These six hold the column 4 base written for categories 22, 21, 31, 32, 33 and 23, in
    ''' declaration order, keeping the last row's value when a category appears more than once.
    ''' </summary>
    Private tjqtclf As Double
    Private tjlxclf As Double
    Private tjqtjxf As Double
    Private tjlxjcf As Double
    Private tjqtjcf As Double
    Private tjtzclf As Double

#Region "函数定义"


#Region "定额基价刷新"
    Public Sub deggjs()
        ' Runtime errors are skipped and execution resumes at the next statement, so a bad cell or
        ' lookup leaves a blank or stale value instead of stopping the refresh.
        On Error Resume Next
        Dim gljmc As String '管理节名称
        Dim jz As Integer
        Dim obj As Recordset
        Dim RegPram1 As Double      '主材
        Dim yjf As Double

        ' Unit prices are rounded to this many decimals before they are multiplied by a quantity.
        jz = 3

        obj = New Recordset

        With Grid1
            .AutoRedraw = False
            ' Columns 10 to 16 are blanked first, so a row whose category matches no case keeps
            ' empty amounts; column 9 lies outside the range and keeps its earlier value.
            .Range(1, 10, .Rows - 1, 16).ClearText()
            For I = 1 To .Rows - 1
                gljmc = .Cell(I, 1).Text

                Select Case DM.gljfl(gljmc)
                    ' Unit price = col6 × col7 × TextBox6 rate × ycrg × FrmMAIN.TextBox19 × HBRG,
                    ' rounded to three decimals, then times the quantity. For example, col4 2,
                    ' col6 1.5, col7 1, a rate of 80 and all other factors 1 give 120.000, so
                    ' column 10 is 240.00.
                    Case 10
                        '实际人工的计算

                        .Cell(I, 10).Text = FormatNumber(.Cell(I, 4).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox6.Text) * ycrg * Val(FrmMAIN.TextBox19.Text) * HBRG, jz)), 2, TriState.True, TriState.False, TriState.False)

                        .Cell(I, 9).Text = FormatNumber(.Cell(I, 8).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox6.Text) * ycrg * Val(FrmMAIN.TextBox19.Text) * HBRG, jz)), 2, TriState.True, TriState.False, TriState.False)

                    ' These categories share one material formula; only the multiplier RegPram1,
                    ' chosen below, differs.
                    Case 20, 24, 40, 41
                        Select Case DM.gljfl(gljmc)
                            Case 20
                                ' The seventh |-separated field of this name's tender info must be
                                ' "1" and TYXS_CL_YN must be set for category 20 to go unscaled.
                                If ModuleZTcontrol.GetTenderBasicInfo(gljmc, 0).Split("|").GetValue(6) = "1" And TYXS_CL_YN = True Then
                                    RegPram1 = 1
                                Else
                                    RegPram1 = TYXS_CL
                                End If
                            Case 40, 41
                                If TYXS_CL_YN = True Then
                                    RegPram1 = 1
                                Else
                                    RegPram1 = TYXS_CL
                                End If
                            Case 24
                                RegPram1 = 1

                        End Select


                        .Cell(I, 11).Text = FormatNumber(.Cell(I, 4).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(Me.TextBox8.Text) * RegPram1, jz)), 2, TriState.True, TriState.False, TriState.False)
                        .Cell(I, 9).Text = FormatNumber(.Cell(I, 8).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox8.Text) * RegPram1, jz)), 2, TriState.True, TriState.False, TriState.False)


                    Case 50       '自主填列时,预算部分也可以用非定额人工,为遵照通知,施工部分页还需乘以系数

                        If TYXS_CL_YN = True Then
                            RegPram1 = 1
                        Else
                            RegPram1 = TYXS_CL
                        End If

                        ' A checked FrmMAIN.CheckBox15 overrides the coefficient chosen above with
                        ' FrmMAIN.TextBox21.
                        If FrmMAIN.CheckBox15.Checked = True Then
                            RegPram1 = Val(FrmMAIN.TextBox21.Text)
                        End If

                        ' Category 50 is priced at the material rate but written to machinery
                        ' column 12; fzcl later sums it so it can be subtracted from the machinery
                        ' bases.
                        .Cell(I, 12).Text = FormatNumber(.Cell(I, 4).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox8.Text) * RegPram1, jz)), 2, TriState.True, TriState.False, TriState.False)
                        .Cell(I, 9).Text = FormatNumber(.Cell(I, 8).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox8.Text) * RegPram1, jz)), 2, TriState.True, TriState.False, TriState.False)

                    Case 30, 39

                        .Cell(I, 12).Text = FormatNumber(.Cell(I, 4).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(Me.TextBox9.Text) * ycjx * Val(FrmMAIN.TextBox21.Text) * HBJX, jz)), 2, TriState.True, TriState.False, TriState.False)

                        .Cell(I, 9).Text = FormatNumber(.Cell(I, 8).DoubleValue * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox9.Text) * ycjx * Val(FrmMAIN.TextBox21.Text) * HBJX, jz)), 2, TriState.True, TriState.False, TriState.False)
                        ' The Tag of column 9 carries a parallel amount built from column 8's Tag
                        ' with the same rounded unit price.
                        .Cell(I, 9).Tag = FormatNumber(Val(.Cell(I, 8).Tag) * (FormatNumber(.Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue * Val(TextBox9.Text) * ycjx * Val(FrmMAIN.TextBox21.Text) * HBJX, jz)), 2, TriState.True, TriState.False, TriState.False)

                End Select
            Next

            Dim rglc As Double
            Dim clfc As Double
            Dim jxfc As Double


            rglc = 0
            clfc = 0
            jxfc = 0

            For I = 1 To .Rows - 1
                '对分类进行汇总
                rglc = rglc + .Cell(I, 10).DoubleValue
                clfc = clfc + .Cell(I, 11).DoubleValue
                jxfc = jxfc + .Cell(I, 12).DoubleValue
            Next


            ' A category 27 row's base is the combined labour, material and machinery total; its
            ' charge is base × col6 × col7 / 100, so a base of 1000 with col6 5 and col7 1 gives
            ' 50.00.
            For I = 1 To .Rows - 1
                If DM.gljfl(.Cell(I, 1).Text) = 27 Then
                    yjf = rglc + clfc + jxfc
                    .Cell(I, 4).Text = CStr(yjf)
                    .Cell(I, 15).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)

                End If

            Next

            Dim zwrg As Double
            Dim fzcl As Double      '不分摊的材料费

            zwrg = 0
            For I = 1 To .Rows - 1
                ' zwrg collects material from rows flagged "0" in column 17, and only one
                ' ComboBox1 option uses it.
                If .Cell(I, 17).Text = "0" Then
                    zwrg = zwrg + .Cell(I, 11).DoubleValue
                End If
            Next

            fzcl = 0
            For I = 1 To .Rows - 1
                If DM.gljfl(.Cell(I, 1).Text) = 50 Then
                    fzcl = fzcl + .Cell(I, 12).DoubleValue
                End If
            Next

            ' Bases: category 21 is labour + machinery − fzcl, 22 is material, 23 and 32 are
            ' labour, 31 is machinery − fzcl, and 33 is material + machinery − fzcl. Charges from
            ' 21–23 go to column 14 and charges from 31–33 go to column 15, which places them in
            ' TJ_CLHJ or TJ_JXHJ.
            For I = 1 To .Rows - 1
                Select Case DM.gljfl(.Cell(I, 1).Text)
                    Case 21  '计入直接工程费余量的措施费(数量=工程量建筑安装实物工程量和设备工程量相加)
                        ' For example, rglc 500, jxfc 300 and fzcl 100 give a base of 700.
                        .Cell(I, 4).Text = Val(rglc) + Val(jxfc) - fzcl
                        .Cell(I, 14).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)
                        tjlxclf = .Cell(I, 4).DoubleValue   '统计预算用材料费

                    Case 22 '其他基数的措施费(数量=工程量建筑安装实物工程量和设备工程量相加)
                        Select Case ComboBox1.Text
                            Case "浙江水利安装"
                                .Cell(I, 4).Text = clfc - zwrg
                                .Cell(I, 14).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)
                                tjqtclf = .Cell(I, 4).DoubleValue   '统计预算用材料费

                            Case Else
                                .Cell(I, 4).Text = clfc
                                .Cell(I, 14).Text = FormatNumber(clfc * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)
                                tjqtclf = clfc

                        End Select

                    Case 23 '土石方工程措施费(数量=工程量建筑安装实物工程量和设备工程量相加)
                        .Cell(I, 4).Text = Val(rglc)
                        .Cell(I, 14).Text = FormatNumber(rglc * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)
                        tjtzclf = .Cell(I, 4).DoubleValue   '统计预算的土石方工程费

                    Case 31 '计入直接工程费余量的机械(数量=工程量建筑安装实物工程量和设备工程量相加)
                        .Cell(I, 4).Text = Val(jxfc) - fzcl
                        .Cell(I, 15).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
                        tjqtjxf = .Cell(I, 4).DoubleValue

                    Case 32
                        .Cell(I, 4).Text = Val(rglc)
                        .Cell(I, 15).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
                        tjlxjcf = .Cell(I, 4).DoubleValue
                    Case 33
                        .Cell(I, 4).Text = clfc + Val(jxfc) - fzcl
                        .Cell(I, 15).Text = FormatNumber(.Cell(I, 4).DoubleValue * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
                        tjqtjcf = .Cell(I, 4).DoubleValue

                End Select
            Next


            For I = 1 To .Rows - 1
                ' Category 26 is skipped because its charge is later derived from this column's
                ' total; when XTGZMS is not 4 its column 16 stays blank.
                If DM.gljfl(.Cell(I, 1).Text) <> 26 Then
                    .Cell(I, 16).Text = .Cell(I, 10).DoubleValue + .Cell(I, 11).DoubleValue + .Cell(I, 12).DoubleValue + .Cell(I, 13).DoubleValue + .Cell((I), 14).DoubleValue + .Cell((I), 15).DoubleValue
                End If
            Next

            '统计一下人工,材料,机械的总数
            '人工总数
            TJ_RGHJ = 0
            For I = 1 To .Rows - 1
                TJ_RGHJ = TJ_RGHJ + .Cell(I, 10).DoubleValue
            Next
            ' The text has no digit grouping, so Val reads it back, and the round trip rounds the
            ' total to two decimals.
            TJ_RGHJ = Val(FormatNumber(TJ_RGHJ, 2, True, False, False))

            TJ_CLHJ = 0
            For I = 1 To .Rows - 1
                TJ_CLHJ = TJ_CLHJ + .Cell(I, 11).DoubleValue + .Cell(I, 14).DoubleValue
            Next
            TJ_CLHJ = Val(FormatNumber(TJ_CLHJ, 2, True, False, False))

            TJ_JXHJ = 0
            For I = 1 To .Rows - 1
                TJ_JXHJ = TJ_JXHJ + .Cell(I, 12).DoubleValue + .Cell(I, 15).DoubleValue
            Next

            TJ_JXHJ = Val(FormatNumber(Val(TJ_JXHJ), 2, True, False, False))

            TJ_ZJGCF = 0
            For I = 1 To .Rows - 1
                If DM.gljfl(.Cell(I, 1).Text) <> 26 Then
                    TJ_ZJGCF = TJ_ZJGCF + .Cell(I, 16).DoubleValue
                End If
            Next
            '总计入直接费中的其他费用
            '其他费用要单计在其中

            If XTGZMS = 4 Then
                ' Each category 26 row is charged on the direct total that excludes all category
                ' 26 rows, so a total of 10000 with col6 2 and col7 1 gives 200.00.
                TJ_QTFY = 0
                Dim QTFY_HJ As Double = 0
                For I = 1 To .Rows - 1
                    Select Case DM.gljfl(.Cell(I, 1).Text)
                        Case 26
                            .Cell(I, 4).Text = TJ_ZJGCF
                            ' The value is overwritten on every matching row, while QTFY_HJ
                            ' accumulates them all.
                            TJ_QTFY = FormatNumber(TJ_ZJGCF * .Cell(I, 6).DoubleValue * .Cell(I, 7).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False) '计取管理费(质量流量)
                            .Cell(I, 15).Text = TJ_QTFY
                            .Cell(I, 16).Text = TJ_QTFY
                            QTFY_HJ = QTFY_HJ + .Cell(I, 16).DoubleValue
                    End Select
                Next

                TJ_ZJGCF = TJ_ZJGCF + QTFY_HJ
            End If

            Grid2.Cell(1, 6).Text = FormatNumber(Val(TJ_ZJGCF), 2, TriState.True, TriState.False, TriState.False)
            '逐条累加汇总
            TJ_JRZJGCF = 0
            For I = 1 To .Rows - 1
                ' Category 26 rows only add here in mode 4, because that is the only mode in which
                ' their column 16 is filled.
                If .Cell(I, 17).Text = "1" Then
                    TJ_JRZJGCF = TJ_JRZJGCF + .Cell(I, 16).DoubleValue
                End If
            Next

            ' Redraw stays off through all the cell writes and is restored here so the grid
            ' repaints once.
            .AutoRedraw = True
            .Refresh()

        End With

    End Sub
#End Region
#End Region


End Class

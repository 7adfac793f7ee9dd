' Builds the main-material usage analysis report in the FlexCell grid Grid1 from the item list in
' FXMQD.GridM. For each source row it copies identifying fields, then splits the row's
' comma-separated resource list into five-field groups, sorts each group by its DM.gljfl class and
' adds up one report column per material. Items whose class is 40 are expanded through the mix
' table FHNTK.BG_HNT, and class-30 items are expanded through FJXK.GRID1. Rows that reference
' another row's unit price are then filled by scaling that row's values, and Jshz runs before and
' after that pass.
Imports System.Data.OleDb
Imports FlexCell

Partial Public Class CGXT
    Inherits Form
#Region "主材料用量分析表，已完成"

    ''' <summary>
    ''' Fills report rows from row 7 down, one per source row from row 2, so source row i always
    ''' maps to report row i+5. The layout comes from the template file opened here, not from code.
    ''' </summary>
    Sub Zyclylfxb()
        ' Any runtime error, such as a split list with too few fields or a missing lookup row,
        ' skips only the failing statement. The affected report cell is then left blank or partly
        ' summed, and the report still completes.
        On Error Resume Next
        ' In VB.NET every name in the comma list before As Double takes that type, so sysl1
        ' through clhl are all Double. The names with () are string arrays filled by Split.
        Dim sBZ() As String, CLMC() As String, gcl() As String, sysl() As String, sysl1, Bjr, Bjr1, jxhj, clhj, DJC1, Bjz5, zzsl, chyl, clhl As Double, JXBG() As String, clmc1 As String
        With Grid1
            ' Opening the template replaces the whole grid, so everything written below must come
            ' after this call. AutoRedraw is then switched off so the many cell writes do not
            ' repaint one by one.
            .OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\材料表格\主要材料用量分析表.flx")
            .AutoRedraw = False
            .Cell(4, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")
        End With
        ' The columns read here feed every formula below: 12 is the row multiplier, 28 the
        ' divisor, 26 the factor list sBZ and 31 the resource list gcl.
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Columns 16 to 19 are helper values: 17 holds this row's key and 18 holds the key
                ' of a referenced row. Column 19 holds the multiplier used later as the base of
                ' the scaling ratio.
                Grid1.Cell(i + 5, 1).Text = .Cell(i, 3).Text
                Grid1.Cell(i + 5, 2).Text = .Cell(i, 6).Text
                Grid1.Cell(i + 5, 16).Text = .Cell(i, 5).Tag
                Grid1.Cell(i + 5, 17).Text = .Cell(i, 2).Tag
                Grid1.Cell(i + 5, 19).Text = .Cell(i, 12).Text
                ' Only rows accepted by DEMC get material quantities computed. Other rows at most
                ' record a referenced key in column 18.
                If DEMC(.Cell(i, 23).Text) = True Then
                    ' sBZ is indexed by fixed position (0, 1, 2, 4, 5). If the list has fewer
                    ' fields, the products using it fail and are skipped under On Error Resume
                    ' Next.
                    sBZ = Split(.Cell(i, 26).Text, ",")
                    gcl = Split(.Cell(i, 31).Text, ",")
                    zzsl = 0
                    ' gcl is read in groups of five: field 0 is the resource code, and fields 2
                    ' and 3 are multiplied together. With 15 fields the bound is 15/5-1 = 2, so
                    ' groups 0, 1 and 2 are visited.
                    For x = 0 To gcl.Length / 5 - 1
                        ' Bjr is rounded to 2 decimals before use. FormatNumber returns a string
                        ' with no thousands separators and a leading minus, so it converts back to
                        ' a number when it is multiplied or added.
                        Bjr = FormatNumber(Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * Val(FrmMAIN.TextBox19.Text) * sBZ(0) * sBZ(1) * Val(sBZ(4)) * HBRG, 2, TriState.True, TriState.False, TriState.False) '每个工程子项的工料表中的材料含量
                        If DM.gljfl(gcl(x * 5)) = 10 Then
                            ' Each group's share is rounded to whole units before it is summed.
                            ' For example, with col12 = 100, Bjr = 2.5 and col28 = 40, the share
                            ' is 100*2.5/40 = 6.25, which adds 6.
                            zzsl = zzsl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
                        End If
                    Next x
                    ' Report cells are written only for nonzero totals, so a material that is
                    ' absent stays blank rather than showing 0. The blank and zero difference
                    ' matters in the scaling pass at the end, which skips blank cells.
                    If zzsl <> 0 Then
                        Grid1.Cell(i + 5, 3).Text = zzsl
                    End If


                    ' zzsl is reset here but first reused in the cement block. Column 4 sums into
                    ' chyl instead.
                    zzsl = 0
                    chyl = 0
                    For x = 0 To gcl.Length / 5 - 1
                        If DM.gljfl(gcl(x * 5)) = 30 Then
                            ' The class-30 quantity uses TextBox21 and sBZ(5), unlike the other
                            ' blocks, which use sBZ(2).
                            Bjr = FormatNumber(Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * Val(FrmMAIN.TextBox21.Text) * sBZ(0) * Val(sBZ(5)), 2, TriState.True, TriState.False, TriState.False)
                            With FJXK.GRID1
                                For j = 1 To .Rows - 1
                                    ' Only the first FJXK.GRID1 row matching the code is used
                                    ' (Exit For). Field 1 of its column-12 list is the factor
                                    ' applied.
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        CLMC = Split(.Cell(j, 12).Text, ",")
                                        Bjr1 = Val(CLMC(1)) * Bjr '每个工程子项的工料表中的材料含量
                                        chyl = chyl + Bjr1
                                        Exit For
                                    End If
                                Next j
                            End With
                        End If
                    Next x
                    If chyl <> 0 Then
                        ' The summed value is scaled once by col12/col28 and rounded to 2
                        ' decimals, rather than each part being rounded as in column 3.
                        Grid1.Cell(i + 5, 4).Text = FormatNumber(chyl * .Cell(i, 12).DoubleValue / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                    End If

                    '*************************************************************************************************************************************

                    clhl = 0
                    ' This is the first of several blocks with the same shape for class-20
                    ' entries. Each computes Bjr with a per-entry factor jxhj, looks up the
                    ' material name as field 6 of CGCLCX(code) split on "┆", and sums only the
                    ' matching name into one column.
                    For x = 0 To gcl.Length / 5 - 1 '计算水泥用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            ' jxhj is 1 only when field 6 of the basic-info record is "1" and
                            ' TYXS_CL_YN is set. Otherwise it is TYXS_CL. VB's And evaluates both
                            ' sides.
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            ' Example: fields 2 and 3 are 1.5 and 2, jxhj is 1, and sBZ(0) and
                            ' sBZ(2) are 1, so Bjr = 3. With col12 = 100 and col28 = 10, the entry
                            ' adds 100*3/10 = 30.
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "水泥" Then
                                ' Cement still accumulates in zzsl, which was reset before the
                                ' column-4 block and left untouched by it.
                                zzsl = zzsl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next x
                    If zzsl <> 0 Then
                        Grid1.Cell(i + 5, 5).Text = zzsl '水泥用量写入报表
                    End If


                    '*************************************************************************************************************************************

                    clhl = 0
                    ' Class-40 entries are mixes. Their own quantity is converted to a per-row
                    ' amount Bjz5 and then multiplied by each component's two factors taken from
                    ' the mix table.
                    For x = 0 To gcl.Length / 5 - 1 '计算混凝土中的水泥用量
                        If DM.gljfl(gcl(x * 5)) = 40 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            Bjz5 = .Cell(i, 12).DoubleValue * Bjr '算出每种材料量对工程整个的含量
                            clhj = .Cell(i, 28).DoubleValue
                            ' Bjz5 = col12*Bjr/col28. With col12 = 50, Bjr = 4 and col28 = 10,
                            ' Bjz5 = 20.
                            Bjz5 = Bjz5 / clhj

                            With FHNTK.BG_HNT
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        sysl = Split(.Cell(j, 12).Text, ",")
                                        ' A mix row's column 12 holds triples: the component code
                                        ' followed by two factors that are multiplied together. A
                                        ' list of 9 fields gives triples 0 to 2.
                                        For k = 0 To sysl.Length / 3 - 1
                                            JXBG = CGCLCX(sysl(k * 3)).Split("┆")
                                            clmc1 = JXBG(6)
                                            If clmc1 = "水泥" Then
                                                sysl1 = Val(sysl(k * 3 + 1)) * Val(sysl(k * 3 + 2))
                                                ' This adds onto whatever column 5 already holds
                                                ' from the class-20 cement block, so the report
                                                ' shows the total of direct and mix-contained
                                                ' cement. The earlier write must therefore come
                                                ' first.
                                                Grid1.Cell(i + 5, 5).Text = Grid1.Cell(i + 5, 5).DoubleValue + FormatNumber(sysl1 * Bjz5, 2, TriState.True, TriState.False, TriState.False)

                                                ' Only the first cement component of a mix counts.
                                                ' The gravel and sand blocks below have no such exit
                                                ' and add every matching component.
                                                Exit For
                                            End If
                                        Next
                                        ' Only the first mix row with this code is expanded.
                                        Exit For
                                    End If
                                Next j
                            End With
                        End If
                    Next x

                    clhl = 0
                    ' Same class-20 pattern as the cement block, summing into clhl for column 6.
                    For x = 0 To gcl.Length / 5 - 1 '计算钢筋用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "钢筋" Then
                                clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 6).Text = clhl '钢筋用量写入报表
                    End If

                    '*************************************************************************************************************************************
                    clhl = 0
                    ' For this material, units of kg, KG or Kg are divided by 1000. Any other unit
                    ' string is added unchanged.
                    For x = 0 To gcl.Length / 5 - 1 '计算钢材用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "钢材" Then
                                ' Only these three spellings of the unit are matched.
                                If JXBG(2) = "kg" Or JXBG(2) = "KG" Or JXBG(2) = "Kg" Then
                                    clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue / 1000, 2, TriState.True, TriState.False, TriState.False)
                                Else
                                    clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                End If
                            End If
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 7).Text = clhl '钢材用量写入报表
                    End If
                    '*************************************************************************************************************************************
                    clhl = 0
                    ' Same pattern, with no unit conversion, written to column 8.
                    For x = 0 To gcl.Length / 5 - 1 '计算木材用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "木材" Then
                                clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 8).Text = clhl '木材用量写入报表
                    End If
                    '*************************************************************************************************************************************
                    clhl = 0
                    ' Here the total is always divided by 1000, whatever the unit. The rounding is
                    ' still to 2 decimals.
                    For x = 0 To gcl.Length / 5 - 1 '计算炸药用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "炸药" Then
                                ' Example: col12*Bjr/col28 = 2500 gives 2.5.
                                clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue / 1000, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 9).Text = clhl '炸药用量写入报表
                    End If

                    clhl = 0
                    ' Four material names are pooled into one gravel column. The mix block that
                    ' follows then adds gravel contained in mixes on top of this value.
                    For x = 0 To gcl.Length / 5 - 1
                        '计算碎石用量，这里需要特殊处理，因为碎石除了在上表中占用一位，在其他材料使用时也需要
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            Select Case clmc1
                                Case "碎石", "砾石", "卵石", "石子" '在碎石用量中计算骨料所含的碎石用量
                                    clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End Select
                        End If
                    Next x
                    ' This must be written before the mix block, because that block adds onto the
                    ' cell's current value.
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 10).Text = clhl '碎石用量写入报表
                    End If

                    clhl = 0
                    ' Adds every matching component of the first matching mix row to column 10. No
                    ' exit is taken after the first component match.
                    For x = 0 To gcl.Length / 5 - 1 '碎石在其他材料使用材料用量相加
                        If DM.gljfl(gcl(x * 5)) = 40 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            Bjz5 = .Cell(i, 12).DoubleValue * Bjr '算出每种材料量对工程整个的含量
                            clhj = .Cell(i, 28).DoubleValue
                            Bjz5 = Bjz5 / clhj

                            With FHNTK.BG_HNT
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        sysl = Split(.Cell(j, 12).Text, ",")
                                        For k = 0 To sysl.Length / 3 - 1
                                            JXBG = CGCLCX(sysl(k * 3)).Split("┆")
                                            clmc1 = JXBG(6)
                                            Select Case clmc1
                                                Case "碎石", "砾石", "卵石", "石子" '在碎石用量中计算骨料所含的碎石用量
                                                    sysl1 = Val(sysl(k * 3 + 1)) * Val(sysl(k * 3 + 2))
                                                    Grid1.Cell(i + 5, 10).Text = Grid1.Cell(i + 5, 10).DoubleValue + FormatNumber(sysl1 * Bjz5, 2, TriState.True, TriState.False, TriState.False)
                                            End Select
                                        Next k
                                        Exit For
                                    End If
                                Next j
                            End With
                        End If
                    Next x

                    clhl = 0
                    ' The sand name is compared after Trim here, but the mix block below compares
                    ' it untrimmed.
                    For x = 0 To gcl.Length / 5 - 1 '计算砂料用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1.ToString.Trim = "砂" Then
                                clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 11).Text = clhl '砂料用量写入报表
                    End If

                    clhl = 0
                    ' Mix-contained sand is added onto column 11 after the direct sand total.
                    For x = 0 To gcl.Length / 5 - 1 '砂在其他材料使用材料用量相加
                        If DM.gljfl(gcl(x * 5)) = 40 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            Bjz5 = .Cell(i, 12).DoubleValue * Bjr '算出每种材料量对工程整个的含量
                            clhj = .Cell(i, 28).DoubleValue
                            Bjz5 = Bjz5 / clhj

                            With FHNTK.BG_HNT
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        sysl = Split(.Cell(j, 12).Text, ",")
                                        For k = 0 To sysl.Length / 3 - 1
                                            JXBG = CGCLCX(sysl(k * 3)).Split("┆")
                                            clmc1 = JXBG(6)
                                            If clmc1 = "砂" Then
                                                sysl1 = Val(sysl(k * 3 + 1)) * Val(sysl(k * 3 + 2))
                                                Grid1.Cell(i + 5, 11).Text = Grid1.Cell(i + 5, 11).DoubleValue + FormatNumber(sysl1 * Bjz5, 2, TriState.True, TriState.False, TriState.False)
                                            End If
                                        Next k
                                        Exit For
                                    End If
                                Next j
                            End With
                        End If
                    Next x

                    clhl = 0
                    ' Fly ash comes only from mixes, so column 12 has no direct class-20 block.
                    For x = 0 To gcl.Length / 5 - 1 '计算粉煤灰用量
                        If DM.gljfl(gcl(x * 5)) = 40 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            Bjz5 = .Cell(i, 12).DoubleValue * Bjr '算出每种材料量对工程整个的含量
                            clhj = .Cell(i, 28).DoubleValue
                            Bjz5 = Bjz5 / clhj

                            With FHNTK.BG_HNT
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        sysl = Split(.Cell(j, 12).Text, ",")
                                        For k = 0 To sysl.Length / 3 - 1
                                            JXBG = CGCLCX(sysl(k * 3)).Split("┆")
                                            clmc1 = JXBG(6)
                                            If clmc1 = "粉煤灰" Then
                                                sysl1 = Val(sysl(k * 3 + 1)) * Val(sysl(k * 3 + 2))
                                                Grid1.Cell(i + 5, 12).Text = Grid1.Cell(i + 5, 12).DoubleValue + FormatNumber(sysl1 * Bjz5, 2, TriState.True, TriState.False, TriState.False)
                                            End If
                                        Next k
                                        Exit For
                                    End If
                                Next j
                            End With
                        End If
                    Next x

                    clhl = 0
                    ' Block stone is taken only from direct class-20 entries, written to column
                    ' 13.
                    For x = 0 To gcl.Length / 5 - 1 '计算块石用量
                        If DM.gljfl(gcl(x * 5)) = 20 Then
                            clmc1 = GetTenderBasicInfo(gcl(x * 5), 0)
                            If clmc1.Split("|").GetValue(6) = "1" And TYXS_CL_YN Then '计算运输损失后的用量
                                jxhj = 1
                            Else
                                jxhj = TYXS_CL
                            End If
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * jxhj * sBZ(0) * sBZ(2) '每个工程子项的工料表中的材料含量
                            JXBG = CGCLCX(gcl(x * 5)).Split("┆")
                            clmc1 = JXBG(6)
                            If clmc1 = "块石" Then
                                clhl = clhl + FormatNumber(.Cell(i, 12).DoubleValue * Bjr / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            End If
                        End If

                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 13).Text = clhl '块石用量写入报表
                    End If
                    clhl = 0
                    chyl = 0
                    ' These class-30 blocks use sBZ(2) and no TextBox factor, unlike the column-4
                    ' block, and read a different field of the FJXK.GRID1 list.
                    For x = 0 To gcl.Length / 5 - 1 '计算煤用量
                        If DM.gljfl(gcl(x * 5)) = 30 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2)
                            With FJXK.GRID1
                                ' This search starts at row 1 and has no Exit For, so every row
                                ' with the code adds. Field 3 is the factor read.
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        CLMC = Split(.Cell(j, 12).Text, ",")
                                        Bjr1 = Val(CLMC(3)) * Bjr '每个工程子项的工料表中的材料含量
                                        clhl = clhl + Bjr1
                                    End If
                                Next j
                            End With
                        End If
                    Next x
                    If clhl <> 0 Then
                        ' Example: clhl = 3000, col12 = 10 and col28 = 5 give 3000*10/5/1000 = 6.
                        Grid1.Cell(i + 5, 14).Text = FormatNumber(clhl * .Cell(i, 12).DoubleValue / .Cell(i, 28).DoubleValue / 1000, 0, TriState.True, TriState.False, TriState.False)
                    End If

                    clhl = 0
                    chyl = 0
                    ' Same search as the coal block, but reading field 5 of the list, with the
                    ' result kept to 2 decimals.
                    For x = 0 To gcl.Length / 5 - 1 '计算汽柴油用量
                        If DM.gljfl(gcl(x * 5)) = 30 Then
                            Bjr = Val(gcl(x * 5 + 2)) * Val(gcl(x * 5 + 3)) * sBZ(0) * sBZ(2)
                            With FJXK.GRID1
                                For j = 1 To .Rows - 1
                                    If .Cell(j, 1).Text = gcl(x * 5) Then
                                        CLMC = Split(.Cell(j, 12).Text, ",")
                                        Bjr1 = Val(CLMC(5)) * Bjr '每个工程子项的工料表中的材料含量
                                        clhl = clhl + Bjr1
                                    End If
                                Next j
                            End With
                        End If
                    Next x
                    If clhl <> 0 Then
                        Grid1.Cell(i + 5, 15).Text = FormatNumber(clhl * .Cell(i, 12).DoubleValue / .Cell(i, 28).DoubleValue / 1000, 2, TriState.True, TriState.False, TriState.False)
                    End If
                Else
                    ' Rows not accepted by DEMC only record a referenced key when column 23 says
                    ' 引用单价. Their material columns are filled later by scaling.
                    If .Cell(i, 23).Text = "引用单价" Then
                        Grid1.Cell(i + 5, 18).Text = .Cell(i, 15).Tag
                    End If
                End If

                ' A row is inserted above the last grid row after each source row. This keeps the
                ' template's bottom row last and gives the next source row a place at i+6.
                Grid1.InsertRow(Grid1.Rows - 1, 1)
            Next i
        End With

        ' Removes two rows from the bottom once all source rows are written.
        Grid1.Rows = Grid1.Rows - 2
        Jllevel()
        Jshz()
        With Grid1
            ' Every report row that carries a reference key in column 18 copies the material
            ' columns of the row whose column-17 key matches. The copied values are scaled by the
            ' ratio of their column-19 multipliers.
            For i = 6 To .Rows - 1
                If .Cell(i, 18).Text <> "" Then
                    For j = 6 To .Rows - 1
                        If .Cell(j, 17).Text = .Cell(i, 18).Text Then
                            ' Example: the referencing row has 100 in column 19 and the matched
                            ' row has 200, so DJC1 = 0.5. A matched value of 50 in column 5 then
                            ' becomes 25.
                            DJC1 = .Cell(i, 19).DoubleValue / .Cell(j, 19).DoubleValue
                            For m = 3 To 15
                                If .Cell(j, m).Text <> "" Then
                                    ' Only nonblank cells of columns 3 to 15 are copied, and each
                                    ' is rounded to whole units.
                                    .Cell(i, m).Text = FormatNumber(.Cell(j, m).DoubleValue * DJC1, 0, TriState.True, TriState.False, TriState.False)
                                End If
                            Next m
                            ' Only the first row with a matching key is used.
                            Exit For
                        End If
                    Next j
                End If
            Next i
        End With
        ' Jshz runs again so it also covers the values filled in by the scaling pass.
        Jshz()
        With Grid1
            ' Removes the four right-most columns. Columns 16 to 19 were only used for keys and
            ' ratios in the pass above.
            .Cols = .Cols - 4
        End With
        ' Redraw is switched back on only after every write, then the grid is repainted once.
        Grid1.AutoRedraw = True
        Grid1.Refresh()

    End Sub
#End Region



End Class

' Fills a bid summary report template held in FCGXT.Grid1 by replacing brace-delimited placeholder
' cells with data from the bill grid FXMQD.GridM, and spells amounts out in Chinese capital
' numerals. bjhzb expands one template row into one row per child item of a tree node, then fills
' summary placeholders from the totals it has built up. BJFM fills a cover sheet from grid-wide
' totals and from one chosen row. CapitalNum splits a number into 4-digit groups, Num2RMB spells
' each group and Num2Char maps single digits. Both fill routines rewrite the tokens in place and
' then run CGXTR over every cell, so each needs a freshly loaded template.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports FlexCell
Imports TabStrips
Partial Public Class CG_QD

    ''' <summary>
    ''' Builds the item rows and totals for the node one below row le of the bill. On Error Resume
    ''' Next skips failures, so a failing cell keeps its placeholder text and the routine carries
    ''' on.
    ''' </summary>
    Public Sub bjhzb(ByRef le As Short)
        On Error Resume Next
        Dim sss, yhjehj, ygssj, ygsss, yhje, zt As Double
        Dim jec, jeg As Double
        Dim bd As Short
        Dim fj, xz As Double
        yhjehj = 0
        yhje = 0
        ygssj = 0
        fj = 0
        xz = 0
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        ' Finds the template row that holds {XMMC}. m keeps that row index for the insertion loop
        ' below, or ends at Grid1.Rows if no cell matches.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                    pd = True
                    Exit For
                End If
            Next
            If pd Then Exit For
        Next
        LSH = 0
        ' zt is the divisor for the display unit: amounts in yuan are divided by 10000 when 万元 is
        ' selected.
        Select Case FCGXT.ComboBox8.Text
            Case "元"
                zt = 1
            Case "万元"
                zt = 10000
        End Select
        With FXMQD.GridM
            FCGXT.Grid1.AutoRedraw = False
            ' Children of the tree node map to bill rows through AbsIndex - 1. Column 23 holds the
            ' item kind, and columns 17 and 18 hold the two amount parts that {JAJE} and {SBJE}
            ' show separately.
            objNode = m_Root.FindNode(le + 1)
            For i = 1 To objNode.Nodes.Count()
                bd = objNode.Nodes(i).AbsIndex - 1
                ' Provisional-sum rows are skipped here and only feed the {ZLJE} total in the
                ' second pass.
                If .Cell(bd, 23).Text = "暂列金额" Then GoTo 20
                LSH += 1
                ' A row is inserted above the template, and the template is then read from row m +
                ' LSH. Its content is pasted into the new row, so the template stays below the
                ' filled rows and is reused for the next item.
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                For cf = 1 To 2
                    FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                Next
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        Case "{XH}"
                            If FXMQD.GridM.Cell(bd, 3).Text = "*" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(bd, 3).Text
                            End If

                        Case "{XMMC}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(bd, 6).Text
                        Case "{JE}"

                            ' Each amount is rounded to NumericUpDown3 decimals, without digit
                            ' grouping, before it is summed, so the totals match the displayed
                            ' figures. For example, 1234567 + 0 in 万元 with 2 decimals gives
                            ' 123.4567, which is shown and added as 123.46.
                            jec = FormatNumber((FXMQD.GridM.Cell(bd, 17).DoubleValue + FXMQD.GridM.Cell(bd, 18).DoubleValue) / zt, FCGXT.NumericUpDown3.Value, VB.TriState.True, VB.TriState.False, VB.TriState.False)
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = jec
                            ygssj = ygssj + jec
                        Case "{JAJE}"
                            ygsss = FormatNumber(FXMQD.GridM.Cell(bd, 17).DoubleValue / zt, FCGXT.NumericUpDown3.Value, VB.TriState.True, VB.TriState.False, VB.TriState.False)
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ygsss
                            fj = fj + ygsss
                        Case "{SBJE}"
                            jeg = FormatNumber(FXMQD.GridM.Cell(bd, 18).DoubleValue / zt, FCGXT.NumericUpDown3.Value, VB.TriState.True, VB.TriState.False, VB.TriState.False)
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = jeg
                            xz = xz + jeg
                        Case "{BZ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(bd, 20).Text
                    End Select
                Next
20:
            Next
            ' After the loop the template row sits just below the LSH filled rows and is removed.
            FCGXT.Grid1.Row(m + LSH).Delete()

            For i = 1 To objNode.Nodes.Count()
                bd = objNode.Nodes(i).AbsIndex - 1
                If .Cell(bd, 23).Text = "暂列金额" Or .Cell(bd, 23).Text = "备用金" Then
                    ' When several rows qualify, the last one wins. The discount amount is taken
                    ' as a positive value whatever its sign in the bill.
                    yhjehj = FormatNumber(.Cell(bd, 17).DoubleValue / zt, FCGXT.NumericUpDown3.Value, VB.TriState.True, VB.TriState.False, VB.TriState.False)
                ElseIf .Cell(bd, 23).Text = "优惠金额" Then
                    yhje = Math.Abs(.Cell(bd, 17).DoubleValue) / zt
                End If
            Next
            ' ygssj stays zero when the template has no {JE} cell or every amount is zero, so the
            ' total falls back to the sum of the two split columns.
            If ygssj = 0 Then
                sss = fj + xz
            Else
                sss = ygssj
            End If
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{JEDW}" : FCGXT.Grid1.Cell(m, n).Text = FCGXT.ComboBox8.Text
                        Case "{ZLJE}" : FCGXT.Grid1.Cell(m, n).Text = yhjehj
                        Case "{TBZBJ}" : FCGXT.Grid1.Cell(m, n).Text = sss
                        Case "{JATBZBJ}" : FCGXT.Grid1.Cell(m, n).Text = fj
                        Case "{SBTBZBJ}" : FCGXT.Grid1.Cell(m, n).Text = xz
                        ' Totals are multiplied back by zt, so the capitalized text always states
                        ' the amount in yuan.
                        Case "{TBZBJDX}" : FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(sss * zt)
                        Case "{JATBZBJDX}" : FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(fj * zt)
                        Case "{SBTBZBJDX}" : FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(xz * zt)
                        Case "{TBRHJ}" : FCGXT.Grid1.Cell(m, n).Text = sss - yhjehj
                        ' The rate is the discount over row le's total before discount, less the
                        ' provisional sum.
                        Case "{ZHYHL}" : FCGXT.Grid1.Cell(m, n).Text = FormatNumber((yhje / ((FXMQD.GridM.Cell(le, 17).DoubleValue + FXMQD.GridM.Cell(le, 18).DoubleValue) / zt - yhjehj + yhje)) * 100, 2, , , ) & "%"
                    End Select
                Next
            Next
        End With
        ' A final pass hands every cell, filled or not, to CGXTR. AutoRedraw was switched off
        ' above, so these edits repaint once at Refresh.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)

            Next
        Next
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
    End Sub
    ''' <summary>
    ''' Fills cover-sheet tokens from row KR's total and from a rate built on grid-wide figures in
    ''' columns 46 and 47.
    ''' </summary>
    Public Sub BJFM(ByVal KR As Short)

        On Error Resume Next
        Dim tje, tj, zt, At As Double
        With FXMQD.GridM
            ' Starting from row 1, each row flagged "1" in column 47 has its column 46 value and
            ' its 17 plus 18 amount removed. tje and tj are built the same way, so {XFL} is (tje -
            ' zt) / tj as a percentage rounded to 2 decimals; for example, tje 200 and zt 150 give
            ' 25.00.
            tje = .Cell(1, 46).DoubleValue
            zt = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            tj = .Cell(1, 46).DoubleValue
            For ic = 1 To .Rows - 1
                If .Cell(ic, 47).Text = "1" Then
                    tje = tje - .Cell(ic, 46).DoubleValue
                    zt = zt - .Cell(ic, 17).DoubleValue - .Cell(ic, 18).DoubleValue
                    tj = tj - .Cell(ic, 46).DoubleValue
                End If
            Next
        End With

        With FCGXT.Grid1
            .AutoRedraw = False
            ' Row KR's total is rounded to whole yuan before it is shown and capitalized.
            At = FormatNumber(FXMQD.GridM.Cell(KR, 17).DoubleValue + FXMQD.GridM.Cell(KR, 18).DoubleValue, 0, VB.TriState.True, VB.TriState.False, VB.TriState.False)
            For m = 1 To .Rows - 1
                For n = 1 To .Cols - 1
                    Select Case .Cell(m, n).Text
                        Case "{TBZBJ}" : FCGXT.Grid1.Cell(m, n).Text = At
                        Case "{TBZBJDX}"
                            FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(At)
                        Case "{LSGCDX}"
                            For ic = 1 To FXMQD.GridM.Rows - 1
                                ' Every row of kind 临时工程 is visited, so the last one's capitalized
                                ' total fills the cell, with the 元 character removed.
                                If FXMQD.GridM.Cell(ic, 23).Text = "临时工程" Then FCGXT.Grid1.Cell(m, n).Text = CLDX.DaXie(FXMQD.GridM.Cell(ic, 17).DoubleValue + FXMQD.GridM.Cell(ic, 18).DoubleValue).Replace("元", "")
                            Next
                        Case "{XFLDX}"
                            FCGXT.Grid1.Cell(m, n).Text = CapitalNum(CDec(FormatNumber(((tje - zt) / tj * 100), 2, , , )))
                        Case "{XFL}"
                            FCGXT.Grid1.Cell(m, n).Text = FormatNumber(((tje - zt) / tj * 100), 2, , , )

                        Case "{N}"
                            ' The SHRY parameter is split on "/" and its first three parts fill
                            ' {N}, {Y} and {R}. If it has fewer parts, the error is skipped and
                            ' the cell keeps its placeholder text.
                            FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("SHRY").Split("/").GetValue(0)
                        Case "{Y}"
                            FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("SHRY").Split("/").GetValue(1)
                        Case "{R}"
                            FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("SHRY").Split("/").GetValue(2)

                    End Select
                Next
            Next
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)

                Next
            Next
            FCGXT.Grid1.AutoRedraw = True
            FCGXT.Grid1.Refresh()
            .AutoRedraw = True
            .Refresh()
        End With
        Return

    End Sub
    ''' <summary>
    ''' Spells Num in capital numerals by 4-digit groups with 亿, 万 and 元 units, then adds 点 and up
    ''' to two fraction digits as 角 and 分. For example, 12.5 gives 壹拾贰元点伍角 and 10000500 gives
    ''' 壹仟万零伍佰元.
    ''' </summary>
    Public Shared Function CapitalNum(ByVal Num As Decimal) As String
        Dim iInteger, sDecimal, sResult
        ' The integer part is padded to 12 digits and only the rightmost 12 are kept. The fraction
        ' comes from Int(Num * 100), so it is truncated, not rounded, to two digits.
        iInteger = VB.Right(VB.Format(VB.Int(Num), "000000000000"), 12)
        sDecimal = VB.Right(VB.Format(VB.Int(Num * 100), "00"), 2)
        sResult = Num2RMB(VB.Left(iInteger, 4), "亿")
        If VB.Len(sResult) = 0 Then
            sResult = Num2RMB(VB.Mid(iInteger, 5, 4), "万")
        Else
            ' Later groups pass bMustHeader, so a group with fewer than four significant digits is
            ' led by 零; this gives the 零 in 壹仟万零伍佰元.
            sResult = sResult + Num2RMB(VB.Mid(iInteger, 5, 4), "万", True)
        End If
        If VB.Len(sResult) = 0 Then
            sResult = Num2RMB(VB.Right(iInteger, 4))
        Else
            sResult = sResult + Num2RMB(VB.Right(iInteger, 4), , True)
        End If
        If sResult = "" Then
            sResult = "零"
        End If
        If sDecimal = "00" Then
            Return sResult
        End If
        sResult = sResult & "点"
        If VB.Left(sDecimal, 1) <> "0" Then
            sResult = sResult & Num2Char(VB.Left(sDecimal, 1)) & "角"
        End If
        If VB.Right(sDecimal, 1) <> "0" Then
            If VB.Right(sResult, 1) = "角" Then
                sResult = sResult & Num2Char(VB.Right(sDecimal, 1)) & "分"
            Else
                If sResult <> "" Then
                    sResult = sResult & "" & Num2Char(VB.Right(sDecimal, 1)) & "分"
                Else
                    sResult = Num2Char(VB.Right(sDecimal, 1)) & "分"
                End If
            End If
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' Spells a 4-digit string from its last digit leftward, pairing each nonzero digit with 仟, 佰,
    ''' 拾 or a units-place marker and collapsing runs of zeros into one 零. For example, "1020"
    ''' builds 壹仟零贰拾零.
    ''' </summary>
    Private Shared Function Num2RMB(ByVal sFourBitString As String, Optional ByVal sUnit As String = "元", Optional ByVal bMustHeader As Boolean = False) As String
        Dim iTotalNum, iTmp
        Dim bAllZero
        Dim sTmp
        Dim sUnitTmp
        sUnitTmp = "仟佰拾元"
        iTotalNum = VB.Trim(VB.Str(VB.Val(sFourBitString)))
        If VB.Len(iTotalNum) < 4 And VB.Len(iTotalNum) > 0 And bMustHeader Then
            sTmp = "零"
        Else
            sTmp = ""
        End If
        bAllZero = ""
        While VB.Len(iTotalNum) > 0
            iTmp = VB.Right(iTotalNum, 1)
            If iTmp > 0 Then
                bAllZero = Num2Char(iTmp) & VB.Right(sUnitTmp, 1) & bAllZero
            Else
                If VB.Left(bAllZero, 1) <> "零" Then
                    bAllZero = "零" & bAllZero
                End If
            End If
            iTotalNum = VB.Left(iTotalNum, VB.Len(iTotalNum) - 1)
            sUnitTmp = VB.Left(sUnitTmp, VB.Len(sUnitTmp) - 1)
        End While
        ' Dropping the last character removes either the units-place marker or the 零 of a trailing
        ' zero, so "1020" becomes 壹仟零贰拾.
        bAllZero = VB.Left(bAllZero, VB.Len(bAllZero) - 1)
        If VB.Right(bAllZero, 1) = "零" Then
            bAllZero = VB.Left(bAllZero, VB.Len(bAllZero) - 1)
        End If
        ' An all-zero group returns nothing, except that the units group still returns 元.
        If VB.Len(bAllZero) > 0 Then
            Num2RMB = sTmp & bAllZero & sUnit
        Else
            Num2RMB = bAllZero & VB.IIf(sUnit = "元", "元", "")
        End If
    End Function

    ''' <summary>
    ''' Returns the capital digit at position i + 1 of the digit string, or an empty string when i
    ''' is outside 0 to 9.
    ''' </summary>
    Private Shared Function Num2Char(ByVal i As Integer) As String
        If i >= 0 And i <= 9 Then
            Num2Char = VB.Mid("零壹贰叁肆伍陆柒捌玖", i + 1, 1)
        Else
            Num2Char = ""
        End If
    End Function
    ''' <summary>
    ''' In row order, gives each bill row whose column 23 text DEMC accepts a running number,
    ''' starting from 1, in the Tag of column 43.
    ''' </summary>
    Public Sub freshDeIndex()
        Dim ir As Integer
        Dim idx As Integer = 1
        With FXMQD.GridM
            For ir = 1 To .Rows - 1
                If DEMC(.Cell(ir, 23).Text) Then
                    .Cell(ir, 43).Tag = idx
                    idx += 1
                End If
            Next
        End With

    End Sub


End Class

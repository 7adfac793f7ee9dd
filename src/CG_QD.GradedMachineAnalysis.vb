' Fills the machine unit-price analysis template in FCGXT.Grid1 with data from FrmMAIN.BG_SJCL.
' JXDJFXB3 reads a set of base unit prices through CGCLCX and writes them over their placeholder
' cells. It then finds the template block by its {JXMC} or {JXMCGG} cell. For each qualifying
' machine code in column 3 of BG_SJCL, it inserts a new block above the template, copies the
' template into that block, and fills the placeholders from CGJXCX and CGJXFY, multiplying
' quantities by the base prices. Finally it deletes the template block and passes every cell
' through CGXTR.
Partial Public Class CG_QD
#Region "建筑工程单价分析表3"
    Public Sub JXDJFXB3()
        ' Any runtime error skips only the statement that raised it. A failed lookup, an
        ' out-of-range field index or non-numeric text for CDbl leaves the variable unchanged (0
        ' for a price never set), and the routine carries on.
        On Error Resume Next
        Dim JZSGGF() As String, JZSGLF() As String, SGJX() As String
        Dim T1() As String
        Dim ZGRGDJ1 As Double, ZGRGDJ2 As Double, ZGRGDJ3 As Double
        Dim ZGQYDJ As Double, ZGCYDJ As Double, ZGDDJ As Double, ZGFDJ As Double, ZGSDJ As Double, ZGMDJ As Double, ZGCYCJ As Double
        Dim HLJE As String, JXGF As String
        ' Each lookup returns a "┆"-separated record, and field 3 is taken as the price. A record
        ' with fewer than four fields errors here, and that price stays 0.
        ZGRGDJ1 = CDbl(CGCLCX("C0005").Split("┆")(3))
        ZGRGDJ2 = CDbl(CGCLCX("C0006").Split("┆")(3))
        ZGRGDJ3 = CDbl(CGCLCX("C0007").Split("┆")(3))
        ZGQYDJ = CDbl(CGCLCX("C0100").Split("┆")(3))
        ZGCYDJ = CDbl(CGCLCX("C0101").Split("┆")(3))
        ZGDDJ = CDbl(CGCLCX("C0102").Split("┆")(3))
        ZGFDJ = CDbl(CGCLCX("C0103").Split("┆")(3))
        ZGSDJ = CDbl(CGCLCX("C0104").Split("┆")(3))
        ZGMDJ = CDbl(CGCLCX("C0105").Split("┆")(3))
        ' The same C0101 record is used again, this time for field 4. This value feeds only the
        ' {CYCJ} cell and the {HLJE-BC} amount under {CYHL}.
        ZGCYCJ = CDbl(CGCLCX("C0101").Split("┆")(4))
        With FCGXT.Grid1
            .AutoRedraw = False
            ' Row 0 and column 0 are never scanned. Only cells whose entire text equals a
            ' placeholder are replaced, so "{DDJ}" becomes, for example, "12.5元".
            For m = 1 To .Rows - 1
                For n = 1 To .Cols - 1
                    Select Case .Cell(m, n).Text
                        Case "{RGDJ1}"
                            .Cell(m, n).Text = ZGRGDJ1 & "元"
                        Case "{RGDJ2}"
                            .Cell(m, n).Text = ZGRGDJ2 & "元"
                        Case "{RGDJ3}"
                            .Cell(m, n).Text = ZGRGDJ3 & "元"
                        Case "{QYDJ}"
                            .Cell(m, n).Text = ZGQYDJ & "元"
                        Case "{CYDJ}"
                            .Cell(m, n).Text = ZGCYDJ & "元"
                        Case "{DDJ}"
                            .Cell(m, n).Text = ZGDDJ & "元"
                        Case "{FDJ}"
                            .Cell(m, n).Text = ZGFDJ & "元"
                        Case "{SDJ}"
                            .Cell(m, n).Text = ZGSDJ & "元"
                        Case "{MDJ}"
                            .Cell(m, n).Text = ZGMDJ & "元"
                        Case "{CYCJ}"
                            .Cell(m, n).Text = ZGCYCJ & "元"
                    End Select
                Next
            Next
            ' jxhs is the number of rows in a template block minus one. Each machine block
            ' therefore takes jxhs + 1 rows.
            Dim jxhs As Short
            pd = False
            For m = 1 To .Rows - 1
                For n = 1 To .Cols - 1
                    ' Focusing the cell sets the grid selection, and the selection's height less
                    ' one becomes jxhs. Exit For leaves m on the template's first row. If neither
                    ' placeholder exists, m ends at .Rows and jxhs stays 0.
                    If .Cell(m, n).Text = "{JXMC}" Or .Cell(m, n).Text = "{JXMCGG}" Then .Cell(m, n).SetFocus() : jxhs = .Selection.LastRow - .Selection.FirstRow : pd = True : Exit For
                Next
                If pd = True Then Exit For
            Next
            ' LSH counts the blocks made so far. It also serves as each block's serial number for
            ' {XH}.
            LSH = 0
            With FrmMAIN.BG_SJCL
                For i = 1 To .Rows - 1
                    ' Processing stops at the first row with an empty code, so no rows below a
                    ' blank are read.
                    If .Cell(i, 3).Text = "" Then Exit For
                    ' A row qualifies only when gljfl classifies its code as 30 and the number
                    ' left after removing "J" is above 999. For example, "J1005" gives 1005 and
                    ' qualifies, while "J0500" does not.
                    If DM.gljfl(.Cell(i, 3).Text) = 30 And Val(Replace(.Cell(i, 3).Text, "J", "")) > 999 Then
                        Dim gf1 As String = CGJXCX(.Cell(i, 3).Text)
                        SGJX = gf1.Split("┆")
                        Dim gf2 As String = CGJXFY(.Cell(i, 3).Text)
                        JZSGGF = gf2.Split("┆")
                        ' Both arrays are cleared first. If a split below fails, they stay Nothing
                        ' instead of holding the previous machine's values.
                        JZSGLF = Nothing : T1 = Nothing
                        JZSGLF = JZSGGF(2).Split(",")
                        T1 = JZSGGF(3).Split(",")
                        LSH = LSH + 1
                        ' Block k goes in at row m + (jxhs+1)(k-1), which pushes the template down
                        ' to m + (jxhs+1)k. For example, with m = 5 and jxhs = 1, block 1 takes
                        ' rows 5–6, the template moves to 7–8, and block 2 is then inserted at row
                        ' 7.
                        FCGXT.Grid1.InsertRow(m + (jxhs + 1) * (LSH - 1), 1 + jxhs)
                        ' All of the template's rows are copied into the new block's rows.
                        FCGXT.Grid1.Range(m + (jxhs + 1) * LSH, 1, m + (jxhs + 1) * LSH + jxhs, FCGXT.Grid1.Cols - 1).CopyData()
                        ' The paste into the new block's rows runs twice.
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + (jxhs + 1) * (LSH - 1), 1, m + (jxhs + 1) * (LSH - 1) + jxhs, FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        ' Placeholders are filled only in the block's first row. The row directly
                        ' below is examined only for a {HLJE} or {HLJE-BC} cell under a quantity
                        ' column.
                        For n = 1 To FCGXT.Grid1.Cols - 1
                            Select Case FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text
                                Case "{XH}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = LSH
                                Case "{DSH}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = .Cell(i, 3).Text
                                Case "{JXMCGG}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(0) & SGJX(1)
                                Case "{JXMC}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(0)
                                Case "{JXGG}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(1)
                                Case "{DW}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(2)
                                Case "{YSDJ}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(3)
                                Case "{ZJ}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(5)
                                ' Field 4 is shown only when its Val is positive. A zero, negative
                                ' or non-numeric value leaves the cell blank.
                                Case "{CYBC}" : If Val(SGJX(4)) > 0 Then FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = SGJX(4) Else FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = ""
                                Case "{YLFY}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JZSGGF(0)
                                Case "{ELFY}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JZSGGF(1)
                                ' T1 holds quantities at the odd indices 1, 3, …, 17, one for each
                                ' base price. The amount under each quantity is that price times
                                ' the quantity. For example, a price of 100 and T1(1) = "2.5"
                                ' write 250 into a {HLJE} cell below.
                                Case "{RGHL1}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(1)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(1) <> "" Then HLJE = ZGRGDJ1 * CDbl(T1(1)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{RGHL2}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(3)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(3) <> "" Then HLJE = ZGRGDJ2 * CDbl(T1(3)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{RGHL3}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(5)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(5) <> "" Then HLJE = ZGRGDJ3 * CDbl(T1(5)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{QYHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(7)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(7) <> "" Then HLJE = ZGQYDJ * CDbl(T1(7)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{CYHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(9)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(9) <> "" Then HLJE = ZGCYDJ * CDbl(T1(9)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                    ' This check runs after the {HLJE} check. A cell already
                                    ' filled by that check no longer matches, so at most one of
                                    ' the two amounts is written. {HLJE-BC} uses the field-4 price
                                    ' instead of the field-3 price.
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE-BC}" Then
                                        If T1(9) <> "" Then HLJE = ZGCYCJ * CDbl(T1(9)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{DHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(11)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(11) <> "" Then HLJE = ZGDDJ * CDbl(T1(11)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{FHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(13)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(13) <> "" Then HLJE = ZGFDJ * CDbl(T1(13)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{SHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(15)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(15) <> "" Then HLJE = ZGSDJ * CDbl(T1(15)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                Case "{MHL}" : FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = T1(17)
                                    If FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If T1(17) <> "" Then HLJE = ZGMDJ * CDbl(T1(17)) Else HLJE = ""
                                        FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1) + 1, n).Text = HLJE
                                    End If
                                ' The three fields of JZSGLF are shown only when their Val is
                                ' nonzero. A value of 0 or text such as "0.00" leaves the cell
                                ' blank.
                                Case "{JBZJF}" : If Val(JZSGLF(0)) = 0 Then FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = "" Else FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JZSGLF(0)
                                ' Both placeholders take the same value, JZSGLF(1).
                                Case "{DXLF}", "{XLTHF}" : If Val(JZSGLF(1)) = 0 Then FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = "" Else FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JZSGLF(1)
                                Case "{ACFY}" : If Val(JZSGLF(2)) = 0 Then FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = "" Else FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JZSGLF(2)
                                ' These five cases use Val, which reads a leading number and
                                ' treats text as 0. The four below use CDbl, whose error on
                                ' non-numeric text is skipped. In that case the previous JXGF
                                ' value is written instead.
                                Case "{RGFY1}" : If T1(1) <> "" Then JXGF = ZGRGDJ1 * Val(T1(1)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{RGFY2}" : If T1(3) <> "" Then JXGF = ZGRGDJ2 * Val(T1(3)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{RGFY3}" : If T1(5) <> "" Then JXGF = ZGRGDJ3 * Val(T1(5)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{QYFY}" : If T1(7) <> "" Then JXGF = ZGQYDJ * Val(T1(7)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{CYFY}" : If T1(9) <> "" Then JXGF = ZGCYDJ * Val(T1(9)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{DFY}" : If T1(11) <> "" Then JXGF = ZGDDJ * CDbl(T1(11)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{FFY}" : If T1(13) <> "" Then JXGF = ZGFDJ * CDbl(T1(13)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{SFY}" : If T1(15) <> "" Then JXGF = ZGSDJ * CDbl(T1(15)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                                Case "{MFY}" : If T1(17) <> "" Then JXGF = ZGMDJ * CDbl(T1(17)) Else JXGF = ""
                                    FCGXT.Grid1.Cell(m + (jxhs + 1) * (LSH - 1), n).Text = JXGF
                            End Select
                        Next
                    End If
                Next
                ' This removes the template rows, which now lie just below the last block. With no
                ' qualifying machine, LSH is 0 and the rows from m itself are deleted.
                FCGXT.Grid1.Range(m + (jxhs + 1) * LSH, 1, m + (jxhs + 1) * LSH + jxhs, FCGXT.Grid1.Cols - 1).DeleteByRow()
            End With
            ' CGXTR runs on every cell only after all placeholders have been substituted and the
            ' template removed, so it sees the final text.
            For m = 1 To .Rows - 1
                For n = 1 To .Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            ' Redraw stays off during all the inserts, pastes and deletes. It is switched back on
            ' here and the grid is refreshed once.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
#End Region
End Class

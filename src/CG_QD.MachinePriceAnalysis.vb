' Fills a template grid on FCGXT by replacing cells whose whole text is a brace-delimited
' placeholder. The procedure works in stages. First it reads ten unit values from CGCLCX, choosing
' the keys by XTGZMS and GSYS, and writes them into their placeholder cells with a "元" suffix.
' Next it finds the template block holding {JXMC} or {JXMCGG}. For each qualifying row of
' FrmMAIN.BG_SJCL it inserts a block above the template and fills it from the CGJXCX and CGJXFY
' records, multiplying quantities by the unit values read earlier. Finally it deletes the template
' row, passes every cell through CGXTR and clears leftover {MCHL} markers.
Partial Public Class CG_QD
    ''' <summary>
    ''' m, n, i and LSH are used without a local declaration here; m carries the template row found
    ''' by the search into both the insertion arithmetic and the final deletion.
    ''' </summary>
    Sub JXDJFXB()
        ' On Error Resume Next skips any statement that raises an error and continues with the
        ' next one, so a missing key, a short split array or non-numeric text leaves that
        ' statement's target unchanged instead of stopping the fill; the Double locals therefore
        ' stay at 0 when their read fails.
        On Error Resume Next
        ' JXCXARR holds the CGJXCX record split on "┆", JXFYARR the CGJXFY record, and JXFYJGARR
        ' and JXFYMXARR the comma-separated lists found in fields 2 and 3 of that record.
        Dim JXCXARR(), JXFYARR(), JXFYJGARR(), JXFYMXARR() As String
        ' Eight of these pair with a quantity at an odd index of JXFYMXARR (RGDJ with 1, QYDJ with
        ' 3, CDJ with 5, up to MCDJ with 15), while CYCJ and RGBC are alternative rates used only
        ' for the {HLJE-BC} and {RGBCHJ} cells.
        Dim RGDJ, QYDJ, CDJ, DDJ, FDJ, SDJ, MDJ, MCDJ, CYCJ, RGBC As Double
        Dim RGBC_LS As String
        Dim HBZT As Short
        ' Each branch reads field 3 of a CGCLCX record as the unit value and field 4 of two
        ' records as CYCJ and RGBC; an XTGZMS other than 1, 2 or 5 matches no branch, leaves all
        ' ten at 0 and every placeholder shows "0元".
        Select Case XTGZMS
            Case 1
                RGDJ = CDbl(CGCLCX("C0002").Split("┆").GetValue(3))
                QYDJ = CDbl(CGCLCX("C0100").Split("┆").GetValue(3))
                CDJ = CDbl(CGCLCX("C0101").Split("┆").GetValue(3))
                DDJ = CDbl(CGCLCX("C0102").Split("┆").GetValue(3))
                FDJ = CDbl(CGCLCX("C0103").Split("┆").GetValue(3))
                SDJ = CDbl(CGCLCX("C0104").Split("┆").GetValue(3))
                MDJ = CDbl(CGCLCX("C0105").Split("┆").GetValue(3))
                ' MCDJ is read only in mode 1 and through Val, so non-numeric text gives 0 rather
                ' than an error; in modes 2 and 5 it stays 0, and every {MCFY} or {MCHL} amount
                ' computes to 0.
                MCDJ = Val(CGCLCX("C0106").Split("┆").GetValue(3))
                CYCJ = CDbl(CGCLCX("C0101").Split("┆").GetValue(4))
                RGBC = CDbl(CGCLCX("C0002").Split("┆").GetValue(4))
            Case 2
                ' In mode 2, GSYS = 1 uses the same "B" keys as mode 5; any other GSYS uses the
                ' "C" keys of mode 1, except that RGDJ and RGBC come from C0005 instead of C0002.
                If GSYS = 1 Then
                    RGDJ = CDbl(CGCLCX("B0005").Split("┆").GetValue(3))
                    QYDJ = CDbl(CGCLCX("B0100").Split("┆").GetValue(3))
                    CDJ = CDbl(CGCLCX("B0101").Split("┆").GetValue(3))
                    DDJ = CDbl(CGCLCX("B0102").Split("┆").GetValue(3))
                    FDJ = CDbl(CGCLCX("B0103").Split("┆").GetValue(3))
                    SDJ = CDbl(CGCLCX("B0104").Split("┆").GetValue(3))
                    MDJ = CDbl(CGCLCX("B0105").Split("┆").GetValue(3))
                    CYCJ = CDbl(CGCLCX("B0101").Split("┆").GetValue(4))
                    RGBC = CDbl(CGCLCX("B0005").Split("┆").GetValue(4))
                Else
                    RGDJ = CDbl(CGCLCX("C0005").Split("┆").GetValue(3))
                    QYDJ = CDbl(CGCLCX("C0100").Split("┆").GetValue(3))
                    CDJ = CDbl(CGCLCX("C0101").Split("┆").GetValue(3))
                    DDJ = CDbl(CGCLCX("C0102").Split("┆").GetValue(3))
                    FDJ = CDbl(CGCLCX("C0103").Split("┆").GetValue(3))
                    SDJ = CDbl(CGCLCX("C0104").Split("┆").GetValue(3))
                    MDJ = CDbl(CGCLCX("C0105").Split("┆").GetValue(3))
                    CYCJ = CDbl(CGCLCX("C0101").Split("┆").GetValue(4))
                    RGBC = CDbl(CGCLCX("C0005").Split("┆").GetValue(4))
                End If
            Case 5
                RGDJ = CDbl(CGCLCX("B0005").Split("┆").GetValue(3))
                QYDJ = CDbl(CGCLCX("B0100").Split("┆").GetValue(3))
                CDJ = CDbl(CGCLCX("B0101").Split("┆").GetValue(3))
                DDJ = CDbl(CGCLCX("B0102").Split("┆").GetValue(3))
                FDJ = CDbl(CGCLCX("B0103").Split("┆").GetValue(3))
                SDJ = CDbl(CGCLCX("B0104").Split("┆").GetValue(3))
                MDJ = CDbl(CGCLCX("B0105").Split("┆").GetValue(3))
                CYCJ = CDbl(CGCLCX("B0101").Split("┆").GetValue(4))
                RGBC = CDbl(CGCLCX("B0005").Split("┆").GetValue(4))
        End Select
        With FCGXT.Grid1
            ' Redraw stays off during all the cell writes and row inserts below and is switched
            ' back on only at the end.
            .AutoRedraw = False
            ' First pass: a cell whose entire text equals a unit-value placeholder gets the value
            ' followed by "元", e.g. RGDJ = 85.5 gives "85.5元"; a placeholder inside longer text is
            ' not matched, and row 0 and column 0 are never scanned by any pass here.
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    Select Case .Cell(m, n).Text
                        Case "{RGDJ}"
                            .Cell(m, n).Text = RGDJ & "元"
                        Case "{QYDJ}"
                            .Cell(m, n).Text = QYDJ & "元"
                        Case "{CYDJ}"
                            .Cell(m, n).Text = CDJ & "元"
                        Case "{DDJ}"
                            .Cell(m, n).Text = DDJ & "元"
                        Case "{FDJ}"
                            .Cell(m, n).Text = FDJ & "元"
                        Case "{SDJ}"
                            .Cell(m, n).Text = SDJ & "元"
                        Case "{MDJ}"
                            .Cell(m, n).Text = MDJ & "元"
                        Case "{MCDJ}"
                            .Cell(m, n).Text = MCDJ & "元"
                        Case "{CYCJ}"
                            .Cell(m, n).Text = CYCJ & "元"
                        Case "{RGBC}"
                            .Cell(m, n).Text = RGBC & "元"
                    End Select
                Next
            Next
            ' Scans row by row, left to right, for the first {JXMC} or {JXMCGG} cell; pd makes the
            ' outer loop stop too, so m is left at the template's first row. If none exists, both
            ' loops run out and m ends at .Rows.
            pd = False
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    If .Cell(m, n).Text = "{JXMC}" Or .Cell(m, n).Text = "{JXMCGG}" Then
                        .Cell(m, n).SetFocus()
                        ' HBZT is the row span of the selection produced by focusing the cell,
                        ' minus one; a selection over rows 5 to 6 gives HBZT = 1, so every
                        ' inserted block is two rows tall.
                        HBZT = .Selection.LastRow - .Selection.FirstRow
                        pd = True
                        Exit For
                    End If
                Next
                If pd = True Then
                    Exit For
                End If
            Next
            ' LSH counts the blocks written so far and doubles as the number shown in {XH}.
            LSH = 0
            ' Inside this With a bare .Cell refers to BG_SJCL, which is why every template access
            ' below names FCGXT.Grid1 explicitly; turning one into a bare .Cell would read or
            ' write the source table instead.
            With FrmMAIN.BG_SJCL
                For i = 1 To (.Rows - 1)
                    ' The source table is read only up to the first row with an empty column 3, so
                    ' rows after such a gap never produce a block.
                    If .Cell(i, 3).Text = "" Then Exit For
                    ' A row qualifies only when DM.gljfl gives 30 for its code, its column-4 value
                    ' is nonzero and the code is not "J0009"; any other row produces no block and
                    ' does not advance LSH.
                    If DM.gljfl(.Cell(i, 3).Text) = 30 And Not .Cell(i, 4).DoubleValue = 0 And .Cell(i, 3).Text <> "J0009" Then
                        ' Indexes used below are JXCXARR 0 to 6, JXFYARR 0 to 3, JXFYJGARR 0 to 3
                        ' and the odd JXFYMXARR indexes 1 to 15; with a shorter record each
                        ' statement indexing past the end is skipped, and the cell keeps its
                        ' placeholder text.
                        JXCXARR = CGJXCX(.Cell(i, 3).Text).Split("┆")
                        JXFYARR = CGJXFY(.Cell(i, 3).Text).Split("┆")
                        ' JXFYJGARR supplies the {JBZJF}, {DXLF}, {JCXLF}, {XLF} and {ACFY} values
                        ' by position, and JXFYMXARR the quantities multiplied by the unit values.
                        JXFYJGARR = JXFYARR(2).Split(",")
                        JXFYMXARR = JXFYARR(3).Split(",")
                        LSH += 1
                        ' With m = 5 and HBZT = 1, item 1 inserts two rows at 5 and pushes the
                        ' template to 7, and item 2 inserts at 7 and pushes it to 9; block k
                        ' always starts at m + (HBZT+1)*(k-1) with the template right below the
                        ' last block, so blocks stay in source order.
                        FCGXT.Grid1.InsertRow(m + (HBZT + 1) * (LSH - 1), 1 + HBZT)
                        ' The template's first row is copied from its new position below the
                        ' inserted rows and pasted into the first row of the new block, which is
                        ' the row whose placeholders are filled next.
                        FCGXT.Grid1.Range(m + (HBZT + 1) * LSH, 1, m + (HBZT + 1) * LSH, FCGXT.Grid1.Cols - 1).CopyData()
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + (HBZT + 1) * (LSH - 1), 1, m + (HBZT + 1) * (LSH - 1), FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        ' Every column of the block's first row is checked; a placeholder not
                        ' listed here is left for the CGXTR pass.
                        For n = 1 To (FCGXT.Grid1.Cols - 1)
                            Select Case FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text
                                ' The number counts qualifying rows only, so block k shows k
                                ' whatever its source row was.
                                Case "{XH}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = LSH
                                ' With CheckBox7 checked, a nonempty field 6 of the CGJXCX record
                                ' replaces the source code; otherwise the code from column 3 is
                                ' written.
                                Case "{DSH}"
                                    If FrmMAIN.CheckBox7.Checked = True Then
                                        If JXCXARR(6).ToString <> "" Then
                                            dshdm = JXCXARR(6).ToString
                                        Else
                                            dshdm = .Cell(i, 3).Text
                                        End If
                                    Else
                                        dshdm = .Cell(i, 3).Text
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = dshdm
                                ' Fields 0 and 1 are joined with no separator here, while {JXMC}
                                ' and {JXGG} show them in separate cells.
                                Case "{JXMCGG}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(0) & JXCXARR(1)
                                Case "{JXMC}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(0)
                                Case "{JXGG}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(1)
                                Case "{DW}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(2)
                                Case "{YSDJ}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(3)
                                Case "{ZJ}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(5)
                                ' Field 4 is shown only when Val gives a positive number; zero,
                                ' negative or non-numeric text leaves the cell blank.
                                Case "{CYBC}"
                                    If Val(JXCXARR(4)) > 0 Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXCXARR(4)
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    End If
                                Case "{YLFY}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYARR(0)
                                Case "{ELFY}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYARR(1)
                                ' Quantity cases share a pattern: the quantity is written in
                                ' place, and if the cell directly below in the same column holds
                                ' {HLJE} it receives quantity times the paired unit value, e.g.
                                ' "2.5" with RGDJ = 80 gives "200"; an empty quantity blanks that
                                ' amount.
                                Case "{RGHL}", "{RGBHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(1)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(1) <> "" Then
                                            ' The string quantity is multiplied directly, so
                                            ' implicit conversion needs fully numeric text,
                                            ' whereas the lines using Val accept a numeric prefix
                                            ' such as "3h" as 3.
                                            RGBC_LS = RGDJ * JXFYMXARR(1)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    ElseIf FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{RGBCHJ}" Then
                                        If JXFYMXARR(1) <> "" Then
                                            RGBC_LS = RGBC * Val(JXFYMXARR(1))
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                Case "{QYHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(3)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(3) <> "" Then
                                            RGBC_LS = QYDJ * JXFYMXARR(3)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                ' Two markers are tested below: {HLJE} uses CDJ and {HLJE-BC} uses
                                ' CYCJ; once the first is replaced the second test no longer
                                ' matches, so at most one amount is written.
                                Case "{CYHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(5)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(5) <> "" Then
                                            RGBC_LS = CDJ * JXFYMXARR(5)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE-BC}" Then
                                        If JXFYMXARR(5) <> "" Then
                                            RGBC_LS = CYCJ * JXFYMXARR(5)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If

                                Case "{DHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(7)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(7) <> "" Then
                                            RGBC_LS = DDJ * JXFYMXARR(7)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                Case "{FHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(9)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(9) <> "" Then
                                            RGBC_LS = FDJ * JXFYMXARR(9)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                Case "{SHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(11)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(11) <> "" Then
                                            RGBC_LS = SDJ * JXFYMXARR(11)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                Case "{MHL}"
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(13)
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(13) <> "" Then
                                            RGBC_LS = MDJ * JXFYMXARR(13)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                ' The quantity is written as is or blanked; its amount uses MCDJ,
                                ' which is 0 outside mode 1.
                                Case "{MCHL}"
                                    If JXFYMXARR(15) <> "" Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYMXARR(15)
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    End If
                                    If FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If JXFYMXARR(15) <> "" Then
                                            RGBC_LS = MCDJ * JXFYMXARR(15)
                                        Else
                                            RGBC_LS = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1) + 1, n).Text = RGBC_LS
                                    End If
                                ' Fee cases blank the cell whenever Val gives 0, so "0", an empty
                                ' field and non-numeric text all show nothing; otherwise the raw
                                ' text is copied unchanged.
                                Case "{JBZJF}"
                                    If Val(JXFYJGARR(0)) = 0 Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYJGARR(0)
                                    End If
                                ' {DXLF} and {XLTHF} both take position 1 of the list.
                                Case "{DXLF}", "{XLTHF}"
                                    If Val(JXFYJGARR(1)) = 0 Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYJGARR(1)
                                    End If
                                Case "{JCXLF}"
                                    If Val(JXFYJGARR(2)) = 0 Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYJGARR(2)
                                    End If
                                ' {XLF} is the sum of positions 1 and 2 but is blanked whenever
                                ' position 1 is zero: "120" and "30" give 150, while "0" and "30"
                                ' give an empty cell.
                                Case "{XLF}"
                                    If Val(JXFYJGARR(1)) = 0 Then
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = Val(JXFYJGARR(1)) + Val(JXFYJGARR(2))
                                    End If
                                ' Mode 1 reads position 3 and mode 2 position 2; in any other mode
                                ' the placeholder text is left for the later passes.
                                Case "{ACFY}"
                                    Select Case XTGZMS
                                        Case 1
                                            If Val(JXFYJGARR(3)) = 0 Then
                                                FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYJGARR(3)
                                            End If
                                        Case 2
                                            If Val(JXFYJGARR(2)) = 0 Then
                                                FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = ""
                                            Else
                                                FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = JXFYJGARR(2)
                                            End If
                                    End Select
                                ' The fee cases write the product straight into the placeholder
                                ' cell instead of the row below, using the same quantity and
                                ' unit-value pairs as the quantity cases.
                                Case "{RGFY}"
                                    If JXFYMXARR(1) <> "" Then
                                        RGBC_LS = RGDJ * Val(JXFYMXARR(1))
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{QYFY}"
                                    If JXFYMXARR(3) <> "" Then
                                        RGBC_LS = QYDJ * Val(JXFYMXARR(3))
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{CYFY}"
                                    If JXFYMXARR(5) <> "" Then
                                        RGBC_LS = CDJ * Val(JXFYMXARR(5))
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{DFY}"
                                    If JXFYMXARR(7) <> "" Then
                                        RGBC_LS = DDJ * JXFYMXARR(7)
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{FFY}"
                                    If JXFYMXARR(9) <> "" Then
                                        RGBC_LS = FDJ * JXFYMXARR(9)
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{SFY}"
                                    If JXFYMXARR(11) <> "" Then
                                        RGBC_LS = SDJ * JXFYMXARR(11)
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{MFY}"
                                    If JXFYMXARR(13) <> "" Then
                                        RGBC_LS = MDJ * JXFYMXARR(13)
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                                Case "{MCFY}"
                                    If JXFYMXARR(15) <> "" Then
                                        RGBC_LS = MCDJ * JXFYMXARR(15)
                                    Else
                                        RGBC_LS = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (HBZT + 1) * (LSH - 1), n).Text = RGBC_LS
                            End Select
                        Next
                    End If
                Next
            End With
            ' Deletes the template's first row, now just below the last block; with LSH = 0 this
            ' is row m itself. Only one row is removed, so when HBZT > 0 the other rows of the
            ' template block remain.
            .Range(m + (HBZT + 1) * LSH, 1, m + (HBZT + 1) * LSH, .Cols - 1).DeleteByRow()
            ' After all blocks are filled, every scanned cell's text is replaced by the value
            ' CGXTR returns for it.
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            ' Any cell still reading exactly {MCHL} after the CGXTR pass is cleared.
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    If .Cell(m, n).Text = "{MCHL}" Then .Cell(m, n).Text = ""
                Next
            Next
            ' Redraw resumes only here, and Refresh repaints the grid once with all the changes.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

End Class

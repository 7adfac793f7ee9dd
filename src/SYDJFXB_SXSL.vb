''' <summary>
''' Builds a printable sheet in FCGXT.Grid1 by appending a copy of the template rows of FCGXT.Grid3
''' for every qualifying row of a source grid, then replacing the brace placeholders in that copy
''' with values from the row. ZDY does all the work: CGSCDELX picks the source grid and the row
''' test, and the comma lists in columns 25, 26, 27 and 31 of the row feed the block. The number
''' DM.gljfl returns for each resource code in column 31 decides whether the code lands in the
''' labour, material, machinery or other-cost section. Class fields carry state between those
''' sections, such as the counters HS and m, the difference table FrmMAIN.bg_cg1 and the total
''' cybcjs, so the sections must run in the order written, with the {BCMC} section after the ones
''' that fill bg_cg1 and cybcjs. When all rows are done, column widths are copied from Grid3 and
''' every cell is passed through CGXTR.
''' </summary>
Public Class SYDJFXB_SXSL

    Dim Mog As New Dog
    ''' <summary>
    ''' Being a Long, it stores DateAndTime.Timer rounded to whole seconds, so the elapsed time in
    ''' the final status message is a whole number of seconds.
    ''' </summary>
    Dim TT As Long '计时变量

    Dim d1, d2, d3 As Double
    Dim KZJGCF As Double
    ''' <summary>
    ''' ZDY sets it to 2 at the start; it is the digit count FormatNumber uses when modes 3 and 4
    ''' derive a rate as amount divided by base times 100.
    ''' </summary>
    Dim fxsw As Integer  '表示费率的小数位数
    Dim xhl, gxhl, hc As Double
    ''' <summary>
    ''' Holds the number DM.gljfl returns for the current resource code; the sections compare it
    ''' with 10, 20, 21 to 24, 26, 30 to 34, 40 and 50, and the rate rows also use it as an index
    ''' into q3.
    ''' </summary>
    Dim DSHFL As Integer
    ''' <summary>
    ''' Both names are String arrays, since the As clause covers the whole list. AA holds the
    ''' ┆-split text returned for the current resource and BB that of a concrete component or of
    ''' code C0101; index 0 fills {RGMC}, {CLMC}, {JXMC} or {QTFYMC}, index 1 the matching ...GG
    ''' placeholder, 2 {DW}, 3 {DJ} in priced rows, and index 4 is the difference price that decides
    ''' whether a row goes to bg_cg1.
    ''' </summary>
    Dim AA(), BB() As String
    Dim BFB As Double = 1
    ''' <summary>
    ''' Item counter of the current block: reset for each source row and raised for every row
    ''' written in every section, difference rows included, so it supplies the 显示总序号 numbering and
    ''' the count checked by the single-page padding.
    ''' </summary>
    Dim CGBGROW As Short
    Dim HS As Short

    Dim DEG As String
    ''' <summary>
    ''' Set only when the current source row passes the test of the active CGSCDELX mode; a block is
    ''' written only for such rows.
    ''' </summary>
    Dim yn As Boolean = False
    ''' <summary>
    ''' Texts taken from the qualifying row and written in the final pass: deg1 to {QDXH}, deg2
    ''' {DEMC}, deg3 into {DEDW1} and after 元/ in {DEDW2} and {DEDJ0}, deg4 {DEDJ1}, deg5 {DEBH},
    ''' deg6 the prefix of {DEDW0}, deg7 {GZNR}, deg8 {QDBM}, deg9 {QDXHLJ}, deg11 {DEK+BH}. As
    ''' fields they keep their value between rows, so a mode that does not assign one (mode 4 sets
    ''' no deg8, deg9 or deg11) writes the value left by an earlier row.
    ''' </summary>
    Dim deg1, deg2, deg3, deg4, deg5, deg6, deg7, deg8, deg9, deg10, deg11 As String
    ''' <summary>
    ''' Sequence text for the {XH} cell of the row being written, chosen by the text of
    ''' FCGXT.ComboBox7; any text other than the four handled leaves the previous value in place.
    ''' </summary>
    Dim dxh As String
    ''' <summary>
    ''' Sum over the machinery rows of one block of difference price times quantity, each product
    ''' rounded to 2 decimals. It is reset per block; when above zero it adds a C0101 row to the
    ''' {BCMC} section and one line to bchs.
    ''' </summary>
    Dim cybcjs As Double
    ''' <summary>
    ''' Count of difference rows still to come when the single-page padding is worked out: the data
    ''' rows of bg_cg1 plus one when cybcjs is above zero.
    ''' </summary>
    Dim bchs As Double
    ''' <summary>
    ''' Counter behind the numbered adsh texts of bg_cg1 rows; reset per block and raised only in
    ''' the two numbered display modes.
    ''' </summary>
    Dim bm As Short
    ''' <summary>
    ''' Sequence text put in the first data column of each bg_cg1 row; in 显示电算号 mode it is the
    ''' resource or component code, which the {BCMC} section later copies into {XH}.
    ''' </summary>
    Dim adsh As String = ""

    ''' <summary>
    ''' Quantity of the resource being written. Each section computes it twice: first as a plain
    ''' product or field value only to skip zero records, then again with the mode's scaling factors
    ''' and rounding, and that second value goes into {XHL} and the amounts.
    ''' </summary>
    Dim DEXHL As Double
    ''' <summary>
    ''' Row just before the block pasted for the current source row; every placeholder scan of the
    ''' block starts here. Example: with 1 row in the sheet and 20 rows in Grid3, Rows becomes 20,
    ''' the paste lands at row 1 and ksrow is 0.
    ''' </summary>
    Dim ksrow0, ksrow As Short
    Dim KK As Short
    ''' <summary>
    ''' Block serial number written to {LSH}: reset to 0 at each call of ZDY and raised by one per
    ''' qualifying row.
    ''' </summary>
    Dim LSH As Double = 0
    ''' <summary>
    ''' Set once a section finds its placeholder cell, which ends that section's row scan; only the
    ''' first such row of each section in the block is expanded.
    ''' </summary>
    Dim pd As Boolean = False
    ''' <summary>
    ''' szgs is the number of comma fields per resource record in q2: 5 in modes 1 and 2, 2 in modes
    ''' 3 and 4. jj counts padding rows. The four f_ values are Doubles kept from the {CSFL},
    ''' {JJFL}, {LRFL} and {SJFL} cells for the compound {ZHFL} rate.
    ''' </summary>
    Dim zxh, szgs As Short, jj As Short, f_csf, f_jjf, f_lr, f_sj As Double
    ''' <summary>
    ''' In mode 1, the tree node looked up for the current row, used to reach its parent item's grid
    ''' row.
    ''' </summary>
    Private objNode As Node
    Dim sk As String = ""
    Dim Rtn As Long
    ''' <summary>
    ''' Fills FCGXT.Grid1 from the template file wjm.flx in the FLEXGRID folder under the startup
    ''' path and from source rows 1 to CGLASTROW, then reports the elapsed time in
    ''' FrmMAIN.ToolStripStatusLabel5. wjm is only read, never assigned.
    ''' </summary>
    Public Sub ZDY(ByRef wjm As String)

        ' Any runtime error skips just the failing statement and the run goes on, so an index past
        ' the end of a split list leaves the target cell or variable as it was instead of stopping
        ' the export.
        On Error Resume Next

        ' H, the digit count for rounded quantities, is the text of FrmMAIN.DomainUpDown1
        ' converted implicitly to Integer. For each qualifying row, q1a, q1, q3 and q2 hold the
        ' comma lists of columns 25, 26, 27 and 31.
        Dim q1(), q2() As String, flz As Double, q1a(), q3() As String, H As Integer = FrmMAIN.DomainUpDown1.Text
        fxsw = 2
        ' Start time for the elapsed-seconds message written at the end.
        TT = DateAndTime.Timer
        CGXT.Grid1.AutoRedraw = False

        If ZCMS = 0 Then

        End If

        Dim q5() As String
        Dim cybc As Double


        With FCGXT.Grid1


            LSH = 0

            ' The template file is loaded first; Rows is then cut to 1 so only row 0 stays, and
            ' Cols is matched to Grid3, whose rows from 1 down form the block copied for each
            ' source row.
            .OpenFile(Application.StartupPath & "\FLEXGRID\" & wjm & ".flx")
            .Rows = 1
            .Cols = FCGXT.Grid3.Cols


            m = 0
            With FrmMAIN
                .ToolStripProgressBar1.Visible = True
            End With

            ' Modes 1 and 2 expand each row whose column 23 DEMC accepts; modes 3 and 4 expand a
            ' row whose column 23 DEMC rejects, whose column 12 has text and whose next row DEMC
            ' accepts.
            For i = 1 To CGLASTROW

                ' Percent done, truncated: row 3 of 8 gives Int(37.5) = 37.
                FrmMAIN.ToolStripProgressBar1.Value = Int(i / CGLASTROW * 100)
                HS = 0
                Dim ggg As String

                ''选择分部工程的
                yn = False
                If CGSCDELX = 1 Then
                    With FXMQD.GridM
                        ' Mode 1 reads FXMQD.GridM; the column 23 text checked by DEMC is kept in
                        ' DEG, which later prefixes deg11 and selects the special remark in the
                        ' material section.
                        DEG = .Cell(i, 23).Text
                        If DEMC(DEG) Then
                            yn = True

                            q1 = Split(.Cell(i, 26).Text, ",")
                            q2 = Split(.Cell(i, 31).Text, ",")
                            q3 = Split(.Cell(i, 27).Text, ",")
                            q1a = Split(.Cell(i, 25).Text, ",")
                            Dim t As String

                            ' The node found for i + 1 gives the parent item. When that parent has
                            ' more than one child, the child's key with every N replaced by @
                            ' becomes a suffix t for deg1, deg8 and each deg9 part; a key such as
                            ' N3 becomes @3. With a single child the suffix is empty.
                            objNode = m_Root.FindNode(i + 1)
                            If objNode.Parent.ChildrenCount > 1 Then

                                t = Replace(objNode.Key, "N", "@", 1)
                            Else
                                t = ""
                            End If
                            ' The parent's grid row is its AbsIndex minus 1; its column 3 gives
                            ' deg1 and its column 5 gives deg8, both followed by the suffix.
                            deg1 = .Cell(objNode.Parent.AbsIndex - 1, 3).Text & t
                            deg8 = .Cell(objNode.Parent.AbsIndex - 1, 5).Text & t

                            ' Column 40 of the parent row is a ┆-separated list read in groups of
                            ' three, keeping only the middle value of each group, suffixed and
                            ' joined with 、. Example: a┆b┆c┆d┆e┆f gives deg9 = b + t + 、 + e + t.
                            ' Text without ┆ leaves deg9 empty.
                            Dim deg10ArryT() As String = .Cell(objNode.Parent.AbsIndex - 1, 40).Text.Split(New [Char]() {"┆"c})
                            deg9 = ""

                            If deg10ArryT.Length - 1 > 0 Then
                                For k = 0 To deg10ArryT.Length / 3 - 1
                                    If k = 0 Then
                                        deg9 = deg10ArryT(k * 3 + 1) & t
                                    Else
                                        deg9 = deg9 & "、" & deg10ArryT(k * 3 + 1) & t
                                    End If
                                Next
                            End If
                            deg2 = .Cell(i, 6).Text
                            deg3 = .Cell(i, 10).Text
                            deg4 = .Cell(i, 15).Text

                            deg5 = .Cell(i, 5).Text
                            deg6 = .Cell(i, 28).Text
                            deg7 = .Cell(i, 30).Text



                            deg11 = DEG & deg5

                        End If
                    End With
                    ' Records in q2 have five fields in this mode; fields 2 and 3 of a record
                    ' multiply to its base quantity, and field 4 is the one tested for the
                    ' material remark.
                    szgs = 5


                ElseIf CGSCDELX = 2 Then
                    ' Mode 2 reads FJCDJ.GridM with the same DEMC test but takes deg1 and deg8
                    ' from the row itself, with no tree lookup and no suffix; deg9 is not assigned
                    ' here.
                    With FJCDJ.GridM
                        DEG = .Cell(i, 23).Text
                        If DEMC(DEG) Then
                            yn = True
                            q1 = Split(.Cell(i, 26).Text, ",")
                            q2 = Split(.Cell(i, 31).Text, ",")
                            q3 = Split(.Cell(i, 27).Text, ",")
                            q1a = Split(.Cell(i, 25).Text, ",")

                            deg1 = .Cell(i, 3).Text
                            deg2 = .Cell(i, 6).Text
                            deg3 = .Cell(i, 10).Text
                            deg4 = .Cell(i, 15).Text

                            deg5 = .Cell(i, 5).Text
                            deg6 = .Cell(i, 28).Text
                            deg7 = .Cell(i, 30).Text


                            deg8 = .Cell(i, 5).Text
                            deg11 = DEG & deg5
                        End If

                    End With
                    szgs = 5
                ElseIf CGSCDELX = 3 Then

                    With FXMQD.GridM
                        ' Mode 3 picks the row just above a DEMC row, provided column 23 of this
                        ' row fails DEMC and column 12 has text; the DEMC rows themselves are not
                        ' expanded in this mode.
                        If Not DEMC(.Cell(i, 23).Text) And .Cell(i, 12).Text <> "" And DEMC(.Cell(i + 1, 23).Text) Then


                            yn = True

                            q1 = Split(.Cell(i, 26).Text, ",")
                            q2 = Split(.Cell(i, 31).Text, ",")
                            q3 = Split(.Cell(i, 27).Text, ",")
                            q1a = Split(.Cell(i, 25).Text, ",")


                            ' Column 40 of this row is read in groups of three: first values
                            ' joined with 、 into deg1, middle ones into deg9, last ones into deg8.
                            ' Example: a┆b┆c┆d┆e┆f gives deg1 a、d, deg9 b、e and deg8 c、f. Without
                            ' ┆ none of the three is assigned.
                            Dim deg10ArryT() As String = .Cell(i, 40).Text.Split(New [Char]() {"┆"c})

                            If deg10ArryT.Length - 1 > 0 Then
                                For k = 0 To deg10ArryT.Length / 3 - 1

                                    If k = 0 Then
                                        deg1 = deg10ArryT(k * 3)
                                        deg9 = deg10ArryT(k * 3 + 1)
                                        deg8 = deg10ArryT(k * 3 + 2)

                                    Else

                                        deg1 = deg1 & "、" & deg10ArryT(k * 3)
                                        deg9 = deg9 & "、" & deg10ArryT(k * 3 + 1)
                                        deg8 = deg8 & "、" & deg10ArryT(k * 3 + 2)

                                    End If
                                Next
                            End If

                            deg2 = .Cell(i, 6).Text
                            deg3 = .Cell(i, 10).Text
                            deg4 = .Cell(i, 15).Text

                            ' Column 32 feeds both deg5 and deg11 in this mode.
                            deg5 = .Cell(i, 32).Text
                            deg6 = .Cell(i, 28).Text
                            deg7 = .Cell(i, 30).Text
                            deg11 = .Cell(i, 32).Text
                        End If
                    End With
                    ' Records in q2 have two fields here, and field 1 is the quantity itself, read
                    ' with offset x * 2 + 1 in every section.
                    szgs = 2

                ElseIf CGSCDELX = 4 Then
                    With FJCDJ.GridM
                        If Not DEMC(.Cell(i, 23).Text) And .Cell(i, 12).Text <> "" And DEMC(.Cell(i + 1, 23).Text) Then

                            yn = True

                            q1 = Split(.Cell(i, 26).Text, ",")
                            q2 = Split(.Cell(i, 31).Text, ",")
                            q3 = Split(.Cell(i, 27).Text, ",")
                            q1a = Split(.Cell(i, 25).Text, ",")

                            ' deg1 is column 3 followed by column 32 in brackets, so 5 and A give
                            ' 5-(A); deg8, deg9 and deg11 are not assigned in mode 4.
                            deg1 = .Cell(i, 3).Text & "-(" & .Cell(i, 32).Text & ")"
                            deg2 = .Cell(i, 6).Text
                            deg3 = .Cell(i, 10).Text
                            deg4 = .Cell(i, 15).Text

                            deg5 = .Cell(i, 32).Text
                            deg6 = .Cell(i, 28).Text
                            deg7 = .Cell(i, 30).Text


                        End If
                    End With
                    szgs = 2
                End If

                If yn Then
                    .AutoRedraw = False

                    ' Keeps only row 0 of the difference table; the material section of this block
                    ' adds its difference rows there for the {BCMC} section to print.
                    FrmMAIN.bg_cg1.Rows = 1
                    cybcjs = 0
                    bm = 0

                    LSH = LSH + 1

                    ' Grows the sheet by the template's data rows, then copies from Grid3 row 1
                    ' down and pastes into the first new row, which is Rows minus Grid3.Rows plus
                    ' 1.
                    .Rows = .Rows + FCGXT.Grid3.Rows - 1

                    FCGXT.Grid3.Range(1, 0, FCGXT.Grid3.Rows - 1, 0).SelectCells()

                    FCGXT.Grid3.Selection.CopyData()

                    .Cell(.Rows - FCGXT.Grid3.Rows + 1, 1).SetFocus()

                    .Selection.PasteData()


                    ksrow = .Rows - FCGXT.Grid3.Rows

                    ' ksrow is 0 for the first block, so every later block gets a page break
                    ' before its first row and its column 0 cell there coloured blue.
                    If ksrow > 1 Then

                        .HPageBreaks.Add(ksrow + 1)

                        .Cell(ksrow + 1, 0).BackColor = Color.Blue
                    End If

                    ' Each row of the new block takes the height of its template row in Grid3.
                    For j = 1 To FCGXT.Grid3.Rows - 1

                        .Row(ksrow + j).Height = FCGXT.Grid3.Row(j).Height

                    Next

                    ' Labour section: the first cell of the block holding {RGMC} or {RGMCGG} marks
                    ' the template line that is repeated once per labour record.
                    pd = False
                    For j = ksrow To .Rows - 1

                        For k = 1 To .Cols - 1

                            If .Cell(j, k).Text = "{RGMC}" Or .Cell(j, k).Text = "{RGMCGG}" Then
                                pd = True
                                m = 0

                                ' Walks q2 record by record. The upper bound is Length / szgs - 1,
                                ' so in mode 1 a list of 10 fields gives records 0 and 1.
                                For x = 0 To q2.Length / szgs - 1

                                    ' Only records whose code DM.gljfl maps to 10 go to this
                                    ' section.
                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 10 Then


                                        ' This first quantity only decides whether the record is
                                        ' listed: a zero product, or a field that Val reads as 0
                                        ' such as empty text, skips it. In modes 3 and 4 the value
                                        ' is rounded to H digits and then formatted with 0.00#, so
                                        ' at most 3 decimals remain.
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * szgs + 2)) * Val(q2(x * szgs + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select

                                        If DEXHL <> 0 Then


                                            ' HS counts rows over all sections of the block, m
                                            ' only within this section, and m also gives the
                                            ' position of the next row.
                                            HS = HS + 1
                                            m = m + 1

                                            ' The sequence text follows FCGXT.ComboBox7: the
                                            ' resource code, the index within the section, the
                                            ' index within the block, or nothing.
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            ' Inserting at j + m - 1 pushes the template line down
                                            ' to j + m; it is then copied back into the new row,
                                            ' which is filled below. Example: with the template at
                                            ' row 10, the first record inserts at 10 and copies
                                            ' row 11 into it; the second inserts at 11 and copies
                                            ' row 12. The template always ends at j + m.
                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()
                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGCLCX(q2(x * szgs)).Split("┆"c)

                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    ' In modes 1 and 2 the labour quantity is fields 2
                                                    ' and 3 times Val(q1(4)),
                                                    ' Val(FrmMAIN.TextBox19.Text), q1(1) and HBRG,
                                                    ' rounded to H digits and formatted with 0.00#.
                                                    ' Example: 1.5 × 2 × 1 × 1 × 1.1 × 1 = 3.3 gives
                                                    ' 3.30 at H = 2; with H = 4, 1.23456 becomes 1.2346
                                                    ' and then 1.235.
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3)) * Val(q1(4)) * Val(FrmMAIN.TextBox19.Text) * q1(1) * HBRG), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select

                                            ' Each cell of the new row is matched on its exact
                                            ' text; cells holding other text are left as copied.
                                            For t = 1 To .Cols - 1


                                                Select Case .Cell(j + m - 1, t).Text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh

                                                    Case "{RGMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{RGMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{RGGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = AA(3)


                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        ' Amount is quantity times unit price, rounded to 2
                                                        ' decimals with digit grouping off: 3.3 × 50 gives
                                                        ' 165.00.
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        .Cell(j + m - 1, t).Text = ""
                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next
                                ' After the records the template line sits at j + m and is
                                ' deleted, leaving only filled rows; with no labour records m is 0
                                ' and the template row itself is removed.
                                .Row(j + m).Delete()

                                ' Only the first placeholder cell found is expanded; pd then ends
                                ' the row scan as well.
                                Exit For

                            End If

                        Next
                        If pd Then

                            Exit For
                        End If
                    Next

                    ' Material section, built in two passes on the same template line: priced
                    ' materials first, then percentage-rate rows, with m running on so the rate
                    ' rows follow the priced ones.
                    pd = False
                    For j = ksrow To .Rows - 1

                        For k = 1 To .Cols - 1

                            If .Cell(j, k).Text = "{CLMC}" Or .Cell(j, k).Text = "{CLMCGG}" Then
                                pd = True
                                m = 0
                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    ' Codes mapped to 20, 40 or 24 are priced materials; 40 is the
                                    ' concrete case handled below.
                                    If DSHFL = 20 Or DSHFL = 40 Or DSHFL = 24 Then

                                        ' Only when DEG is 浙江水利安装 does field 4 decide the remark
                                        ' suffix: "0" gives 装置性材料, anything else clears it. For
                                        ' other DEG values ggg is not set here and keeps its
                                        ' earlier value.
                                        Select Case DEG
                                            Case "浙江水利安装"

                                                If q2(x * szgs + 4) = "0" Then
                                                    ggg = "装置性材料"
                                                Else
                                                    ggg = ""
                                                End If
                                        End Select

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * szgs + 2)) * Val(q2(x * szgs + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1

                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()

                                            ' Concrete codes are looked up through CGHNTCX, all
                                            ' others through CGCLCX.
                                            If DSHFL = 40 Then
                                                AA = CGHNTCX(q2(x * szgs)).Split("┆"c)
                                            Else
                                                AA = CGCLCX(q2(x * szgs)).Split("┆"c)
                                            End If

                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    ' Modes 1 and 2 scale the material quantity by
                                                    ' Val(FrmMAIN.TextBox20.Text) and q1(2).
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3)) * Val(FrmMAIN.TextBox20.Text) * q1(2)), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select

                                            ' A concrete row does not go to bg_cg1 itself; instead
                                            ' each component of its mix that has a difference
                                            ' price above zero gets its own difference row.
                                            If DSHFL = 40 Then '如果是混凝土

                                                q5 = New String() {}
                                                ' The mix is the comma list in column 8 of the first
                                                ' FHNTK.BG_HNT row, from row 2 down, whose column 1
                                                ' equals the code; q5 starts empty, so no match
                                                ' means no components.
                                                With FHNTK.BG_HNT
                                                    For KK = 2 To .Rows - 1
                                                        If .Cell(KK, 1).Text = q2(x * szgs) Then
                                                            q5 = .Cell(KK, 8).Text.Split(New Char() {","c})
                                                            Exit For
                                                        End If
                                                    Next
                                                End With

                                                ' q5 is read in triples of component code and two
                                                ' factors.
                                                For KK = 0 To q5.Length / 3 - 1

                                                    BB = CGCLCX(q5(KK * 3)).Split("┆"c)
                                                    ' Both numbered display modes take bm + 1 and raise
                                                    ' bm, so difference rows are numbered in order
                                                    ' within the block; in code mode adsh is the
                                                    ' component code. Here bm is raised for every
                                                    ' component, before the difference-price check.
                                                    Select Case FCGXT.ComboBox7.Text
                                                        Case "显示电算号"
                                                            adsh = q5(KK * 3)
                                                        Case "显示分类序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "显示总序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "不显示"
                                                            adsh = ""
                                                    End Select

                                                    If Val(BB(4)) > 0 Then
                                                        ' Component quantity is the concrete quantity times
                                                        ' (factor 1 × factor 2 rounded to 3 decimals),
                                                        ' rounded to 3 decimals: 2 × (0.5 × 1.2 = 0.600)
                                                        ' gives 1.200. With a difference price of 10 the
                                                        ' amount is 12.00.
                                                        cybc = FormatNumber(DEXHL * FormatNumber(Val(q5(KK * 3 + 1)) * Val(q5(KK * 3 + 2)), 3), 3)
                                                        ' Tab-separated fields fill bg_cg1 from column 1:
                                                        ' sequence text, BB(0) joined to BB(1), an empty
                                                        ' column 3, unit, difference price, quantity and
                                                        ' amount; the {BCMC} section reads columns 1, 2, 4,
                                                        ' 5, 6 and 7 back.
                                                        FrmMAIN.bg_cg1.AddItem(adsh & vbTab & BB(0) & BB(1) & vbTab & vbTab & BB(2) & vbTab & BB(4) & vbTab & cybc & vbTab & Format(CSng(FormatNumber(cybc * Val(BB(4)), 2)), "0.00"), True)

                                                    End If

                                                Next


                                            Else
                                                ' Other materials add one difference row when their
                                                ' own difference price is above zero, and bm is
                                                ' raised only then.
                                                If Val(AA(4)) > 0 Then
                                                    Select Case FCGXT.ComboBox7.Text
                                                        Case "显示电算号"
                                                            adsh = q2(x * szgs)
                                                        Case "显示分类序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "显示总序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "不显示"
                                                            adsh = ""
                                                    End Select


                                                    ' The amount DEXHL × AA(4) is written here without
                                                    ' rounding, unlike the concrete components.
                                                    FrmMAIN.bg_cg1.AddItem(adsh & vbTab & AA(0) & AA(1) & vbTab & vbTab & AA(2) & vbTab & AA(4) & vbTab & DEXHL & vbTab & DEXHL * Val(AA(4)), True)

                                                End If
                                            End If


                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).Text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh

                                                    Case "{CLMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{CLMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{CLGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = AA(3)


                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        ' The remark shows the difference amount, difference
                                                        ' price times quantity to 2 decimals, followed by
                                                        ' ggg on a new line when set.
                                                        If Val(AA(4)) > 0 Then
                                                            .Cell(j + m - 1, t).Text = "补差：" & Format(CSng(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                        Else
                                                            .Cell(j + m - 1, t).Text = ""
                                                        End If

                                                        If ggg <> "" Then
                                                            .Cell(j + m - 1, t).Text = .Cell(j + m - 1, t).Text & vbLf & ggg
                                                        End If
                                                    Case Else

                                                End Select

                                            Next


                                        End If

                                    End If

                                Next
                                ' Second pass: codes mapped to 21, 22 or 23 become rate rows under
                                ' the priced materials.
                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 21 Or DSHFL = 22 Or DSHFL = 23 Then

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * szgs + 2)) * Val(q2(x * szgs + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGCLCX(q2(x * szgs)).Split("┆"c)

                                            ' The rate comes from q3 at the class number plus one,
                                            ' so classes 21, 22 and 23 read q3(22), q3(23) and
                                            ' q3(24); it fills {DJ}.
                                            flz = Val(q3(DSHFL + 1))
                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    ' Here the quantity is fields 2 and 3 only (field 1
                                                    ' in modes 3 and 4), with no scaling factors,
                                                    ' rounded as before.
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 2 + 1))), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select
                                            For t = 1 To .Cols - 1


                                                Select Case .Cell(j + m - 1, t).Text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh

                                                    Case "{CLMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{CLMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{CLGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = flz

                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        ' The rate is a percentage of the quantity: 1200 at
                                                        ' 3 gives 36.00.
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * flz / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        .Cell(j + m - 1, t).Text = ""
                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next

                                ' Deletes the template line, which now sits below the rows of both
                                ' passes.
                                .Row(j + m).Delete()

                                Exit For

                            End If

                        Next
                        If pd Then

                            Exit For
                        End If
                    Next

                    ' Machinery section, built in three passes on one template line: priced
                    ' machinery (30, 34), rate rows (31 to 33) and class 50 entries, in that
                    ' order.
                    pd = False
                    For j = ksrow To .Rows - 1

                        For k = 1 To .Cols - 1

                            If .Cell(j, k).Text = "{JXMC}" Or .Cell(j, k).Text = "{JXMCGG}" Then
                                pd = True
                                m = 0
                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 30 Or DSHFL = 34 Then

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGJXCX(q2(x * szgs)).Split("┆"c)

                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    ' Modes 1 and 2 scale by Val(q1(5)),
                                                    ' Val(FrmMAIN.TextBox21.Text) and q1(3).
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3)) * Val(q1(5)) * Val(FrmMAIN.TextBox21.Text) * q1(3)), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select
                                            ' Machinery difference amounts are not listed one by
                                            ' one in bg_cg1; they are summed into cybcjs, which
                                            ' the {BCMC} section turns into a single C0101 row.
                                            ' Example: 3 × 2.5 = 7.50 and 2 × 1.25 = 2.50 give 10.
                                            If Val(AA(4)) > 0 Then
                                                cybcjs = cybcjs + Val(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False))
                                            End If
                                            For t = 1 To .Cols - 1


                                                Select Case .Cell(j + m - 1, t).Text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh
                                                    Case "{JXMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{JXMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{JXGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = AA(3)


                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        If Val(AA(4)) > 0 Then
                                                            ' Unlike the material remark, the amount is not
                                                            ' passed through Format, and no ggg suffix is added.
                                                            .Cell(j + m - 1, t).Text = "补差：" & FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)
                                                        Else
                                                            .Cell(j + m - 1, t).Text = ""
                                                        End If


                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next

                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 31 Or DSHFL = 32 Or DSHFL = 33 Then

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))

                                            Case 3, 4

                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGJXCX(q2(x * szgs)).Split("┆"c)

                                            ' Classes 31, 32 and 33 read their rate from q3(25),
                                            ' q3(26) and q3(27), the class number minus six.
                                            flz = Val(q3(DSHFL - 6))
                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select
                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).Text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh
                                                    Case "{JXMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{JXMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{JXGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = flz

                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * flz / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        .Cell(j + m - 1, t).Text = ""
                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next
                                ' Third pass: codes mapped to 50 are looked up through CGCLCX but
                                ' written with the machinery placeholders.
                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 50 Then

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGCLCX(q2(x * szgs)).Split("┆"c)


                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    ' Modes 1 and 2 scale this quantity by
                                                    ' Val(FrmMAIN.TextBox21.Text) and q1(2); no
                                                    ' difference price is collected here.
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3)) * Val(FrmMAIN.TextBox21.Text) * q1(2)), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select
                                            For t = 1 To .Cols - 1


                                                Select Case .Cell(j + m - 1, t).Text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh
                                                    Case "{JXMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{JXMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{JXGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = AA(3)


                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        .Cell(j + m - 1, t).Text = ""
                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next

                                ' The template line left after all three passes is removed.
                                .Row(j + m).Delete()

                                Exit For

                            End If

                        Next
                        If pd Then

                            Exit For
                        End If
                    Next

                    ' Other-cost section: only codes mapped to 26 are listed, as rate rows.
                    pd = False
                    For j = ksrow To .Rows - 1

                        For k = 1 To .Cols - 1

                            If .Cell(j, k).Text = "{QTFYMC}" Or .Cell(j, k).Text = "{QTFYMCGG}" Then
                                pd = True
                                m = 0
                                For x = 0 To q2.Length / szgs - 1

                                    DSHFL = DM.gljfl(q2(x * szgs)) '材料分类
                                    If DSHFL = 26 Then

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(q2(x * szgs + 2)) * Val(q2(x * szgs + 3))

                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                        End Select


                                        If DEXHL <> 0 Then


                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = q2(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select

                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1, 1).SetFocus()
                                            .Selection.PasteData()
                                            '------传进材料名称和规格并代入单位价格
                                            AA = CGCLCX(q2(x * szgs)).Split("┆"c)

                                            ' Class 26 reads its rate from q3(27), the same slot
                                            ' class 33 reads in the machinery section.
                                            flz = Val(q3(DSHFL + 1))
                                            Select Case CGSCDELX
                                                Case 1, 2
                                                    DEXHL = Format(CSng(FormatNumber((Val(q2(x * 5 + 2)) * Val(q2(x * 5 + 3))), H, TriState.True, TriState.False, TriState.False)), "0.00#")
                                                Case 3, 4
                                                    DEXHL = Format(CSng(FormatNumber(Val(q2(x * 2 + 1)), H, TriState.True, TriState.False, TriState.False)), "0.00#")

                                            End Select
                                            For t = 1 To .Cols - 1


                                                Select Case .Cell(j + m - 1, t).Text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).Text = dxh
                                                    Case "{QTFYMCGG}"

                                                        .Cell(j + m - 1, t).Text = AA(0) & AA(1)

                                                    Case "{QTFYMC}"

                                                        .Cell(j + m - 1, t).Text = AA(0)

                                                    Case "{QTFYGG}"

                                                        .Cell(j + m - 1, t).Text = AA(1)

                                                    Case "{DW}"

                                                        .Cell(j + m - 1, t).Text = AA(2)

                                                    Case "{DJ}"

                                                        .Cell(j + m - 1, t).Text = flz

                                                    Case "{XHL}"

                                                        .Cell(j + m - 1, t).Text = DEXHL

                                                    Case "{HJ}"

                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * flz / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")


                                                    Case "{BZ}"

                                                        .Cell(j + m - 1, t).Text = ""
                                                    Case Else


                                                End Select

                                            Next


                                        End If

                                    End If

                                Next


                                ' In 单页 mode the block is padded with blank rows so that the item
                                ' rows written so far, plus the difference rows still to come, add
                                ' up to FCGXT.NumericUpDown1.Value minus CGFLROW.
                                If FCGXT.ComboBox6.Text = "单页" Then
                                    bchs = FrmMAIN.bg_cg1.Rows - 1
                                    If cybcjs > 0 Then
                                        bchs = bchs + 1
                                    End If

                                    ' Example: a target of 30 with CGFLROW 4, bchs 2 and HS 14
                                    ' gives 14 < 24, so 10 blank rows are added and 14 + 2 + 10 =
                                    ' 26 = 30 - 4. When HS already reaches the limit, no padding
                                    ' is added.
                                    If HS < FCGXT.NumericUpDown1.Value - CGFLROW - bchs Then
                                        ' Each blank row is a copy of the template line with its
                                        ' text cleared, so it keeps the template's formatting; the
                                        ' template moves down one row per copy.
                                        For jj = 1 To FCGXT.NumericUpDown1.Value - CGFLROW - HS - bchs

                                            .InsertRow(j + m - 1 + jj, 1)
                                            .Range(j + m + jj, 0, j + m + jj, 0).SelectCells()
                                            .Selection.CopyData()

                                            .Cell(j + m - 1 + jj, 1).SetFocus()
                                            .Selection.PasteData()
                                            .Range(j + m - 1 + jj, 0, j + m - 1 + jj, .Cols - 1).ClearText()
                                        Next


                                        ' After the loop jj is one past the last count, so j + m +
                                        ' jj - 1 is where the template line ended up.
                                        .Row(j + m + jj - 1).Delete()
                                    Else
                                        ' Without padding the template line is simply deleted.
                                        .Row(j + m).Delete()
                                    End If

                                Else
                                    .Row(j + m).Delete()
                                End If
                                Exit For

                            End If

                        Next
                        If pd Then

                            Exit For
                        End If
                    Next


                    ' Difference section: one row per bg_cg1 data row, then one C0101 row for the
                    ' machinery total; it must come after the material and machinery sections that
                    ' fill bg_cg1 and cybcjs.
                    pd = False

                    For j = ksrow To .Rows - 1

                        For k = 1 To .Cols - 1

                            If .Cell(j, k).Text = "{BCMC}" Then
                                pd = True
                                m = 0


                                ' HS keeps counting from the earlier sections, so block-wide
                                ' numbering runs on into these rows, while m restarts.
                                For x = 1 To FrmMAIN.bg_cg1.Rows - 1



                                    HS = HS + 1
                                    m = m + 1


                                    Select Case FCGXT.ComboBox7.Text
                                        Case "显示电算号"
                                            ' In code mode the sequence text is the one stored in
                                            ' bg_cg1 column 1.
                                            dxh = FrmMAIN.bg_cg1.Cell(x, 1).Text
                                        Case "显示分类序号"
                                            dxh = "(" & m & ")"
                                        Case "显示总序号"
                                            dxh = "(" & HS & ")"
                                        Case "不显示"
                                            dxh = ""
                                    End Select

                                    .InsertRow(j + m - 1, 1)
                                    .Range(j + m, 0, j + m, 0).SelectCells()
                                    .Selection.CopyData()

                                    .Cell(j + m - 1, 1).SetFocus()
                                    .Selection.PasteData()

                                    For t = 1 To .Cols - 1


                                        Select Case .Cell(j + m - 1, t).Text

                                            Case "{XH}"
                                                .Cell(j + m - 1, t).Text = dxh

                                            Case "{BCMC}"

                                                .Cell(j + m - 1, t).Text = FrmMAIN.bg_cg1.Cell(x, 2).Text

                                            Case "{DW}"

                                                .Cell(j + m - 1, t).Text = FrmMAIN.bg_cg1.Cell(x, 4).Text

                                            Case "{DJ}"

                                                .Cell(j + m - 1, t).Text = FrmMAIN.bg_cg1.Cell(x, 5).Text

                                            Case "{XHL}"

                                                .Cell(j + m - 1, t).Text = FrmMAIN.bg_cg1.Cell(x, 6).Text

                                            Case "{BCHJ}"

                                                .Cell(j + m - 1, t).Text = FrmMAIN.bg_cg1.Cell(x, 7).Text

                                            Case Else


                                        End Select

                                    Next



                                Next




                                ' The summed machinery difference becomes a single row priced by
                                ' the difference price of C0101.
                                If cybcjs > 0 Then

                                    HS = HS + 1
                                    m = m + 1

                                    .InsertRow(j + m - 1, 1)
                                    .Range(j + m, 0, j + m, 0).SelectCells()
                                    .Selection.CopyData()

                                    .Cell(j + m - 1, 1).SetFocus()
                                    .Selection.PasteData()
                                    '------传进材料名称和规格并代入单位价格
                                    BB = CGCLCX("C0101").Split("┆"c)

                                    Select Case FCGXT.ComboBox7.Text
                                        Case "显示电算号"
                                            ' In code mode this row shows C101.
                                            dxh = "C101"
                                        Case "显示分类序号"
                                            dxh = "(" & m & ")"
                                        Case "显示总序号"
                                            dxh = "(" & HS & ")"
                                        Case "不显示"
                                            dxh = ""
                                    End Select
                                    For t = 1 To .Cols - 1

                                        Select Case .Cell(j + m - 1, t).Text

                                            Case "{XH}"
                                                .Cell(j + m - 1, t).Text = dxh
                                            Case "{BCMC}"

                                                .Cell(j + m - 1, t).Text = BB(0) & BB(1)

                                            Case "{DW}"

                                                .Cell(j + m - 1, t).Text = BB(2)

                                            Case "{DJ}"

                                                ' The price cell takes the difference price BB(4),
                                                ' and the quantity is derived from it so that price
                                                ' times quantity gives back cybcjs.
                                                .Cell(j + m - 1, t).Text = BB(4)


                                            Case "{XHL}"

                                                ' Example: cybcjs 45 with BB(4) 1.5 gives 30.000.
                                                .Cell(j + m - 1, t).Text = FormatNumber(cybcjs / Val(BB(4)), 3)

                                            Case "{BCHJ}"

                                                .Cell(j + m - 1, t).Text = cybcjs

                                            Case Else


                                        End Select

                                    Next


                                End If


                                ' Removes the template line below the difference rows.
                                .Row(j + m).Delete()

                                Exit For

                            End If

                        Next
                        If pd Then

                            Exit For
                        End If
                    Next

                    ' Final pass over the whole block, reusing m and n as row and column. Each
                    ' placeholder must be a cell's whole text; one embedded in other text stays as
                    ' it is.
                    For m = ksrow To .Rows - 1
                        For n = 1 To .Cols - 1

                            Select Case .Cell(m, n).Text

                                Case "{GCMC}"
                                    .Cell(m, n).Text = GetPValuebyCode("GCMC")

                                Case "{LSH}"
                                    .Cell(m, n).Text = LSH

                                Case "{QDXH}"

                                    .Cell(m, n).Text = deg1


                                Case "{QDXHLJ}"

                                    .Cell(m, n).Text = deg9

                                Case "{QDBM}"

                                    .Cell(m, n).Text = deg8

                                Case "{DEK+BH}"

                                    .Cell(m, n).Text = deg11

                                Case "{DEBH}"

                                    .Cell(m, n).Text = deg5

                                Case "{DEMC}"

                                    .Cell(m, n).Text = deg2

                                Case "{GZNR}"

                                    ' A deg7 of "+" alone prints as an empty cell.
                                    If deg7 = "+" Then

                                        .Cell(m, n).Text = ""

                                    Else
                                        .Cell(m, n).Text = deg7

                                    End If

                                Case "{DEDW0}"

                                    .Cell(m, n).Text = deg6 & deg3

                                Case "{DEDW1}"

                                    .Cell(m, n).Text = deg3

                                Case "{DEDW2}"

                                    .Cell(m, n).Text = "元/" & deg3

                                Case "{DEDJ0}"

                                    ' deg4 followed by 元/ and deg3, so 12.5 and m give 12.5元/m.
                                    .Cell(m, n).Text = deg4 & "元/" & deg3

                                Case "{DEDJ1}"

                                    .Cell(m, n).Text = deg4

                                Case "{JDXS}"

                                    ' The text of q1(0) as written in the source row, without
                                    ' formatting.
                                    .Cell(m, n).Text = q1(0)

                                Case "{ZJF}"

                                    ' Sum of q3(4) and q3(5), which are also the {CSFJS} and
                                    ' {CSFHJ} values.
                                    .Cell(m, n).Text = Format(Val(Val(q3(4)) + Val(q3(5))), "0.00")

                                Case "{ZJGCF}"

                                    .Cell(m, n).Text = Format(Val(q3(3)), "0.00")

                                Case "{RGFHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(0)), "0.00")

                                Case "{CLFHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(1)), "0.00")

                                Case "{JXFHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(2)), "0.00")

                                ' Modes 1 and 2 print the stored rate from q1a; modes 3 and 4
                                ' derive it from q3 as amount / base × 100 with fxsw decimals.
                                ' Each of the four rates used by {ZHFL} is also saved in its f_
                                ' field.
                                Case "{CSFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(0) & "%"
                                            f_csf = Val(q1a(0))
                                        Case 3, 4
                                            ' Example: base q3(4) of 1000 and amount q3(5) of 35
                                            ' give 3.50%.
                                            .Cell(m, n).Text = FormatNumber((q3(5) / q3(4)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                            f_csf = Val(FormatNumber(q3(5) / q3(4) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
                                    End Select

                                Case "{CSFJS}"

                                    .Cell(m, n).Text = Format(Val(q3(4)), "0.00")

                                Case "{CSFHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(5)), "0.00")

                                Case "{JJFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(1) & "%"
                                            f_jjf = Val(q1a(1))
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(7) / q3(6)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                            f_jjf = Val(FormatNumber(q3(7) / q3(6) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
                                    End Select

                                Case "{JQYGLFFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(7) & "%"
                                        Case 3, 4
                                            ' Both this rate and {JGFFL} use q3(6), the {JJFJS}
                                            ' base, as their base.
                                            .Cell(m, n).Text = FormatNumber((q3(20) / q3(6)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                    End Select

                                Case "{JGFFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(8) & "%"
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(21) / q3(6)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                    End Select

                                Case "{JQYGLF}"

                                    ' Written as the raw field text, without the 0.00 formatting
                                    ' used for the other amounts.
                                    .Cell(m, n).Text = q3(20)

                                Case "{JGF}"

                                    .Cell(m, n).Text = q3(21)

                                Case "{JJFJS}"

                                    .Cell(m, n).Text = Format(Val(q3(6)), "0.00")

                                Case "{JJFHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(7)), "0.00")

                                Case "{LRFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(2) & "%"
                                            f_lr = Val(q1a(2))
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(9) / q3(8)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                            f_lr = Val(FormatNumber(q3(9) / q3(8) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
                                    End Select

                                Case "{LRJS}"

                                    .Cell(m, n).Text = Format(Val(q3(8)), "0.00")

                                Case "{JLHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(9)), "0.00")

                                Case "{CLBCHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(10)), "0.00")

                                Case "{SJFL}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(3) & "%"
                                            f_sj = Val(q1a(3))
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(12) / q3(11)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                            ' The formatted text is converted implicitly to Double
                                            ' here, where the other three f_ rates go through Val.
                                            f_sj = FormatNumber(q3(12) / q3(11) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                                    End Select

                                Case "{SJJS}"

                                    .Cell(m, n).Text = Format(Val(q3(11)), "0.00")

                                Case "{SJHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(12)), "0.00")

                                Case "{DEHJ}"

                                    .Cell(m, n).Text = Format(Val(q3(19)), "0.00")

                                Case "{D1}"

                                    .Cell(m, n).Text = GetPValuebyCode("D1")

                                Case "{D2}"

                                    .Cell(m, n).Text = GetPValuebyCode("D2")

                                Case "{D3}"

                                    .Cell(m, n).Text = GetPValuebyCode("D3")

                                Case "{D4}"

                                    .Cell(m, n).Text = GetPValuebyCode("D4")

                                Case "{ZDYFLMC1}"

                                    .Cell(m, n).Text = FFLK.TextBox4.Text

                                Case "{ZDYFL1}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            ' The rate passes through Val here, so a non-numeric
                                            ' field prints as 0%.
                                            .Cell(m, n).Text = Val(q1a(4)) & "%"
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(14) / q3(13)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                    End Select
                                Case "{ZDYFLJS1}"

                                    .Cell(m, n).Text = Format(Val(q3(13)), "0.00")

                                Case "{ZDYFLHJ1}"

                                    .Cell(m, n).Text = Format(Val(q3(14)), "0.00")

                                Case "{ZDYFLMC2}"

                                    .Cell(m, n).Text = FFLK.TextBox3.Text

                                Case "{ZDYFL2}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(5) & "%"
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(16) / q3(15)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                    End Select

                                Case "{ZDYFLJS2}"

                                    .Cell(m, n).Text = Format(Val(q3(15)), "0.00")

                                Case "{ZDYFLHJ2}"

                                    .Cell(m, n).Text = Format(Val(q3(16)), "0.00")

                                Case "{ZDYFLMC3}"

                                    .Cell(m, n).Text = FFLK.TextBox11.Text

                                Case "{ZDYFL3}"
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            .Cell(m, n).Text = q1a(6) & "%"
                                        Case 3, 4
                                            .Cell(m, n).Text = FormatNumber((q3(18) / q3(17)) * 100, fxsw, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & "%"
                                    End Select

                                Case "{ZDYFLJS3}"

                                    .Cell(m, n).Text = Format(Val(q3(17)), "0.00")

                                Case "{ZDYFLHJ3}"

                                    .Cell(m, n).Text = Format(Val(q3(18)), "0.00")

                                Case "{ZHFL}"

                                    ' Compound rate from the four saved rates: ((1 + a/100)(1 +
                                    ' b/100)(1 + c/100)(1 + d/100) - 1) × 100; 3.5, 5, 7 and 9
                                    ' give 26.75%. The f_ fields are set only when their cells are
                                    ' met, so the four rate cells must come before {ZHFL} in the
                                    ' row-by-row, left-to-right scan, or values from an earlier
                                    ' block are used.
                                    .Cell(m, n).Text = FormatNumber(((1 + (f_csf / 100)) * (1 + (f_jjf / 100)) * (1 + (f_lr / 100)) * (1 + (f_sj / 100)) - 1) * 100, 2) & "%"


                            End Select

                        Next

                    Next
                    ' Redraw resumes once the block is complete.
                    .AutoRedraw = True
                End If

            Next


            ' Column widths are copied once, after all blocks, from Grid3.
            For i = 1 To .Cols - 1
                .Column(i).Width = FCGXT.Grid3.Column(i).Width
            Next


            '将分项工程量替换为定额
            For m = 1 To FCGXT.Grid1.Rows - 1

                ' Loops start at 1, so row 0 and column 0 are not passed through CGXTR; the pass
                ' runs once over the finished sheet.
                For n = 1 To FCGXT.Grid1.Cols - 1
                    FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
                Next

            Next

            ' Scrolls back to the first data row and repaints.
            .TopRow = 1

            .Refresh()


            .Visible = True


        End With
        With FrmMAIN
            .ToolStripProgressBar1.Visible = False
        End With

        ' Elapsed time in whole seconds since the start recorded at the top.
        TT = DateAndTime.Timer - TT

        FrmMAIN.ToolStripStatusLabel5.Text = "成果输出完毕,耗时：" & TT & "秒"

        Exit Sub


    End Sub

End Class

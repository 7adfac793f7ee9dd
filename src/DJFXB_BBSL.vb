''' <summary>
''' Builds a printable analysis table in FCGXT.Grid1. It loads a template file and then appends one
''' filled copy of the Grid3 block for each qualifying row of FXMQD.GridM or FJCDJ.GridM, with
''' CGSCDELX choosing which grid and which row test. Each block is filled in a fixed order: labour
''' lines, material lines, machinery lines, then the supplementary lines gathered in FrmMAIN.bg_cg1
''' during the material pass, then header placeholders. Class fields such as HS, bm, cybcjs and the
''' deg strings carry state between these stages and are reset or refilled per source row. Finally,
''' every cell is passed through CGXTR.
''' </summary>
Public Class DJFXB_BBSL
    Dim Mog As New Dog '用DOG狗
    ''' <summary>
    ''' Holds the Timer reading taken when ZDY starts. At the end it holds the elapsed seconds shown
    ''' in the status label. Timer counts seconds since midnight.
    ''' </summary>
    Dim TT As Long
    Dim d1 As Double '税率
    Dim d2 As Double '基本预备费费率
    Dim d3 As Double
    Dim KZJGCF As Double
    ''' <summary>
    ''' ZDY sets this to 2. It is the number of decimals used for the rate percentages that modes 3
    ''' and 4 compute from fee amounts.
    ''' </summary>
    Dim fxsw As Integer '分析表小数位
    Dim xhl As Double = 0, gxhl As Double
    Dim hc As Double = 0
    Dim DSHFL As Integer '电算号分类
    ''' <summary>
    ''' Hold the ┆-separated fields returned by the Module5 lookups. Judging by the placeholders
    ''' they fill, index 0 goes to the name cells, 1 to the *GG cells, 2 to {DW} and 3 to {DJ}. When
    ''' index 4 is positive, it adds 补差 lines or notes.
    ''' </summary>
    Dim AA(), BB() As String
    Dim BFB As Double = 1 '备份百分比
    ''' <summary>
    ''' HS counts the detail lines written into the current block across all sections, supplementary
    ''' ones included. It is reset for every source row. It supplies the (n) label in 显示总序号 mode and
    ''' the line count used when padding a single page.
    ''' </summary>
    Dim CGBGROW, HS As Short
    ''' <summary>
    ''' Column 23 text of the source row. It is set only in modes 1 and 2. The material pass
    ''' compares it with two named table strings to decide whether to add the 装置性材料 note.
    ''' </summary>
    Dim DEG As String
    ''' <summary>
    ''' Marks that the current source row produces a block. It is set back to False before each row
    ''' is examined, so a row that fails its mode's test adds nothing.
    ''' </summary>
    Dim yn As Boolean = False
    ''' <summary>
    ''' Each is filled from the source row before its block is built and is later written into a
    ''' header placeholder. For example, deg1 fills {QDXH}, deg9 {QDXHLJ}, deg11 {DEK+BH} and deg12
    ''' {QDMCTZ}. A string that the current mode does not assign keeps the text left by an earlier
    ''' row.
    ''' </summary>
    Dim deg1, deg2, deg3, deg4, deg5, deg6, deg7, deg8, deg9, deg10, deg11, deg12 As String '扩展的定额编号
    ''' <summary>
    ''' Column 40 text split on ┆ and read in groups of three. Group k uses entries 3k, 3k+1 and
    ''' 3k+2.
    ''' </summary>
    Dim xmxhbm() As String '单元工程编号
    Dim dxh As String '电算号
    ''' <summary>
    ''' Summed in the machinery pass, one rounded AA(4) × DEXHL amount per line. When it ends up
    ''' positive, one extra C101 line is added to the supplementary section, and single-page padding
    ''' reserves one row for it.
    ''' </summary>
    Dim cybcjs As Double '采用补差的人材机数
    ''' <summary>
    ''' bm numbers supplementary lines from 1 within a block, in both serial modes, so those labels
    ''' do not follow HS. bchs is the number of supplementary rows reserved when padding a single
    ''' page.
    ''' </summary>
    Dim bchs As Double, bm As Short '采用补差的人工费或机械费的行数、补码
    Dim adsh As String = "" '定额的电算号
    ''' <summary>
    ''' Each item computes this twice. The first value only decides whether the line appears at all.
    ''' The second value is the final multiplied and rounded quantity written to {XHL} and used for
    ''' {HJ}.
    ''' </summary>
    Dim DEXHL As Double '定额的消耗量
    ''' <summary>
    ''' ksrow is the row just above the block that was last pasted. Every placeholder search for
    ''' that block starts here, so earlier blocks are not scanned again.
    ''' </summary>
    Dim ksrow0, ksrow As Short
    Dim KK As Short
    ''' <summary>
    ''' Counts the blocks produced in one ZDY run and fills {LSH}. It is reset to 0 when the run
    ''' starts, so numbering restarts on every call.
    ''' </summary>
    Dim LSH As Double = 0 '序号
    ''' <summary>
    ''' Set once a section's template row is found, so the outer row loop stops after that single
    ''' row has been expanded.
    ''' </summary>
    Dim pd As Boolean = False
    ''' <summary>
    ''' szgs is the number of comma fields per item record in FL: 5 in modes 1 and 2, 2 in modes 3
    ''' and 4. jj is the padding loop counter; because it is a field, its value after the loop is
    ''' used to locate the template row to delete.
    ''' </summary>
    Dim zxh, szgs, jj As Short
    Dim f_csf, f_jjf, f_lr, f_sj As Double '用来保存教研、建设、利润、设计费的
    ''' <summary>
    ''' Tree node for the source row in mode 1. Its parent's AbsIndex minus one is taken as the grid
    ''' row of the parent entry.
    ''' </summary>
    Dim objNode As Node
    Dim Rtn As Long

    ''' <summary>
    ''' Generates the table named wjm, loading FLEXGRID\wjm.flx from the startup folder into Grid1
    ''' and appending filled blocks to it. wjm is taken ByRef but is only read. Under On Error
    ''' Resume Next, a statement that raises an error is skipped and the run continues. Any variable
    ''' the skipped statement would have set keeps its earlier value, so one bad cell does not stop
    ''' the whole table.
    ''' </summary>
    Public Sub ZDY(ByRef wjm As String) '自定义
        On Error Resume Next
        Dim TempArray() As String
        Dim FL(), FLffjs() As String '分类 分类费率
        Dim b As Double
        Dim sw0 As Integer '判断小数位是4还是5
        Dim clylb As String
        Dim mg As Double
        Dim Bh02() As String
        ' The DomainUpDown1 text gives the number of digits FormatNumber rounds every consumption
        ' value to. The later 0.00# format then keeps between two and three decimals.
        sw0 = My.Forms.FrmMAIN.DomainUpDown1.Text
        fxsw = 2
        ' The difference between this reading and the one at the end is the run time shown to the
        ' user.
        TT = DateAndTime.Timer
        My.Forms.CGXT.Grid1.AutoRedraw = False
        If ZCMS = 0 Then
        End If
        Dim TempArrayFl() As String

        LSH = 0
        ' Loading the file brings in its formatting. Setting Rows to 1 then keeps only the header
        ' row, and matching Cols to Grid3 makes pasted template rows line up column for column.
        FCGXT.Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\" & wjm & ".flx") '逐一生成分析表
        FCGXT.Grid1.Rows = 1
        FCGXT.Grid1.Cols = FCGXT.Grid3.Cols

        My.Forms.FrmMAIN.ToolStripProgressBar1.Visible = True

        ' Each of the CGLASTROW source rows is tested. The progress bar shows i as a whole
        ' percentage, so row 50 of 200 shows 25.
        For i = 1 To CGLASTROW
            My.Forms.FrmMAIN.ToolStripProgressBar1.Value = Int(i / CGLASTROW * 100)

            ' HS and yn are reset for each source row, so total serial labels restart at (1) in
            ' every block.
            HS = 0
            yn = False
            ' CGSCDELX selects the grid and the row test. Modes 1 and 3 read FXMQD.GridM; modes 2
            ' and 4 read FJCDJ.GridM. Modes 1 and 2 take rows where DEMC of column 23 is true.
            ' Modes 3 and 4 take rows where it is false, column 12 is filled and the next row
            ' passes DEMC.
            If CGSCDELX = 1 Then
                With FXMQD.GridM
                    DEG = .Cell(i, 23).Text
                    If DEMC(DEG) Then
                        yn = True
                        ' Four comma lists are read in every mode. Column 26 gives the {JDXS}
                        ' coefficient and the quantity multipliers at indexes 1 to 5. Column 31
                        ' gives the item records. Column 27 gives the fee amounts used by header
                        ' cells and the rate lookups. Column 25 gives the rates shown in modes 1
                        ' and 2.
                        TempArrayFl = Split(.Cell(i, 26).Text, ",")
                        FL = Split(.Cell(i, 31).Text, ",")
                        FLffjs = Split(.Cell(i, 27).Text, ",")
                        TempArray = Split(.Cell(i, 25).Text, ",")
                        ' The tree is searched with i + 1, and the parent's AbsIndex - 1 maps back
                        ' to the grid row whose columns 3, 5, 6, 7 and 40 are read. The node key,
                        ' with N replaced by @, is appended to the text from that row. For
                        ' example, parent column 3 holding X and key N12 give X@12.
                        objNode = m_Root.FindNode(i + 1)
                        deg1 = .Cell(objNode.Parent.AbsIndex - 1, 3).Text & Replace(objNode.Key, "N", "@")
                        deg8 = .Cell(objNode.Parent.AbsIndex - 1, 5).Text & Replace(objNode.Key, "N", "@")
                        deg12 = .Cell(objNode.Parent.AbsIndex - 1, 6).Text & .Cell(objNode.Parent.AbsIndex - 1, 7).Text
                        ' deg9 joins the second entry of each triple, each followed by the key
                        ' suffix, with 、 between them. For example, a┆b┆c┆d┆e┆f with key N5 gives
                        ' b@5、e@5. With fewer than two entries, deg9 stays empty.
                        xmxhbm = .Cell(objNode.Parent.AbsIndex - 1, 40).Text.Split("┆"c)
                        deg9 = ""
                        If xmxhbm.Length - 1 > 0 Then
                            For k = 0 To xmxhbm.Length / 3 - 1
                                If k = 0 Then
                                    deg9 = xmxhbm(k * 3 + 1) & Replace(objNode.Key, "N", "@")
                                Else
                                    deg9 = deg9 & "、" & xmxhbm(k * 3 + 1) & Replace(objNode.Key, "N", "@")
                                End If

                            Next
                        End If
                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 5).Text
                        deg6 = .Cell(i, 28).Text
                        deg7 = .Cell(i, 30).Text
                        ' deg11 puts the column 23 text before the code from column 5, while deg5
                        ' alone fills {DEBH}.
                        deg11 = DEG & deg5
                    End If
                End With
                ' Records in modes 1 and 2 have five fields. Field 0 is the item code, fields 2
                ' and 3 are multiplied to give the quantity, and field 4 is the flag the material
                ' pass checks for 0.
                szgs = 5
            ElseIf CGSCDELX = 2 Then
                With FJCDJ.GridM
                    DEG = .Cell(i, 23).Text
                    If DEMC(DEG) Then
                        yn = True
                        TempArrayFl = Split(.Cell(i, 26).Text, ",")
                        FL = Split(.Cell(i, 31).Text, ",")
                        FLffjs = Split(.Cell(i, 27).Text, ",")
                        TempArray = Split(.Cell(i, 25).Text, ",")
                        ' Mode 2 reads the code from the row's own column 3 and does not set deg8,
                        ' deg9 or deg12.
                        deg1 = .Cell(i, 3).Text
                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 5).Text
                        deg6 = .Cell(i, 28).Text
                        deg7 = .Cell(i, 30).Text
                        deg11 = DEG & deg5
                    End If
                End With
                szgs = 5
            ElseIf CGSCDELX = 3 Then
                With FXMQD.GridM
                    ' The row itself must fail DEMC and have column 12 filled, while the following
                    ' row passes DEMC. And evaluates all three tests, so row i + 1 is read even
                    ' when the first test already fails.
                    If Not DEMC(.Cell(i, 23).Text) And Not .Cell(i, 12).Text = "" And DEMC(.Cell(i + 1, 23).Text) Then
                        yn = True
                        TempArrayFl = Split(.Cell(i, 26).Text, ",")
                        FL = Split(.Cell(i, 31).Text, ",")
                        FLffjs = Split(.Cell(i, 27).Text, ",")
                        TempArray = Split(.Cell(i, 25).Text, ",")
                        deg12 = .Cell(i, 6).Text & .Cell(i, 7).Text

                        ' Here each triple of column 40 feeds three strings: entry 3k goes to
                        ' deg1, 3k+1 to deg9 and 3k+2 to deg8, each joined with 、. For a┆b┆c┆d┆e┆f
                        ' this gives deg1 a、d, deg9 b、e and deg8 c、f. All three are cleared first,
                        ' so fewer than two entries leaves them empty.
                        xmxhbm = .Cell(i, 40).Text.Split("┆"c)
                        deg1 = ""
                        deg9 = ""
                        deg8 = ""
                        If xmxhbm.Length - 1 > 0 Then
                            For k = 0 To xmxhbm.Length / 3 - 1
                                If k = 0 Then
                                    deg1 = xmxhbm(k * 3)
                                    deg9 = xmxhbm(k * 3 + 1)
                                    deg8 = xmxhbm(k * 3 + 2)
                                Else
                                    deg1 = deg1 & "、" & xmxhbm(k * 3)
                                    deg9 = deg9 & "、" & xmxhbm(k * 3 + 1)
                                    deg8 = deg8 & "、" & xmxhbm(k * 3 + 2)
                                End If

                            Next
                        End If

                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        ' In modes 3 and 4, column 32 replaces column 5 as the code, and deg11 is
                        ' that code alone, without the column 23 prefix.
                        deg5 = .Cell(i, 32).Text
                        deg6 = .Cell(i, 28).Text
                        deg7 = .Cell(i, 30).Text
                        deg11 = deg5
                    End If
                End With
                ' Records in modes 3 and 4 are pairs of code and quantity, so every FL index below
                ' that uses x * 2 reads the same fields as x * szgs.
                szgs = 2
            ElseIf CGSCDELX = 4 Then
                With FJCDJ.GridM
                    If Not DEMC(.Cell(i, 23).Text) And Not .Cell(i, 12).Text = "" And DEMC(.Cell(i + 1, 23).Text) Then
                        yn = True
                        TempArrayFl = Split(.Cell(i, 26).Text, ",")
                        FL = Split(.Cell(i, 31).Text, ",")
                        FLffjs = Split(.Cell(i, 27).Text, ",")
                        TempArray = Split(.Cell(i, 25).Text, ",")
                        ' deg1 puts column 32 in parentheses after column 3. For example, A1 and 7
                        ' give A1-(7).
                        deg1 = .Cell(i, 3).Text & "-(" & .Cell(i, 32).Text & ")"
                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 32).Text
                        deg6 = .Cell(i, 28).Text
                        deg7 = .Cell(i, 30).Text
                        deg11 = deg5
                    End If
                End With
                szgs = 2
            End If

            ' From here on, each qualifying row appends and fills one block. bg_cg1 is cut back to
            ' its header row, and cybcjs and bm restart, so supplementary data from the previous
            ' block is not carried over.
            If yn Then
                FCGXT.Grid1.AutoRedraw = False
                My.Forms.FrmMAIN.bg_cg1.Rows = 1
                cybcjs = 0
                bm = 0

                ' LSH rises only for qualifying rows, so blocks are numbered 1, 2, 3 even when
                ' source rows in between are skipped.
                LSH = LSH + 1

                '添加表行
                FCGXT.Grid1.Rows = FCGXT.Grid1.Rows + (FCGXT.Grid3.Rows - 1)

                ' Grid1 has just grown by Grid3.Rows - 1 rows. The template rows 1 to Grid3.Rows -
                ' 1 are copied through a selection and pasted from the first new row, which is
                ' Grid1.Rows - Grid3.Rows + 1.
                FCGXT.Grid3.Range(1, 0, FCGXT.Grid3.Rows - 1, 0).SelectCells()
                FCGXT.Grid3.Selection.CopyData()
                FCGXT.Grid1.Cell(FCGXT.Grid1.Rows - FCGXT.Grid3.Rows + 1, 1).SetFocus()
                FCGXT.Grid1.Selection.PasteData()
                ' ksrow is the row just before the new block. For example, with Grid3.Rows at 21,
                ' the first block grows Grid1 from 1 to 21 rows, pastes at row 1 and gives ksrow
                ' 0. A later block that grows Grid1 from 35 to 55 rows pastes at row 35 and gives
                ' ksrow 34.
                ksrow = FCGXT.Grid1.Rows - FCGXT.Grid3.Rows

                ' The first block, with ksrow 0 or 1, gets no page break. Every later block starts
                ' a new printed page at ksrow + 1 and has that row's column 0 coloured blue.
                If ksrow > 1 Then
                    FCGXT.Grid1.HPageBreaks.Add(ksrow + 1)

                    FCGXT.Grid1.Cell(ksrow + 1, 0).BackColor = Color.Blue

                End If

                ' Row heights are copied one by one from Grid3 so each block keeps the template's
                ' layout.
                For j = 1 To FCGXT.Grid3.Rows - 1
                    FCGXT.Grid1.Row(ksrow + j).Height = FCGXT.Grid3.Row(j).Height
                Next

                ' pd is cleared before each section search so that the previous section's stop
                ' does not end this one.
                pd = False

                '--人工费
                For j = ksrow To FCGXT.Grid1.Rows - 1

                    ' Each section's template row is the first row at or below ksrow that holds
                    ' one of its name placeholders. Only that row is expanded, after which pd ends
                    ' both loops.
                    For k = 1 To FCGXT.Grid1.Cols - 1
                        If FCGXT.Grid1.Cell(j, k).Text = "{RGMC}" Or FCGXT.Grid1.Cell(j, k).Text = "{RGMCGG}" Then
                            pd = True
                            ' m counts the lines inserted in this section and also fixes where the
                            ' next row goes, because the template row moves down one row with each
                            ' insert.
                            m = 0

                            ' Records are stepped by szgs. For example, a mode 1 list of 10 fields
                            ' gives two records, x = 0 and 1. Only items whose DM.gljfl category
                            ' is 10 belong to this section.
                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs))
                                If DSHFL = 10 Then
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            ' This first value only tests for zero. Modes 1 and 2
                                            ' multiply fields 2 and 3; modes 3 and 4 round field
                                            ' 1. A zero quantity gets no line and does not advance
                                            ' HS or m.
                                            DEXHL = Val(FL(x * szgs + 2)) * Val(FL(x * szgs + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select
                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1

                                        ' ComboBox7 chooses what the serial column shows: the item
                                        ' code, (m) counting within the section, (HS) counting
                                        ' across the whole block, or nothing.
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select

                                        ' A new row is inserted above the template row, which
                                        ' moves to j + m, and the template is copied into the new
                                        ' row so its placeholders can be replaced. For example,
                                        ' with the template at row 10, the first item inserts at
                                        ' 10 and copies from 11, and the second inserts at 11 and
                                        ' copies from 12. The template then sits at 12, which is j
                                        ' + m.
                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        ' The labour code is looked up through CGCLCX, and its ┆
                                        ' fields fill the name, unit and price cells.
                                        AA = Module5.CGCLCX(FL(x * szgs)).Split("┆"c)

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                ' The final labour quantity multiplies fields 2 and
                                                ' 3 by TempArrayFl(4), TextBox19, TempArrayFl(1) and
                                                ' HBRG. It is rounded to sw0 digits without digit
                                                ' grouping, and 0.00# then keeps two to three
                                                ' decimals. For example, a product of 1.23456 with
                                                ' sw0 at 4 becomes 1.2346 and is shown as 1.235.
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) * Val(TempArrayFl(4)) * Val(My.Forms.FrmMAIN.TextBox19.Text) * TempArrayFl(1) * HBRG, sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select

                                        ' Every column of the new row is checked. Each placeholder
                                        ' found is replaced, and cells with other text stay
                                        ' exactly as pasted.
                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{RGMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{RGMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{RGGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(3)
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    ' {HJ} is the quantity times the unit price, rounded
                                                    ' to two decimals. For example, 1.235 × 80 gives
                                                    ' 98.80.
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                Case "{BZ}"

                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                            End Select
                                        Next
                                    End If
                                End If
                            Next
                            ' The template row is removed once the section is filled. If no item
                            ' qualified, m is 0 and the template row at j itself is removed,
                            ' leaving the section with no lines.
                            FCGXT.Grid1.Row(j + m).Delete()
                            Exit For

                        End If


                    Next

                    ' The outer loop stops as soon as one template row has been handled. Any later
                    ' row holding the same placeholder is left as it is.
                    If pd Then
                        Exit For
                    End If
                Next
                pd = False

                '--材料费
                For j = ksrow To FCGXT.Grid1.Rows - 1

                    For k = 1 To FCGXT.Grid1.Cols - 1
                        ' The material section uses the same insert-above-template method, with
                        ' its own placeholders and a 补差 note in {BZ}.
                        If FCGXT.Grid1.Cell(j, k).Text = "{CLMC}" Or FCGXT.Grid1.Cell(j, k).Text = "{CLMCGG}" Then
                            pd = True
                            m = 0

                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs))
                                ' Categories 20, 24 and 40 are placed here. Category 40 items take
                                ' their supplementary lines from a mix table rather than from
                                ' their own 补差 field.
                                If DSHFL = 20 Or DSHFL = 40 Or DSHFL = 24 Then
                                    ' Within the two named 02 install table sets, a record whose
                                    ' field 4 is 0 gets 装置性材料 added to its {BZ} note. In every
                                    ' other case, nothing extra is added.
                                    Select Case DEG

                                        Case "02水利安装预算", "02水利安装概算"

                                            If FL(x * szgs + 4) = "0" Then
                                                clylb = "装置性材料"
                                            Else
                                                clylb = ""
                                            End If
                                        Case Else
                                            clylb = ""
                                    End Select
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            DEXHL = Val(FL(x * szgs + 2)) * Val(FL(x * szgs + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select


                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1

                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select

                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        ' Category 40 codes are looked up through CGHNTCX and all
                                        ' other material codes through CGCLCX, but both are read
                                        ' with the same field positions.
                                        If DSHFL = 40 Then
                                            AA = Module5.CGHNTCX(FL(x * szgs)).Split("┆"c)
                                        Else
                                            AA = Module5.CGCLCX(FL(x * szgs)).Split("┆"c)
                                        End If

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                ' The material quantity applies TextBox20 and
                                                ' TempArrayFl(2) as multipliers on fields 2 and 3,
                                                ' with the same rounding chain as the labour line.
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) * Val(My.Forms.FrmMAIN.TextBox20.Text) * TempArrayFl(2), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select
                                        ' For category 40, the first BG_HNT row whose column 1
                                        ' equals the code supplies column 12, a comma list of
                                        ' triples: a component code and two numbers. Bh02 is
                                        ' emptied first, so a code without a matching row adds no
                                        ' components.
                                        If DSHFL = 40 Then
                                            Bh02 = New String() {}
                                            With FHNTK.BG_HNT
                                                For KK = 1 To .Rows - 1
                                                    '找到与输入的框内拌料相对应的数据
                                                    If .Cell(KK, 1).Text = FL(x * szgs) Then
                                                        Bh02 = .Cell(KK, 12).Text.Split(","c)

                                                        Exit For
                                                    End If
                                                Next
                                            End With

                                            ' Each component whose 补差 field is positive adds a
                                            ' bg_cg1 row. Its amount mg is DEXHL × round3(a × b),
                                            ' rounded to three decimals, and its total is mg ×
                                            ' BB(4) to two decimals. For example, DEXHL 2, a 0.5,
                                            ' b 1.1 and BB(4) 3 give mg 1.1 and a total of 3.30.
                                            For KK = 0 To Bh02.Length / 3 - 1
                                                BB = Module5.CGCLCX(Bh02(KK * 3)).Split("┆"c)
                                                Select Case FCGXT.ComboBox7.Text
                                                    Case "显示电算号"
                                                        adsh = Bh02(KK * 3)
                                                    Case "显示分类序号", "显示总序号"
                                                        '如果是分类序号，也不取，因为分类序号可能会和其它表格重复

                                                        adsh = "(" & bm + 1 & ")"
                                                        ' bm keeps counting across every material item of
                                                        ' the block, so component lines from different mixes
                                                        ' get distinct numbers.
                                                        bm = bm + 1
                                                    Case "不显示"
                                                        adsh = ""
                                                End Select

                                                ' Only components with a positive 补差 field reach the
                                                ' supplementary list; the others are ignored.
                                                If Val(BB(4)) > 0 Then
                                                    mg = FormatNumber((DEXHL * FormatNumber((Val(Bh02(KK * 3 + 1)) * Val(Bh02(KK * 3 + 2))), 3)), 3)

                                                    ' Fields are tab separated. The supplementary pass
                                                    ' reads column 1 as the serial, 2 as the name, 4 as
                                                    ' the unit, 5 as the 补差 price, 6 as the quantity and
                                                    ' 7 as the total. The empty third field keeps that
                                                    ' alignment.
                                                    My.Forms.FrmMAIN.bg_cg1.AddItem(adsh & vbTab & BB(0) & vbTab & vbTab & BB(2) & vbTab & BB(4) & vbTab & mg & vbTab & Format(CSng(FormatNumber(mg * Val(BB(4)), 2)), "0.00"), True)

                                                End If
                                            Next

                                        Else
                                            ' A material other than a mix, with a positive 补差
                                            ' field, adds one supplementary line with quantity
                                            ' DEXHL and total DEXHL × AA(4). This total is not
                                            ' rounded here.
                                            If Val(AA(4)) > 0 Then

                                                Select Case FCGXT.ComboBox7.Text
                                                    Case "显示电算号"
                                                        adsh = FL(x * szgs)
                                                    Case "显示分类序号", "显示总序号"
                                                        '如果是分类序号，也不取，因为分类序号可能会和其它表格重复

                                                        adsh = "(" & bm + 1 & ")"
                                                        bm = bm + 1
                                                    Case "不显示"
                                                        adsh = ""
                                                End Select
                                                My.Forms.FrmMAIN.bg_cg1.AddItem(adsh & vbTab & AA(0) & vbTab & vbTab & AA(2) & vbTab & AA(4) & vbTab & DEXHL & vbTab & DEXHL * Val(AA(4)), True)
                                            End If

                                        End If
                                        ' The placeholders of the inserted material row are
                                        ' replaced in the same way as the labour row, with the
                                        ' {CL*} names.
                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{CLMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{CLMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{CLGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(3)
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"

                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                Case "{BZ}"
                                                    ' When positive, the {BZ} note shows 补差：AA(4) ×
                                                    ' DEXHL to two decimals. For example, 1.5 × 1.235
                                                    ' gives 1.85. The 装置性材料 text, if set, follows on a
                                                    ' new line.
                                                    If Val(AA(4)) > 0 Then
                                                        FCGXT.Grid1.Cell(j + m - 1, t).Text = "补差：" & Format(CSng(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Else
                                                        FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                                    End If

                                                    '不管采用什么材料补差，请把“工程中采用”加入   2014.4.24
                                                    If Not clylb = "" Then FCGXT.Grid1.Cell(j + m - 1, t).Text = FCGXT.Grid1.Cell(j + m - 1, t).Text & vbLf & clylb
                                            End Select
                                        Next

                                    End If
                                End If
                            Next
                            ' A second scan of the same FL adds categories 21, 22 and 23 under the
                            ' material template. It continues m, so these lines follow the
                            ' material lines in the same section.
                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs))


                                If DSHFL = 21 Or DSHFL = 22 Or DSHFL = 23 Then '如果是机械
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            DEXHL = Val(FL(x * szgs + 2)) * Val(FL(x * szgs + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select
                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        AA = Module5.CGCLCX(FL(x * szgs)).Split("┆"c)
                                        ' The price b is the fee amount FLffjs(DSHFL + 1), at
                                        ' index 22, 23 or 24, and {HJ} is DEXHL × b / 100. For
                                        ' example, DEXHL 2.5 with b 40 gives 1.00.
                                        b = Val(FLffjs(DSHFL + 1))
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                ' These quantities take no extra multipliers; fields
                                                ' 2 and 3 are only multiplied and rounded.
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select

                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{CLMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{CLMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{CLGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = b
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * b / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")

                                                Case "{BZ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                            End Select
                                        Next
                                    End If
                                End If
                            Next
                            ' Deleting j + m removes the template row only after both scans, since
                            ' the second scan keeps inserting above it.
                            FCGXT.Grid1.Row(j + m).Delete()

                            Exit For
                        End If
                    Next

                    If pd Then
                        Exit For
                    End If
                Next

                pd = False

                '--机械费
                For j = ksrow To FCGXT.Grid1.Rows - 1
                    For k = 1 To FCGXT.Grid1.Cols - 1
                        ' The machinery section finds its template by the {JXMC} or {JXMCGG}
                        ' placeholder. It lists categories 30 and 34, then 31 to 33, then 50, and
                        ' pads in single-page mode.
                        If FCGXT.Grid1.Cell(j, k).Text = "{JXMC}" Or FCGXT.Grid1.Cell(j, k).Text = "{JXMCGG}" Then
                            pd = True
                            m = 0
                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs))

                                ' Categories 30 and 34 are looked up through CGJXCX. Their final
                                ' quantity applies TempArrayFl(5), TextBox21 and TempArrayFl(3) to
                                ' fields 2 and 3.
                                If DSHFL = 30 Or DSHFL = 34 Then
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            DEXHL = Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select

                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        AA = Module5.CGJXCX(FL(x * szgs)).Split("┆"c)

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) * Val(TempArrayFl(5)) * Val(My.Forms.FrmMAIN.TextBox21.Text) * TempArrayFl(3), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select
                                        ' A positive 补差 amount is not listed line by line here.
                                        ' Its two-decimal value is added to cybcjs, which becomes
                                        ' a single supplementary line later, and it is also shown
                                        ' in {BZ}.
                                        If Val(AA(4)) > 0 Then
                                            cybcjs = cybcjs + Val(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False))
                                        End If
                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{JXMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{JXMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{JXGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(3)
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                Case "{BZ}"
                                                    If Val(AA(4)) > 0 Then
                                                        ' This note comes from FormatNumber with two
                                                        ' decimals, so digit grouping is off, matching the
                                                        ' other rounded values.
                                                        FCGXT.Grid1.Cell(j + m - 1, t).Text = "补差：" & FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)
                                                    Else
                                                        FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                                    End If

                                            End Select
                                        Next

                                    End If
                                End If
                            Next
                            ' A second scan adds categories 31, 32 and 33 under the machinery
                            ' template, continuing m after the 30 and 34 lines.
                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs)) '电算号取分类

                                If DSHFL = 31 Or DSHFL = 32 Or DSHFL = 33 Then
                                    Select Case CGSCDELX
                                        Case 1, 2
                                            DEXHL = Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select

                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1

                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        AA = Module5.CGJXCX(FL(x * szgs)).Split("┆"c)
                                        ' The price is the fee amount at FLffjs(DSHFL - 6), index
                                        ' 25, 26 or 27. {HJ} is DEXHL × b / 100, as for categories
                                        ' 21 to 23.
                                        b = Val(FLffjs(DSHFL - 6))

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select
                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{JXMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{JXMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{JXGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = b
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * b / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                Case "{BZ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                            End Select
                                        Next
                                    End If
                                End If

                            Next
                            '独立费
                            For x = 0 To FL.Length / szgs - 1
                                DSHFL = DM.gljfl(FL(x * szgs)) '电算号取分类
                                If DSHFL = 50 Then

                                    Select Case CGSCDELX
                                        Case 1, 2
                                            DEXHL = Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) '定额的消耗量
                                        Case 3, 4
                                            DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                    End Select

                                    If Not DEXHL = 0 Then
                                        HS = HS + 1
                                        m = m + 1
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                dxh = FL(x * szgs)
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select


                                        FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                        FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        AA = Module5.CGCLCX(FL(x * szgs)).Split("┆"c)

                                        Select Case CGSCDELX
                                            Case 1, 2
                                                ' Category 50 items use CGCLCX and take TextBox21
                                                ' and TempArrayFl(2) as multipliers. They are
                                                ' written with the machinery placeholders.
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 5 + 2)) * Val(FL(x * 5 + 3)) * Val(My.Forms.FrmMAIN.TextBox21.Text) * TempArrayFl(2), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(FL(x * 2 + 1)), sw0, TriState.True, TriState.False, TriState.False)), "0.00#")  '定额的消耗量
                                        End Select

                                        For t = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                                Case "{JXMCGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0) & AA(1)
                                                Case "{JXMC}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(0)
                                                Case "{JXGG}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(1)
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(2)
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = AA(3)
                                                Case "{XHL}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                Case "{BZ}"
                                                    FCGXT.Grid1.Cell(j + m - 1, t).Text = ""
                                            End Select
                                        Next
                                    End If
                                End If

                            Next
                            ' In 单页 mode, blank rows pad the block so that the detail lines plus
                            ' the supplementary lines fill NumericUpDown1.Value - CGFLROW rows.
                            ' bchs reserves the bg_cg1 lines and the C101 line that are still to
                            ' be added. For example, 30 - 8 with HS at 12 and bchs at 3 leaves 7
                            ' blank rows.
                            If FCGXT.ComboBox6.Text = "单页" Then
                                bchs = My.Forms.FrmMAIN.bg_cg1.Rows - 1
                                If cybcjs > 0 Then
                                    bchs = bchs + 1  '加1行：最后一行是采用补差的
                                End If
                                If HS < FCGXT.NumericUpDown1.Value - CGFLROW - bchs Then
                                    For jj = 1 To FCGXT.NumericUpDown1.Value - CGFLROW - HS - bchs
                                        ' Each blank row is a copy of the template row with its
                                        ' text cleared, so it keeps the template's formatting. The
                                        ' template moves down one row each time.
                                        FCGXT.Grid1.InsertRow(j + m - 1 + jj, 1)
                                        FCGXT.Grid1.Range(j + m + jj, 0, j + m + jj, 0).SelectCells()
                                        FCGXT.Grid1.Selection.CopyData()
                                        FCGXT.Grid1.Cell(j + m - 1 + jj, 1).SetFocus()
                                        FCGXT.Grid1.Selection.PasteData()
                                        FCGXT.Grid1.Range(j + m - 1 + jj, 0, j + m - 1 + jj, FCGXT.Grid1.Cols - 1).ClearText()
                                    Next
                                    ' After the loop, jj is one past its limit, so j + m + jj - 1
                                    ' is the template row. With 7 blank rows, the template sits at
                                    ' j + m + 7 and jj is 8.
                                    FCGXT.Grid1.Row(j + m + jj - 1).Delete()
                                Else
                                    ' When the lines already fill the space, or outside 单页 mode,
                                    ' only the template row is removed.
                                    FCGXT.Grid1.Row(j + m).Delete()
                                End If
                            Else
                                FCGXT.Grid1.Row(j + m).Delete()
                            End If

                            Exit For
                        End If
                    Next
                    If pd Then
                        Exit For
                    End If
                Next


                pd = False

                For j = ksrow To FCGXT.Grid1.Rows - 1

                    For k = 1 To FCGXT.Grid1.Cols - 1
                        ' The supplementary section is built from bg_cg1 after the other sections.
                        ' HS continues from the detail lines, so total serials run on past them.
                        If FCGXT.Grid1.Cell(j, k).Text = "{BCMC}" Then
                            pd = True
                            ' HS is raised once per line of the supplementary section.
                            m = 0
                            ' Lines follow the order in which the material pass added rows to
                            ' bg_cg1. An empty bg_cg1 adds none.
                            For x = 1 To My.Forms.FrmMAIN.bg_cg1.Rows - 1
                                HS = HS + 1
                                m = m + 1
                                Select Case FCGXT.ComboBox7.Text
                                    Case "显示电算号"
                                        dxh = My.Forms.FrmMAIN.bg_cg1.Cell(x, 1).Text
                                    Case "显示分类序号"
                                        dxh = "(" & m & ")"
                                    Case "显示总序号"
                                        dxh = "(" & HS & ")"
                                    Case "不显示"
                                        dxh = ""
                                End Select
                                FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                FCGXT.Grid1.Selection.CopyData()
                                FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                FCGXT.Grid1.Selection.PasteData()

                                ' Values are copied as text from bg_cg1 columns, so the rounding
                                ' applied when the rows were added is kept as is.
                                For t = 1 To FCGXT.Grid1.Cols - 1
                                    Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                        Case "{XH}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                        Case "{BCMC}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = My.Forms.FrmMAIN.bg_cg1.Cell(x, 2).Text
                                        Case "{DW}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = My.Forms.FrmMAIN.bg_cg1.Cell(x, 4).Text
                                        Case "{DJ}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = My.Forms.FrmMAIN.bg_cg1.Cell(x, 5).Text
                                        Case "{XHL}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = My.Forms.FrmMAIN.bg_cg1.Cell(x, 6).Text
                                        Case "{BCHJ}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = My.Forms.FrmMAIN.bg_cg1.Cell(x, 7).Text
                                    End Select
                                Next
                            Next

                            '加采用补差的
                            If cybcjs > 0 Then
                                ' One summary line is added for cybcjs. C101's 补差 field is its
                                ' price, its quantity is cybcjs divided by that price, and its
                                ' total is cybcjs itself.
                                HS = HS + 1
                                m = m + 1


                                FCGXT.Grid1.InsertRow(j + m - 1, 1)
                                FCGXT.Grid1.Range(j + m, 0, j + m, 0).SelectCells()
                                FCGXT.Grid1.Selection.CopyData()
                                FCGXT.Grid1.Cell(j + m - 1, 1).SetFocus()
                                FCGXT.Grid1.Selection.PasteData()
                                BB = Module5.CGCLCX("C101").Split("┆"c)

                                Select Case FCGXT.ComboBox7.Text
                                    Case "显示电算号"
                                        dxh = "C101"
                                    Case "显示分类序号"
                                        dxh = "(" & m & ")"
                                    Case "显示总序号"
                                        dxh = "(" & HS & ")"
                                    Case "不显示"
                                        dxh = ""
                                End Select

                                For t = 1 To FCGXT.Grid1.Cols - 1
                                    Select Case FCGXT.Grid1.Cell(j + m - 1, t).Text
                                        Case "{XH}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = dxh
                                        Case "{BCMC}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = BB(0)
                                        Case "{DW}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = BB(2)
                                        Case "{DJ}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = BB(4)
                                        Case "{XHL}"
                                            ' The quantity is rounded to three decimals. For
                                            ' example, cybcjs 120 at price 4 shows 30.000.
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = FormatNumber(cybcjs / Val(BB(4)), 3)
                                        Case "{BCHJ}"
                                            FCGXT.Grid1.Cell(j + m - 1, t).Text = cybcjs
                                    End Select
                                Next
                            End If
                            ' Removing the template at j + m also removes the section entirely
                            ' when bg_cg1 had no rows and cybcjs was not positive.
                            FCGXT.Grid1.Row(j + m).Delete()

                            Exit For
                        End If
                    Next
                    If pd Then
                        Exit For
                    End If
                Next

                ' m is reused here as the row index. The scan runs from ksrow to the end of the
                ' grid, so it covers only the current block and, for the first block, row 0.
                For m = ksrow To FCGXT.Grid1.Rows - 1

                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m, n).Text
                            Case "{GCMC}"
                                FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("GCMC")
                            Case "{LSH}"
                                FCGXT.Grid1.Cell(m, n).Text = LSH
                            Case "{QDXH}"
                                FCGXT.Grid1.Cell(m, n).Text = deg1
                            Case "{QDXHLJ}" '清单序号＋路径
                                FCGXT.Grid1.Cell(m, n).Text = deg9
                            Case "{DEK+BH}"
                                FCGXT.Grid1.Cell(m, n).Text = deg11
                            Case "{DEBH}"
                                FCGXT.Grid1.Cell(m, n).Text = deg5
                            Case "{QDMCTZ}"
                                FCGXT.Grid1.Cell(m, n).Text = deg12
                            Case "{DEMC}"

                                FCGXT.Grid1.Cell(m, n).Text = deg2

                            Case "{GZNR}"

                                FCGXT.Grid1.Cell(m, n).Text = deg7

                            Case "{DEDW0}"
                                FCGXT.Grid1.Cell(m, n).Text = deg6 & deg3
                            Case "{DEDW1}"
                                FCGXT.Grid1.Cell(m, n).Text = deg3
                            Case "{DEDW2}"
                                FCGXT.Grid1.Cell(m, n).Text = "元/" & deg3
                            Case "{DEDJ0}"
                                FCGXT.Grid1.Cell(m, n).Text = deg4 & "元/" & deg3
                            Case "{DEDJ1}"
                                FCGXT.Grid1.Cell(m, n).Text = deg4

                            Case "{JDXS}"
                                FCGXT.Grid1.Cell(m, n).Text = TempArrayFl(0)

                            ' {ZJF} adds fee amounts 4 and 5. Each other amount placeholder shows
                            ' one FLffjs entry to two decimals.
                            Case "{ZJF}"
                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(Val(FLffjs(4)) + Val(FLffjs(5))), "0.00")

                            Case "{ZJGCF}"
                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(3)), "0.00")

                            Case "{RGFHJ}"
                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(0)), "0.00")

                            Case "{CLFHJ}"
                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(1)), "0.00")
                            Case "{JXFHJ}"
                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(2)), "0.00")

                            ' Modes 1 and 2 show the stored TempArray rate. Modes 3 and 4 derive
                            ' the rate as amount ÷ base × 100 with fxsw decimals. For example,
                            ' base 1000 and amount 25 give 2.50%.
                            Case "{QTZJFFL}"
                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(0) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(5) / FLffjs(4) * 100, fxsw) & "%"
                                End Select

                            Case "{QTZJFJS}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(4)), "0.00")

                            Case "{QTZJF}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(5)), "0.00")


                            Case "{XCJFFL}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(1) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(7) / FLffjs(6) * 100, fxsw) & "%"
                                End Select

                            Case "{XCJFJS}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(6)), "0.00")

                            Case "{XCJF}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(7)), "0.00")

                            Case "{JJFL}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(2) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(9) / FLffjs(8) * 100, fxsw) & "%"
                                End Select

                            Case "{JJFJS}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(8)), "0.00")

                            Case "{JJFHJ}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(9)), "0.00")

                            Case "{LRFL}"
                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(3) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(11) / FLffjs(10) * 100, fxsw) & "%"
                                End Select

                            Case "{LRJS}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(10)), "0.00")

                            Case "{JLHJ}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(11)), "0.00")


                            Case "{CLBCHJ}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(12)), "0.00")
                            Case "{SJFL}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(4) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(14) / FLffjs(13) * 100, fxsw) & "%"
                                End Select

                            Case "{SJJS}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(13)), "0.00")

                            Case "{SJHJ}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(14)), "0.00")

                            ' The three custom fee names are read from FFLK text boxes, so every
                            ' block shows the same names.
                            Case "{ZDYFLMC1}"

                                FCGXT.Grid1.Cell(m, n).Text = FFLK.TextBox4.Text

                            Case "{ZDYFL1}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        ' Unlike the other stored rates, this one goes through
                                        ' Val, so text that does not start with a number shows as
                                        ' 0%.
                                        FCGXT.Grid1.Cell(m, n).Text = Val(TempArray(5)) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(16) / FLffjs(15) * 100, fxsw) & "%"
                                End Select

                            Case "{ZDYFLJS1}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(15)), "0.00")

                            Case "{ZDYFLHJ1}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(16)), "0.00")

                            Case "{ZDYFLMC2}"

                                FCGXT.Grid1.Cell(m, n).Text = FFLK.TextBox3.Text

                            Case "{ZDYFL2}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(6) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(18) / FLffjs(17) * 100, fxsw) & "%"
                                End Select

                            Case "{ZDYFLJS2}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(17)), "0.00")

                            Case "{ZDYFLHJ2}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(18)), "0.00")


                            Case "{ZDYFLMC3}"

                                FCGXT.Grid1.Cell(m, n).Text = FFLK.TextBox11.Text

                            Case "{ZDYFL3}"

                                Select Case CGSCDELX
                                    Case 1, 2
                                        FCGXT.Grid1.Cell(m, n).Text = TempArray(7) & "%"
                                    Case 3, 4
                                        FCGXT.Grid1.Cell(m, n).Text = FormatNumber(FLffjs(20) / FLffjs(19) * 100, fxsw) & "%"
                                End Select

                            Case "{ZDYFLJS3}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(19)), "0.00")

                            Case "{ZDYFLHJ3}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(20)), "0.00")

                            Case "{DEHJ}"

                                FCGXT.Grid1.Cell(m, n).Text = Format(Val(FLffjs(21)), "0.00")
                            ' {GCMC} and {D1} to {D4} are looked up by code through
                            ' GetPValuebyCode for every block, rather than being read from the
                            ' source row.
                            Case "{D1}"
                                FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("D1")
                            Case "{D2}"
                                FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("D2")
                            Case "{D3}"
                                FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("D3")
                            Case "{D4}"
                                FCGXT.Grid1.Cell(m, n).Text = GetPValuebyCode("D4")
                        End Select
                    Next

                Next
                ' Redraw is switched back on after each block and switched off again when the next
                ' block begins.
                FCGXT.Grid1.AutoRedraw = True
            End If
        Next

        '把表里的特殊符号全部改好
        For m = 1 To FCGXT.Grid1.Rows - 1
            ' Once all blocks are built, every cell from row 1 and column 1 onward is replaced
            ' with the text CGXTR returns for it.
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next

        ' The view scrolls to the top, and column widths are taken from Grid3 so the output
        ' matches the template.
        FCGXT.Grid1.TopRow = 1
        For i = 1 To FCGXT.Grid1.Cols - 1
            FCGXT.Grid1.Column(i).Width = FCGXT.Grid3.Column(i).Width
        Next
        FCGXT.Grid1.Refresh()
        FCGXT.Grid1.Visible = True
        My.Forms.FrmMAIN.ToolStripProgressBar1.Visible = False

        ' TT is a Long, so the elapsed seconds are stored as a whole number before being shown.
        TT = DateAndTime.Timer - TT
        My.Forms.FrmMAIN.ToolStripStatusLabel5.Text = "成果输出完毕" & "," & "耗时：" & TT & "秒"

    End Sub

End Class

' Builds a per-item cost breakdown report in the FlexCell grid FCGXT.Grid1. For each qualifying
' row of a source grid, the template rows of FCGXT.Grid3 are appended as a new page block. Each
' placeholder row such as {RGMC}, {CLMC}, {JXMC}, {QTFYMC} and {BCMC} then becomes one row per
' resource parsed from that row's comma-separated data, and the remaining header placeholders are
' filled from its cost totals. The global CGSCDELX picks the source grid and the field layout, and
' the class fields carry the current row's values from the extraction step to the filling steps.
' The material and machine sections feed FrmMAIN.bg_cg1 and cybcjs, which the later {BCMC} section
' reads, so the sections must run in the order written.
Imports FlexCell

Public Class DJFXB_CQSL
    Private Mog As New Dog
    '-----------------------------------
    Private TT As Long  '用于计时
    Private d1, d2, d3 As Double
    ''' <summary>
    ''' fxsw is the number of decimals (set to 2 on entry) used when modes 3 and 4 derive a rate as
    ''' amount divided by base times 100, e.g. 35 / 1000 * 100 gives "3.50%".
    ''' </summary>
    Private KZJGCF As Double, fxsw As Integer
    Private xhl As Double = 0
    Private gxhl As Double
    Private hc As Double = 0
    ''' <summary>
    ''' Category number returned by DM.gljfl for the current resource code; each expansion section
    ''' picks its resources by this value, e.g. 10 for the {RGMC} section and 20, 24 or 40 for the
    ''' first {CLMC} pass.
    ''' </summary>
    Private DSHFL As Integer
    ''' <summary>
    ''' Fields of a ┆-separated lookup result: 0 and 1 fill the name and spec placeholders, 2 fills
    ''' {DW}, 3 fills {DJ}, and 4, when positive, drives the difference rows and notes.
    ''' </summary>
    Private AA(), BB() As String
    ''' <summary>
    ''' Percentage read from A2 for rate-based rows, whose {HJ} is DEXHL * BFB / 100; it is
    ''' reassigned before every use, so the initial 1 is never printed.
    ''' </summary>
    Private BFB As Double = 1
    ''' <summary>
    ''' HS counts the resource and difference rows emitted for the current item across all sections;
    ''' it is reset per item and drives both the "(n)" total numbering and the single-page padding
    ''' count.
    ''' </summary>
    Private CGBGROW, HS As Short
    ''' <summary>
    ''' Column 23 text of the current row in modes 1 and 2; the material section compares it against
    ''' two fixed values to decide whether a note is added.
    ''' </summary>
    Private DEG As String
    ''' <summary>
    ''' Set only when the current source row qualifies under the active mode; no block is generated
    ''' for the row otherwise.
    ''' </summary>
    Private yn As Boolean = False
    ''' <summary>
    ''' deg1 to deg11 hold the current item's header texts, which are written into placeholders such
    ''' as {QDXH}, {DEMC} and {DEBH} after all resource sections are done.
    ''' </summary>
    Private deg1, deg2, deg3, deg4, deg5, deg6, deg7, deg8, deg9, deg10, deg11 As String
    ''' <summary>
    ''' Column 40 split on ┆ and read in groups of three; the first, second and third element of
    ''' each group feed deg1, deg9 and deg8 respectively.
    ''' </summary>
    Private xmxhbm() As String
    Private dxh As String
    ''' <summary>
    ''' cybcjs sums the machine difference totals of the current item; bchs is the number of
    ''' difference rows the page padding must reserve.
    ''' </summary>
    Private cybcjs, bchs As Double
    ''' <summary>
    ''' Numbering counter for rows added to bg_cg1, reset per item and shared by the category and
    ''' total numbering options.
    ''' </summary>
    Private bm As Short
    Private adsh As String = ""
    ''' <summary>
    ''' Quantity of the current resource: first the unscaled value, used only to skip zero entries,
    ''' then the scaled and rounded value that is printed.
    ''' </summary>
    Private DEXHL As Double
    ''' <summary>
    ''' ksrow is the grid row just before the current block; each placeholder search starts there.
    ''' </summary>
    Private ksrow0, ksrow As Short
    ''' <summary>
    ''' Short used as the loop counter over BG_HNT rows and over mix components; it is a field, so
    ''' both loops share it.
    ''' </summary>
    Private KK As Short
    ''' <summary>
    ''' Running sequence number of emitted items, printed in {LSH}; it is reset at the start of each
    ''' run and grows only for qualifying rows.
    ''' </summary>
    Private LSH As Double = 0
    ''' <summary>
    ''' Set when a placeholder row is found so that the outer row loop stops after that section is
    ''' expanded.
    ''' </summary>
    Private pd As Boolean = False
    ''' <summary>
    ''' szgs is the number of SZ fields per resource: 5 in modes 1 and 2, 2 in modes 3 and 4. jj is
    ''' the padding loop counter, whose value after the loop locates the template row.
    ''' </summary>
    Private zxh, szgs, jj As Short
    Private f_csf, f_jjf, f_lr, f_sj As Double
    Private objNode As Node
    Private Rtn As Long
    ''' <summary>
    ''' Generates the whole report for the layout file wjm, which is loaded from the FLEXGRID folder
    ''' under the application path with the extension ".flx". Rows are then appended item by item,
    ''' placeholders are resolved, and the final formatting and timing are done.
    ''' </summary>
    Public Sub ZDY(ByRef wjm As String)
        ' Any runtime error, such as an index past the end of SZ, A2 or AA, or a failed
        ' conversion, skips only that statement. A cell whose assignment fails therefore keeps its
        ' placeholder text, and generation goes on.
        On Error Resume Next

        Dim MJS(), FL(), ZJFS() As String
        Dim JD As Double

        Dim BXHCLRows As Short
        ' Number of decimals used to round every resource quantity, taken from the main form's
        ' up-down control and converted to Integer.
        Dim LL As Integer = FrmMAIN.DomainUpDown1.Text
        fxsw = 2
        ' Seconds since midnight at the start; the same clock is read again at the end to report
        ' the duration.
        TT = Microsoft.VisualBasic.DateAndTime.Timer
        CGXT.Grid1.AutoRedraw = False

        '----------
        '-------------------表头信息-------
        If ZCMS = 0 Then
        End If

        Dim FCGSC As Grid, RowSpanValue As Short
        ' FCGSC and FCGXT.Grid1 are the same grid, so everything built here is also what the final
        ' CGXTR pass rewrites.
        FCGSC = FCGXT.Grid1
        LSH = 0
        ' Opening the layout loads its formatting; Rows = 1 then keeps only the header row, and
        ' Cols is taken from the template grid so pasted rows line up.
        FCGSC.OpenFile(Application.StartupPath & "\FLEXGRID\" & wjm & ".flx")
        FCGSC.Rows = 1
        FCGSC.Cols = (FCGXT.Grid3.Cols)
        RowSpanValue = 0
        Dim CK, LXL() As Boolean, TS As String
        Dim SZ(), A1(), A2(), A3(), A4(), A5(), PJK() As String
        FrmMAIN.ToolStripProgressBar1.Visible = True
        ' One pass per source row; the progress bar shows the share done, e.g. row 3 of 12 gives
        ' Int(0.25 * 100) = 25.
        For i = 1 To CGLASTROW
            FrmMAIN.ToolStripProgressBar1.Value = Int((i / CGLASTROW) * 100)
            ' HS restarts for each item, so the total numbering and the padding count are per page
            ' block.
            HS = 0
            ' Cleared first so that a row failing its mode's test leaves yn False and produces no
            ' block.
            yn = False
            If CGSCDELX = 1 Then
                With FXMQD.GridM
                    DEG = .Cell(i, 23).Text
                    ' In mode 1 a row qualifies when DEMC accepts its column 23 text.
                    If DEMC(DEG) Then
                        yn = True
                        ' MJS (column 26) supplies JDXS at index 0 and the scale factors at 1 to
                        ' 5; SZ (column 31) lists the resources; A2 (column 27) holds cost amounts
                        ' by position; A1 (column 25) holds the rates printed in modes 1 and 2.
                        MJS = Split(.Cell(i, 26).Text, ",")
                        SZ = Split(.Cell(i, 31).Text, ",")
                        A2 = Split(.Cell(i, 27).Text, ",")
                        A1 = Split(.Cell(i, 25).Text, ",")
                        ' The tree node for row i + 1 is looked up, and its parent's AbsIndex - 1
                        ' is used as the grid row from which the item labels are read.
                        objNode = m_Root.FindNode(i + 1)
                        ' The parent row's column 3 text is joined with the node key after every
                        ' "N" is replaced by "@", e.g. key "N3" becomes "@3".
                        deg1 = .Cell(objNode.Parent.AbsIndex - 1, 3).Text & Replace(objNode.Key, "N", "@")
                        deg8 = .Cell(objNode.Parent.AbsIndex - 1, 5).Text & Replace(objNode.Key, "N", "@")
                        ' The parent row's column 40 is read here, so all children of one parent
                        ' share the same list.
                        xmxhbm = .Cell(objNode.Parent.AbsIndex - 1, 40).Text.Split("┆")
                        ' With no separator in column 40 this is skipped, and deg9 stays empty
                        ' for this item.
                        deg9 = ""
                        If xmxhbm.Length - 1 > 0 Then '判断项目序号列表长度
                            ' Elements are taken in groups of three, and only the second of each
                            ' group is used, e.g. six elements give k = 0 and 1 and join elements
                            ' 1 and 4, each followed by the key, with "、".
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
                        ' In modes 1 and 2 the combined label is the column 23 text followed by
                        ' the code from column 5.
                        deg11 = DEG & deg5
                    End If
                End With
                ' Mode 1 resources occupy five SZ fields each.
                szgs = 5
            ElseIf CGSCDELX = 2 Then
                With FJCDJ.GridM
                    DEG = .Cell(i, 23).Text
                    ' Mode 2 uses the same test on FJCDJ.GridM but reads its labels from the row
                    ' itself; deg9 is not set in this mode.
                    If DEMC(DEG) Then
                        yn = True
                        MJS = Split(.Cell(i, 26).Text, ",")
                        SZ = Split(.Cell(i, 31).Text, ",")
                        A2 = Split(.Cell(i, 27).Text, ",")
                        A1 = Split(.Cell(i, 25).Text, ",")
                        deg1 = .Cell(i, 3).Text
                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 5).Text
                        deg6 = .Cell(i, 28).Text
                        deg7 = .Cell(i, 30).Text
                        ' deg8 and deg5 both come from column 5 in this mode.
                        deg8 = .Cell(i, 5).Text
                        deg11 = DEG & deg5
                    End If
                End With
                szgs = 5
            ElseIf CGSCDELX = 3 Then
                With FXMQD.GridM

                    ' Modes 3 and 4 pick a different kind of row: one whose own column 23 fails
                    ' DEMC, whose column 12 is not empty, and whose next row's column 23 passes
                    ' DEMC.
                    If Not DEMC(.Cell(i, 23).Text) And .Cell(i, 12).Text <> "" And DEMC(.Cell(i + 1, 23).Text) Then
                        yn = True
                        MJS = Split(.Cell(i, 26).Text, ",")
                        SZ = Split(.Cell(i, 31).Text, ",")
                        A2 = Split(.Cell(i, 27).Text, ",")
                        A1 = Split(.Cell(i, 25).Text, ",")
                        ' Unlike mode 1, the list comes from row i's own column 40, and each group
                        ' of three feeds deg1, deg9 and deg8 from its first, second and third
                        ' element.
                        xmxhbm = .Cell(i, 40).Text.Split("┆")
                        deg1 = ""
                        deg9 = ""
                        deg8 = ""
                        If xmxhbm.Length - 1 > 0 Then '判断项目序号列表长度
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
                        ' Only the first line of column 6 is used as the name, split on line feed.
                        PJK = .Cell(i, 6).Text.Split(vbLf)
                        deg2 = PJK(0)
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 32).Text
                        deg7 = .Cell(i, 30).Text
                        deg11 = .Cell(i, 32).Text
                        ' A2(19) divided by the unit price from column 15 and rounded to a whole
                        ' number, e.g. 500 / 250 gives 2, which {DEDW0} prints before the unit.
                        deg6 = Math.Round(Val(A2(19)) / deg4, 0)
                    End If
                End With
                ' Modes 3 and 4 store two SZ fields per resource, a code and a quantity, so the
                ' quantity is read at index x * 2 + 1.
                szgs = 2
            ElseIf CGSCDELX = 4 Then
                With FJCDJ.GridM

                    If Not DEMC(.Cell(i, 23).Text) And .Cell(i, 12).Text <> "" And DEMC(.Cell(i + 1, 23).Text) Then
                        yn = True
                        MJS = Split(.Cell(i, 26).Text, ",")
                        SZ = Split(.Cell(i, 31).Text, ",")
                        A2 = Split(.Cell(i, 27).Text, ",")
                        A1 = Split(.Cell(i, 25).Text, ",")
                        ' Label from column 3 and column 32 in the form text-(code), e.g. "A" and
                        ' "5" give "A-(5)".
                        deg1 = .Cell(i, 3).Text & "-" & "(" & .Cell(i, 32).Text & ")"
                        deg2 = .Cell(i, 6).Text
                        deg3 = .Cell(i, 10).Text
                        deg4 = .Cell(i, 15).Text
                        deg5 = .Cell(i, 32).Text
                        deg7 = .Cell(i, 30).Text
                        ' Same derivation of deg6 as in mode 3.
                        deg6 = Math.Round(Val(A2(19)) / deg4, 0)
                        deg11 = deg5
                    End If
                End With
                szgs = 2
            End If
            If yn Then
                ' Redrawing stays off while rows are inserted and is switched back on once the
                ' block is finished.
                FCGSC.AutoRedraw = False
                ' The difference grid keeps only its header row, so its rows always belong to the
                ' current item.
                FrmMAIN.bg_cg1.Rows = 1 '成果补差表中的行数清零
                ' Both are per-item accumulators, reset before any section adds to them.
                cybcjs = 0
                bm = 0
                ' The sequence number advances only for items that actually produce a block.
                LSH = LSH + 1
                With FCGSC
                    ' The grid grows by the template's row count minus its header.
                    .Rows += (FCGXT.Grid3.Rows - 1)
                    ' The template's data rows are copied and pasted starting at the first new
                    ' row.
                    FCGXT.Grid3.Range(1, 0, FCGXT.Grid3.Rows - 1, 0).SelectCells()
                    FCGXT.Grid3.Selection.CopyData()
                    FCGSC.Cell(FCGSC.Rows - FCGXT.Grid3.Rows + 1, 1).SetFocus()
                    FCGSC.Selection.PasteData()
                    ' ksrow is the row before the new block, e.g. 1 + 29 rows gives Rows = 30 and
                    ' ksrow = 0 for the first item.
                    ksrow = FCGSC.Rows - FCGXT.Grid3.Rows
                    ' Every block after the first starts a new printed page, and the blue column 0
                    ' cell marks where that page begins.
                    If ksrow > 1 Then

                        FCGSC.HPageBreaks.Add(ksrow + 1)
                        FCGSC.Cell(ksrow + 1, 0).BackColor = Color.Blue   '绘制分页线
                    End If

                    ' Row heights are copied one by one from the template.
                    For j = 1 To FCGXT.Grid3.Rows - 1
                        FCGSC.Row(ksrow + j).Height = FCGXT.Grid3.Row(j).Height
                    Next
                    pd = False  '标记
                    ' The search runs from ksrow to the end of the grid; Exit For leaves the
                    ' column loop and pd then leaves the row loop, so only the first matching row
                    ' is expanded.
                    For j = ksrow To FCGSC.Rows - 1
                        For k = 1 To FCGSC.Cols - 1

                            If .Cell(j, k).text = "{RGMC}" Or .Cell(j, k).text = "{RGMCGG}" Then
                                pd = True
                                m = 0
                                '-------------------------------------
                                For x = 0 To SZ.Length / szgs - 1

                                    DSHFL = DM.gljfl(SZ(x * szgs))

                                    ' Only category 10 is listed in this section.
                                    If DSHFL = 10 Then
                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            ' This unscaled product serves only to skip zero
                                            ' entries; the printed quantity is recomputed with the
                                            ' scale factors once the row exists.
                                            DEXHL = (Val(SZ(x * szgs + 2)) * Val(SZ(x * szgs + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ((x * 2 + 1))), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If
                                        ' A zero quantity adds no row and does not advance HS or
                                        ' m.
                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            ' Numbering options: the resource code, "(m)" counting
                                            ' within this section, "(HS)" counting across the
                                            ' whole item, or nothing.
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
                                                Case "显示分类序号"
                                                    dxh = "(" & m & ")"
                                                Case "显示总序号"
                                                    dxh = "(" & HS & ")"
                                                Case "不显示"
                                                    dxh = ""
                                            End Select
                                            ' With m already incremented, the new row goes in at j
                                            ' + m - 1, which pushes the template row down to j +
                                            ' m. That template row, placeholders included, is then
                                            ' copied into the new row, so for m = 1 the new row is
                                            ' j and the template moves to j + 1.
                                            .InsertRow(j + m - 1, 1)
                                            .Range(j + m, 0, j + m, 0).SelectCells()
                                            .Selection.CopyData()
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            ' The lookup for the resource code returns its
                                            ' ┆-separated fields.
                                            AA = CGCLCX(SZ(x * szgs)).Split("┆")
                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                ' Scaled quantity, rounded to LL decimals and then
                                                ' shown with two or three decimals, e.g. 1.23456
                                                ' with LL = 4 gives 1.2346, then "1.235".
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)) * Val(MJS(4)) * Val(FrmMAIN.TextBox19.Text) * MJS(1) * HBRG, LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If

                                            ' Only cells that still hold a placeholder copied from
                                            ' the template are replaced; other cells keep the
                                            ' template text.
                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text

                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{RGMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{RGMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{RGGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = AA(3)
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        ' Line total = quantity times unit price, rounded to
                                                        ' two decimals.
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}"
                                                        .Cell(j + m - 1, t).text = ""
                                                End Select
                                            Next
                                        End If
                                    End If
                                Next
                                ' Removes the template row, which sits just below the last
                                ' inserted row; with no rows inserted (m = 0) the placeholder row
                                ' itself is removed.
                                .Row(j + m).Delete()  '删除错误的那行
                                Exit For
                            End If
                        Next
                        If pd Then
                            Exit For
                        End If
                    Next
                    '-----------------------------------------------
                    pd = False  '标记

                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1

                            ' The material section fills the first {CLMC} or {CLMCGG} row found in
                            ' the block.
                            If .Cell(j, k).text = "{CLMC}" Or .Cell(j, k).text = "{CLMCGG}" Then
                                pd = True
                                m = 0
                                '-------------------------------------
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))

                                    ' Categories 20, 24 and 40 go first; 21 to 23 are added
                                    ' afterwards in a second pass over the same SZ list.
                                    If DSHFL = 20 Or DSHFL = 40 Or DSHFL = 24 Then
                                        TS = ""
                                        Select Case DEG
                                            ' TS is assigned only for these two DEG values; for
                                            ' any other DEG it stays empty, and nothing is
                                            ' appended to the note column below.
                                            Case "02水利安装预算", "02水利安装概算"
                                                ' The check reads the fifth field of the resource;
                                                ' the note is only assigned for the two DEG values
                                                ' listed.
                                                If SZ(x * szgs + 4) = "0" Then
                                                    TS = "装置性材料"
                                                Else
                                                    TS = ""
                                                End If
                                        End Select

                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * szgs + 2)) * Val(SZ(x * szgs + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If
                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            ' Category 40 takes its fields from CGHNTCX, and its
                                            ' mix components are looked up further below.
                                            If DSHFL = 40 Then
                                                AA = CGHNTCX(SZ(x * szgs)).Split("┆")
                                            Else
                                                AA = CGCLCX(SZ(x * szgs)).Split("┆")
                                            End If

                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                ' Material quantities scale by TextBox20 and MJS(2)
                                                ' in modes 1 and 2.
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)) * Val(FrmMAIN.TextBox20.Text) * MJS(2), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If

                                            '-----------------------------

                                            '------混凝土是否要把每个成份都显示为一行，目前默认只要有配比回就要全部显示出来---

                                            If DSHFL = 40 Then
                                                ' The mix comes from the first BG_HNT row, starting
                                                ' at row 2, whose column 1 equals the code. If no
                                                ' row matches, A3 is empty.
                                                A3 = New String() {}
                                                With FHNTK.BG_HNT
                                                    For KK = 2 To .Rows - 1
                                                        If .Cell(KK, 1).text = SZ(x * szgs) Then
                                                            A3 = .Cell(KK, 8).text.Split(",")
                                                            Exit For
                                                        End If
                                                    Next
                                                End With
                                                ' A3 holds groups of three: component code, then two
                                                ' factors whose product, rounded to three decimals,
                                                ' is the amount per unit of mix.
                                                For KK = 0 To A3.Length / 3 - 1
                                                    BB = CGCLCX(A3(KK * 3)).Split("┆")
                                                    Select Case FCGXT.ComboBox7.Text
                                                        Case "显示电算号"
                                                            adsh = A3(KK * 3)
                                                        Case "显示分类序号", "显示总序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "不显示"
                                                            adsh = ""
                                                    End Select
                                                    ' Only components whose field 4 is positive get a
                                                    ' difference row.
                                                    If Val(BB(4)) > 0 Then
                                                        ' Component quantity = mix quantity times the
                                                        ' rounded factor product, e.g. 2 * (0.5 * 1.2) =
                                                        ' 1.2, and with field 4 equal to 10 the row total is
                                                        ' "12.00".
                                                        Dim C As Double = FormatNumber(DEXHL * FormatNumber(Val(A3(KK * 3 + 1)) * Val(A3(KK * 3 + 2)), 3), 3)
                                                        ' The difference section reads this row back from
                                                        ' columns 1, 2, 4, 5, 6 and 7, so the field order here
                                                        ' must stay in step with it.
                                                        FrmMAIN.bg_cg1.AddItem(adsh & vbTab & BB(0) & vbTab & vbTab & BB(2) & vbTab & BB(4) & vbTab & C & vbTab & Format(CSng(FormatNumber(C * Val(BB(4)), 2)), "0.00"), True)
                                                    End If
                                                Next
                                                '-------------------------------
                                            Else
                                                ' Non-mix materials get a difference row only when
                                                ' field 4 is positive; their total is quantity times
                                                ' field 4, not rounded here.
                                                If Val(AA(4)) > 0 Then
                                                    Select Case FCGXT.ComboBox7.Text
                                                        Case "显示电算号"
                                                            adsh = SZ(x * szgs)
                                                        Case "显示分类序号", "显示总序号"
                                                            adsh = "(" & bm + 1 & ")"
                                                            bm = bm + 1
                                                        Case "不显示"
                                                            adsh = ""
                                                    End Select
                                                    ' Same column order as the mix rows: label, name,
                                                    ' empty, unit, difference price, quantity, total.
                                                    FrmMAIN.bg_cg1.AddItem(adsh & vbTab & AA(0) & vbTab & vbTab & AA(2) & vbTab & AA(4) & vbTab & DEXHL & vbTab & DEXHL * Val(AA(4)), True)
                                                End If
                                            End If


                                            '---------------------------------------------------------------------------------------------
                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{CLMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{CLMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{CLGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = AA(3)
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        ' The note shows the difference total rounded to two
                                                        ' decimals, e.g. field 4 of 3 and quantity 2.5 give
                                                        ' "补差：7.50".
                                                        If Val(AA(4)) > 0 Then
                                                            .Cell(j + m - 1, t).text = "补差：" & Format(CSng(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                        Else
                                                            .Cell(j + m - 1, t).text = ""
                                                        End If
                                                        ' TS is added on its own line in the same note cell,
                                                        ' after the difference text or alone if there is
                                                        ' none.
                                                        If TS <> "" Then .Cell(j + m - 1, t).text = .Cell(j + m - 1, t).text & vbLf & TS
                                                End Select

                                            Next

                                        End If
                                    End If
                                Next
                                ' The second material pass continues with the same m and HS, so
                                ' rows for categories 21, 22 and 23 follow the first pass in the
                                ' same section.
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))
                                    If DSHFL = 21 Or DSHFL = 22 Or DSHFL = 23 Then
                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * szgs + 2)) * Val(SZ(x * szgs + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If
                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            AA = CGCLCX(SZ(x * szgs)).Split("┆")
                                            ' The percentage comes from A2 at category plus one:
                                            ' 21 reads A2(22), 22 reads A2(23), 23 reads A2(24).
                                            BFB = Val(A2(DSHFL + 1))
                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                ' These rate-based rows are not multiplied by the
                                                ' scale factors.
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If
                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{CLMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{CLMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{CLGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        ' For rate-based rows {DJ} shows the percentage
                                                        ' rather than a price.
                                                        .Cell(j + m - 1, t).text = BFB
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        ' Total = quantity * percentage / 100, e.g. 2 * 3 /
                                                        ' 100 gives "0.06".
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * BFB / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        .Cell(j + m - 1, t).text = ""

                                                End Select
                                            Next

                                        End If
                                    End If
                                Next
                                ' Removes the template row left below the rows inserted by both
                                ' material passes.
                                .Row(j + m).Delete()  '删除错误的那行
                                Exit For
                            End If
                        Next
                        If pd Then
                            Exit For
                        End If
                    Next
                    '-----------------------------------------------
                    pd = False  '标记
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1

                            ' The machine section fills the first {JXMC} or {JXMCGG} row found in
                            ' the block.
                            If .Cell(j, k).text = "{JXMC}" Or .Cell(j, k).text = "{JXMCGG}" Then
                                pd = True
                                m = 0
                                '-------------------------------------
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))
                                    ' Categories 30 and 34 go first; the rate-based categories 31
                                    ' to 33 follow in the next loop.
                                    If DSHFL = 30 Or DSHFL = 34 Then

                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If
                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1

                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            AA = CGJXCX(SZ(x * szgs)).Split("┆")  '注意混凝土列的值就是它的电算编号
                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                ' Machine quantities scale by MJS(5), TextBox21 and
                                                ' MJS(3) in modes 1 and 2.
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)) * Val(MJS(5)) * Val(FrmMAIN.TextBox21.Text) * MJS(3), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If

                                            If Val(AA(4)) > 0 Then
                                                ' Machine difference totals are not put in bg_cg1.
                                                ' Each one is rounded to two decimals and summed
                                                ' into cybcjs, which later yields a single summary
                                                ' row in the difference section.
                                                cybcjs += Val(FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False))
                                            End If
                                            For t = 1 To .Cols - 1
                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{JXMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{JXMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{JXGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = AA(3)
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        ' Total = quantity times the unit price, rounded to
                                                        ' two decimals.
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        If Val(AA(4)) > 0 Then
                                                            ' The difference total is shown without the
                                                            ' single-precision step the material note uses.
                                                            .Cell(j + m - 1, t).text = "补差：" & FormatNumber(Val(AA(4)) * DEXHL, 2, TriState.True, TriState.False, TriState.False)
                                                        Else
                                                            .Cell(j + m - 1, t).text = ""
                                                        End If
                                                End Select
                                            Next
                                        End If
                                    End If
                                Next
                                '-------------------------------------
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))
                                    ' Rate-based machine categories 31, 32 and 33.
                                    If DSHFL = 31 Or DSHFL = 32 Or DSHFL = 33 Then

                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If

                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            AA = CGJXCX(SZ(x * szgs)).Split("┆")
                                            ' The percentage index is category minus six: 31 reads
                                            ' A2(25), 32 reads A2(26), 33 reads A2(27).
                                            BFB = Val(A2(DSHFL - 6))

                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If

                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{JXMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{JXMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{JXGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = BFB
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * BFB / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        .Cell(j + m - 1, t).text = ""

                                                End Select
                                            Next

                                        End If
                                    End If
                                Next
                                ' In single-page layout the rows up to NumericUpDown1.Value -
                                ' CGFLROW are filled, with room kept for the difference rows still
                                ' to come. For example, with 20 - 5 = 15, HS = 8 and three bg_cg1
                                ' rows plus a positive cybcjs (bchs = 4), 15 - 8 - 4 = 3 blank
                                ' rows are inserted.
                                If FCGXT.ComboBox6.Text = "单页" Then
                                    bchs = FrmMAIN.bg_cg1.Rows - 1
                                    If cybcjs > 0 Then bchs += 1
                                    If HS < (FCGXT.NumericUpDown1.Value - CGFLROW) - bchs Then
                                        For jj = 1 To (FCGXT.NumericUpDown1.Value - CGFLROW) - HS - bchs
                                            ' Each blank row is made like a resource row, as a
                                            ' copy of the template row which moves down by one
                                            ' each time, and then has its text cleared.
                                            .InsertRow(j + m - 1 + jj, 1)
                                            .Range(j + m + jj, 0, j + m + jj, 0).SelectCells()
                                            .Selection.CopyData()
                                            .Cell((j + m - 1 + jj), 1).SetFocus()
                                            .Selection.PasteData()
                                            .Range(j + m - 1 + jj, 0, j + m - 1 + jj, .Cols - 1).ClearText()
                                        Next
                                        ' After the loop jj is one past its last value, so j + m +
                                        ' jj - 1 is the template row's final position below the
                                        ' blank rows.
                                        .Row(j + m + jj - 1).Delete()
                                    Else
                                        ' When no padding is needed, only the template row is
                                        ' removed.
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
                    pd = False  '标记
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1

                            ' The other-cost section fills the first {QTFYMC} or {QTFYMCGG} row
                            ' found in the block.
                            If .Cell(j, k).text = "{QTFYMC}" Or .Cell(j, k).text = "{QTFYMCGG}" Then
                                pd = True
                                m = 0
                                '-------------------------------------
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))
                                    ' Category 27 is rate-based, with its percentage fixed at
                                    ' A2(27).
                                    If DSHFL = 27 Then

                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * szgs + 2)) * Val(SZ(x * szgs + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If

                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            AA = CGCLCX(SZ(x * szgs)).Split("┆")
                                            BFB = Val(A2(27))

                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If
                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{QTFYMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{QTFYMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{QTFYGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = BFB
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * BFB / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        .Cell(j + m - 1, t).text = ""

                                                End Select
                                            Next

                                        End If
                                    End If
                                Next '---------------------------------------------------------
                                For x = 0 To SZ.Length / szgs - 1
                                    DSHFL = DM.gljfl(SZ(x * szgs))
                                    ' Category 50 is priced like a material and scaled by
                                    ' TextBox21 and MJS(2) in modes 1 and 2.
                                    If DSHFL = 50 Then

                                        If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                            DEXHL = (Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)))
                                        ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        End If

                                        If DEXHL <> 0 Then
                                            HS = HS + 1
                                            m = m + 1
                                            Select Case FCGXT.ComboBox7.Text
                                                Case "显示电算号"
                                                    dxh = SZ(x * szgs)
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
                                            .Cell((j + m - 1), 1).SetFocus()
                                            .Selection.PasteData()
                                            AA = CGCLCX(SZ(x * szgs)).Split("┆")

                                            If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 5 + 2)) * Val(SZ(x * 5 + 3)) * Val(FrmMAIN.TextBox21.Text) * MJS(2), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                                DEXHL = Format(CSng(FormatNumber(Val(SZ(x * 2 + 1)), LL, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            End If

                                            For t = 1 To .Cols - 1

                                                Select Case .Cell(j + m - 1, t).text
                                                    Case "{XH}"
                                                        .Cell(j + m - 1, t).text = dxh
                                                    Case "{QTFYMCGG}"
                                                        .Cell(j + m - 1, t).text = AA(0) & AA(1)
                                                    Case "{QTFYMC}"
                                                        .Cell(j + m - 1, t).text = AA(0)
                                                    Case "{QTFYGG}" '人工或材料或机械型号
                                                        .Cell(j + m - 1, t).text = AA(1)
                                                    Case "{DW}"
                                                        .Cell(j + m - 1, t).text = AA(2)
                                                    Case "{DJ}"
                                                        .Cell(j + m - 1, t).text = AA(3)
                                                    Case "{XHL}"
                                                        .Cell(j + m - 1, t).text = DEXHL
                                                    Case "{HJ}"
                                                        .Cell(j + m - 1, t).text = Format(CSng(FormatNumber(DEXHL * AA(3), 2, TriState.True, TriState.False, TriState.False)), "0.00")
                                                    Case "{BZ}" '采用每个定额的补差，定额里补差不在分开统计
                                                        .Cell(j + m - 1, t).text = ""

                                                End Select
                                            Next

                                        End If
                                    End If
                                Next
                                ' Padding is repeated here; since HS now includes this section's
                                ' rows, fewer blank rows (or none) are added.
                                If FCGXT.ComboBox6.Text = "单页" Then
                                    bchs = FrmMAIN.bg_cg1.Rows - 1
                                    If cybcjs > 0 Then bchs += 1
                                    If HS < (FCGXT.NumericUpDown1.Value - CGFLROW) - bchs Then
                                        For jj = 1 To (FCGXT.NumericUpDown1.Value - CGFLROW) - HS - bchs
                                            .InsertRow(j + m - 1 + jj, 1)
                                            .Range(j + m + jj, 0, j + m + jj, 0).SelectCells()
                                            .Selection.CopyData()
                                            .Cell((j + m - 1 + jj), 1).SetFocus()
                                            .Selection.PasteData()
                                            .Range(j + m - 1 + jj, 0, j + m - 1 + jj, .Cols - 1).ClearText()
                                        Next
                                        .Row(j + m + jj - 1).Delete()
                                    Else
                                        .Row(j + m).Delete()
                                    End If

                                Else

                                    .Row(j + m).Delete()
                                End If

                                Exit For
                                '如果人工、材料、机械是单页，而其他费用是连续多页，则计算其他
                                '费用时要用到。如：其他机械使用费是单页、其他费用是多页
                            End If
                        Next
                        If pd Then
                            Exit For
                        End If
                    Next
                    pd = False  '标记
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1

                            ' The difference section lists bg_cg1's rows, then a summary row for
                            ' the machine differences.
                            If .Cell(j, k).text = "{BCMC}" Then
                                pd = True
                                ' HS grows once per difference line.
                                '-------------------------------------------------
                                m = 0
                                ' One row per bg_cg1 data row, taking code, name, unit, price,
                                ' quantity and total from its columns 1, 2, 4, 5, 6 and 7.
                                For x = 1 To FrmMAIN.bg_cg1.Rows - 1
                                    '分过补差的要得到补差的名称单位、数量、单价然后插入行
                                    HS = HS + 1
                                    m = m + 1
                                    Select Case FCGXT.ComboBox7.Text
                                        Case "显示电算号"
                                            dxh = FrmMAIN.bg_cg1.Cell(x, 1).text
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
                                    .Cell((j + m - 1), 1).SetFocus()
                                    .Selection.PasteData()


                                    For t = 1 To .Cols - 1

                                        Select Case .Cell(j + m - 1, t).text
                                            Case "{XH}"
                                                .Cell(j + m - 1, t).text = dxh

                                            Case "{BCMC}"
                                                .Cell(j + m - 1, t).text = FrmMAIN.bg_cg1.Cell(x, 2).text
                                            Case "{DW}"
                                                .Cell(j + m - 1, t).text = FrmMAIN.bg_cg1.Cell(x, 4).text
                                            Case "{DJ}"
                                                .Cell(j + m - 1, t).text = FrmMAIN.bg_cg1.Cell(x, 5).text
                                            Case "{XHL}"
                                                .Cell(j + m - 1, t).text = FrmMAIN.bg_cg1.Cell(x, 6).text
                                            Case "{BCHJ}"
                                                .Cell(j + m - 1, t).text = FrmMAIN.bg_cg1.Cell(x, 7).text
                                        End Select
                                    Next

                                Next
                                ' The extra row is added only when machine differences were found.
                                ' Its quantity is the machine difference sum divided by the price
                                ' of the fixed code "C101", e.g. 120 / 40 gives "3.000".
                                If cybcjs > 0 Then
                                    HS = HS + 1
                                    '------------------------------以防万一把差额调整表中的差调表加只上
                                    m = m + 1
                                    .InsertRow(j + m - 1, 1)
                                    .Range(j + m, 0, j + m, 0).SelectCells()
                                    .Selection.CopyData()
                                    .Cell((j + m - 1), 1).SetFocus()
                                    .Selection.PasteData()
                                    BB = CGCLCX("C101").Split("┆")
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
                                    For t = 1 To .Cols - 1
                                        Select Case .Cell(j + m - 1, t).text
                                            Case "{XH}"
                                                .Cell(j + m - 1, t).text = dxh
                                            Case "{BCMC}"
                                                .Cell(j + m - 1, t).text = BB(0)
                                            Case "{DW}"
                                                .Cell(j + m - 1, t).text = BB(2)
                                            Case "{DJ}"
                                                .Cell(j + m - 1, t).text = BB(4)
                                            Case "{XHL}"
                                                .Cell(j + m - 1, t).text = FormatNumber(cybcjs / Val(BB(4)), 3)
                                            Case "{BCHJ}"
                                                .Cell(j + m - 1, t).text = cybcjs
                                        End Select
                                    Next
                                End If
                                ' Removes the template row below the difference rows.
                                .Row(j + m).Delete()  '删除错误的那行
                                Exit For
                            End If
                        Next
                        If pd Then
                            Exit For
                        End If
                    Next
                    '---------------------------------------------
                    For m = ksrow To .Rows - 1
                        For n = 1 To .Cols - 1
                            Select Case .Cell(m, n).text
                                Case "{GCMC}"
                                    .Cell(m, n).text = GetPValuebyCode("GCMC")
                                Case "{LSH}"
                                    .Cell(m, n).text = LSH
                                Case "{QDXH}"
                                    .Cell(m, n).text = deg1
                                Case "{QDXHLJ}"
                                    .Cell(m, n).text = deg9
                                Case "{DEK+BH}"
                                    .Cell(m, n).text = deg11
                                Case "{DEBH}"
                                    .Cell(m, n).text = deg5
                                Case "{DEMC}"
                                    .Cell(m, n).text = deg2
                                Case "{GZNR}"
                                    .Cell(m, n).text = deg7
                                Case "{DEDW0}"
                                    .Cell(m, n).text = deg6 & deg3
                                Case "{DEDW1}"
                                    .Cell(m, n).text = deg3
                                Case "{DEDW2}"
                                    .Cell(m, n).text = "元/" & deg3
                                Case "{DEDJ0}"
                                    .Cell(m, n).text = deg4 & "元/" & deg3
                                Case "{DEDJ1}"
                                    .Cell(m, n).text = deg4
                                Case "{JDXS}"
                                    .Cell(m, n).text = MJS(0)
                                Case "{ZJF}"
                                    ' A2 holds labour, material and machine totals at 0 to 2,
                                    ' {ZJGCF} at 3, base and amount pairs at 4/5, 6/7, 8/9, 10/11,
                                    ' 13/14, 15/16, 17/18 and 19/20, {CLBCHJ} at 12 and {DEHJ} at
                                    ' 21.
                                    .Cell(m, n).text = Format(Val(Val(A2(4)) + Val(A2(5))), "0.00")
                                Case "{ZJGCF}"
                                    .Cell(m, n).text = Format(Val(A2(3)), "0.00")
                                Case "{RGFHJ}"
                                    .Cell(m, n).text = Format(Val(A2(0)), "0.00")
                                Case "{CLFHJ}"
                                    .Cell(m, n).text = Format(Val(A2(1)), "0.00")
                                Case "{JXFHJ}"
                                    .Cell(m, n).text = Format(Val(A2(2)), "0.00")
                                Case "{QTZJFFL}"  '指定的费用分类计算费用(主材费、建筑安装)
                                    ' Modes 1 and 2 print the stored rate from A1, while modes 3
                                    ' and 4 derive it as amount / base * 100 with fxsw decimals.
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(0) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(5) / A2(4) * 100, fxsw) & "%"
                                    End If
                                Case "{QTZJFJS}"
                                    .Cell(m, n).text = Format(Val(A2(4)), "0.00")
                                Case "{QTZJF}"
                                    .Cell(m, n).text = Format(Val(A2(5)), "0.00")

                                Case "{XCJFFL}"  '指定的费用分类计算费用(主材费、建筑安装)
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(1) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(7) / A2(6) * 100, fxsw) & "%"
                                    End If
                                Case "{XCJFJS}"
                                    .Cell(m, n).text = Format(Val(A2(6)), "0.00")
                                Case "{XCJF}"
                                    .Cell(m, n).text = Format(Val(A2(7)), "0.00")

                                Case "{JJFL}"  '指定的费用分类计算费用(主材费、建筑安装)
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(2) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(9) / A2(8) * 100, fxsw) & "%"
                                    End If
                                Case "{JJFJS}"
                                    .Cell(m, n).text = Format(Val(A2(8)), "0.00")
                                Case "{JJFHJ}"
                                    .Cell(m, n).text = Format(Val(A2(9)), "0.00")

                                Case "{LRFL}"  '指定的费用分类计算费用(主材费、建筑安装)
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(3) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(11) / A2(10) * 100, fxsw) & "%"
                                    End If
                                Case "{LRJS}"
                                    .Cell(m, n).text = Format(Val(A2(10)), "0.00")
                                Case "{JLHJ}"
                                    .Cell(m, n).text = Format(Val(A2(11)), "0.00")
                                Case "{CLBCHJ}" '材料补差合计
                                    .Cell(m, n).text = Format(Val(A2(12)), "0.00")


                                Case "{SJFL}"  '指定的费用分类计算费用(主材费、建筑安装)
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(4) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(14) / A2(13) * 100, fxsw) & "%"
                                    End If
                                Case "{SJJS}"
                                    .Cell(m, n).text = Format(Val(A2(13)), "0.00")
                                Case "{SJHJ}"
                                    .Cell(m, n).text = Format(Val(A2(14)), "0.00")
                                Case "{ZDYFLMC1}" '自定义费率名称
                                    .Cell(m, n).text = FFLK.TextBox4.Text
                                Case "{ZDYFL1}" '自定义费率计算基础
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        ' This rate alone goes through Val, so non-numeric text
                                        ' shows as "0%".
                                        .Cell(m, n).text = Val(A1(5)) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(16) / A2(15) * 100, fxsw) & "%"
                                    End If
                                Case "{ZDYFLJS1}"
                                    .Cell(m, n).text = Format(Val(A2(15)), "0.00")
                                Case "{ZDYFLHJ1}"
                                    .Cell(m, n).text = Format(Val(A2(16)), "0.00")
                                Case "{ZDYFLMC2}" '自定义费率名称
                                    .Cell(m, n).text = FFLK.TextBox3.Text
                                Case "{ZDYFL2}" '自定义费率计算基础
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(6) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(18) / A2(17) * 100, fxsw) & "%"
                                    End If
                                Case "{ZDYFLJS2}"
                                    .Cell(m, n).text = Format(Val(A2(17)), "0.00")
                                Case "{ZDYFLHJ2}"
                                    .Cell(m, n).text = Format(Val(A2(18)), "0.00")
                                Case "{ZDYFLMC3}" '自定义费率名称
                                    .Cell(m, n).text = FFLK.TextBox11.Text
                                Case "{ZDYFL3}" '自定义费率计算基础
                                    If CGSCDELX = 1 Or CGSCDELX = 2 Then
                                        .Cell(m, n).text = A1(7) & "%"
                                    ElseIf CGSCDELX = 3 Or CGSCDELX = 4 Then
                                        .Cell(m, n).text = FormatNumber(A2(20) / A2(19) * 100, fxsw) & "%"
                                    End If
                                Case "{ZDYFLJS3}"
                                    .Cell(m, n).text = Format(Val(A2(19)), "0.00")
                                Case "{ZDYFLHJ3}"
                                    .Cell(m, n).text = Format(Val(A2(20)), "0.00")
                                Case "{DEHJ}"
                                    .Cell(m, n).text = Format(Val(A2(21)), "0.00")
                                ' Project-level values D1 to D4 are fetched by code through
                                ' GetPValuebyCode.
                                Case "{D1}"
                                    .Cell(m, n).text = GetPValuebyCode("D1")
                                Case "{D2}"
                                    .Cell(m, n).text = GetPValuebyCode("D2")
                                Case "{D3}"
                                    .Cell(m, n).text = GetPValuebyCode("D3")
                                Case "{D4}"
                                    .Cell(m, n).text = GetPValuebyCode("D4")
                            End Select
                        Next
                    Next
                    '-----------------------------
                    .AutoRedraw = True

                End With
            End If

        Next i

        ' After all items, every cell of the report grid is rewritten through CGXTR, header row
        ' and column 0 excepted.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).text = CGXTR(FCGXT.Grid1.Cell(m, n).text)
            Next
        Next

        With FCGSC
            ' Scrolls to the top and sets each column's width from the template grid.
            .TopRow = 1
            For i = 1 To .Cols - 1
                .Column(i).Width = FCGXT.Grid3.Column(i).Width
            Next

            .Refresh()
            .Visible = True
        End With
        FrmMAIN.ToolStripProgressBar1.Visible = False
        ' Elapsed whole seconds for the status message.
        TT = Microsoft.VisualBasic.DateAndTime.Timer - TT
        FrmMAIN.ToolStripStatusLabel5.Text = "成果输出完毕,耗时：" & TT & "秒"


    End Sub

End Class

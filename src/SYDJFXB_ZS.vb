''' <summary>
''' Turns qualifying rows of a source grid into unit-price analysis sheets appended one below
''' another in FCGXT.Grid1. For each such row, ZDY loads the row's comma lists b, c, d and h and its
''' header texts deg1 to deg13 into variables. It then pastes a fresh template block from
''' FCGXT.Grid3 and grows each resource section by inserting rows above a prototype row. Header
''' placeholders are filled from those values, and page counts, widths and page labels follow once
''' all sheets exist. FrmMAIN.bg_cg1 is filled by the material pass and read back by the later
''' price-difference pass of the same sheet.
''' </summary>
Public Class SYDJFXB_ZS
    Dim Mog As New Dog
    ''' <summary>
    ''' These counters are Short, which limits row and column indexes to 32767.
    ''' </summary>
    Dim ik, jj, i, j, k, l, m, n As Short
    ''' <summary>
    ''' Holds the Timer reading taken at the start of ZDY and, at the end, the elapsed time. As a
    ''' Long it keeps only whole seconds, so a run under half a second is reported as 0.
    ''' </summary>
    Dim TT As Long
    Dim d1, d2, d3, KZJGCF As Double
    ''' <summary>
    ''' Sets the decimal places of the rates ZDY works out from h when a row has no stored rate
    ''' list. Example: 7 ÷ 300 × 100 is shown as 2.33 with the value 2 that ZDY sets.
    ''' </summary>
    Dim fxsw As Integer
    Dim xhl, gxhl As Double
    Dim hc As Double = 0
    ''' <summary>
    ''' Holds the number DM.gljfl returns for the resource code being placed. Each section pass
    ''' compares it against its own fixed set of numbers, so a code whose number is in no set
    ''' appears in no section of the sheet.
    ''' </summary>
    Dim DSHFL As Integer
    ''' <summary>
    ''' AA receives the ┆-separated fields of the resource being written to a row. BB receives those
    ''' of a mix component or of the C0101 entry. Both are replaced on each lookup and never
    ''' cleared, so a lookup that throws leaves the previous resource's fields in place for the
    ''' placeholders that follow.
    ''' </summary>
    Dim AA(), BB() As String   '用来存放分拆的资源
    Dim BFB As Double = 1
    ''' <summary>
    ''' HS is reset to 0 for each source row and advanced once for every row inserted in any
    ''' section. It therefore numbers rows across the whole sheet and also feeds the single-page
    ''' padding count. CGBGROW is only reset to 0 within ZDY.
    ''' </summary>
    Dim CGBGROW, HS As Short
    ''' <summary>
    ''' Holds column 23 of the current row in cases 1 and 2 only. Cases 3 and 4 leave it unchanged,
    ''' so the material pass's test on its value then sees whatever an earlier case-1 or case-2 row
    ''' left in it.
    ''' </summary>
    Dim DEG As String
    ''' <summary>
    ''' Set to True only when the current source row passes its case's test. It is reset to False at
    ''' the top of every row, so a row that matches nothing adds no sheet and does not advance LSH.
    ''' </summary>
    Dim yn As Boolean = False
    ''' <summary>
    ''' Header texts for the current sheet, read by the placeholder pass near the end of each sheet.
    ''' Each case assigns a different subset. deg12 is set only outside the DFA branch, so any field
    ''' a case skips shows the value an earlier row left.
    ''' </summary>
    Dim deg1, deg2, deg3, deg4, deg5, deg6, deg7, deg8, deg9, deg10, deg11, deg12, deg13 As String
    ''' <summary>
    ''' Divisor applied to most quantities and amounts on a sheet. It is recomputed for every source
    ''' row from CheckBox1 and deg6 before yn is checked, so it always belongs to the row just
    ''' loaded.
    ''' </summary>
    Dim jbdw As Double
    ''' <summary>
    ''' Index text written into {XH} for the row being filled. Every section pass and the
    ''' price-difference pass recompute it just before inserting a row.
    ''' </summary>
    Dim dxh As String
    ''' <summary>
    ''' Running total of machinery price differences for the current sheet, filled by the first
    ''' machinery pass. When it is positive, it adds one to bchs for padding and one extra row at
    ''' the end of the {BCMC} section.
    ''' </summary>
    Dim cybcjs As Double
    ''' <summary>
    ''' Number of price-difference rows the {BCMC} section will hold. It is counted before that
    ''' section is built, so single-page padding can leave room for those rows.
    ''' </summary>
    Dim bchs As Double
    ''' <summary>
    ''' Sequence number for price-difference rows written to bg_cg1. It is reset to 0 for each
    ''' sheet, so in the two index modes those rows read (1), (2) and so on within one sheet.
    ''' </summary>
    Dim bm As Short
    ''' <summary>
    ''' Index text for a bg_cg1 row, stored in that grid's column 1. When ComboBox7 is set to show
    ''' codes, the {BCMC} pass copies it back into {XH}.
    ''' </summary>
    Dim adsh As String = ""
    ''' <summary>
    ''' Quantity of the resource being placed, read from c. Cases 1 and 2 use it as read, and cases
    ''' 3 and 4 round it to three decimals first. Most rows divide it by jbdw before showing it.
    ''' </summary>
    Dim DEXHL As Double
    ''' <summary>
    ''' Inside ZDY the parameter named ksrow hides this field. Every assignment to ksrow there goes
    ''' to the caller's variable, and this field is left untouched.
    ''' </summary>
    Dim ksrow0, ksrow As Short
    ''' <summary>
    ''' Loop counter used first to search the rows of FHNTK.BG_HNT, then reused to walk the rr
    ''' triples of the mix that was found.
    ''' </summary>
    Dim KK As Short
    ''' <summary>
    ''' Reset to 0 at the start of every ZDY call, so sheet numbering restarts with 1 for each run
    ''' instead of continuing from an earlier output.
    ''' </summary>
    Dim LSH As Double = 0
    ''' <summary>
    ''' Set when a section's prototype row has been found and expanded. The outer row scan tests it
    ''' after each row and stops once the section is done. Each pass resets it before scanning.
    ''' </summary>
    Dim pd As Boolean = False
    ''' <summary>
    ''' szgs is the number of fields per resource in c, set by the case that loaded the row. ZDY
    ''' declares its own zxh inside the row loop, which hides this field. cf only counts the two
    ''' paste repetitions after each copy.
    ''' </summary>
    Dim zxh, szgs, cf As Short
    ''' <summary>
    ''' These rates are fields and keep their values from one sheet to the next.
    ''' </summary>
    Dim f_csf, f_jjf, f_lr, f_sj As Double
    ''' <summary>
    ''' Set only by case 1, in either branch, to the tree node of the current quota row. Its key
    ''' gives the sibling suffix, and its parent gives the item row whose texts head the sheet.
    ''' </summary>
    Dim objNode As Node  '辅助对象，可代表任何节点
    ''' <summary>
    ''' Holds the column-15 tag of a row whose type is 引用单价. The DFA branch compares every row's
    ''' column-2 tag with it. The non-DFA branch reads the tag again in its own comparison.
    ''' </summary>
    Dim xx As Short
    Dim Rtn As Long
    Dim sk As String = ""
    ''' <summary>
    ''' Price used for rows of classes 21 to 23 in place of the looked-up price AA(3). It is read
    ''' from the item's h list for each resource.
    ''' </summary>
    Dim DJ_yhq As Double
    ''' <summary>
    ''' Price used for rows of classes 31 to 33 in place of the looked-up price AA(3). It is read
    ''' from the item's h list for each resource.
    ''' </summary>
    Dim DJ_yhh As Double

    ''' <summary>
    ''' Builds one unit-price analysis sheet per qualifying source row, from ksrow to CGLASTROW.
    ''' Each sheet is a copy of the template wjm.flx appended to FCGXT.Grid1, with its placeholders
    ''' filled in. The For bounds are read once at the start, so reassigning ksrow inside the loop
    ''' does not change which rows are visited.
    ''' </summary>
    Public Sub ZDY(ByRef wjm As String, ByRef ksrow As Short)
        ' Any statement that throws is skipped and the next one runs. A missing list element or a
        ' bad conversion therefore leaves the target cell with its placeholder text or an old
        ' value, and no error is raised.
        On Error Resume Next
        ' Set on every call, so the two-decimal rate format does not depend on any value the field
        ' held before.
        fxsw = 2
        ' sw is the number of decimals kept when quantities are read in cases 3 and 4. Example:
        ' 1.23456 is kept as 1.235.
        Dim sw As Integer = 3
        ' z is the decimal count for amounts: 2 for totals, 4 per unit. ks is the first
        ' placeholder column of the prototype being expanded, and s is a column counter for
        ' copying text.
        Dim z, ks, s As Short
        ' y starts False on every call, and the row loop never resets it. Exclusion is decided
        ' only by the column-42 checks, which run only while CheckBox2 is checked. With CheckBox2
        ' clear, y stays False and no row is excluded.
        Dim y As Boolean = False
        ' The template file StartupPath\FLEXGRID\ plus wjm plus .flx is opened into Grid3, which
        ' stays the copy source for every sheet, and into Grid1, which becomes the output.
        FCGXT.Grid3.OpenFile(System.Windows.Forms.Application.StartupPath & "\FLEXGRID\" & wjm & ".flx")
        FCGXT.Grid1.OpenFile(System.Windows.Forms.Application.StartupPath & "\FLEXGRID\" & wjm & ".flx")
        TT = DateAndTime.Timer
        CGXT.Grid1.AutoRedraw = False
        With FCGXT.Grid1
            LSH = 0
            Dim jsrow As Short = 0
            ' Grid1 is opened from the same template again and then cut back to one row. The
            ' output keeps the template's header row and settings but none of its body rows.
            .OpenFile(System.Windows.Forms.Application.StartupPath & "\FLEXGRID\" & wjm & ".flx")
            ' Redraw and visibility stay off while rows are inserted. Both are restored only after
            ' every sheet and page label has been built.
            .AutoRedraw = False
            .Visible = False
            .Rows = 1
            ' The column count is matched to the template, so pasted blocks, column indexes in
            ' placeholders and the column widths copied at the end line up column for column.
            .Cols = FCGXT.Grid3.Cols
            CGBGROW = 0
            FrmMAIN.ToolStripProgressBar1.Visible = True
            For ik = ksrow To CGLASTROW
                ' Int truncates the percentage. Example: ik = 50 and CGLASTROW = 200 give 25. When
                ' ksrow is above 1, the bar starts above 0.
                FrmMAIN.ToolStripProgressBar1.Value = Int(ik / CGLASTROW * 100)
                ' These arrays and strings are declared inside the loop with no initializer, so VB
                ' keeps their values from the previous row. A row that does not assign b, c, d, h,
                ' rr, ss or s1 reuses what the previous item left in them.
                Dim ss, s1, s2, s3 As String
                Dim b(), c(), d(), h(), rr() As String
                Dim zxh As Short
                ' HS and yn are per-row state. HS restarts the sheet's running row number, and yn
                ' must be set again by this row's own case before a sheet is built.
                HS = 0
                yn = False
                ' Only the exact text YES, after trimming, takes the first branch. Any other value
                ' takes the Else branch, which repeats the four cases and also fills deg12 and, in
                ' case 3, deg13.
                If DFA.Trim = "YES" Then
                    ' Cases 1 and 3 read FXMQD.GridM with the m_Root tree, and cases 2 and 4 read
                    ' FJCDJ.GridM, case 4 with m_Tree2. Any other CGSCDELX leaves yn False, so no
                    ' row produces a sheet.
                    Select Case CGSCDELX
                        Case 1
                            With FXMQD.GridM
                                ' DEG also forms deg11 and is passed to DEMC to decide whether the
                                ' row qualifies.
                                DEG = .Cell(ik, 23).Text
                                If FCGXT.CheckBox2.Checked Then
                                    ' Tree node absolute indexes are one more than grid rows.
                                    ' FindNode(ik + 1) finds row ik, and AbsIndex − 1 turns a node
                                    ' back into its row.
                                    Dim nod1 As Node = m_Root.FindNode(ik + 1).Parent
                                    ' Column 42 of the parent row decides whether the item is
                                    ' excluded: empty sets y, "1" clears it. Any other text leaves
                                    ' y as it was, and y lives outside the row loop, so it carries
                                    ' over to later rows.
                                    If FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "" Then
                                        y = True
                                    ElseIf FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "1" Then
                                        y = False
                                    End If
                                End If

                                ' In case 1 only quota rows produce a sheet, and only while y is
                                ' not set.
                                If DEMC(DEG) And Not y Then
                                    yn = True
                                    ' In case 1 the resource list c comes from column 41, while
                                    ' every other case reads c from column 31. b, h and d come
                                    ' from columns 26, 27 and 25.
                                    b = Split(.Cell(ik, 26).Text, ",")
                                    c = Split(.Cell(ik, 41).Text, ",")
                                    h = Split(.Cell(ik, 27).Text, ",")
                                    d = Split(.Cell(ik, 25).Text, ",")
                                    ' objNode is the quota row's own node. Its parent is the list
                                    ' item the quota belongs to, and that item's row supplies the
                                    ' texts that head the sheet.
                                    objNode = m_Root.FindNode(ik + 1)
                                    ' Items whose parent has several children get a suffix made
                                    ' from the node key with N replaced by @. This keeps sibling
                                    ' sheets apart.
                                    If objNode.Parent.ChildrenCount > 1 Then
                                        ' Example: a node key of "N12" gives ss = "@12".
                                        ss = Replace(objNode.Key, "N", "@")
                                    Else
                                        ss = ""
                                    End If
                                    ' deg1 and deg8 come from columns 3 and 5 of the parent item
                                    ' row, not the quota row, with the suffix appended. Example:
                                    ' parent column 3 = "5" and ss = "@12" give "5@12".
                                    deg1 = .Cell(objNode.Parent.AbsIndex - 1, 3).Text & ss
                                    deg8 = .Cell(objNode.Parent.AbsIndex - 1, 5).Text & ss
                                    Dim ff() As String = .Cell(objNode.Parent.AbsIndex - 1, 40).Text.Split("┆")
                                    ' deg9 is assigned only when the cell contains a separator.
                                    ' Otherwise it stays empty.
                                    deg9 = ""
                                    If ff.Length - 1 > 0 Then
                                        ' CInt rounds to even, so the group count follows
                                        ' ff.Length / 3. A length of 6 gives k = 0 to 1. A length
                                        ' of 5 rounds 0.67 up to 1 and reads ff(4). A length of 4
                                        ' rounds 0.33 down and reads only ff(1). Example:
                                        ' "A┆B┆C┆D┆E┆F" gives deg9 = "B" & ss & "、E" & ss.
                                        For k = 0 To CInt(ff.Length / 3 - 1)
                                            If k = 0 Then
                                                deg9 = ff(k * 3 + 1) & ss
                                            Else
                                                deg9 = deg9 & "、" & ff(k * 3 + 1) & ss
                                            End If
                                        Next
                                    End If
                                    ' deg2 to deg7 come from the quota row itself: columns 6, 10,
                                    ' 15, 5, 28 and 30.
                                    deg2 = .Cell(ik, 6).Text
                                    deg3 = .Cell(ik, 10).Text
                                    deg4 = .Cell(ik, 15).Text
                                    deg5 = .Cell(ik, 5).Text
                                    deg6 = .Cell(ik, 28).Text
                                    deg7 = .Cell(ik, 30).Text
                                    ' Example: DEG = "X" and column 5 = "1-2" give deg11 = "X1-2".
                                    deg11 = DEG & deg5
                                    ' szgs is the number of fields per resource in c: 3 in cases 1
                                    ' and 2, 2 in cases 3 and 4. Example: "A,1.5,x,B,2,y" with a
                                    ' stride of 3 holds two resources.
                                    szgs = 3
                                    ' The tag is converted implicitly to Short. If that conversion
                                    ' fails, the assignment is skipped and zxh keeps the value
                                    ' from an earlier row.
                                    zxh = .Cell(ik, 43).Tag
                                End If
                            End With
                        ' Case 2 has no exclusion check and no tree lookup. Every text comes from
                        ' the quota row itself, and deg8 repeats column 5, the same value as deg5.
                        Case 2
                            With FJCDJ.GridM
                                DEG = .Cell(ik, 23).Text
                                If DEMC(DEG) Then
                                    yn = True
                                    b = Split(.Cell(ik, 26).Text, ",")
                                    c = Split(.Cell(ik, 31).Text, ",")
                                    h = Split(.Cell(ik, 27).Text, ",")
                                    d = Split(.Cell(ik, 25).Text, ",")
                                    deg1 = .Cell(ik, 3).Text
                                    deg2 = .Cell(ik, 6).Text
                                    deg3 = .Cell(ik, 10).Text
                                    deg4 = .Cell(ik, 15).Text
                                    deg5 = .Cell(ik, 5).Text
                                    deg6 = .Cell(ik, 28).Text
                                    deg7 = .Cell(ik, 30).Text
                                    deg8 = .Cell(ik, 5).Text
                                    deg11 = DEG & deg5
                                End If
                                ' Unlike case 1, szgs is set here whether or not the row
                                ' qualifies.
                                szgs = 3
                            End With
                        Case 3
                            With FXMQD.GridM
                                ' In case 3 the exclusion check reads column 42 of the row's own
                                ' node. AbsIndex − 1 of FindNode(ik + 1) is ik itself, so a list
                                ' row decides its own exclusion. The check runs only on rows that
                                ' are not quota rows.
                                If FCGXT.CheckBox2.Checked And Not DEMC(.Cell(ik, 23).Text) Then
                                    Dim nod1 As Node = m_Root.FindNode(ik + 1)
                                    If FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "" Then
                                        y = True
                                    ElseIf FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "1" Then
                                        y = False
                                    End If
                                End If
                                ' A list row qualifies when it is not a quota row, its column 12
                                ' is filled, and the next row is a quota row.
                                If Not DEMC(.Cell(ik, 23).Text) And Not .Cell(ik, 12).Text = "" And DEMC(.Cell(ik + 1, 23).Text) And Not y Then
                                    yn = True
                                    ' nbb is the list row's node, and the first child below it
                                    ' supplies the b list.
                                    Dim nbb As Node = m_Root.FindNode(ik + 1)
                                    ' Nodes(1) is the first child, so b is read from the first
                                    ' quota row under the item.
                                    b = Split(.Cell(nbb.Nodes(1).AbsIndex - 1, 26).Text, ",")
                                    ' c and h come from the list row. d comes from its column 26
                                    ' when that cell is filled, and otherwise the rates are worked
                                    ' out from h below.
                                    c = Split(.Cell(ik, 31).Text, ",")
                                    h = Split(.Cell(ik, 27).Text, ",")
                                    If .Cell(ik, 26).Text <> "" Then
                                        d = Split(.Cell(ik, 26).Text, ",")
                                    Else '前三位置，自动取费率
                                        ' ReDim gives nine slots, d(0) to d(8). The rate
                                        ' placeholders read them later: {CSFL} d(0), {JJFL} d(1),
                                        ' {LRFL} d(2), {SJFL} d(3), {ZDYFL1} to {ZDYFL3} d(4) to
                                        ' d(6), {JQYGLFFL} d(7) and {JGFFL} d(8).
                                        ReDim d(8)
                                        ' Each rate is fee ÷ base × 100, to fxsw decimals. The
                                        ' pairs are h(5)/h(4), h(7)/h(6), h(20)/h(6), h(21)/h(6),
                                        ' h(9)/h(8) and so on. Example: 10 ÷ 200 gives "5.00".
                                        d(0) = FormatNumber(h(5) / h(4) * 100, fxsw)
                                        d(1) = FormatNumber(h(7) / h(6) * 100, fxsw)
                                        d(7) = FormatNumber(h(20) / h(6) * 100, fxsw)
                                        d(8) = FormatNumber(h(21) / h(6) * 100, fxsw)
                                        d(2) = FormatNumber(h(9) / h(8) * 100, fxsw)
                                        d(3) = FormatNumber(h(12) / h(11) * 100, fxsw)
                                        d(4) = FormatNumber(h(14) / h(13) * 100, fxsw)
                                        d(5) = FormatNumber(h(16) / h(15) * 100, fxsw)
                                        d(6) = FormatNumber(h(18) / h(17) * 100, fxsw)
                                    End If
                                    ' deg1 and deg9 both take column 3, and deg8 takes column 5 of
                                    ' the list row, so {QDXH} and {QDXHLJ} show the same text
                                    ' here.
                                    deg1 = .Cell(ik, 3).Text
                                    deg8 = .Cell(ik, 5).Text
                                    deg9 = .Cell(ik, 3).Text

                                    ' Only the first line of the name cell is used.
                                    Dim ll() As String = .Cell(ik, 6).Text.Split(vbLf)
                                    deg2 = ll(0)
                                    deg3 = .Cell(ik, 10).Text
                                    deg4 = .Cell(ik, 15).Text
                                    ' deg5 and deg11 both take column 32, so {DEBH} and {DEK+BH}
                                    ' show the same code in case 3.
                                    deg5 = .Cell(ik, 32).Text
                                    deg7 = .Cell(ik, 30).Text
                                    deg11 = .Cell(ik, 32).Text
                                    ' deg4 is converted implicitly, and Math.Round rounds halves
                                    ' to even. Example: h(19) = 1250 and deg4 = "12.5" give 100,
                                    ' while a quotient of 2.5 gives 2. An empty deg4 throws, so
                                    ' deg6 keeps its old value.
                                    deg6 = Math.Round(Val(h(19)) / deg4)
                                ' The tag in column 15 is matched against the column-2 tag of
                                ' every row. There is no early exit, so the last match supplies c,
                                ' h, d and b. Texts still come from row ik.
                                ElseIf .Cell(ik, 23).Text = "引用单价" And Not y Then  '如果是引用单价，就寻找是否有定额
                                    ' xx is a Short, so the tag is converted. A tag that cannot
                                    ' convert leaves xx at its earlier value, and the comparisons
                                    ' below then use that value.
                                    xx = .Cell(ik, 15).Tag
                                    ' Every row from 1 to Rows − 1 is compared, including row ik
                                    ' itself.
                                    For jj = 1 To .Rows - 1
                                        If .Cell(jj, 2).Tag = xx Then
                                            yn = True
                                            ' As for list rows, b comes from the first child of
                                            ' the matched row. c, h and d come from the matched
                                            ' row jj.
                                            Dim nbb As Node = m_Root.FindNode(jj + 1)
                                            b = Split(.Cell(nbb.Nodes(1).AbsIndex - 1, 26).Text, ",")
                                            c = Split(.Cell(jj, 31).Text, ",")
                                            h = Split(.Cell(jj, 27).Text, ",")
                                            If .Cell(jj, 26).Text <> "" Then
                                                d = Split(.Cell(jj, 26).Text, ",")
                                            Else '前三位置，自动取费率
                                                ReDim d(8)
                                                d(0) = FormatNumber(h(5) / h(4) * 100, fxsw)
                                                d(1) = FormatNumber(h(7) / h(6) * 100, fxsw)
                                                d(7) = FormatNumber(h(20) / h(6) * 100, fxsw)
                                                d(8) = FormatNumber(h(21) / h(6) * 100, fxsw)
                                                d(2) = FormatNumber(h(9) / h(8) * 100, fxsw)
                                                d(3) = FormatNumber(h(12) / h(11) * 100, fxsw)
                                                d(4) = FormatNumber(h(14) / h(13) * 100, fxsw)
                                                d(5) = FormatNumber(h(16) / h(15) * 100, fxsw)
                                                d(6) = FormatNumber(h(18) / h(17) * 100, fxsw)
                                            End If
                                            deg1 = .Cell(ik, 3).Text
                                            deg8 = .Cell(ik, 5).Text
                                            deg9 = .Cell(ik, 3).Text

                                            Dim llr() As String = .Cell(ik, 6).Text.Split(vbLf)
                                            deg2 = llr(0)
                                            deg3 = .Cell(ik, 10).Text
                                            deg4 = .Cell(ik, 15).Text
                                            ' deg5, deg7 and deg11 describe the matched row jj,
                                            ' while deg2, deg3 and deg4 describe the referencing
                                            ' row ik.
                                            deg5 = .Cell(jj, 32).Text
                                            deg7 = .Cell(jj, 30).Text
                                            deg11 = .Cell(jj, 32).Text
                                            ' deg4 is the referencing row's column 15, so the
                                            ' quantity divides the matched row's h(19) by the
                                            ' price on row ik.
                                            deg6 = Math.Round(Val(h(19)) / deg4)
                                        End If
                                    Next
                                End If
                                szgs = 2
                            End With
                        Case 4
                            With FJCDJ.GridM
                                ' Case 4 takes its node from m_Tree2. A row qualifies only at tree
                                ' level 1, with column 6 filled and at least one child.
                                Dim nod2 As Node = m_Tree2.FindNode(ik + 1)
                                If nod2.Level = 1 And Not .Cell(ik, 6).Text = "" And nod2.ChildrenCount > 0 Then
                                    yn = True
                                    b = Split(.Cell(ik, 26).Text, ",")
                                    c = Split(.Cell(ik, 31).Text, ",")
                                    h = Split(.Cell(ik, 27).Text, ",")
                                    d = Split(.Cell(ik, 25).Text, ",")
                                    ' Example: column 3 = "1" and column 32 = "A-1" give
                                    ' "1-(A-1)".
                                    deg1 = .Cell(ik, 3).Text & "-(" & .Cell(ik, 32).Text & ")"
                                    deg2 = .Cell(ik, 6).Text
                                    deg3 = .Cell(ik, 10).Text
                                    deg4 = .Cell(ik, 15).Text
                                    ' Case 4 sets no deg8, deg9 or deg11, so {QDBM}, {QDXHLJ} and
                                    ' {DEK+BH} show whatever an earlier row left in them.
                                    deg5 = .Cell(ik, 32).Text
                                    deg7 = .Cell(ik, 30).Text
                                    deg6 = Math.Round(Val(h(19)) / deg4)
                                End If
                                szgs = 2
                            End With
                    End Select
                Else
                    If CGSCDELX = 1 Then   '在非定额系数法中，根据选择的输出类型，转换制定的数组字段
                        With FXMQD.GridM
                            ' Besides the steps of the DFA case 1, this path also fills deg12 from
                            ' the parent item row. It does not set zxh.
                            DEG = .Cell(ik, 23).Text
                            If FCGXT.CheckBox2.Checked Then

                                ' nod1 is the parent item. It is still looked up for 义乌, but only
                                ' the other regions read it.
                                Dim nod1 As Node = m_Root.FindNode(ik + 1).Parent
                                ' For 义乌 the row's own column 42 is checked, not the parent's.
                                If RJDQ = "义乌" Then
                                    If .Cell(ik, 42).Text = "" Then
                                        y = True
                                    ElseIf .Cell(ik, 42).Text = "1" Then
                                        y = False
                                    End If
                                Else
                                    If FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "" Then
                                        y = True
                                    ElseIf FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "1" Then
                                        y = False
                                    End If
                                End If
                            End If
                            If DEMC(DEG) And Not y Then
                                yn = True
                                b = Split(.Cell(ik, 26).Text, ",")
                                c = Split(.Cell(ik, 41).Text, ",")
                                h = Split(.Cell(ik, 27).Text, ",")
                                d = Split(.Cell(ik, 25).Text, ",")
                                objNode = m_Root.FindNode(ik + 1)
                                If objNode.Parent.ChildrenCount > 1 Then
                                    ss = Replace(objNode.Key, "N", "@")
                                Else
                                    ss = ""
                                End If
                                deg1 = .Cell(objNode.Parent.AbsIndex - 1, 3).Text & ss
                                deg8 = .Cell(objNode.Parent.AbsIndex - 1, 5).Text & ss
                                ' Example: parent columns 6 and 7 = "Pipe" and "DN100" give deg12
                                ' = "PipeDN100", with no separator.
                                deg12 = .Cell(objNode.Parent.AbsIndex - 1, 6).Text & .Cell(objNode.Parent.AbsIndex - 1, 7).Text
                                Dim ff() As String = .Cell(objNode.Parent.AbsIndex - 1, 40).Text.Split("┆")
                                deg9 = ""
                                If ff.Length - 1 > 0 Then
                                    For k = 0 To CInt(ff.Length / 3 - 1)
                                        If k = 0 Then
                                            deg9 = ff(k * 3 + 1) & ss
                                        Else
                                            deg9 = deg9 & "、" & ff(k * 3 + 1) & ss
                                        End If
                                    Next
                                End If
                                deg2 = .Cell(ik, 6).Text
                                deg3 = .Cell(ik, 10).Text
                                deg4 = .Cell(ik, 15).Text
                                deg5 = .Cell(ik, 5).Text
                                deg6 = .Cell(ik, 28).Text
                                deg7 = .Cell(ik, 30).Text
                                deg11 = DEG & deg5
                            End If
                        End With
                        ' As in case 2, szgs is set after the With block whether or not the row
                        ' qualified.
                        szgs = 3
                    ElseIf CGSCDELX = 2 Then
                        With FJCDJ.GridM
                            DEG = .Cell(ik, 23).Text
                            If DEMC(DEG) Then
                                yn = True
                                b = Split(.Cell(ik, 26).Text, ",")
                                c = Split(.Cell(ik, 31).Text, ",")
                                h = Split(.Cell(ik, 27).Text, ",")
                                d = Split(.Cell(ik, 25).Text, ",")
                                deg1 = .Cell(ik, 3).Text
                                deg2 = .Cell(ik, 6).Text
                                deg3 = .Cell(ik, 10).Text
                                deg4 = .Cell(ik, 15).Text
                                deg5 = .Cell(ik, 5).Text
                                deg6 = .Cell(ik, 28).Text
                                deg7 = .Cell(ik, 30).Text
                                deg8 = .Cell(ik, 5).Text
                                deg11 = DEG & deg5
                                ' deg12 is built from columns 6 and 7 of the quota row's parent in
                                ' m_Tree2.
                                Dim nod2 As Node = m_Tree2.FindNode(ik + 1).Parent
                                deg12 = .Cell(nod2.AbsIndex - 1, 6).Text & .Cell(nod2.AbsIndex - 1, 7).Text
                            End If
                        End With
                        szgs = 3
                    ElseIf CGSCDELX = 3 Then
                        With FXMQD.GridM
                            If FCGXT.CheckBox2.Checked And Not DEMC(.Cell(ik, 23).Text) Then

                                ' As in the DFA case 3, the node found is the row's own, so column
                                ' 42 of row ik decides the exclusion.
                                Dim nod1 As Node = m_Root.FindNode(ik + 1)
                                If FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "" Then
                                    y = True
                                ElseIf FXMQD.GridM.Cell(nod1.AbsIndex - 1, 42).Text = "1" Then
                                    y = False
                                End If
                            End If
                            If Not DEMC(.Cell(ik, 23).Text) And Not .Cell(ik, 12).Text = "" And DEMC(.Cell(ik + 1, 23).Text) And Not y Then
                                yn = True
                                ' b is read from row ik + 1, which the condition above requires to
                                ' be a quota row, instead of from the first child node as in the
                                ' DFA branch.
                                b = Split(.Cell(ik + 1, 26).Text, ",")
                                c = Split(.Cell(ik, 31).Text, ",")
                                h = Split(.Cell(ik, 27).Text, ",")
                                If .Cell(ik, 26).Text <> "" Then
                                    d = Split(.Cell(ik, 26).Text, ",")
                                Else '前三位置，自动取费率
                                    ReDim d(8)
                                    d(0) = FormatNumber(h(5) / h(4) * 100, fxsw)
                                    d(1) = FormatNumber(h(7) / h(6) * 100, fxsw)
                                    d(7) = FormatNumber(h(20) / h(6) * 100, fxsw)
                                    d(8) = FormatNumber(h(21) / h(6) * 100, fxsw)
                                    d(2) = FormatNumber(h(9) / h(8) * 100, fxsw)
                                    d(3) = FormatNumber(h(12) / h(11) * 100, fxsw)
                                    d(4) = FormatNumber(h(14) / h(13) * 100, fxsw)
                                    d(5) = FormatNumber(h(16) / h(15) * 100, fxsw)
                                    d(6) = FormatNumber(h(18) / h(17) * 100, fxsw)
                                End If
                                ' With CheckBox4 only the second field of the first group is used.
                                ' Otherwise all groups are joined: "A┆B┆C┆D┆E┆F" gives deg1 "A、D",
                                ' deg9 "B、E" and deg8 "C、F".
                                If FCGXT.CheckBox4.Checked Then

                                    ' With CheckBox4, deg9 is the second ┆ field of column 40. It
                                    ' is set only when the cell holds a separator, and otherwise
                                    ' keeps its earlier value.
                                    Dim sl() As String = .Cell(ik, 40).Text.Split("┆")
                                    If sl.Length - 1 > 0 Then deg9 = sl(1)
                                    deg1 = .Cell(ik, 3).Text
                                    deg8 = .Cell(ik, 5).Text
                                Else

                                    Dim sl() As String = .Cell(ik, 40).Text.Split("┆")
                                    ' Without a separator in column 40, deg1, deg9 and deg8 are
                                    ' not assigned at all and keep the values of an earlier row.
                                    If sl.Length - 1 > 0 Then
                                        ' Example: "A┆B┆C" holds one group and gives deg1 "A",
                                        ' deg9 "B" and deg8 "C".
                                        For k = 0 To sl.Length / 3 - 1
                                            If k = 0 Then
                                                deg1 = sl(k * 3)
                                                deg9 = sl(k * 3 + 1)
                                                deg8 = sl(k * 3 + 2)
                                            Else
                                                deg1 = deg1 & "、" & sl(k * 3)
                                                deg9 = deg9 & "、" & sl(k * 3 + 1)
                                                deg8 = deg8 & "、" & sl(k * 3 + 2)
                                            End If
                                        Next
                                    End If
                                End If
                                Dim ll() As String = .Cell(ik, 6).Text.Split(vbLf)
                                deg2 = ll(0)
                                deg3 = .Cell(ik, 10).Text
                                deg4 = .Cell(ik, 15).Text
                                deg5 = .Cell(ik, 32).Text
                                deg7 = .Cell(ik, 30).Text
                                deg11 = .Cell(ik, 32).Text
                                ' With CheckBox11 the quantity is round(h(19) ÷ h(32)). Otherwise
                                ' it comes from column 28 of the only child, or of the item row
                                ' when there are several children.
                                If FrmMAIN.CheckBox11.Checked Then
                                    deg6 = Math.Round(Val(h(19)) / Val(h(32)))
                                Else
                                    Dim nbb As Node = m_Root.FindNode(ik + 1)
                                    ' With exactly one child, the quota row is taken to be row ik
                                    ' + 1, the row the qualifying test already checked.
                                    If nbb.ChildrenCount = 1 Then

                                        deg6 = .Cell(ik + 1, 28).Text
                                    Else
                                        deg6 = .Cell(ik, 28).Text
                                    End If
                                End If
                                ' Only this branch assigns deg13. The 引用单价 branch below does not.
                                deg13 = .Cell(ik, 35).Text
                                deg12 = .Cell(ik, 6).Text & .Cell(ik, 7).Text
                            ' Here only the first tag match is used. If its column 31 is empty, no
                            ' sheet is produced.
                            ElseIf .Cell(ik, 23).Text.Trim = "引用单价" And Not y And FCGXT.CheckBox4.Checked Then
                                ' xx is stored here, but the loop below compares against the
                                ' column-15 tag directly.
                                xx = .Cell(ik, 15).Tag
                                For r As Short = 1 To .Rows - 1
                                    If .Cell(r, 2).Tag = .Cell(ik, 15).Tag Then
                                        If .Cell(r, 31).Text = "" Then
                                            yn = False
                                            Exit For
                                        Else
                                            yn = True
                                        End If
                                        ' nbb is the matched row's node, so b comes from the first
                                        ' quota row under the referenced item.
                                        Dim nbb As Node = m_Root.FindNode(r + 1)
                                        b = Split(.Cell(nbb.Nodes(1).AbsIndex - 1, 26).Text, ",")
                                        c = Split(.Cell(r, 31).Text, ",")
                                        h = Split(.Cell(r, 27).Text, ",")
                                        If .Cell(r, 26).Text <> "" Then
                                            d = Split(.Cell(r, 26).Text, ",")
                                        Else '前三位置，自动取费率
                                            ReDim d(8)
                                            d(0) = FormatNumber(h(5) / h(4) * 100, fxsw)
                                            d(1) = FormatNumber(h(7) / h(6) * 100, fxsw)
                                            d(7) = FormatNumber(h(20) / h(6) * 100, fxsw)
                                            d(8) = FormatNumber(h(21) / h(6) * 100, fxsw)
                                            d(2) = FormatNumber(h(9) / h(8) * 100, fxsw)
                                            d(3) = FormatNumber(h(12) / h(11) * 100, fxsw)
                                            d(4) = FormatNumber(h(14) / h(13) * 100, fxsw)
                                            d(5) = FormatNumber(h(16) / h(15) * 100, fxsw)
                                            d(6) = FormatNumber(h(18) / h(17) * 100, fxsw)
                                        End If

                                        ' The code texts still come from column 40 of row ik. deg9
                                        ' keeps its earlier value when that cell has no separator.
                                        Dim sl() As String = .Cell(ik, 40).Text.Split("┆")
                                        If sl.Length - 1 > 0 Then deg9 = sl(1)
                                        deg1 = .Cell(ik, 3).Text
                                        deg8 = .Cell(ik, 5).Text
                                        ' deg5, deg7 and deg11 come from the matched row r. The
                                        ' name, unit and price come from row ik.
                                        deg5 = .Cell(r, 32).Text
                                        deg7 = .Cell(r, 30).Text
                                        Dim ll() As String = .Cell(ik, 6).Text.Split(vbLf)
                                        deg2 = ll(0)
                                        deg3 = .Cell(ik, 10).Text
                                        deg4 = .Cell(ik, 15).Text
                                        deg11 = .Cell(r, 32).Text
                                        ' The quantity is the matched row's h(19) divided by the
                                        ' referencing row's column-15 price, rounded half to even.
                                        deg6 = Math.Round(Val(h(19)) / deg4)
                                        deg12 = .Cell(ik, 6).Text & .Cell(ik, 7).Text
                                        ' Exit For stops at the first match, so, unlike the DFA
                                        ' branch, a later row with the same tag is never used.
                                        Exit For
                                    End If
                                Next
                            End If

                        End With
                        szgs = 2
                    ElseIf CGSCDELX = 4 Then
                        With FJCDJ.GridM
                            Dim ND3 As Node = m_Tree2.FindNode(ik + 1)
                            ' In the non-DFA path, case 4 tests column 12 and reads b from the
                            ' next row.
                            If ND3.Level = 1 And Not .Cell(ik, 12).Text = "" And ND3.ChildrenCount > 0 Then
                                yn = True
                                ' b comes from the next row, while c, h and d are the item row's
                                ' columns 31, 27 and 25.
                                b = Split(.Cell(ik + 1, 26).Text, ",")
                                c = Split(.Cell(ik, 31).Text, ",")
                                h = Split(.Cell(ik, 27).Text, ",")
                                d = Split(.Cell(ik, 25).Text, ",")
                                deg1 = .Cell(ik, 3).Text & "-(" & .Cell(ik, 32).Text & ")"
                                deg2 = .Cell(ik, 6).Text
                                deg3 = .Cell(ik, 10).Text
                                deg4 = .Cell(ik, 15).Text
                                deg5 = .Cell(ik, 32).Text
                                deg7 = .Cell(ik, 30).Text
                                ' deg8, deg9 and deg11 are not set in this case either, so those
                                ' placeholders show values from an earlier row.
                                deg6 = Math.Round(Val(h(19)) / deg4)
                                deg12 = .Cell(ik, 6).Text & .Cell(ik, 7).Text
                            End If
                        End With
                        szgs = 2
                    End If
                End If
                ' With CheckBox1 the sheet is shown per unit. jbdw is the quantity deg6, and
                ' amounts keep 4 decimals. Example: h(0) = 5000 and deg6 = 100 show {RGFHJ} as
                ' 50.00. A zero or non-numeric deg6 makes jbdw 0, and Double division by it gives
                ' Infinity or NaN.
                If FCGXT.CheckBox1.Checked Then
                    ' deg6 is text, and Val reads its leading number. Example: "100" gives jbdw
                    ' 100, so every per-unit figure is one hundredth of the total.
                    jbdw = Val(deg6)
                    ' Per-unit amounts keep four decimals and totals keep two, through the z
                    ' argument passed to FormatNumber below.
                    z = 4
                Else
                    jbdw = 1
                    z = 2
                End If
                If yn = True Then
                    ' bg_cg1 collects this sheet's price-difference rows. Resetting it to the
                    ' header row keeps rows from reaching the next sheet.
                    FrmMAIN.bg_cg1.Rows = 1
                    ' LSH counts sheets actually produced, not source rows. It feeds [页码], {LSH}
                    ' and, after the loop, [页数].
                    cybcjs = 0 : bm = 0 : LSH = LSH + 1
                    ' The template's rows after its header are appended to the output, and the
                    ' template block is pasted at the first new row.
                    .Rows += (FCGXT.Grid3.Rows - 1)
                    ' Grid3 rows from 1 to its last row are selected and copied. SetFocus then
                    ' puts the target on column 1 of the first appended row before PasteData runs.
                    FCGXT.Grid3.Refresh()
                    FCGXT.Grid3.Range(1, 0, FCGXT.Grid3.Rows - 1, 0).SelectCells()
                    FCGXT.Grid3.Selection.CopyData()
                    .Cell(.Rows - FCGXT.Grid3.Rows + 1, 1).SetFocus()
                    .Selection.PasteData()
                    .Refresh()
                    ' ksrow becomes the last row before the new block. Example: one header row and
                    ' a 20-row template give Rows = 20 and ksrow = 0, so the block is rows 1–19.
                    ' The next sheet gives Rows = 39 and ksrow = 19. Because ksrow is ByRef, the
                    ' caller sees the last value.
                    ksrow = .Rows - FCGXT.Grid3.Rows
                    ' The first sheet has ksrow 0 and gets no page break. Every later sheet starts
                    ' a new page, and its first cell in column 0 is coloured as a marker.
                    If ksrow > 1 Then .HPageBreaks.Add(ksrow + 1) : .Cell(ksrow + 1, 0).BackColor = Color.Blue
                    ' Template row j maps to output row ksrow + j.
                    For j = 1 To FCGXT.Grid3.Rows - 1
                        ' Each appended row gets the height of the template row it came from, one
                        ' row at a time.
                        .Row(ksrow + j).Height = FCGXT.Grid3.Row(j).Height
                    Next
                    ' pd and ks are reset before each section scan, so the previous section's
                    ' result can neither end this scan early nor set its copy start column.
                    pd = False : ks = 0
                    ' The first row holding a labour placeholder is used as a prototype. Once it
                    ' is found, the outer scan stops.
                    For j = ksrow To .Rows - 1
                        ' Columns start at 1, so a placeholder in column 0 is never found.
                        For k = 1 To .Cols - 1
                            ' Any of the three labour placeholders marks the prototype row. The
                            ' first row containing one ends the search.
                            If .Cell(j, k).Text = "{RGMC}" Or .Cell(j, k).Text = "{RGMCGG}" Or .Cell(j, k).Text = "{RGGG}" Then   '找到相同
                                For l = 1 To .Cols - 1
                                    ' ks is the first column holding a placeholder. Only columns
                                    ' from ks onward are copied into each new row.
                                    If Left(.Cell(j, l).Text, 1) = "{" Then ks = l : Exit For
                                Next
                                ' m restarts at 0 in every section, so 显示分类序号 numbering restarts
                                ' per section while HS keeps counting.
                                pd = True : m = 0
                                ' c.Length / szgs − 1 is a Double bound. An empty cell splits to
                                ' one element, which gives a negative bound and no rows. Only
                                ' class 10 goes in this section.
                                For x = 0 To c.Length / szgs - 1   '循环包含的分类号
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    ' Resources of other classes are skipped without using up an
                                    ' index, so m counts only class-10 rows.
                                    If DSHFL = 10 Then
                                        ' HS numbers rows across every section of the sheet. m
                                        ' numbers rows within this section and also gives the
                                        ' insert offset.
                                        HS += 1 : m = m + 1
                                        ' The parts map to placeholders by index: 0 to name, 1 to
                                        ' spec, 2 to unit, 3 to price and 4 to price difference.
                                        ' Index 7 is the alternative code shown when CheckBox7 is
                                        ' checked.
                                        AA = CGCLCX(c(x * szgs)).Split("┆")
                                        ' With any other ComboBox7 text, dxh keeps the previous
                                        ' row's value.
                                        Select Case FCGXT.ComboBox7.Text
                                            ' 显示电算号 shows the resource code c(x × szgs). With
                                            ' CheckBox7 it shows the alternative code AA(7)
                                            ' instead, when that code is not empty.
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    If AA(7).ToString <> "" Then
                                                        dxh = AA(7).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            ' Example: the third class-10 resource on a sheet
                                            ' where HS has reached 5 shows "(3)" here and "(5)"
                                            ' under 显示总序号.
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        ' Each inserted row goes directly above the prototype row,
                                        ' which moves down one place and stays at j + m. Its cells
                                        ' from column ks onward are copied into the new row, which
                                        ' is then filled in. Example: with m = 1 the new row is j
                                        ' and the prototype moves to j + 1.
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        ' The copied range is pasted twice through cf. This pass
                                        ' pastes at a single cell, and the later passes paste into
                                        ' the whole row range from ks.
                                        For cf = 1 To 2
                                            .Cell(j + m - 1, ks).PasteData()
                                        Next
                                        ' Only when ZCMS is 0 and CheckBox3 is checked does the
                                        ' new row get the prototype's text from every column,
                                        ' including those left of ks.
                                        If ZCMS = 0 Then
                                            ' The prototype's text is copied over the new row in
                                            ' every column, including those left of ks.
                                            ' Placeholders copied this way are then replaced by
                                            ' the fill loop below.
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next
                                            End If
                                            '31不保留写法
                                        End If

                                        ' Cases 3 and 4 read c as pairs, using a stride of 2
                                        ' whatever szgs is. The value is rounded to sw = 3
                                        ' decimals without digit grouping, so CSng can parse it
                                        ' back. Example: "1.23456" becomes 1.235, and "2" becomes
                                        ' 2.
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                ' In cases 1 and 2 the quantity is the second field
                                                ' of each triple and is used as read.
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
                                        End Select
                                        ' Only the new row at j + m − 1 is rewritten. The
                                        ' prototype below keeps its placeholders for the next
                                        ' resource.
                                        For t = 1 To .Cols - 1
                                            Select Case .Cell(j + m - 1, t).Text
                                                Case "{XH}"
                                                    .Cell(j + m - 1, t).Text = dxh
                                                Case "{RGMCGG}"
                                                    ' Name and spec are joined with no separator.
                                                    ' Example: "Worker" and "II" give "WorkerII".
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
                                                    ' The per-unit quantity is written unformatted.
                                                    ' Example: DEXHL = 2.5 with jbdw = 100 gives 0.025.
                                                    .Cell(j + m - 1, t).Text = DEXHL / jbdw
                                                Case "{HJ}"
                                                    ' Amount = quantity × price ÷ jbdw, rounded to z
                                                    ' decimals and shown with 2 to 4 decimals. Example:
                                                    ' 2.5 × 86.4 with jbdw = 1 gives "216.00". With jbdw
                                                    ' = 100 it gives "2.16". CSng keeps only about seven
                                                    ' significant digits.
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCDJ}"
                                                    ' A difference of zero or non-numeric text leaves
                                                    ' the difference cells blank.
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = AA(4) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        ' The difference amount is quantity × AA(4) ÷ jbdw,
                                                        ' rounded like {HJ}. Example: 2.5 × 3 with jbdw = 1
                                                        ' gives "7.50".
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(4)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next
                                ' After the loop the prototype is at j + m and is removed. If no
                                ' resource matched, m stays 0 and row j itself is deleted, so the
                                ' section has no rows on the sheet.
                                .Row(j + m).Delete()
                                ' Exit For leaves the column scan, and pd then ends the row scan,
                                ' so only the first prototype on the sheet is expanded.
                                Exit For
                            End If
                        Next
                        If pd Then Exit For
                    Next

                    ' Each later section rescans from ksrow, because the rows inserted by the
                    ' previous pass have moved every row below them.
                    pd = False : ks = 0    '插入材料钩定额的序号
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1
                            ' Only {CLMC} or {CLMCGG} marks the material prototype. A row holding
                            ' only {CLGG} is not found.
                            If .Cell(j, k).Text = "{CLMC}" Or .Cell(j, k).Text = "{CLMCGG}" Then
                                For l = 1 To .Cols - 1
                                    If Left(.Cell(j, l).Text, 1) = "{" Then ks = l : Exit For
                                Next
                                pd = True : m = 0
                                For x = 0 To c.Length / szgs - 1   '循环包含的分类号
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    ' The first material pass takes classes 20, 24, 40 and 41, in
                                    ' the order they appear in c.
                                    If DSHFL = 20 Or DSHFL = 40 Or DSHFL = 41 Or DSHFL = 24 Then
                                        '浙江水利增加装置性材料注释
                                        Select Case DEG
                                            Case "浙江水利安装"
                                                ' s1 is set only when DEG is that exact text and the
                                                ' field at x × szgs + 4 is "0". Cases 3 and 4 never
                                                ' assign DEG, so there this test uses an earlier
                                                ' row's DEG.
                                                If c(x * szgs + 4) = "0" Then
                                                    s1 = "装置性材料"
                                                Else
                                                    s1 = ""
                                                End If
                                            Case Else
                                                s1 = ""
                                        End Select
                                        HS += 1 : m = m + 1
                                        ' Classes 40 and 41 are looked up with CGHNTCX, and their
                                        ' components are listed in bg_cg1. All other materials use
                                        ' CGCLCX.
                                        If DSHFL = 40 Or DSHFL = 41 Then
                                            AA = CGHNTCX(c(x * szgs)).Split("┆")
                                        Else
                                            AA = CGCLCX(c(x * szgs)).Split("┆")
                                        End If
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    If AA(7).ToString <> "" Then
                                                        dxh = AA(7).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            .Cell(j + m - 1, ks).PasteData()
                                        Next
                                        If ZCMS = 0 Then
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next

                                            End If
                                            '31不保留写法
                                        End If
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
                                        End Select

                                        ' The mix row is matched on column 1 against the resource
                                        ' code. If none matches, rr is empty.
                                        If DSHFL = 40 Or DSHFL = 41 Then
                                            ' rr is reset before the search, so a code not found
                                            ' in BG_HNT adds no components instead of reusing the
                                            ' previous mix.
                                            rr = New String() {}
                                            With FHNTK.BG_HNT
                                                ' Rows 1 to Rows − 1 of FHNTK.BG_HNT are searched,
                                                ' and the first row whose column 1 equals the code
                                                ' is used.
                                                For KK = 1 To .Rows - 1
                                                    If .Cell(KK, 1).Text = c(x * szgs) Then
                                                        rr = .Cell(KK, 12).Text.Split(",")
                                                        Exit For
                                                    End If
                                                Next
                                            End With

                                            ' rr holds triples. Component quantity = DEXHL ×
                                            ' round(a × b, 4), rounded to 4 decimals. Amount =
                                            ' quantity × BB(4), rounded to 3 and shown with 2
                                            ' decimals. Example: 1.05 × (0.5 × 2) = 1.05, and 1.05
                                            ' × 30 gives "31.50".
                                            For KK = 0 To rr.Length / 3 - 1
                                                ' Each component's fields come from CGCLCX, using
                                                ' the code in the first slot of its triple.
                                                BB = CGCLCX(rr(KK * 3)).Split("┆")
                                                Select Case FCGXT.ComboBox7.Text
                                                    ' In 显示电算号 mode, adsh is the component's own code,
                                                    ' never an alternative code.
                                                    Case "显示电算号"
                                                        adsh = rr(KK * 3)
                                                    ' Both index modes number price-difference rows with
                                                    ' bm, which runs through the whole sheet. They do
                                                    ' not use the section index m or HS.
                                                    Case "显示分类序号", "显示总序号"
                                                        adsh = "(" & (bm + 1) & ")"
                                                        bm += 1
                                                    Case "不显示"
                                                        adsh = ""
                                                End Select
                                                ' Only components whose difference BB(4) is positive
                                                ' add a bg_cg1 row.
                                                If Val(BB(4)) > 0 Then
                                                    Dim danjia As Double = FormatNumber(DEXHL * FormatNumber(Val(rr(KK * 3 + 1)) * Val(rr(KK * 3 + 2)), 4), 4)
                                                    ' AddItem fills from column 1. The {BCMC} section
                                                    ' later reads name from column 2, unit from 4, price
                                                    ' difference from 5, quantity from 6 and amount from
                                                    ' 7.
                                                    FrmMAIN.bg_cg1.AddItem(adsh & Chr(9) & BB(0) & BB(1) & Chr(9) & Chr(9) & BB(2) & Chr(9) & BB(4) & Chr(9) & danjia & Chr(9) & Format(CSng(FormatNumber(danjia * Val(BB(4)), 3)), "0.00"), True)
                                                End If
                                            Next
                                        Else
                                            ' Plain materials are added only with a positive
                                            ' difference. The quantity is the unrounded DEXHL, and
                                            ' the amount is not rounded.
                                            If Val(AA(4)) > 0 Then
                                                Select Case FCGXT.ComboBox7.Text
                                                    Case "显示电算号"
                                                        adsh = c(x * szgs)
                                                    Case "显示分类序号", "显示总序号"
                                                        adsh = "(" & (bm + 1) & ")"
                                                        bm += 1
                                                    Case "不显示"
                                                        adsh = ""
                                                End Select
                                                ' Example: quantity 2.5 and difference 4 add a row
                                                ' showing 2.5 and 10.
                                                FrmMAIN.bg_cg1.AddItem(adsh & Chr(9) & AA(0) & AA(1) & Chr(9) & Chr(9) & AA(2) & Chr(9) & AA(4) & Chr(9) & DEXHL & Chr(9) & DEXHL * Val(AA(4)), True)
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
                                                    .Cell(j + m - 1, t).Text = DEXHL / jbdw
                                                Case "{HJ}"
                                                    ' The amount uses the looked-up price AA(3). For
                                                    ' classes 40 and 41 that price comes from CGHNTCX,
                                                    ' not CGCLCX.
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(3)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    If Val(AA(4)) > 0 Then
                                                        ' The note shows difference × quantity ÷ jbdw. A
                                                        ' non-empty s1 is added on a new line in the same
                                                        ' cell.
                                                        .Cell(j + m - 1, t).Text = "补差：" & Format(CSng(FormatNumber(Val(AA(4)) * DEXHL / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                                    ' The note is built first and s1 is added after it.
                                                    ' With no difference the cell therefore holds a line
                                                    ' break followed by s1.
                                                    If s1 <> "" Then
                                                        .Cell(j + m - 1, t).Text = .Cell(j + m - 1, t).Text & vbLf & s1
                                                    End If
                                                Case "{CLBCDJ}"
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = AA(4) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(4)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next

                                    End If
                                Next


                                ' This second pass adds classes 21–23. Because m continues from
                                ' the first pass, these rows come after the other materials.
                                For x = 0 To c.Length / szgs - 1   '循环包含的分类号
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    If DSHFL = 21 Or DSHFL = 22 Or DSHFL = 23 Then
                                        HS += 1 : m = m + 1
                                        AA = CGCLCX(c(x * szgs)).Split("┆")
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    If AA(7).ToString <> "" Then
                                                        dxh = AA(7).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        ' From here on, every pass pastes into the full range from
                                        ' ks instead of a single cell.
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            .Range(j + m - 1, ks, j + m - 1, .Cols - 1).PasteData()
                                        Next
                                        If ZCMS = 0 Then
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next
                                            End If
                                            '31不保留写法
                                        End If
                                        ' The price comes from the item's h list at index class +
                                        ' 1: class 21 reads h(22), 22 reads h(23) and 23 reads
                                        ' h(24). The amount below is quantity × price ÷ 100 ÷
                                        ' jbdw. Example: 5 × 300 ÷ 100 gives 15.
                                        DJ_yhq = Val(h(DSHFL + 1))  '机械单价
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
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
                                                    ' In this section the price is divided by jbdw and
                                                    ' the quantity is shown as is, the reverse of the
                                                    ' other material rows.
                                                    .Cell(j + m - 1, t).Text = DJ_yhq / jbdw
                                                Case "{XHL}"
                                                    ' The quantity is shown as read, not divided by
                                                    ' jbdw.
                                                    .Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    ' Example: DEXHL 5 and DJ_yhq 300 with jbdw = 100
                                                    ' give "0.15".
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * DJ_yhq / 100 / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCDJ}"
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = AA(4) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(4)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next
                                ' The prototype is removed only after both material passes, which
                                ' is why the second pass continues m from the first.
                                .Row(j + m).Delete()
                                Exit For
                            End If
                        Next
                        If pd Then Exit For
                    Next
                    ' Machinery has three passes, each appending after the one before: classes 30,
                    ' 34 and 39, then 31–33, then 50.
                    pd = False : ks = 0
                    ' Machinery rows are searched again from ksrow, after the material rows have
                    ' been inserted.
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1
                            ' Only {JXMC} or {JXMCGG} marks the machinery prototype.
                            If .Cell(j, k).Text = "{JXMC}" Or .Cell(j, k).Text = "{JXMCGG}" Then
                                For l = 1 To .Cols - 1
                                    If Left(.Cell(j, l).Text, 1) = "{" Then ks = l : Exit For
                                Next
                                pd = True : m = 0
                                For x = 0 To c.Length / szgs - 1   '循环包含的分类号
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    If DSHFL = 30 Or DSHFL = 34 Or DSHFL = 39 Then
                                        HS += 1 : m = m + 1
                                        ' For machinery, index 6 is the alternative code and index
                                        ' 7 is subtracted from the price difference.
                                        AA = CGJXCX(c(x * szgs)).Split("┆")
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    If AA(6).ToString <> "" Then
                                                        dxh = AA(6).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            .Range(j + m - 1, ks, j + m - 1, .Cols - 1).PasteData()
                                        Next
                                        If ZCMS = 0 Then
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next

                                            End If
                                            '31不保留写法
                                        End If
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
                                        End Select
                                        ' Only machines with a positive AA(4) add to cybcjs. The
                                        ' amount added is (AA(4) − AA(7)) × quantity, rounded to 2
                                        ' decimals. Example: 12 − 9 = 3, and 3 × 3.5 = 10.5.
                                        ' cybcjs is reset for each sheet.
                                        If Val(AA(4)) > 0 Then
                                            ' Val(FormatNumber(...)) rounds the product to two
                                            ' decimals before adding it. FormatNumber here uses no
                                            ' digit grouping, so Val reads the whole number and
                                            ' not just the digits before a separator.
                                            cybcjs += Val(FormatNumber((Val(AA(4)) - Val(AA(7))) * DEXHL, 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False))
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
                                                    .Cell(j + m - 1, t).Text = DEXHL / jbdw
                                                Case "{HJ}"
                                                    ' AA(3) is converted implicitly here, not through
                                                    ' Val. An empty or non-numeric price throws, and the
                                                    ' cell then keeps "{HJ}".
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    If Val(AA(4)) > 0 Then
                                                        ' This note is formatted to z decimals but not
                                                        ' passed through CSng or the "0.00##" format.
                                                        .Cell(j + m - 1, t).Text = "补差：" & FormatNumber(Val(AA(4)) * DEXHL / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                                Case "{CLBCDJ}"
                                                    ' The unit difference shown here is AA(4) − AA(7),
                                                    ' matching what cybcjs adds up.
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = Val(AA(4)) - Val(AA(7)) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * (Val(AA(4)) - Val(AA(7))) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next

                                ' The second machinery pass takes classes 31, 32 and 33 and
                                ' continues m after the first.
                                For x = 0 To c.Length / szgs - 1   '循环包含的分类号
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    If DSHFL = 31 Or DSHFL = 32 Or DSHFL = 33 Then
                                        HS += 1 : m = m + 1
                                        AA = CGJXCX(c(x * szgs)).Split("┆")
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    If AA(6).ToString <> "" Then
                                                        dxh = AA(6).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            .Range(j + m - 1, ks, j + m - 1, .Cols - 1).PasteData()
                                        Next
                                        If ZCMS = 0 Then
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next
                                            End If
                                            '31不保留写法
                                        End If
                                        ' Class 31 reads h(25), 32 reads h(26) and 33 reads h(27).
                                        ' As in the 21–23 pass, the amount is divided by 100.
                                        DJ_yhh = Val(h(DSHFL - 6)) '单价 “人工不含单价” :10: “材料不含单价” :11, 21, 22, 23, 50 
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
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
                                                    ' As in the class 21–23 pass, the price, not the
                                                    ' quantity, is divided by jbdw.
                                                    .Cell(j + m - 1, t).Text = DJ_yhh / jbdw
                                                Case "{XHL}"
                                                    .Cell(j + m - 1, t).Text = DEXHL
                                                Case "{HJ}"
                                                    ' Example: DEXHL 2 and DJ_yhh 450 with jbdw = 1 give
                                                    ' "9.00".
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * DJ_yhh / 100 / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCDJ}"
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = AA(4) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(4)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next
                                ' The third machinery pass takes class 50 and continues m after
                                ' the 31–33 rows.
                                For x = 0 To c.Length / szgs - 1
                                    DSHFL = DM.gljfl(c(x * szgs)) '读取相应的定额分类符号
                                    ' Class 50 is looked up with CGCLCX but filled into the
                                    ' machinery placeholders.
                                    If DSHFL = 50 Then
                                        HS = HS + 1 : m = m + 1
                                        AA = CGCLCX(c(x * szgs)).Split("┆")
                                        Select Case FCGXT.ComboBox7.Text
                                            Case "显示电算号"
                                                If FrmMAIN.CheckBox7.Checked Then
                                                    ' Like materials, class 50 takes its alternative
                                                    ' code from AA(7), whereas the other machinery
                                                    ' classes use AA(6).
                                                    If AA(7).ToString <> "" Then
                                                        dxh = AA(7).ToString
                                                    Else
                                                        dxh = c(x * szgs)
                                                    End If
                                                Else
                                                    dxh = c(x * szgs)
                                                End If
                                            Case "显示分类序号"
                                                dxh = "(" & m & ")"
                                            Case "显示总序号"
                                                dxh = "(" & HS & ")"
                                            Case "不显示"
                                                dxh = ""
                                        End Select
                                        .InsertRow(j + m - 1, 1)
                                        .Range(j + m, ks, j + m, .Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            .Range(j + m - 1, ks, j + m - 1, .Cols - 1).PasteData()
                                        Next
                                        If ZCMS = 0 Then
                                            If CGXT.CheckBox3.Checked Then
                                                For s = 1 To .Cols - 1
                                                    .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                                Next
                                            End If
                                            '31不保留写法
                                        End If
                                        Select Case CGSCDELX
                                            Case 1, 2
                                                DEXHL = Val(c(x * szgs + 1))
                                            Case 3, 4
                                                DEXHL = Format(CSng(FormatNumber(Val(c(x * 2 + 1)), sw, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00#")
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
                                                    .Cell(j + m - 1, t).Text = DEXHL / jbdw
                                                Case "{HJ}"
                                                    .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * AA(3) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                Case "{BZ}"
                                                    .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCDJ}"
                                                    If Val(AA(4)) <> 0 Then .Cell(j + m - 1, t).Text = AA(4) Else .Cell(j + m - 1, t).Text = ""
                                                Case "{CLBCHJ}"
                                                    If Val(AA(4)) <> 0 Then
                                                        .Cell(j + m - 1, t).Text = Format(CSng(FormatNumber(DEXHL * Val(AA(4)) / jbdw, z, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.False)), "0.00##")
                                                    Else
                                                        .Cell(j + m - 1, t).Text = ""
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next
                                ' In single-page mode, blank rows pad the sheet to NumericUpDown1
                                ' rows. Blank rows = NumericUpDown1 − CGFLROW − HS − bchs. bchs is
                                ' the number of price-difference rows, plus one if a machine
                                ' difference total is due. Example: 30 − 10 − 12 − 3 gives 5 blank
                                ' rows.
                                If FCGXT.ComboBox6.Text = "单页" Then
                                    ' bg_cg1 still holds every price-difference row this sheet
                                    ' collected. Its row count minus the header row is the number
                                    ' of rows the {BCMC} section will add.
                                    bchs = FrmMAIN.bg_cg1.Rows - 1
                                    ' A positive machinery difference total reserves one more row
                                    ' for the extra C0101 line.
                                    If cybcjs > 0 Then bchs += 1
                                    ' Padding happens only while HS is below the remaining
                                    ' capacity. A full or overfull sheet gets no padding and only
                                    ' loses the prototype row.
                                    If HS < FCGXT.NumericUpDown1.Value - CGFLROW - bchs Then
                                        For jj = 1 To FCGXT.NumericUpDown1.Value - CGFLROW - HS - bchs
                                            ' Each padding row goes directly above the prototype.
                                            ' Example: with j = 40 and m = 12 the prototype is at
                                            ' 52. jj = 1 inserts at 52 and pushes it to 53, then
                                            ' jj = 2 inserts at 53, and so on.
                                            .InsertRow(j + m - 1 + jj, 1)
                                            ' Each padding row copies the prototype's format from
                                            ' column ks, then all of its text is cleared from
                                            ' column 0.
                                            .Range(j + m + jj, ks, j + m + jj, .Cols - 1).CopyData()
                                            .Range(j + m - 1 + jj, ks, j + m - 1 + jj, .Cols - 1).PasteData()
                                            .Range(j + m - 1 + jj, 0, j + m - 1 + jj, .Cols - 1).ClearText()
                                        Next
                                        ' A VB For loop leaves its counter at the limit plus one.
                                        ' After padding, the prototype row sits at j + m + limit,
                                        ' which is the row deleted here. Example: limit 5 leaves
                                        ' jj at 6, so row j + m + 5 is deleted.
                                        .Row(j + m + jj - 1).Delete()
                                    Else
                                        ' Without padding, the prototype still sits at j + m.
                                        .Row(j + m).Delete()
                                    End If
                                Else
                                    .Row(j + m).Delete()
                                End If
                                Exit For
                            End If
                        Next
                        If pd Then Exit For
                    Next
                    ' The price-difference pass reads bg_cg1, so it must run after the material
                    ' pass has filled that grid for this sheet.
                    pd = False
                    For j = ksrow To .Rows - 1
                        For k = 1 To .Cols - 1
                            ' Only the {BCMC} placeholder marks this prototype. When bg_cg1 holds
                            ' no rows and cybcjs is not positive, only the prototype row is
                            ' deleted.
                            If .Cell(j, k).Text = "{BCMC}" Then
                                ' HS is advanced once per price-difference row. m numbers the rows.
                                pd = True : m = 0
                                For x = 1 To FrmMAIN.bg_cg1.Rows - 1
                                    HS += 1 : m = m + 1
                                    Select Case FCGXT.ComboBox7.Text
                                        Case "显示电算号"
                                            ' In code mode the index is whatever the material pass
                                            ' stored in column 1 of bg_cg1.
                                            dxh = FrmMAIN.bg_cg1.Cell(x, 1).Text
                                        Case "显示分类序号"
                                            dxh = "(" & m & ")"
                                        Case "显示总序号"
                                            dxh = "(" & HS & ")"
                                        Case "不显示"
                                            dxh = ""
                                    End Select
                                    .InsertRow(j + m - 1, 1)
                                    ' Rows in this section copy the prototype from column 1, not
                                    ' from ks.
                                    .Range(j + m, 1, j + m, .Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        .Range(j + m - 1, 1, j + m - 1, .Cols - 1).PasteData()
                                    Next
                                    ' Only {XH}, {BCMC}, {DW}, {DJ}, {XHL} and {BCHJ} are filled
                                    ' here. Other placeholders copied from the prototype stay as
                                    ' text.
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
                                        End Select
                                    Next
                                Next
                                ' The machine-difference total becomes one extra row. Quantity =
                                ' cybcjs ÷ BB(4) ÷ jbdw, rounded to 3 decimals. Example: 10.5 ÷
                                ' 3.5 gives 3.000.
                                If cybcjs > 0 Then
                                    ' The extra row counts toward HS and m like any other row of
                                    ' the section.
                                    HS += 1 : m = m + 1
                                    .InsertRow(j + m - 1, 1)
                                    .Range(j + m, 1, j + m, .Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        .Range(j + m - 1, 1, j + m - 1, .Cols - 1).PasteData()
                                    Next
                                    ' Only this extra row gets the CheckBox3 text copy. The rows
                                    ' taken from bg_cg1 above do not.
                                    If ZCMS = 0 Then
                                        If CGXT.CheckBox3.Checked Then
                                            For s = 1 To .Cols - 1
                                                .Cell(j + m - 1, s).Text = .Cell(j + m, s).Text
                                            Next
                                        End If
                                    End If
                                    '31不保留写法
                                    BB = CGCLCX("C0101").Split("┆")
                                    Select Case FCGXT.ComboBox7.Text
                                        Case "显示电算号"
                                            ' Code mode shows the fixed text "C101" instead of a
                                            ' value from the lookup.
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
                                                .Cell(j + m - 1, t).Text = BB(4)
                                            Case "{XHL}"
                                                .Cell(j + m - 1, t).Text = FormatNumber(cybcjs / Val(BB(4)) / jbdw, 3)
                                            Case "{BCHJ}"
                                                ' The amount is written unformatted. Example: cybcjs
                                                ' 10.5 with jbdw = 1 gives 10.5.
                                                .Cell(j + m - 1, t).Text = cybcjs / jbdw
                                        End Select
                                    Next
                                End If
                                ' As in the other sections, the prototype sits at j + m after all
                                ' insertions.
                                .Row(j + m).Delete()
                                Exit For
                            End If
                        Next
                        If pd Then Exit For
                    Next
                    ' Marker rows are hidden, not deleted, so the row indexes used later stay the
                    ' same.
                    For m = .Rows - 1 To ksrow Step -1
                        For n = 1 To .Cols - 1
                            Select Case .Cell(m, n).Text
                                Case "{定位行}"   '插入完毕后，隐藏定位行
                                    .Row(m).Visible = False
                            End Select
                        Next
                    Next
                    ' Header placeholders are replaced only from ksrow down, the current sheet's
                    ' block, so earlier sheets keep their filled texts.
                    For m = ksrow To .Rows - 1
                        For n = 1 To .Cols - 1
                            If InStr(1, .Cell(m, n).Text, "[页码]") <> 0 Then
                                ' [页码] becomes this sheet's number.
                                .Cell(m, n).Text = .Cell(m, n).Text.Replace("[页码]", LSH)
                            End If
                            ' The match is on the whole cell text, so a cell holding a placeholder
                            ' plus other text is left unchanged.
                            Select Case .Cell(m, n).Text
                                Case "{GCMC}"
                                    ' GetPValuebyCode is called with a fixed code, so this cell
                                    ' reads the same on every sheet.
                                    .Cell(m, n).Text = GetPValuebyCode("GCMC")
                                Case "{LSH}"
                                    ' zxh comes from the column-43 tag and is set only in case 1.
                                    ' deg13 comes from column 35 and is set only in the non-DFA
                                    ' case 3.
                                    If DFA.Trim = "YES" Then
                                        .Cell(m, n).Text = zxh
                                    Else
                                        If RJDQ = "安吉" Or FrmMAIN.CheckBox13.Checked Then
                                            .Cell(m, n).Text = deg13
                                        Else
                                            .Cell(m, n).Text = LSH
                                        End If
                                    End If
                                Case "{QDXH}"
                                    .Cell(m, n).Text = deg1
                                Case "{QDXHLJ}"
                                    .Cell(m, n).Text = deg9
                                Case "{QDBM}"
                                    .Cell(m, n).Text = deg8
                                    ' AutoFit lets the row grow to show codes joined from several
                                    ' groups.
                                    .Row(m).AutoFit()
                                Case "{DEK+BH}"
                                    .Cell(m, n).Text = deg11
                                Case "{QDMCTZ}"
                                    .Cell(m, n).Text = deg12
                                Case "{DEBH}"
                                    .Cell(m, n).Text = deg5
                                Case "{DEMC}"
                                    .Cell(m, n).Text = deg2
                                Case "{GZNR}"
                                    ' A lone "+" in the work content prints as blank.
                                    If deg7 = "+" Then
                                        .Cell(m, n).Text = ""
                                    Else
                                        .Cell(m, n).Text = deg7
                                    End If
                                Case "{DEJL}"
                                    .Cell(m, n).Text = deg6
                                Case "{DEDW0}"
                                    ' Example: deg6 = "100" and deg3 = "m3" give "100m3".
                                    .Cell(m, n).Text = deg6 & deg3
                                Case "{DEDW1}"
                                    .Cell(m, n).Text = deg3
                                Case "{DEDW2}"
                                    .Cell(m, n).Text = "元/" & deg3
                                Case "{DEDJ0}"
                                    ' Val reads only the leading number, so "12.5元" gives 12.5.
                                    .Cell(m, n).Text = Val(deg4) & "元/" & deg3
                                Case "{DEDJ1}"
                                    .Cell(m, n).Text = Val(deg4)
                                Case "{DEDJ_yhq}"
                                    ' h(32) is written as stored, and h(33) is formatted to two
                                    ' decimals. Neither is divided by jbdw.
                                    .Cell(m, n).Text = h(32)
                                Case "{DEDJ_yhh}"
                                    .Cell(m, n).Text = Format(Val(h(33)), "0.00")
                                Case "{JDXS}"
                                    ' Only the first field of b is used on the sheet.
                                    .Cell(m, n).Text = b(0)
                                Case "{ZJF}"
                                    ' Direct cost is h(4) + h(5), divided by jbdw.
                                    .Cell(m, n).Text = Format((Val(h(4)) + Val(h(5))) / jbdw, "0.00##")
                                Case "{ZJGCF}"
                                    ' {ZJGCF}, {RGFHJ}, {CLFHJ} and {JXFHJ} read h(3), h(0), h(1)
                                    ' and h(2), each divided by jbdw. Example: h(1) = 1234.5 with
                                    ' jbdw = 1 shows 1234.50.
                                    .Cell(m, n).Text = Format(Val(h(3)) / jbdw, "0.00##")
                                Case "{RGFHJ}"
                                    .Cell(m, n).Text = Format(Val(h(0)) / jbdw, "0.00##")
                                Case "{CLFHJ}"
                                    .Cell(m, n).Text = Format(Val(h(1)) / jbdw, "0.00##")
                                Case "{JXFHJ}"
                                    .Cell(m, n).Text = Format(Val(h(2)) / jbdw, "0.00##")
                                Case "{CSFL}"
                                    ' The rate is shown as stored in d with % appended. Its
                                    ' numeric value is kept in f_csf for the combined-rate
                                    ' placeholders.
                                    .Cell(m, n).Text = d(0) & "%"
                                    f_csf = Val(d(0))
                                Case "{CSFJS}"
                                    .Cell(m, n).Text = Format(Val(h(4)) / jbdw, "0.00##")
                                Case "{CSFHJ}"
                                    .Cell(m, n).Text = Format(Val(h(5)) / jbdw, "0.00##")

                                Case "{JJFL}"
                                    .Cell(m, n).Text = d(1) & "%"
                                    f_jjf = Val(d(1))
                                Case "{JQYGLFFL}"
                                    .Cell(m, n).Text = d(7) & "%"
                                Case "{JGFFL}"
                                    .Cell(m, n).Text = d(8) & "%"
                                Case "{JQYGLF}"
                                    ' h(20) and h(21) are text. Dividing them converts them to
                                    ' Double, and the result is written unformatted, unlike the
                                    ' neighbouring amounts.
                                    .Cell(m, n).Text = h(20) / jbdw
                                Case "{JGF}"
                                    .Cell(m, n).Text = h(21) / jbdw
                                Case "{JJFJS}"
                                    .Cell(m, n).Text = Format(Val(h(6)) / jbdw, "0.00##")
                                Case "{JJFHJ}"
                                    .Cell(m, n).Text = Format(Val(h(7)) / jbdw, "0.00##")
                                Case "{GLFHJ}"
                                    ' Management fee is h(5) + h(7) − h(21).
                                    .Cell(m, n).Text = Format((Val(h(5)) + Val(h(7)) - Val(h(21))) / jbdw, "0.00##")
                                Case "{LRFL}"
                                    .Cell(m, n).Text = d(2) & "%"
                                    f_lr = Val(d(2))
                                Case "{LRJS}"
                                    .Cell(m, n).Text = Format(Val(h(8)) / jbdw, "0.00##")
                                Case "{JLHJ}"
                                    .Cell(m, n).Text = Format(Val(h(9)) / jbdw, "0.00##")

                                Case "{RGBCHJ}"  '人工补差金额
                                    ' With 29 or fewer fields in h, the cell keeps its placeholder
                                    ' text.
                                    If h.Length > 29 Then
                                        .Cell(m, n).Text = Format((Val(h(29))) / jbdw, "0.00##")
                                    End If
                                Case "{CLBCHJ}"
                                    .Cell(m, n).Text = Format(Val(h(10)) / jbdw, "0.00##")   '材料补差金额
                                Case "{RGCLBCHJ}"
                                    ' Unlike {RGBCHJ}, h(29) is read here without a length test.
                                    ' With a shorter h the index fails, the assignment is skipped
                                    ' and the placeholder stays.
                                    .Cell(m, n).Text = Format((Val(h(29)) + Val(h(10))) / jbdw, "0.00##")   '人工材料补差金额
                                Case "{SJFL}"
                                    .Cell(m, n).Text = d(3) & "%"
                                    f_sj = Val(d(3))
                                Case "{SJJS}"
                                    .Cell(m, n).Text = Format(Val(h(11)) / jbdw, "0.00##")
                                Case "{SJHJ}"
                                    .Cell(m, n).Text = Format((Val(h(12))) / jbdw, "0.00##")
                                Case "{DEHJ}"
                                    ' {DEHJ} reads h(19), the same value the quantity deg6 is
                                    ' derived from in cases 3 and 4.
                                    .Cell(m, n).Text = Format(Val(h(19)) / jbdw, "0.00##")
                                Case "{DEHJ0}"
                                    .Cell(m, n).Text = Format(Val(h(28)) / jbdw, "0.00##")   '不考虑数量

                                Case "{D1}"
                                    .Cell(m, n).Text = GetPValuebyCode("D1")
                                Case "{D2}"
                                    .Cell(m, n).Text = GetPValuebyCode("D2")
                                Case "{D3}"
                                    .Cell(m, n).Text = GetPValuebyCode("D3")
                                Case "{D4}"
                                    .Cell(m, n).Text = GetPValuebyCode("D4")
                                Case "{ZDYFLMC1}"
                                    ' Custom fee names come from text boxes on FFLK, so they read
                                    ' the same on every sheet.
                                    .Cell(m, n).Text = FFLK.TextBox4.Text
                                Case "{ZDYFL1}"
                                    ' Only this first custom rate passes through Val, which drops
                                    ' trailing zeros. Example: "5.00" shows as "5%", while
                                    ' {ZDYFL2} would show "5.00%".
                                    .Cell(m, n).Text = Val(d(4)) & "%"
                                Case "{ZDYFLJS1}"
                                    ' The three custom fee amounts are shown as totals and are not
                                    ' divided by jbdw.
                                    .Cell(m, n).Text = Format(Val(h(13)), "0.00")
                                Case "{ZDYFLHJ1}"
                                    .Cell(m, n).Text = Format(Val(h(14)), "0.00")
                                Case "{ZDYFLMC2}"
                                    .Cell(m, n).Text = FFLK.TextBox3.Text
                                Case "{ZDYFL2}"
                                    .Cell(m, n).Text = d(5) & "%"
                                Case "{ZDYFLJS2}"
                                    .Cell(m, n).Text = Format(Val(h(15)), "0.00")
                                Case "{ZDYFLHJ2}"
                                    .Cell(m, n).Text = Format(Val(h(16)), "0.00")
                                Case "{ZDYFLMC3}"
                                    .Cell(m, n).Text = FFLK.TextBox11.Text
                                Case "{ZDYFL3}"
                                    .Cell(m, n).Text = d(6) & "%"
                                Case "{ZDYFLJS3}"
                                    .Cell(m, n).Text = Format(Val(h(17)), "0.00")
                                Case "{ZDYFLHJ3}"
                                    .Cell(m, n).Text = Format(Val(h(18)), "0.00")
                                Case "{ZHFL}"
                                    ' The combined rate uses f_csf, f_jjf, f_lr and f_sj. These
                                    ' are set only when {CSFL}, {JJFL}, {LRFL} and {SJFL} are met
                                    ' earlier in this row-by-row, left-to-right scan. If a
                                    ' template puts {ZHFL} first, it gets the previous sheet's
                                    ' rates. Example with 5%, 3%, 7% and 9%: 1.05 × 1.03 × 1.07 ×
                                    ' 1.09 − 1 gives 26.14%.
                                    .Cell(m, n).Text = FormatNumber(((1 + f_csf / 100) * (1 + f_jjf / 100) * (1 + f_lr / 100) * (1 + f_sj / 100) - 1) * 100, 2) & "%"
                                Case "{ZHFL-SJ}"
                                    ' This expands to (1 + c)(1 + j)(1 + l) − 1, the same product
                                    ' without the fourth rate. Example with 5%, 3% and 7%: 15.72%.
                                    .Cell(m, n).Text = FormatNumber(((((1 + f_csf / 100) * f_jjf / 100 + f_csf / 100 + 1) * (f_lr / 100 + 1) - 1) * 100), 2) & "%"
                                Case "{ZHFL-SJ-HJ}"
                                    ' The three fee amounts are each divided by jbdw and then
                                    ' added, with the sum rounded to 2 decimals.
                                    .Cell(m, n).Text = FormatNumber((Val(h(5)) / jbdw + Val(h(7)) / jbdw + Val(h(9)) / jbdw), 2)
                                Case "{ZHFL-GCXJ}"
                                    ' This is {ZHFL-SJ-HJ} plus h(3) ÷ jbdw. Example: 10, 20, 30
                                    ' and 100 with jbdw = 1 give "160.00".
                                    .Cell(m, n).Text = FormatNumber((Val(h(5)) / jbdw + Val(h(7)) / jbdw + Val(h(9)) / jbdw + Val(h(3)) / jbdw), 2)
                            End Select
                        Next
                    Next
                End If
                ' Refresh runs for every source row, whether or not a sheet was added.
                .Refresh()
            Next
            ' Column widths are taken from the template once, after all sheets are appended.
            For i = 1 To .Cols - 1
                .Column(i).Width = FCGXT.Grid3.Column(i).Width
            Next
            ' [页数] can only be filled once every sheet is built, because LSH is the final sheet
            ' count by then.
            For m = 1 To .Rows - 1
                ' This pass covers every sheet, starting from row 1.
                For n = 1 To .Cols - 1
                    If InStr(1, .Cell(m, n).Text, "[页数]") <> 0 Then
                        .Cell(m, n).Text = .Cell(m, n).Text.Replace("[页数]", LSH)
                    End If
                    ' Every cell's text, on all sheets, is passed through CGXTR after [页数] is
                    ' filled, so CGXTR sees the final count.
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            '在合同栏后增加页码
            Dim ym As Short = 0
            ' Page labels are numbered in grid order, and each matching cell counts as one page.
            ' Example: three such cells with TotalPages = 3 give "第1页 共3页" to "第3页 共3页".
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    ' The cell must equal that text after trimming. Any extra text means no match.
                    If .Cell(i, j).Text.Trim = "第&P页共&N页" Then
                        ym += 1
                        ' TotalPages is read after every row and page break has been added, so
                        ' each label shows the final page total.
                        .Cell(i, j).Text = "第" & ym & "页 共" & .TotalPages & "页"
                    End If
                Next
            Next

            ' The view returns to the first row, and drawing is restored only now, after every
            ' sheet and label has been filled.
            .TopRow = 1
            .AutoRedraw = True
            .Refresh()
            .Visible = True
        End With
        FrmMAIN.ToolStripProgressBar1.Visible = False
        ' Timer counts seconds since midnight, so the difference is the elapsed time in seconds.
        TT = DateAndTime.Timer - TT
        ' Example: a 12-second run shows 成果输出完毕,耗时：12秒.
        FrmMAIN.ToolStripStatusLabel5.Text = "成果输出完毕,耗时：" & TT & "秒"
    End Sub
End Class

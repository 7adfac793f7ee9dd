' Fills a report template in FCGXT.Grid1 with material unit prices and with per-mix material
' quantities and amounts taken from FHNTK.BG_HNT. First it reads two price fields for six lookup
' keys, chosen by XTGZMS, and writes them into every matching price placeholder cell. It then
' finds the first {XH} or {DSH} cell, which marks the template block. For each mix row it inserts
' a block of the same height above the template, copies the template row into it and replaces that
' row's placeholders. Finally it deletes the template block, now below all inserted blocks, and
' passes every cell through CGXTR; the shared counters m, ll and LSH tie these phases together.
Option Strict Off
Option Explicit On

Partial Public Class CG_QD

	''' <summary>
	''' Takes no arguments and returns nothing. Input comes from XTGZMS, frmmain settings, the
	''' FHNTK.BG_HNT rows and CGCLCX lookups, and all output is written over whatever template text
	''' is already in FCGXT.Grid1. The method runs as four passes: price placeholders, marker
	''' search, block insertion per mix, then cleanup.
	''' </summary>
	Public Sub HNTJPQD()
		' The price Doubles come in pairs: bcj42, bcsndj, bczh, bczlj, bcjsndj and bcdj take index
		' 3 of a lookup record, and bcj32, bcsndjz1, bcbe, bczlj2, sndjz1 and bcbzc take index 4
		' of the same records. Each starts at 0 and keeps 0 when its lookup fails.
		Dim bcbe As Double
		Dim bczh As Double
		' These String locals keep the material code last found for each category in the current
		' mix, so the amount placeholders can look its prices up again. They are not cleared
		' between mixes.
		Dim bcbcgl As String
		Dim byzlj As String
		Dim byzll2 As String
		Dim bcbe2 As String
		Dim byzlj2 As String
		Dim bcbmjl As String
		Dim bczlj2 As Double
		Dim bczlj As Double
		' ll is the row span of the template block minus one, so every mix occupies ll + 1 grid
		' rows.
		Dim ll As Short
		Dim bcbzc As Double
		Dim bcdj As Double
		Dim bachl As Double
        Dim bcj32, bcj42 As Double
        Dim sndj42 As Double
		Dim sndjz1 As Double
        Dim bcjsndj As Double
		Dim bcsndjz1 As Double
        Dim bcsndj As Double

		' Every error in the method is skipped, and execution resumes at the following statement.
		' A lookup with fewer than five ┆-separated fields, or a field that cannot convert to
		' Double, leaves the target at its earlier value (0 for the prices) instead of stopping
		' the fill.
		On Error Resume Next
		Dim qdz(), qdjsfy() As String
		' Per-mix quantities, one per material category: byzll for the stone categories, bazlj for
		' 粉煤灰, bazhlj2 for 水泥, bazzl for 外加剂 and bmjl for 砂. The 水 quantity is kept in bachl,
		' declared above.
		Dim byzll, bazlj, bazhlj2, bazzl, bmjl As Double
		Dim bchlje As String

		' XTGZMS picks the set of lookup keys that supplies the prices. For a value other than 1,
		' 2 or 3, no branch runs and the price placeholders print zero amounts, or stay blank for
		' {WJJBC} and {SBC}.
		Select Case XTGZMS
			Case 1 '国标工程量清单
				' Each key is looked up with CGCLCX and the result is split on ┆. Zero-based index
				' 3 feeds the plain price placeholders, and the second run over the same keys
				' below reads index 4 for the placeholders ending in BC.
				qdz = Split(CGCLCX("C0401"), "┆")
				' GetValue returns Object. Option Strict Off lets it convert to Double implicitly,
				' and a non-numeric field raises an error that On Error Resume Next skips.
				bcj42 = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0414"), "┆")
				bcsndj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0405"), "┆")
				bczh = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0423"), "┆")
				bczlj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0426"), "┆")
				bcjsndj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0104"), "┆")
				bcdj = qdz.GetValue(3)

				' Index 4 of the same records. Only this branch also reads C0402, into sndj42. In
				' the other branches sndj42 stays 0, so the 42.5 line of {SNBC} shows 0元 there.
				qdz = Split(CGCLCX("C0401"), "┆")
				bcj32 = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0402"), "┆")
                sndj42 = qdz.GetValue(4)
                qdz = Split(CGCLCX("C0414"), "┆")
                bcsndjz1 = qdz.GetValue(4)
                qdz = Split(CGCLCX("C0405"), "┆")
                bcbe = qdz.GetValue(4)
                qdz = Split(CGCLCX("C0423"), "┆")
                bczlj2 = qdz.GetValue(4)
                qdz = Split(CGCLCX("C0426"), "┆")
                sndjz1 = qdz.GetValue(4)
                qdz = Split(CGCLCX("C0104"), "┆")
                bcbzc = qdz.GetValue(4)
            Case 2 '地方工程量清单
                ' Row 6, column 2 of RJCSGRID chooses between B-prefixed and C-prefixed keys. The
                ' existing comment ties the value "1" to a MySQL database.
                If frmmain.RJCSGRID.Cell(6, 2).Text = "1" Then 'Mysql数据库
                    qdz = Split(CGCLCX("B0400"), "┆")
                    bcj42 = qdz.GetValue(3)
                    qdz = Split(CGCLCX("B0425"), "┆")
                    bcsndj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("B0418"), "┆")
                    bczh = qdz.GetValue(3)
                    qdz = Split(CGCLCX("B0406"), "┆")
                    bczlj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("B0407"), "┆")
                    bcjsndj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("B0104"), "┆")
                    bcdj = qdz.GetValue(3)

                    qdz = Split(CGCLCX("B0400"), "┆")
                    bcj32 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("B0425"), "┆")
                    bcsndjz1 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("B0418"), "┆")
                    bcbe = qdz.GetValue(4)
                    qdz = Split(CGCLCX("B0406"), "┆")
                    bczlj2 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("B0407"), "┆")
                    sndjz1 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("B0104"), "┆")
                    bcbzc = qdz.GetValue(4)
                Else
                    qdz = Split(CGCLCX("C0400"), "┆")
                    bcj42 = qdz.GetValue(3)
                    qdz = Split(CGCLCX("C0425"), "┆")
                    bcsndj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("C0418"), "┆")
                    bczh = qdz.GetValue(3)
                    qdz = Split(CGCLCX("C0406"), "┆")
                    bczlj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("C0407"), "┆")
                    bcjsndj = qdz.GetValue(3)
                    qdz = Split(CGCLCX("C0104"), "┆")
                    bcdj = qdz.GetValue(3)

                    qdz = Split(CGCLCX("C0400"), "┆")
                    bcj32 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("C0425"), "┆")
                    bcsndjz1 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("C0418"), "┆")
                    bcbe = qdz.GetValue(4)
                    qdz = Split(CGCLCX("C0406"), "┆")
                    bczlj2 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("C0407"), "┆")
                    sndjz1 = qdz.GetValue(4)
                    qdz = Split(CGCLCX("C0104"), "┆")
                    bcbzc = qdz.GetValue(4)
                End If

			' Case 3 has its own key set. C0400 and C0104 are the keys it shares with the
			' non-MySQL branch of case 2.
			Case 3
				qdz = Split(CGCLCX("C0400"), "┆")
				bcj42 = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0404"), "┆")
				bcsndj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0412"), "┆")
				bczh = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0490"), "┆")
				bczlj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0485"), "┆")
				bcjsndj = qdz.GetValue(3)
				qdz = Split(CGCLCX("C0104"), "┆")
				bcdj = qdz.GetValue(3)

				qdz = Split(CGCLCX("C0400"), "┆")
				bcj32 = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0404"), "┆")
				bcsndjz1 = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0412"), "┆")
				bcbe = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0490"), "┆")
				bczlj2 = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0485"), "┆")
				sndjz1 = qdz.GetValue(4)
				qdz = Split(CGCLCX("C0104"), "┆")
				bcbzc = qdz.GetValue(4)
		End Select
		' Repainting is switched off for the many cell writes that follow and switched back on at
		' the end.
		FCGXT.Grid1.AutoRedraw = False
        ' First pass over the grid, skipping row 0 and column 0, replaces price placeholders. A
        ' cell matches only when its whole text equals the placeholder, so a placeholder embedded
        ' in other text is left unchanged. Example: bcj42 = 420 turns {SNDJ} into 420元 and
        ' {SNDJ_kg} into 0.42元.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                Select Case FCGXT.Grid1.Cell(m, n).Text
                    Case "{SNDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bcj42 & "元"
                    Case "{SNDJ_kg}"
                        FCGXT.Grid1.Cell(m, n).Text = bcj42 / 1000 & "元"

                    Case "{SNDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcj32 & "元"
                    Case "{SNDJBC_kg}"
                        FCGXT.Grid1.Cell(m, n).Text = bcj32 / 1000 & "元"

                    ' Each placeholder pair maps to one price pair. The plain name takes the
                    ' index-3 value and the name ending in BC takes the index-4 value of the same
                    ' lookup record.
                    Case "{XGLDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bcsndj & "元"
                    Case "{XGLDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcsndjz1 & "元"
                    Case "{CGLDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bczh & "元"
                    Case "{CGLDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcbe & "元"
                    Case "{FMHDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bczlj & "元"
                    Case "{FMHDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bczlj2 & "元"
                    Case "{WJJDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bcjsndj & "元"
                    Case "{WJJDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = sndjz1 & "元"
                    Case "{SDJ}"
                        FCGXT.Grid1.Cell(m, n).Text = bcdj & "元"
                    Case "{SDJBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcbzc & "元"

                    ' Builds a two-line cell. With bcj32 = 450 and sndj42 = 480 it reads
                    ' 32.5：0.45元, a line feed, then 42.5：0.48元; both values are divided by 1000.
                    Case "{SNBC}"
                        FCGXT.Grid1.Cell(m, n).Text = "32.5：" & bcj32 / 1000 & "元" & vbLf & "42.5：" & sndj42 / 1000 & "元"

                    ' {XGLBC}, {CGLBC} and {FMHBC} print the same values already written for
                    ' {XGLDJBC}, {CGLDJBC} and {FMHDJBC}.
                    Case "{XGLBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcsndjz1 & "元"
                    Case "{CGLBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bcbe & "元"
                    Case "{FMHBC}"
                        FCGXT.Grid1.Cell(m, n).Text = bczlj2 & "元"
                    Case "{WJJBC}"
                        ' Unlike the other price placeholders, {WJJBC} and {SBC} are left blank
                        ' instead of showing 0元 when their value is zero.
                        If Val(sndjz1) = 0 Then
                            FCGXT.Grid1.Cell(m, n).Text = ""
                        Else
                            FCGXT.Grid1.Cell(m, n).Text = sndjz1 & "元"
                        End If
                    Case "{SBC}"
                        If Val(bcbzc) = 0 Then
                            FCGXT.Grid1.Cell(m, n).Text = ""
                        Else
                            FCGXT.Grid1.Cell(m, n).Text = bcbzc & "元"
                        End If
                End Select
            Next
        Next

		' Second pass scans row by row for the first cell whose text is {XH} or {DSH}. Its row m
		' becomes the insertion point for every mix block, and pd stops the outer loop so m keeps
		' that row. If no marker exists, both loops run out and m ends at Grid1.Rows.
		pd = 0
		For m = 1 To FCGXT.Grid1.Rows - 1
			For n = 1 To FCGXT.Grid1.Cols - 1
				If FCGXT.Grid1.Cell(m, n).Text = "{XH}" Or FCGXT.Grid1.Cell(m, n).Text = "{DSH}" Then
					' ll comes from the row span of the grid selection after focusing the marker
					' cell. A selection covering rows 5 to 7 gives ll = 2, so each mix gets a
					' three-row block.
					FCGXT.Grid1.Cell(m, n).SetFocus()
					ll = (FCGXT.Grid1.Selection.LastRow - FCGXT.Grid1.Selection.FirstRow)
					pd = 1
					Exit For
				End If
			Next
			If pd Then Exit For
		Next
		' LSH counts the blocks written so far and is also the sequence number printed in {XH}.
		LSH = 0

		' Third pass walks every mix row of FHNTK.BG_HNT from row 1. The column numbers used below
		' (1 to 16) are positions in that grid.
		With FHNTK.BG_HNT
			For i = 1 To .Rows - 1
				' With 仅输出用到项 selected in ComboBox3, only rows whose column 15 is non-zero produce
				' a block. Any other selection writes a block for every row through the Else
				' branch.
				If FCGXT.ComboBox3.Text = "仅输出用到项" Then
					If .Cell(i, 15).DoubleValue <> 0 Then
						' Column 12 is a flat comma list read as triples: a material code followed
						' by two factors. A triple with factors 0.3 and 1.02 gives a quantity of
						' Round(0.3 × 1.02, 3) = 0.306.
						qdz = Split(.Cell(i, 12).Text, ",")
						' Quantities are reset per mix, so a category missing from this mix does
						' not inherit the previous mix's amount. The code variables are not reset,
						' but every amount that uses them first checks for a non-zero quantity.
						byzll = 0
						bazlj = 0
						bazzl = 0
						bmjl = 0
						bazhlj2 = 0
						bachl = 0
                        ' The / operator yields a Double. Six list entries give two triples, with
                        ' j running from 0 to 1.
                        For j = 0 To qdz.Length / 3 - 1
                            ' The category comes from zero-based index 6 of the material's CGCLCX
                            ' record. When two triples share a category, the later one overwrites
                            ' both quantity and code. A triple whose category matches none of the
                            ' cases is ignored.
                            qdjsfy = Split(CGCLCX(qdz(3 * j)), "┆")
                            Select Case qdjsfy(6)
                                Case "水泥"
                                    bazhlj2 = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    bcbe2 = qdz(3 * j)
                                Case "砂"
                                    bmjl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    bcbmjl = qdz(3 * j)
                                ' Three different category texts all feed the same slot: quantity
                                ' byzll and code bcbcgl, which {CGLHL} and {CGLFY} use.
                                Case "碎石", "卵石", "石子"
                                    byzll = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    bcbcgl = qdz(3 * j)
                                Case "粉煤灰"
                                    bazlj = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    byzlj = qdz(3 * j)
                                Case "外加剂"
                                    bazzl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    byzlj2 = qdz(3 * j)
                                Case "水"
                                    bachl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                    byzll2 = qdz(3 * j)
                            End Select
                        Next
						' The new block starts at row m + (ll + 1) × (LSH − 1). Inserting 1 + ll
						' rows there pushes the template down to m + (ll + 1) × LSH. With m = 5
						' and ll = 2, mix 1 inserts rows 5–7 and the template moves to 8; mix 2
						' inserts at 8 and the template moves to 11.
						LSH = LSH + 1
						FCGXT.Grid1.InsertRow(m + (ll + 1) * (LSH - 1), 1 + ll)
						' The template's first row, now directly below the new block, is copied
						' and pasted into the new block's first row. This brings in the
						' placeholder text that the loop below replaces.
						FCGXT.Grid1.Range(m + (ll + 1) * LSH, 1, m + (ll + 1) * LSH, FCGXT.Grid1.Cols - 1).CopyData()
						For cf = 1 To 2
							FCGXT.Grid1.Range(m + (ll + 1) * (LSH - 1), 1, m + (ll + 1) * (LSH - 1), FCGXT.Grid1.Cols - 1).PasteData()
						Next
                        ' Only the first row of the new block is scanned. {HLJE} and {BCHLJE} are
                        ' filled only through the +1 and +2 row checks inside the quantity cases,
                        ' so they must sit one or two rows below a quantity placeholder in the
                        ' same column.
                        For n = 1 To FCGXT.Grid1.Cols - 1
                            Select Case FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text
                                Case "{XH}" '序号
                                    ' Under 仅输出用到项, skipped rows do not advance LSH, so the
                                    ' printed sequence stays consecutive.
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = LSH
                                Case "{DSH}" '定额
                                    ' {DSH} shows column 1 only when CheckBox7 is checked and
                                    ' column 5 is non-empty. In every other case it shows column
                                    ' 16.
                                    If frmmain.CheckBox7.Checked = True Then
                                        If .Cell(i, 5).Text <> "" Then
                                            dshdm = .Cell(i, 1).Text
                                        Else
                                            dshdm = .Cell(i, 16).Text
                                        End If
                                    Else
                                        dshdm = .Cell(i, 16).Text
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = dshdm
                                Case "{GCBW}" '工程项目部位
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 2).Text
                                Case "{HNTMCGG}" '混凝土名称+强度
                                    ' {HNTMCGG} joins columns 3 and 4 with no separator, while
                                    ' {QDDJ} shows column 4 alone.
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 3).Text & .Cell(i, 4).Text
                                Case "{QDDJ}"
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 4).Text
                                Case "{SNQD}"
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 5).Text
                                Case "{JP}" '级配
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 6).Text
                                Case "{SHB}"
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 7).Text
                                Case "{YSJ}" '运输距离
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 9).Text
                                Case "{BCJ}"
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 10).Text
                                Case "{ZJ}"
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 11).Text
                                Case "{BZ}" '备注
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 13).Text
                                Case "{SNHL}" '水泥含量
                                    ' {SNHL} prints the quantity even when it is 0. An {HLJE} cell
                                    ' one row below gets quantity × index 3 of the 水泥 record, and
                                    ' a {BCHLJE} cell two rows below gets quantity × index 4. Both
                                    ' go blank for a zero quantity, and {BCHLJE} also when index 4
                                    ' is zero.
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazhlj2
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bazhlj2 <> 0 Then
                                            ' FormatNumber uses 2 decimals, a leading digit, no
                                            ' parentheses and no digit grouping. 0.306 × 300 =
                                            ' 91.8 prints as 91.80, and 1234.5 prints as 1234.50
                                            ' without a separator.
                                            bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        ' Index 4 is tested through Val, so an empty or
                                        ' non-numeric field counts as zero and leaves the cell
                                        ' blank instead of printing 0.00.
                                        If bazhlj2 <> 0 And Val(Split(CGCLCX(bcbe2), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                ' {SNFY} prints the index-3 amount in its own cell and does not
                                ' look at the rows below.
                                Case "{SNFY}" '水泥总价
                                    If bazhlj2 <> 0 Then
                                        bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje

                                Case "{SNHL_kg}" '水泥_kg含量
                                    ' {SNHL_kg} scales the quantity by 1000, so 0.25 prints as
                                    ' 250. The amounts below still use the unscaled 0.25 times the
                                    ' price.
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazhlj2 * 1000
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bazhlj2 <> 0 Then
                                            bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If bazhlj2 <> 0 And Val(Split(CGCLCX(bcbe2), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                Case "{XGLHL}" '小骨料含量
                                    ' The 砂 quantity bmjl and code bcbmjl follow the same pattern
                                    ' as {SNHL}. A zero quantity prints 0 rather than a blank
                                    ' cell.
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bmjl
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bmjl <> 0 Then
                                            bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If bmjl <> 0 And Val(Split(CGCLCX(bcbmjl), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If

                                Case "{XGLFY}" '小骨料总价
                                    If bmjl <> 0 Then
                                        bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                                Case "{CGLHL}" '粗骨料含量
                                    ' For {CGLHL}, {WJJHL} and {FMHHL} a zero quantity prints as
                                    ' an empty cell, whereas {SNHL}, {XGLHL} and {SHL} print the
                                    ' 0.
                                    If byzll = 0 Or byzll = 0 Then
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = byzll
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If byzll <> 0 Then
                                            bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If byzll <> 0 And Val(Split(CGCLCX(bcbcgl), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                Case "{CGLFY}" '粗骨料总价
                                    If byzll <> 0 Then
                                        bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje

                                ' {WJJHL} and {WJJFY} pair the 外加剂 quantity bazzl with its code
                                ' byzlj2.
                                Case "{WJJHL}" '外加剂含量
                                    If bazzl = 0 Then
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazzl
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bazzl <> 0 Then
                                            bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If bazzl <> 0 And Val(Split(CGCLCX(byzlj2), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                Case "{WJJFY}" '外加剂总价
                                    If bazzl <> 0 Then
                                        bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                                ' {FMHHL} and {FMHFY} pair the 粉煤灰 quantity bazlj with its code
                                ' byzlj.
                                Case "{FMHHL}" '粉煤灰含量
                                    If bazlj = 0 Then
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazlj
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bazlj <> 0 Then
                                            bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(3), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If bazlj <> 0 And Val(Split(CGCLCX(byzlj), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(4), 2, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                Case "{FMHFY}" '粉煤灰总价
                                    If bazlj <> 0 Then
                                        bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                                ' Both {SHL} and {SHHL} take the 水 quantity. Water amounts are
                                ' formatted with 3 decimals instead of 2, so 0.18 × 4.5 prints as
                                ' 0.810.
                                Case "{SHL}", "{SHHL}" '水含量
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bachl
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                        If bachl <> 0 Then
                                            bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(3), 3, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                    End If
                                    If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                        If bachl <> 0 And Val(Split(CGCLCX(byzll2), "┆").GetValue(4)) <> 0 Then
                                            bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(4), 3, True, 0, 0)
                                        Else
                                            bchlje = ""
                                        End If
                                        FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                    End If
                                ' {SHFY} is the 3-decimal water amount using index 3 of the record
                                ' found under byzll2.
                                Case "{SHFY}" '水总价
                                    If bachl <> 0 Then
                                        bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(3), 3, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                            End Select
                        Next
                    End If
                Else
                    ' This branch writes every mix, with the same parsing, block layout and fills
                    ' as above.
                    qdz = Split(.Cell(i, 12).Text, ",")
                    ' Same per-mix reset as the filtered branch. Every row reaches this point, so
                    ' a row whose column 12 is empty still gets a block with zero or blank
                    ' quantities.
                    byzll = 0
                    bazlj = 0
                    bazzl = 0
                    bmjl = 0
                    bazhlj2 = 0
                    bachl = 0
                    For j = 0 To qdz.Length / 3 - 1
                        qdjsfy = Split(CGCLCX(qdz(3 * j)), "┆")
                        Select Case qdjsfy(6)
                            Case "水泥"
                                bazhlj2 = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                bcbe2 = qdz(3 * j)
                            Case "砂"
                                bmjl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                bcbmjl = qdz(3 * j)
                            Case "碎石", "卵石", "石子"
                                byzll = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                bcbcgl = qdz(3 * j)
                            Case "粉煤灰"
                                bazlj = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                byzlj = qdz(3 * j)
                            Case "外加剂"
                                bazzl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                byzlj2 = qdz(3 * j)
                            Case "水"
                                bachl = Math.Round(Val(qdz(3 * j + 1)) * Val(qdz(3 * j + 2)), 3)
                                byzll2 = qdz(3 * j)
                        End Select
                    Next
                    ' With no row skipped, LSH ends at BG_HNT.Rows − 1, giving one block and one
                    ' sequence number per mix row in grid order.
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + (ll + 1) * (LSH - 1), 1 + ll)
                    FCGXT.Grid1.Range(m + (ll + 1) * LSH, 1, m + (ll + 1) * LSH, FCGXT.Grid1.Cols - 1).CopyData()

                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + (ll + 1) * (LSH - 1), 1, m + (ll + 1) * (LSH - 1), FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    ' Placeholder handling here matches the filtered branch case for case. A
                    ' change to a placeholder's output has to be made in both branches, or the two
                    ' ComboBox3 choices will print differently.
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text
                            Case "{XH}" '序号
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = LSH
                            Case "{DSH}" '定额
                                If frmmain.CheckBox7.Checked = True Then
                                    If .Cell(i, 5).Text <> "" Then
                                        dshdm = .Cell(i, 1).Text
                                    Else
                                        dshdm = .Cell(i, 16).Text
                                    End If
                                Else
                                    dshdm = .Cell(i, 16).Text
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = dshdm
                            Case "{GCBW}" '工程项目部位
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 2).Text
                            Case "{HNTMCGG}" '混凝土名称+强度
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 3).Text & .Cell(i, 4).Text
                            Case "{QDDJ}"
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 4).Text
                            Case "{SNQD}"
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 5).Text
                            Case "{JP}" '级配
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 6).Text
                            Case "{SHB}"
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 7).Text
                            Case "{YSJ}" '运输距离
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 9).Text
                            Case "{BCJ}"
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 10).Text
                            Case "{ZJ}"
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 11).Text
                            Case "{BZ}" '备注
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = .Cell(i, 13).Text
                            Case "{SNHL}" '水泥含量
                                ' As in the filtered branch, the {HLJE} and {BCHLJE} amounts
                                ' depend on those markers sitting one and two rows below in the
                                ' same column.
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazhlj2
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bazhlj2 <> 0 Then
                                        bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bazhlj2 <> 0 And Val(Split(CGCLCX(bcbe2), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{SNFY}" '水泥总价
                                If bazhlj2 <> 0 Then
                                    bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje

                            Case "{SNHL_kg}" '水泥_kg含量
                                ' The kg display again multiplies only the printed quantity by
                                ' 1000; amounts below keep the unscaled quantity.
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazhlj2 * 1000
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bazhlj2 <> 0 Then
                                        bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bazhlj2 <> 0 And Val(Split(CGCLCX(bcbe2), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bazhlj2 * Split(CGCLCX(bcbe2), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{XGLHL}" '小骨料含量
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bmjl
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bmjl <> 0 Then
                                        bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bmjl <> 0 And Val(Split(CGCLCX(bcbmjl), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{XGLFY}" '小骨料总价
                                If bmjl <> 0 Then
                                    bchlje = FormatNumber(bmjl * Split(CGCLCX(bcbmjl), "┆").GetValue(3), 2, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                            Case "{CGLHL}" '粗骨料含量
                                If byzll = 0 Or byzll = 0 Then
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = byzll
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If byzll <> 0 Then
                                        bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If byzll <> 0 And Val(Split(CGCLCX(bcbcgl), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{CGLFY}" '粗骨料总价
                                If byzll <> 0 Then
                                    bchlje = FormatNumber(byzll * Split(CGCLCX(bcbcgl), "┆").GetValue(3), 2, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                            Case "{WJJHL}" '外加剂含量
                                If bazzl = 0 Then
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazzl
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bazzl <> 0 Then
                                        bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bazzl <> 0 And Val(Split(CGCLCX(byzlj2), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{WJJFY}" '外加剂总价
                                If bazzl <> 0 Then
                                    bchlje = FormatNumber(bazzl * Split(CGCLCX(byzlj2), "┆").GetValue(3), 2, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                            Case "{FMHHL}" '粉煤灰含量
                                If bazlj = 0 Then
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bazlj
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bazlj <> 0 Then
                                        bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(3), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bazlj <> 0 And Val(Split(CGCLCX(byzlj), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(4), 2, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{FMHFY}" '粉煤灰总价
                                If bazlj <> 0 Then
                                    bchlje = FormatNumber(bazlj * Split(CGCLCX(byzlj), "┆").GetValue(3), 2, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                            ' Water keeps its 3-decimal formatting in this branch as well.
                            Case "{SHL}", "{SHHL}" '水含量
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bachl
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = "{HLJE}" Then
                                    If bachl <> 0 Then
                                        bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(3), 3, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 1, n).Text = bchlje
                                End If
                                If FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = "{BCHLJE}" Then
                                    If bachl <> 0 And Val(Split(CGCLCX(byzll2), "┆").GetValue(4)) <> 0 Then
                                        bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(4), 3, True, 0, 0)
                                    Else
                                        bchlje = ""
                                    End If
                                    FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1) + 2, n).Text = bchlje
                                End If
                            Case "{SHFY}" '水总价
                                If bachl <> 0 Then
                                    bchlje = FormatNumber(bachl * Split(CGCLCX(byzll2), "┆").GetValue(3), 3, True, 0, 0)
                                Else
                                    bchlje = ""
                                End If
                                FCGXT.Grid1.Cell(m + (ll + 1) * (LSH - 1), n).Text = bchlje
                        End Select
                    Next
                End If
			Next
		End With
		' After the loop, the ll + 1 template rows start at m + (ll + 1) × LSH and are deleted.
		' With m = 5, ll = 2 and two mixes, rows 11 to 13 go. When no block was written, LSH is 0
		' and the template at rows m to m + ll is removed.
		FCGXT.Grid1.Range(m + (ll + 1) * LSH, 1, m + (ll + 1) * LSH + ll, FCGXT.Grid1.Cols - 1).DeleteByRow()
        ' Final pass hands every cell text, filled or untouched, to CGXTR and writes back what it
        ' returns. It runs after the deletion, so the removed template rows are not processed.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)

            Next
        Next
		' Repainting is re-enabled, and Refresh forces one redraw of all changes made while it was
		' off.
		FCGXT.Grid1.AutoRedraw = True
		FCGXT.Grid1.Refresh()
	End Sub
End Class

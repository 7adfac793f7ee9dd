' Fills a template grid (FCGXT.Grid1) with one row per marked row of FCGXT.Grid4. Each sub finds
' the template row by its "{DW}" cell, inserts a copy of it above itself for each output line, and
' swaps the brace placeholders in the copy for values. It then deletes the template row, passes
' every cell of Grid1 through CGXTR, and redraws. GLJYLHJ fetches each line's fields through
' CGCLCX or CGHNTCX, chosen by DM.gljfl. GLJZDCL reads Grid4's own columns and also writes a grand
' total. Both run under On Error Resume Next, so a failing statement is skipped and the sub
' carries on.
Partial Public Class CG_QD
    Public Sub GLJYLHJ()
        '--------------------
        On Error Resume Next

        '-------------------------
        '功能:导出“工料机预算”表
        'Exp_GLJYLHJ
        'D:工料机预算.xls
        'S:Grid1.Col=S{GL}
        '-------------------------
        pd = False
        ' Scans row by row, left to right, for the first cell holding "{DW}"; that row is the
        ' template and m is left pointing at it.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{DW}" Then
                    pd = True
                    Exit For
                End If
            Next n
            ' The inner Exit For only leaves the column loop, so pd is needed to stop the row loop
            ' with m still on the template row.
            If pd = True Then
                Exit For
            End If
        Next m
        ' Repainting is switched off while rows are inserted and filled, and switched back on at
        ' the end.
        FCGXT.Grid1.AutoRedraw = False
        Dim FmBODY() As String
        ' LSH is both the sequence number written into "{XH}" and the offset from m. After k
        ' insertions the template sits at m+k and the newest filled row at m+k-1.
        LSH = 0
        With FCGXT.Grid4
            For i = 1 To .Rows - 1
                ' Only Grid4 rows whose first column is "1" are exported.
                If .Cell(i, 1).Text = "1" Then
                    ' The category code from DM.gljfl picks the branch. A marked row whose
                    ' category is not 10, 20, 40, 41 or 50 matches no case, so it adds no row and
                    ' uses up no sequence number.
                    Select Case DM.gljfl(.Cell(i, 2).Text)

                        Case 10, 20 '材料输出形式
                            ' The lookup result is split on "┆". Field 0 is used as the name, 1 as
                            ' the spec, 2 as the unit, 5 as the price used in the total, and 3, 4
                            ' and 10 fill the other placeholders.
                            FmBODY = CGCLCX(.Cell(i, 2).Text).Split("┆")

                            LSH += 1
                            ' Inserting at m+LSH-1 puts the new blank row just above the template,
                            ' which moves down one row to m+LSH.
                            FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                            ' The template row, now at m+LSH, is copied and pasted into the blank
                            ' row above it, so the new row starts with the template's
                            ' placeholders.
                            FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                            Next
                            For n = 1 To FCGXT.Grid1.Cols - 1
                                ' Only cells whose whole text is a known placeholder are replaced;
                                ' any other text copied from the template is left for the CGXTR
                                ' pass.
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                    Case "{DSH}"
                                        ' When FrmMAIN.CheckBox7 is ticked, Grid4 column 5 is used
                                        ' as the code if it is not empty. Otherwise, or when it is
                                        ' empty, the code in column 2 is used.
                                        If FrmMAIN.CheckBox7.Checked Then
                                            If .Cell(i, 5).Text <> "" Then
                                                dshdm = .Cell(i, 5).Text
                                            Else
                                                dshdm = .Cell(i, 2).Text
                                            End If
                                        Else
                                            dshdm = .Cell(i, 2).Text
                                        End If
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dshdm
                                    Case "{CLMCGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0) + FmBODY(1)
                                    Case "{CLMC}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0)
                                    Case "{CLGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(1)
                                    Case "{DW}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(2)
                                    Case "{DJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(5)
                                    Case "{YSJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(3)
                                    Case "{XJ}"

                                        ' If the lookup string has fewer than eleven fields,
                                        ' reading FmBODY(10) raises an error. The assignment is
                                        ' then skipped and the cell keeps "{XJ}".
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(10)
                                    Case "{BCJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(4)
                                    Case "{YL}"
                                        ' The quantity comes from Grid4 column 4, rounded to three
                                        ' decimals.
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(.Cell(i, 4).DoubleValue, 3)
                                    Case "{ZJ}"
                                        ' The total uses the quantity already rounded to three
                                        ' places. For example, 12.34567 becomes 12.346, and 12.346
                                        ' × Val("5.5") = 67.903 rounds to 68. Math.Round rounds
                                        ' halves to even, so 2.5 gives 2. Val turns non-numeric
                                        ' text into 0.
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(Math.Round(.Cell(i, 4).DoubleValue, 3) * Val(FmBODY(5)), 0)
                                End Select
                            Next
                        Case 40, 41 '混凝土表达式

                            ' Categories 40 and 41 take their fields from CGHNTCX but split and
                            ' place them the same way as the material branch.
                            FmBODY = CGHNTCX(.Cell(i, 2).Text).Split("┆")

                            LSH += 1
                            FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                            FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                            Next
                            For n = 1 To FCGXT.Grid1.Cols - 1
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                    Case "{DSH}"
                                        If FrmMAIN.CheckBox7.Checked Then
                                            If .Cell(i, 5).Text <> "" Then
                                                dshdm = .Cell(i, 5).Text
                                            Else
                                                dshdm = .Cell(i, 2).Text
                                            End If
                                        Else
                                            dshdm = .Cell(i, 2).Text
                                        End If
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dshdm
                                    Case "{CLMCGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0) + FmBODY(1)
                                    Case "{CLMC}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0)
                                    Case "{CLGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(1)
                                    Case "{DW}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(2)
                                    Case "{DJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(5)
                                    Case "{YSJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(3)
                                    Case "{XJ}"

                                        ' In this branch "{XJ}" gets field 3, the same field as
                                        ' "{YSJ}", not field 10.
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(3)
                                    Case "{BCJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(4)
                                    Case "{YL}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(.Cell(i, 4).DoubleValue, 3)
                                    Case "{ZJ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(Math.Round(.Cell(i, 4).DoubleValue, 3) * Val(FmBODY(5)), 0)
                                End Select
                            Next

                        Case 50 '调整表达式

                            ' Category 50 uses the same CGCLCX lookup as categories 10 and 20.
                            FmBODY = CGCLCX(.Cell(i, 2).Text).Split("┆")

                            LSH += 1
                            FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                            FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                            Next
                            For n = 1 To FCGXT.Grid1.Cols - 1
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                    Case "{DSH}"
                                        ' Unlike the other branches, this branch ignores CheckBox7
                                        ' and always writes the Grid4 column 2 code.
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text
                                    Case "{CLMCGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0) + FmBODY(1)
                                    Case "{CLMC}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(0)
                                    Case "{CLGG}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(1)
                                    Case "{DW}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(2)
                                    Case "{DJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(5)
                                    Case "{YSJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(3)
                                    Case "{XJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(10)
                                    Case "{BCJ}"

                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FmBODY(4)
                                    Case "{YL}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(.Cell(i, 4).DoubleValue, 3)
                                    Case "{ZJ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Math.Round(Math.Round(.Cell(i, 4).DoubleValue, 3) * Val(FmBODY(5)), 0)
                                End Select
                            Next
                    End Select
                End If

            Next
        End With
        ' The template row is now at m+LSH, below the last filled row, and is removed. When
        ' nothing was exported, LSH is 0 and the template row at m itself is removed.
        FCGXT.Grid1.Row(m + LSH).Delete()

        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' CGXTR is applied to every cell of Grid1, including the rows just filled in.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next

        ' Repainting is turned back on and Refresh shows all the changes at once.
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()

        '----------------
    End Sub
    ''' <summary>
    ''' Builds the material table straight from Grid4's columns: 2 code, 3 name, 4 unit, 5 quantity,
    ''' 6 price, 7 the "{XJ}" value. It also keeps a running total for the "{ZJ}" cells.
    ''' </summary>
    Public Sub GLJZDCL()
        '--------------------
        On Error Resume Next

        '-------------------------
        '功能:导出“工料机表”――主要材料表
        'Exp_GLJZDCL
        'D:主要材料表.xls
        'S:Grid1.Col=A{GL}
        '-------------------------
        pd = False
        ' The template row is found the same way as in GLJYLHJ: the first row with a "{DW}" cell,
        ' kept in m.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{DW}" Then
                    pd = True
                    Exit For
                End If
            Next n
            If pd = True Then
                Exit For
            End If
        Next m
        FCGXT.Grid1.AutoRedraw = False

        LSH = 0
        With FCGXT.Grid4
            Dim zjhj As Double
            ' zjhj adds up quantity × price over all exported rows and is written out once, after
            ' every row is in place.
            zjhj = 0
            For i = 1 To .Rows - 1
                ' Every marked row is exported; there is no category lookup, so the numbers in
                ' "{XH}" run without gaps.
                If .Cell(i, 1).Text = "1" Then
                    LSH += 1
                    ' The same insert-above-template, copy and paste steps as GLJYLHJ, with the
                    ' template moving down one row each time.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                            Case "{DSH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text
                            Case "{CLMCGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 3).Text
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 4).Text

                            Case "{GCL}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 5).Text

                            Case "{XXJ}"

                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 6).Text
                            Case "{HJ}"

                                ' The line amount is the unrounded product of Grid4 columns 5 and
                                ' 6.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 5).DoubleValue * .Cell(i, 6).DoubleValue
                            Case "{XJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 7).Text
                        End Select
                    Next
                    ' The total uses the same product, so it matches the sum of the "{HJ}" cells
                    ' before any rounding.
                    zjhj = zjhj + .Cell(i, 5).DoubleValue * .Cell(i, 6).DoubleValue
                End If
            Next
            ' Removes the template row, which sits just below the last inserted row.
            FCGXT.Grid1.Row(m + LSH).Delete()
            ' Every "{ZJ}" cell in the whole grid, not just in the data rows, gets the total
            ' rounded to a whole number. For example, 2 × 3.5 + 4 × 1.25 = 12. This runs before
            ' the CGXTR pass, so that pass sees the number and not the placeholder.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{ZJ}"
                            FCGXT.Grid1.Cell(m, n).Text = Math.Round(zjhj, 0)
                    End Select
                Next
            Next
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    ' All cells, including the total cells, go through CGXTR.
                    FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
                Next
            Next

            ' Repainting resumes only after all replacements are done.
            FCGXT.Grid1.AutoRedraw = True
            FCGXT.Grid1.Refresh()
        End With
    End Sub

End Class

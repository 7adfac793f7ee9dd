' Fills report templates loaded into grids: each routine finds placeholder text such as {XH} in a
' template grid and replaces it with values read from grids and controls on other forms (FSJK,
' FCLK, FFLK, FXMQD, FJCDJ). Almost every routine then passes each cell through CGXTR. Repeating
' rows are made by finding the row that holds a placeholder, inserting a copy of it above itself
' for each source record, filling the copy, and finally deleting the template row. The loop
' variables m, n, i, j, k, LSH and pd are not declared in these routines, and m in particular
' still holds the found template row after the search loops exit. XTGZMS picks one of three
' template folders and column layouts for the fee-rate reports.
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

#Region "时间及费率调整"
    '------时间及费率调整
    Sub Sjjs()
        ' Each failing statement is skipped. A missing placeholder or a bad cell reference
        ' therefore leaves the grid partly filled instead of stopping the routine.
        On Error Resume Next
        ' Redraw stays off during the bulk edits and is turned back on at the end.
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        ' Finds the first cell whose text is exactly {KYJXH}. Both loops exit on the match, so m
        ' keeps that row, which serves as the template for every generated line.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{KYJXH}" Then
                    pd = True
                    Exit For
                End If
            Next n
            If pd = True Then
                Exit For
            End If
        Next m
        ' LSH counts the inserted rows and is also the sequence number written into {XH}.
        LSH = 0

        With FSJK.BG_SJJS
            For i = 1 To .Rows - 1

                LSH = LSH + 1
                ' Worked example with the template at row 5: the first record inserts at 5, which
                ' pushes the template to 6, and row 6 is copied into row 5. The second record
                ' inserts at 6, the template moves to 7 and is copied into 6. The template
                ' therefore always sits at m+LSH, and the filled rows stay in source order above
                ' it.
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        Case "{XH}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                        Case "{FQMC}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 1).Text
                        Case "{KYJXH}"
                            ' When column 2 of the source row is empty, this cell, {DJ} and {XJ}
                            ' are blanked, while {FQMC}, {TS} and {QZ} are still filled.
                            If .Cell(i, 2).Text <> "" Then
                                ' Joins column 2, a line break, 出水量 with column 7 and m3/h, then
                                ' 台班费 with column 6 and 元.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text & vbCrLf & "出水量" & .Cell(i, 7).Text & "m3/h  台班费" & .Cell(i, 6).Text & "元"
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If

                        Case "{TS}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 3).Text
                        Case "{DJ}"
                            If .Cell(i, 2).Text <> "" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 4).Text
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If

                        Case "{QZ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 5).Text
                        Case "{XJ}"
                            If .Cell(i, 2).Text <> "" Then
                                ' Example: column 4 = 200 and column 5 = 30 give 200*30/100, which
                                ' FormatNumber shows with three decimals as 60.000.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100, 3)
                            Else
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If

                    End Select
                Next n
            Next i
        End With
        ' After the last insert the template row sits directly below the filled rows, so this
        ' deletes it. With no source rows LSH is 0, and row m itself is removed.
        FCGXT.Grid1.Row(m + LSH).Delete()

        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' This CGXTR pass runs before the single-value placeholders below are replaced, so
                ' the values written there are not passed through CGXTR.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next n
        Next m

        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' Every occurrence of these placeholders, anywhere in the grid, takes the current
                ' text of the matching FSJK control.
                Select Case FCGXT.Grid1.Cell(m, n).Text
                    Case "{SSL}"
                        FCGXT.Grid1.Cell(m, n).Text = FSJK.DomainUpDown3.Text
                    Case "{SJXS}"
                        FCGXT.Grid1.Cell(m, n).Text = FSJK.TextBox25.Text
                    Case "{NLXS}"
                        FCGXT.Grid1.Cell(m, n).Text = FSJK.TextBox24.Text
                    Case "{TXF}"
                        FCGXT.Grid1.Cell(m, n).Text = FSJK.TextBox23.Text
                    Case "{FJHJ}"
                        FCGXT.Grid1.Cell(m, n).Text = FSJK.Label42.Text
                End Select
            Next n
        Next m
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
    End Sub
    '---------费率表
    Sub fsj()
        ' Each {SJ}, {FJ} or {电价说明} cell takes column 8 from the first FCLK row whose 材料分类 column
        ' is 水, 风 or 电. If no row matches, the placeholder text stays.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                Select Case FCGXT.Grid1.Cell(m, n).Text
                    Case "{SJ}"
                        With FCLK.GRID1
                            For i = 1 To .Rows - 1
                                If .Cell(i, GRID_COL("材料分类")).Text = "水" Then
                                    FCGXT.Grid1.Cell(m, n).Text = .Cell(i, 8).Text
                                    Exit For
                                End If
                            Next i
                        End With
                    Case "{FJ}"
                        With FCLK.GRID1
                            For i = 1 To .Rows - 1
                                If .Cell(i, GRID_COL("材料分类")).Text = "风" Then
                                    FCGXT.Grid1.Cell(m, n).Text = .Cell(i, 8).Text
                                    Exit For
                                End If
                            Next i
                        End With
                    Case "{电价说明}"
                        With FCLK.GRID1
                            For i = 1 To .Rows - 1
                                If .Cell(i, GRID_COL("材料分类")).Text = "电" Then
                                    ' The value is prefixed with 电价= so the cell reads as a
                                    ' sentence.
                                    FCGXT.Grid1.Cell(m, n).Text = "电价=" & .Cell(i, 8).Text
                                    Exit For
                                End If
                            Next i
                        End With
                End Select
            Next n
        Next m
        ' CGXTR runs after the price substitutions, so the filled prices also pass through it.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next n
        Next m
    End Sub
#End Region

#Region "费率表报告"
    Sub Flb()
        '"费率表"
        On Error Resume Next
        With Grid1
            ' Each rule mode has its own template folder. Any other XTGZMS value opens no file and
            ' skips all filling below.
            If XTGZMS = 1 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\费率明细表.flx")
            ElseIf XTGZMS = 2 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\部颁水利\费率明细表.flx")
            ElseIf XTGZMS = 3 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\04水电\费率明细表.flx")
            End If
            .AutoRedraw = False
            .Refresh()

        End With
        If XTGZMS = 1 Then
            With FFLK.BG_FL
                ' Output rows start at template row 6, and k advances only when a row is written.
                k = 6
                ' Row 1 of BG_FL is skipped. A rate row is copied only if column 1 is non-empty
                ' and equals column 24 of some FXMQD.GridM row, and Exit For writes it once even
                ' when several rows match.
                For i = 2 To .Rows - 1
                    For j = 1 To FXMQD.GridM.Rows - 1
                        If .Cell(i, 1).Text <> "" And .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 24).Text Then
                            For m = 1 To 13
                                Grid1.Cell(k, m).Text = .Cell(i, m).Text
                            Next m
                            ' Report column 14 holds the GCSJ parameter, so source columns 14 to
                            ' 16 shift one place right into report columns 15 to 17.
                            Grid1.Cell(k, 14).Text = GetPValuebyCode("GCSJ")
                            For m = 15 To 17
                                Grid1.Cell(k, m).Text = .Cell(i, m - 1).Text
                            Next m
                            k = k + 1
                            Exit For
                        End If
                    Next j
                Next i
                ' Optional columns are deleted from the highest index down, so each deletion
                ' leaves the columns still to be checked in place. Deleting 15 first, for example,
                ' would move 17 to 16.
                If FFLK.CheckBox6.Checked = False Then
                    Grid1.Column(17).Delete()
                End If
                If FFLK.CheckBox5.Checked = False Then
                    Grid1.Column(16).Delete()
                End If
                If FFLK.CheckBox1.Checked = False Then
                    Grid1.Column(15).Delete()
                End If
            End With
        ElseIf XTGZMS = 2 Then
            With FFLK.BG_FL
                k = 6
                For i = 2 To .Rows - 1
                    For j = 1 To FXMQD.GridM.Rows - 1
                        ' Same matching rule for mode 2, with nine direct columns.
                        If .Cell(i, 1).Text <> "" And .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 24).Text Then
                            For m = 1 To 9
                                Grid1.Cell(k, m).Text = .Cell(i, m).Text
                            Next m
                            ' GCSJ goes into column 10, so source columns 10 to 12 land in 11 to
                            ' 13.
                            Grid1.Cell(k, 10).Text = GetPValuebyCode("GCSJ")
                            For m = 11 To 13
                                Grid1.Cell(k, m).Text = .Cell(i, m - 1).Text
                            Next m
                            k = k + 1
                            Exit For
                        End If
                    Next j
                Next i
                If FFLK.CheckBox6.Checked = False Then
                    Grid1.Column(13).Delete()
                End If
                If FFLK.CheckBox5.Checked = False Then
                    Grid1.Column(12).Delete()
                End If
                If FFLK.CheckBox1.Checked = False Then
                    Grid1.Column(11).Delete()
                End If
            End With
        ElseIf XTGZMS = 3 Then
            With FFLK.BG_FL
                k = 6
                For i = 2 To .Rows - 1
                    For j = 1 To FXMQD.GridM.Rows - 1
                        ' Mode 3 copies ten direct columns.
                        If .Cell(i, 1).Text <> "" And .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 24).Text Then
                            For m = 1 To 10
                                Grid1.Cell(k, m).Text = .Cell(i, m).Text
                            Next m
                            ' GCSJ takes column 11, so source columns 11 to 13 land in 12 to 14.
                            Grid1.Cell(k, 11).Text = GetPValuebyCode("GCSJ")
                            For m = 12 To 14
                                Grid1.Cell(k, m).Text = .Cell(i, m - 1).Text
                            Next m
                            k = k + 1
                            Exit For
                        End If
                    Next j
                Next i
                If FFLK.CheckBox6.Checked = False Then
                    Grid1.Column(14).Delete()
                End If
                If FFLK.CheckBox5.Checked = False Then
                    Grid1.Column(13).Delete()
                End If
                If FFLK.CheckBox1.Checked = False Then
                    Grid1.Column(12).Delete()
                End If
            End With
        End If
        ' The CGXTR pass runs after the optional columns are removed, so it only touches the
        ' columns that remain.
        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next n
        Next m
        Grid1.Locked = False
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
    '-----生成费率表结果
    Sub flb_jg()
        On Error Resume Next
        With Grid1
            ' Mode 1 uses a separate result template. Modes 2 and 3 open the same templates as Flb
            ' and get only the CGXTR pass, because filling below happens only when XTGZMS is 1.
            If XTGZMS = 1 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\费率明细表结果.flx")
            ElseIf XTGZMS = 2 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\部颁水利\费率明细表.flx")
            ElseIf XTGZMS = 3 Then
                .OpenFile(Application.StartupPath & "\FLEXGRID\04水电\费率明细表.flx")
            End If
            .AutoRedraw = False
            .Refresh()
        End With
        If XTGZMS = 1 Then
            ' Finds the template row of the 建筑 section by its {MC_JZ} placeholder.
            pd = False
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{MC_JZ}" Then
                        pd = True
                        Exit For
                    End If
                Next n
                If pd = True Then
                    Exit For
                End If
            Next m
            LSH = 0
            With FFLK.BG_FL
                For i = 2 To .Rows - 1
                    For j = 1 To FXMQD.GridM.Rows - 1
                        ' This section takes only rate rows that appear in the project list and
                        ' whose column 17 is 建筑.
                        If .Cell(i, 1).Text <> "" And .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 24).Text And .Cell(i, 17).Text = "建筑" Then
                            LSH = LSH + 1
                            ' Uses the same insert-above-template scheme as Sjjs, so the template
                            ' remains at m+LSH.
                            Grid1.InsertRow(m + LSH - 1, 1)
                            Grid1.Range(m + LSH, 1, m + LSH, Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                Grid1.Range(m + LSH - 1, 1, m + LSH - 1, Grid1.Cols - 1).PasteData()
                            Next cf

                            For n = 1 To FCGXT.Grid1.Cols - 1
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH_JZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                    Case "{MC_JZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 1).Text
                                    Case "{CSF_JZ}"
                                        ' Columns 9, 12 and 13 fill the {CSF_JZ}, {JJF_JZ} and
                                        ' {LR_JZ} cells, and {SJ_JZ} takes the GCSJ parameter.
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 9).Text
                                    Case "{JJF_JZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 12).Text
                                    Case "{LR_JZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 13).Text
                                    Case "{SJ_JZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = GetPValuebyCode("GCSJ")
                                End Select
                            Next n
                            Exit For
                        End If
                    Next j
                Next i
            End With
            ' Deletes the 建筑 template row once all matching rows have been inserted.
            FCGXT.Grid1.Row(m + LSH).Delete()

            pd = False
            ' The search starts again from the top, because the rows inserted and deleted above
            ' have moved the 安装 template.
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{MC_AZ}" Then
                        pd = True
                        Exit For
                    End If
                Next n
                If pd = True Then
                    Exit For
                End If
            Next m
            LSH = 0
            With FFLK.BG_FL
                For i = 2 To .Rows - 1
                    For j = 1 To FXMQD.GridM.Rows - 1
                        ' Same rule as the 建筑 section, but for rows whose column 17 is 安装.
                        If .Cell(i, 1).Text <> "" And .Cell(i, 1).Text = FXMQD.GridM.Cell(j, 24).Text And .Cell(i, 17).Text = "安装" Then
                            LSH = LSH + 1
                            Grid1.InsertRow(m + LSH - 1, 1)
                            Grid1.Range(m + LSH, 1, m + LSH, Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                Grid1.Range(m + LSH - 1, 1, m + LSH - 1, Grid1.Cols - 1).PasteData()
                            Next cf

                            For n = 1 To FCGXT.Grid1.Cols - 1
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                    Case "{MC_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 1).Text
                                    Case "{CSF_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 9).Text
                                    Case "{JJF_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 12).Text
                                    Case "{LR_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 13).Text
                                    Case "{SJ_AZ}"
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = GetPValuebyCode("GCSJ")
                                End Select
                            Next n
                            Exit For
                        End If
                    Next j
                Next i
            End With
            ' Removes the 安装 template row.
            FCGXT.Grid1.Row(m + LSH).Delete()


        End If
        ' CGXTR pass over the finished grid.
        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next n
        Next m
        Grid1.Locked = False
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
#End Region


#Region "基础单价组成明细表"
    Sub Jcdjzcb()
        On Error Resume Next
        With Grid1
            ' Always opens the 浙江水利 template, whatever XTGZMS holds.
            .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\基础单价组成表.flx")
            .AutoRedraw = False
            .Refresh()
            ' Rows 1 to 9 and columns 1 to 5 make up one item block, which is ten rows per item.
            ' The block is copied once here and pasted again for each later item.
            .Range(1, 1, 9, 5).SelectCells()
            .Selection.CopyData()
            .Cell(0, 0).SetFocus()
        End With
        With Grid1
            .AutoRedraw = False
        End With

        Dim LS As Short
        With FJCDJ.GridM
            ' LS counts the items written, and the block for item LS starts at row 1+10*LS.
            LS = 0
            For i = 1 To .Rows - 1
                ' Tag 1 in column 5 marks an item header row. Tag 2 marks that item's component
                ' rows listed below it.
                If .Cell(i, 5).Tag = "1" Then
                    ' The header name goes into block row 3, for example row 3 for the first item
                    ' and row 13 for the second.
                    Grid1.Cell(3 + 10 * LS, 2).Text = .Cell(i, 6).Text
                    ' The price text is column 15, then 元/, then the unit from column 10.
                    Grid1.Cell(3 + 10 * LS, 5).Text = .Cell(i, 15).Text & "元/" & .Cell(i, 10).Text
                    m = 5
                    ' Scans at most ten following rows and stops at the next header. Tag 2 rows
                    ' fill block rows from row 5 downward, and rows with any other tag are
                    ' skipped.
                    For j = 1 To 10
                        If .Cell(i + j, 5).Tag = "1" Then
                            Exit For
                        ElseIf .Cell(i + j, 5).Tag = "2" Then
                            Grid1.Cell(m + 10 * LS, 2).Text = .Cell(i + j, 6).Text
                            Grid1.Cell(m + 10 * LS, 3).Text = .Cell(i + j, 10).Text
                            Grid1.Cell(m + 10 * LS, 4).Text = .Cell(i + j, 15).Text
                            Grid1.Cell(m + 10 * LS, 5).Text = .Cell(i + j, 12).Text
                            m = m + 1
                        End If
                    Next j
                    LS = LS + 1
                    ' After the third and sixth items, page breaks are added at rows 30 and 60,
                    ' where those blocks end.
                    If LS = 3 Then
                        Grid1.HPageBreaks.Add(30)
                    End If
                    If LS = 6 Then
                        Grid1.HPageBreaks.Add(60)
                    End If

                    ' The grid grows by ten rows, and the saved block is pasted where the next
                    ' item's block starts.
                    Grid1.Rows = Grid1.Rows + 10
                    Grid1.Range(1 + LS * 10, 1, 1 + LS * 10, 1).SelectCells()
                    Grid1.Selection.PasteData()
                    Grid1.Cell(0, 0).SetFocus()
                End If
            Next
        End With
        ' A fresh block is pasted after every item, so the last ten rows are always an unused copy
        ' and are dropped here.
        Grid1.Rows = Grid1.Rows - 10
        Grid1.DefaultRowHeight = 30
        With Grid1
            .Locked = False
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
#End Region

End Class

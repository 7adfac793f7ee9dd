' Expands a template row in FCGXT.Grid1 into one filled row per qualifying source record. Each
' routine first scans for the template row's marker. For every match, it then inserts a row above
' the template, pastes the template's cells into it, and replaces each placeholder with values
' from the record. The shared fields m (template row found by the scan) and LSH (rows inserted so
' far) tie the steps together: after each insertion the template sits at row m+LSH, so it is
' deleted once filling ends. Every cell then passes through CGXTR and redraw is restored. ZCYSDJFX
' reads Grid4 and FCLK.GRID1, while Jxdjhzb reads the main form's BG_SJCL and the strings from
' CGJXCX and CGJXFY.
Partial Public Class CG_QD
#Region "定额单价预算定额转存"
    Public Sub ZCYSDJFX()
        ' Any failing cell access or array index is skipped silently and execution continues with
        ' the next statement.
        On Error Resume Next
        ' Repainting is suspended so the many inserts and writes do not redraw one by one; it is
        ' switched back on at the end.
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        '标准预算单价分析-查找行列
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' Exit For leaves only the column loop; pd then breaks the row loop below, so m
                ' stays on the template row.
                If FCGXT.Grid1.Cell(m, n).Text = "{CLMC}" Or FCGXT.Grid1.Cell(m, n).Text = "{CLMCGG}" Then pd = True : Exit For
            Next n
            If pd Then Exit For
        Next m
        LSH = 0
        '标准预算单价分析-填写数据
        With FCGXT.Grid4
            For i = 1 To .Rows - 1
                '标准预算单价分析-分析第一行
                If .Cell(i, 1).Text = "1" And pd Then
                    LSH = LSH + 1
                    Dim AR() As String = {"", "", "", "", ""}
                    '查找该单价下的材料行
                    For j = 1 To FCLK.GRID1.Rows - 1
                        ' j becomes the FCLK.GRID1 row whose code in column 1 equals this row's
                        ' code in column 2.
                        If FCLK.GRID1.Cell(j, 1).Text = .Cell(i, 2).Text Then Exit For
                    Next j
                    ' Column 13 holds comma-separated values; positions 0 to 4 feed YJ, BZF/ZXF,
                    ' YZF, YSBXF and CGBGF below.
                    AR = Split(FCLK.GRID1.Cell(j, 13).Text, ",")
                    ' Example with the template at row 5: the first hit gives LSH=1, the new row 5
                    ' pushes the template to 6, and row 6 is copied into 5. The second hit gives
                    ' LSH=2, the new row 6 pushes the template to 7, and row 7 is copied into 6.
                    ' Filled rows therefore keep source order above the template.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next cf
                    '标准预算单价分析-生成第一行
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        '标准预算单价分析第一栏
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}"
                                ' The sequence placeholder receives the running count of rows
                                ' inserted so far.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                            Case "{DSH}"
                                ' With CheckBox7 checked, column 5 replaces the column 2 code
                                ' unless column 5 is empty.
                                If My.Forms.FrmMAIN.CheckBox7.Checked Then
                                    If Not .Cell(i, 5).Text = "" Then
                                        dshdm = .Cell(i, 5).Text
                                    Else
                                        dshdm = .Cell(i, 2).Text
                                    End If
                                Else
                                    dshdm = .Cell(i, 2).Text
                                End If
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dshdm
                            Case "{CLMCGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 2).Text & FCLK.GRID1.Cell(j, 3).Text
                            Case "{CLMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 2).Text
                            Case "{CLGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 3).Text
                            Case "{DW}"
                                '标准预算单价分析-单位
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 4).Text
                                '标准预算单价分析-预算指标
                            Case "{YJ}"
                                If AR(0) = "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(0)
                            Case "{BZF}", "{ZXF}"
                                If AR(1) = "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(1)
                            Case "{YZF}"
                                If AR(2) = "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(2)
                            Case "{YSBXF}"
                                If AR(3) = "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(3)
                            Case "{YF}"
                                ' Val turns empty or non-numeric text into 0; "12.5" and "3" give
                                ' 15.5, and a zero sum leaves the cell blank rather than showing
                                ' 0.
                                If Val(AR(2)) + Val(AR(3)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Val(AR(2)) + Val(AR(3))
                                End If
                            Case "{CGBGF}"
                                If AR(4) = "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(4)
                            Case "{CLJG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 8).Text
                            Case "{XJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FCLK.GRID1.Cell(j, 7).Text
                        End Select
                    Next n
                End If
            Next i
        End With
        ' The template now sits at m+LSH; with LSH=0 that is row m itself, so the template is
        ' removed even when nothing was filled.
        FCGXT.Grid1.Row(m + LSH).Delete()
        '标准预算单价分析-取消标记
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' CGXTR runs over every cell of the sheet, not only the new rows, clearing markers
                ' as the section label states.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next n
        Next m
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
    End Sub
    Public Sub Jxdjhzb()
        On Error Resume Next
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        '进项单件汇总表-查找行列
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{JXMC}" Or FCGXT.Grid1.Cell(m, n).Text = "{JXMCGG}" Then pd = True : Exit For
            Next n
            If pd Then Exit For
        Next m
        LSH = 0
        '进项单件汇总表-填写数据
        With My.Forms.FrmMAIN.BG_SJCL
            For i = 1 To .Rows - 1
                ' Reading stops at the first row whose code in column 3 is empty; later rows are
                ' ignored.
                If .Cell(i, 3).Text = "" Then Exit For
                If XTGZMS = 3 Then
                    ' In mode 3 a "J0100" row is stepped past by advancing i, so the following row
                    ' is tested in its place during the same iteration.
                    If .Cell(i, 3).Text = "J0100" Then i = i + 1
                End If
                ' Only rows whose code DM.gljfl classifies as 30 and whose column 4 value is above
                ' zero get a line.
                If DM.gljfl(.Cell(i, 3).Text) = 30 And .Cell(i, 4).DoubleValue > 0 Then
                    ' The fields are split on "┆": AR positions 0 to 5 fill the placeholders below
                    ' and position 6 gives the alternate code; ARR positions 0 and 1 fill YLFY and
                    ' ELFY.
                    Dim AR() As String = CGJXCX(.Cell(i, 3).Text).Split("┆"c)
                    Dim ARR() As String = CGJXFY(.Cell(i, 3).Text).Split("┆"c)
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next cf
                    '进项单件汇总表-插入行填写数据
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        '进项单件汇总表第一栏
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                            Case "{DSH}"
                                If My.Forms.FrmMAIN.CheckBox7.Checked Then
                                    ' With CheckBox7 checked, the alternate code from AR(6) is
                                    ' used unless it is empty, falling back to the row's code.
                                    If Not AR(6).ToString = "" Then
                                        dshdm = AR(6).ToString
                                    Else
                                        dshdm = .Cell(i, 3).Text
                                    End If
                                Else
                                    dshdm = .Cell(i, 3).Text
                                End If
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dshdm
                            Case "{JXMCGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(0) & AR(1)
                            Case "{JXMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(0)
                            Case "{JXGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(1)
                                '进项单件汇总表-单位
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(2)
                            Case "{YSDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(3)
                            Case "{ZJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(5)
                            Case "{CYBC}"
                                ' CYBC is shown only when it is positive; zero, negative or empty
                                ' values leave the cell blank.
                                If Val(AR(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = AR(4)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{YLFY}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ARR(0)
                            Case "{ELFY}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ARR(1)
                        End Select
                    Next n
                End If
            Next i
        End With
        ' The same cleanup as in ZCYSDJFX: row m+LSH is the template pushed down by every
        ' insertion.
        FCGXT.Grid1.Row(m + LSH).Delete()
        '进项单件汇总表-取消标记
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next n
        Next m
        ' Redraw comes back on only after all rows are written and the markers are cleared, so the
        ' grid paints once.
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
    End Sub
#End Region

End Class

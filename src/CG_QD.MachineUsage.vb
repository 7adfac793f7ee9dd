' Fills a report template grid with one row per qualifying machine entry, then passes every cell
' through CGXTR. It first looks for a row holding the {JXMC} or {JXMCGG} placeholder and treats
' that row as the template. Each FJXK.GRID1 row that passes the filter gets a fresh copy of the
' template, inserted above it, with its placeholders replaced from that source row. Once all
' copies are made, the template row itself is removed. Redraw stays off for the whole rebuild, and
' On Error Resume Next skips any failing step.
Partial Public Class CG_QD
    Public Sub JXYLHZB()
        On Error Resume Next
        With FCGXT.Grid1
            .AutoRedraw = False
            pd = False
            '判断表中是否已经有了JXMC和JXMCGG
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    If .Cell(m, n).Text = "{JXMC}" Or .Cell(m, n).Text = "{JXMCGG}" Then
                        pd = True
                        Exit For
                    End If
                Next
                If pd = True Then Exit For
            Next
            ' LSH counts inserted rows and numbers them from 1.
            LSH = 0
            If pd = True Then
            With FJXK.GRID1
                For i = 1 To (.Rows - 1)
                    ' Only rows with a positive quantity in column 15 and a gljfl result of 30
                    ' produce a line.
                    If .Cell(i, 15).DoubleValue > 0 And DM.gljfl(.Cell(i, 1).Text) = 30 Then
                        LSH = LSH + 1
                        ' Each insertion pushes the template down one row, so the template always
                        ' sits at m+LSH.
                        FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                        FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        For n = 1 To (FCGXT.Grid1.Cols - 1)
                            Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                Case "{XH}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                                Case "{DSH}"
                                    ' Column 16 is used only when CheckBox7 is checked and the
                                    ' cell is non-empty. Otherwise column 1 is used.
                                    If FrmMAIN.CheckBox7.Checked = True Then
                                        If .Cell(i, 16).Text <> "" Then
                                            dshdm = .Cell(i, 16).Text
                                        Else
                                            dshdm = .Cell(i, 1).Text
                                        End If
                                    Else
                                        dshdm = .Cell(i, 1).Text
                                    End If
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dshdm
                                Case "{JXMCGG}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text & .Cell(i, 3).Text
                                Case "{JXMC}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text
                                Case "{JXGG}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 3).Text
                                Case "{DW}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 4).Text
                                Case "{YSDJ}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 5).Text
                                Case "{ZJ}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 8).Text
                                Case "{YL}"
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 15).Text
                                Case "{GSZJ}"
                                    ' The value is quantity times unit price, rounded to a whole
                                    ' number, e.g. 2.5 × 4 = 10.
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CStr(Math.Round(.Cell(i, 15).DoubleValue * .Cell(i, 8).DoubleValue, 0))
                            End Select
                        Next n
                    End If
                Next i
            End With
            ' After the last copy, the untouched template is still at m+LSH and is deleted.
            .Row(m + LSH).Delete()
            End If
            ' This runs whether or not a template row was found.
            For m = 1 To (.Rows - 1)
                For n = 1 To (.Cols - 1)
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub


End Class

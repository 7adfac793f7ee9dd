' Fills a report template grid from the GridM rows of one section: the section's own row is FB,
' its tree node is m_Root.FindNode(FB + 1), and its children are read from rows FB + 1 through FB
' + ChildrenCount. Each method finds the template row holding {QDXH} and inserts a copy of it
' above itself for each emitted row, replacing that copy's placeholders with values. It then
' deletes the leftover template row, fills {FZXH}, {FZMC} and {FZHJ} from row FB, and passes every
' cell of Grid1 through CGXTR. The three methods differ only in which rows they emit and where the
' values come from. They share m, n, LSH, pd and cf, so the row index found in the search step
' carries on into the insert and delete steps.
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counter for the paste step in every fill method; it is a class field, so it holds 3 after
    ''' any paste loop completes.
    ''' </summary>
    Dim cf As Short
    ''' <summary>
    ''' Fills the report for the section at GridM row FB with one row per child item. Any exception
    ''' ends the fill with a message box, after redraw is restored and the progress bar is hidden.
    ''' </summary>
    Public Sub ZJXMFJB(ByVal FB As Double)
        Try
            Dim fms As Short
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Dim grid As FlexCell.Grid
            grid = FXMQD.GridM
            FrmMAIN.ToolStripProgressBar1.Visible = True
            ' Redraw stays off while rows are inserted and filled; both the normal end and the
            ' Catch block turn it back on.
            Grid1.AutoRedraw = False
            pd = False
            ' Finds the first cell of Grid1 whose text is {QDXH}; pd breaks the outer loop, so m
            ' keeps that template row's index. If no cell matches, m runs past the last row and
            ' the inserts below go there instead.
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{QDXH}" Then   'zjxm
                        ' The template row's height becomes the minimum height for every inserted
                        ' row, even after AutoFit shrinks one.
                        fms = Grid1.Row(m).Height
                        pd = True
                        Exit For
                    End If
                Next n
                If pd = True Then
                    Exit For
                End If
            Next m
            k = grid.Rows - 1
            LSH = 0
            Dim j As Short
            ' FB is converted to Short, so i + j addresses the same GridM row as i + FB, provided
            ' FB is a whole number within Short range.
            j = FB
            ' The loop relies on the node's children matching the GridM rows directly below row
            ' FB, one row per child and in the same order.
            For i = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                ' Percentage done, truncated by Int: with 4 children, i = 3 gives Int(0.75 * 100)
                ' = 75.
                FrmMAIN.ToolStripProgressBar1.Value = Int(CType(i, Double) / m_Root.FindNode(FB + 1).ChildrenCount * 100)
                ' Child rows for which DEMC returns True on column 23 are skipped and take no
                ' output row or number.
                If DEMC(grid.Cell(CType(i + j, Short), 23).Text) = False Then
                    LSH += 1
                    ' The new row goes in just above the template, which moves down to m + LSH.
                    ' Example with the template at row 5: the first child inserts at 5 and the
                    ' template moves to 6; the second inserts at 6 and the template moves to 7.
                    ' Output therefore keeps the child order.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    ' The template row, now at m + LSH, is copied so the new row gets its
                    ' placeholders and formatting.
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    Dim a11 As String
                    ' Only the new row is scanned, and each placeholder takes one GridM column of
                    ' child row i + FB.
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        a11 = FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        If a11 = "{QDXH}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 3).Text
                        ElseIf a11 = "{QDBM}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 5).Text
                        ElseIf a11 = "{QDMC}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 6).Text
                            ' Only the name column drives AutoFit, so the row grows to fit a long
                            ' name.
                            FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                            If FCGXT.Grid1.Row(m + LSH - 1).Height < fms Then FCGXT.Grid1.Row(m + LSH - 1).Height = fms
                        ElseIf a11 = "{DW}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 10).Text
                        ElseIf a11 = "{GCL}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 12).Text
                        ElseIf a11 = "{DJ}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 15).Text
                        ElseIf a11 = "{HJ}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 17).Text
                        ElseIf a11 = "{SM}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 20).Text
                        End If
                    Next
                End If
            Next i
            ' After the loop the template row sits at m + LSH; deleting it leaves only the filled
            ' rows. With no emitted rows, LSH is 0 and the template at row m is removed.
            FCGXT.Grid1.Row(m + LSH).Delete()
            Dim a10 As String
            ' Header placeholders may be anywhere in the grid, so every cell is scanned; all take
            ' their values from the section's own row FB.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    a10 = FCGXT.Grid1.Cell(m, n).Text
                    If a10 = "{FZXH}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 3).Text
                    ElseIf a10 = "{FZMC}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 6).Text
                    ElseIf a10 = "{FZHJ}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 17).Text
                    End If
                Next
            Next
            grid = Nothing
            ' CGXTR runs over every cell of Grid1 as the last step, after all placeholders have
            ' been replaced.
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                Next
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            FrmMAIN.ToolStripProgressBar1.Visible = False
        Catch ex As Exception
            Grid1.AutoRedraw = True
            FrmMAIN.ToolStripProgressBar1.Visible = False
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Same fill as ZJXMFJB without the DEMC test. When FrmMAIN.CheckBox20 is checked, only child
    ''' rows with text in column 3 or column 5 are emitted; otherwise every child row is emitted.
    ''' Exceptions are handled as in ZJXMFJB.
    ''' </summary>
    Public Sub ZJXMFJB_XS(ByVal FB As Double)
        Try
            Dim fms As Short
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Dim grid As FlexCell.Grid
            grid = FXMQD.GridM
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Grid1.AutoRedraw = False
            pd = False
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{QDXH}" Then   'zjxm
                        fms = Grid1.Row(m).Height
                        pd = True
                        Exit For
                    End If
                Next n
                If pd = True Then
                    Exit For
                End If
            Next m
            k = grid.Rows - 1
            LSH = 0
            Dim j As Short
            j = FB
            For i = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                FrmMAIN.ToolStripProgressBar1.Value = Int(CType(i, Double) / m_Root.FindNode(FB + 1).ChildrenCount * 100)
                If FrmMAIN.CheckBox20.Checked = True Then
                    ' Joining the two columns tests both at once: the row is skipped only when
                    ' columns 3 and 5 are both empty.
                    If grid.Cell(CType(i + j, Short), 3).Text & grid.Cell(CType(i + j, Short), 5).Text <> "" Then
                        LSH += 1
                        FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                        FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        Dim a11 As String
                        For n = 1 To FCGXT.Grid1.Cols - 1
                            a11 = FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            If a11 = "{QDXH}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 3).Text
                            ElseIf a11 = "{QDBM}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 5).Text
                            ElseIf a11 = "{QDMC}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 6).Text
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < fms Then FCGXT.Grid1.Row(m + LSH - 1).Height = fms
                            ElseIf a11 = "{DW}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 10).Text
                            ElseIf a11 = "{GCL}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 12).Text
                            ElseIf a11 = "{DJ}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 15).Text
                            ElseIf a11 = "{HJ}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 17).Text
                            ElseIf a11 = "{SM}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 20).Text
                            End If
                        Next
                    End If
                Else
                    ' Unchecked branch: the same insert-copy-fill steps as the checked branch,
                    ' applied to every child row with no filter.
                    LSH += 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    Dim a11 As String
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        a11 = FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        If a11 = "{QDXH}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 3).Text
                        ElseIf a11 = "{QDBM}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 5).Text
                        ElseIf a11 = "{QDMC}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 6).Text
                            FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                            If FCGXT.Grid1.Row(m + LSH - 1).Height < fms Then FCGXT.Grid1.Row(m + LSH - 1).Height = fms
                        ElseIf a11 = "{DW}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 10).Text
                        ElseIf a11 = "{GCL}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 12).Text
                        ElseIf a11 = "{DJ}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 15).Text
                        ElseIf a11 = "{HJ}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 17).Text
                        ElseIf a11 = "{SM}" Then
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i + FB, 20).Text
                        End If
                    Next
                End If
            Next i
            ' Removes the template row left below the inserted rows, as in ZJXMFJB.
            FCGXT.Grid1.Row(m + LSH).Delete()
            Dim a10 As String
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    a10 = FCGXT.Grid1.Cell(m, n).Text
                    If a10 = "{FZXH}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 3).Text
                    ElseIf a10 = "{FZMC}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 6).Text
                    ElseIf a10 = "{FZHJ}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 17).Text
                    End If
                Next
            Next
            grid = Nothing
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                Next
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            FrmMAIN.ToolStripProgressBar1.Visible = False
        Catch ex As Exception
            Grid1.AutoRedraw = True
            FrmMAIN.ToolStripProgressBar1.Visible = False
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Emits one row per item in column 31 of each child row instead of one per child. Item rows
    ''' are numbered "(1)", "(2)" and so on across the whole section, and their name, unit and unit
    ''' price come from a lookup. Any exception shows only a message box, so redraw and the progress
    ''' bar stay as the Try block left them.
    ''' </summary>
    Public Sub ZJXMFJB_XS1(ByVal FB As Double)
        Try
            Dim bb As Double
            Dim fam As String
            Dim fms As Short
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Dim grid As FlexCell.Grid
            grid = FXMQD.GridM
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Grid1.AutoRedraw = False
            pd = False
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{QDXH}" Then   'zjxm
                        fms = Grid1.Row(m).Height
                        pd = True
                        Exit For
                    End If
                Next n
                If pd = True Then
                    Exit For
                End If
            Next m
            k = grid.Rows - 1
            LSH = 0
            Dim j As Short
            j = FB
            For i = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                FrmMAIN.ToolStripProgressBar1.Value = Int(CType(i, Double) / m_Root.FindNode(FB + 1).ChildrenCount * 100)

                ' Columns 26, 27, 25 and 31 are all split, but only the column 31 list (JXL) is
                ' read below.
                Dim JXR As String() = Split(grid.Cell(CType(i + j, Short), 26).Text, ",")        'jxr
                Dim JXL As String() = Split(grid.Cell(CType(i + j, Short), 31).Text, ",")        '机械类
                Dim JXF As String() = Split(grid.Cell(CType(i + j, Short), 27).Text, ",")        '机械数量
                Dim JXD As String() = Split(grid.Cell(CType(i + j, Short), 25).Text, ",")        'jxd
                ' JXL holds items as groups of five comma-separated fields. Group x starts at
                ' index x * 5, field 0 is the lookup key, and fields 2 and 3 are multiplied to
                ' give the quantity.
                For Module1.x = 0 To JXL.Length / 5 - 1
                    ' Val turns non-numeric text into 0. For the group "A,x,2,3,y", bb = 2 * 3 =
                    ' 6.
                    bb = Val(JXL(Module1.x * 5 + 2)) * Val(JXL(Module1.x * 5 + 3))
                    ' Groups whose product is zero or negative get no output row and do not
                    ' advance the numbering.
                    If bb > 0 Then
                        LSH += 1
                        FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                        FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        Dim aaff() As String
                        ' When DM.gljfl returns 30 or 34 for the key, the key is looked up with
                        ' CGJXCX; for any other value it is looked up with CGCLCX. Both results
                        ' are split on "┆", and the code expects at least four parts: name in two
                        ' parts, unit, and unit price.
                        Select Case DM.gljfl(JXL(Module1.x * 5))
                            Case 30, 34 '施工机械台班
                                aaff = CGJXCX(JXL(Module1.x * 5)).Split("┆")

                            Case Else
                                aaff = CGCLCX(JXL(Module1.x * 5)).Split("┆")
                        End Select

                        ' LSH counts rows emitted so far in the whole section, so numbering
                        ' continues across child rows rather than restarting for each child.
                        fam = "(" & CType(LSH, String) & ")"
                        Dim a11 As String
                        For n = 1 To FCGXT.Grid1.Cols - 1
                            a11 = FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            If a11 = "{QDXH}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = fam
                            ElseIf a11 = "{QDBM}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            ElseIf a11 = "{QDMC}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = aaff(0) & aaff(1)
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < fms Then FCGXT.Grid1.Row(m + LSH - 1).Height = fms
                            ElseIf a11 = "{DW}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = aaff(2)
                            ElseIf a11 = "{GCL}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CType(bb, String)
                            ElseIf a11 = "{DJ}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = aaff(3)
                            ElseIf a11 = "{HJ}" Then
                                ' The total is the quantity times the looked-up unit price: bb = 6
                                ' with a price of "2.5" gives "15".
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CType(bb * Val(aaff(3)), String)
                            ElseIf a11 = "{SM}" Then
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                            End If
                        Next


                    End If
                Next

            Next i


            ' Deletes the template row, now below all inserted item rows.
            FCGXT.Grid1.Row(m + LSH).Delete()
            Dim a10 As String
            ' Header placeholders still come from the section row FB, as in the other two methods.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    a10 = FCGXT.Grid1.Cell(m, n).Text
                    If a10 = "{FZXH}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 3).Text
                    ElseIf a10 = "{FZMC}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 6).Text
                    ElseIf a10 = "{FZHJ}" Then
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 17).Text
                    End If
                Next
            Next
            grid = Nothing
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                Next
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            FrmMAIN.ToolStripProgressBar1.Visible = False
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
End Class

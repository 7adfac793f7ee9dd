' Fills the FlexCell print template grid FCGXT.Grid1 with summary rows. Each method finds the row
' holding a placeholder tag such as {XMMC} or {QDMC}, inserts copies of that row above it, and
' swaps each tag in a copy for data from a source grid. The methods share class-level state: m
' holds the template row, LSH counts generated rows, pd records whether the tag was found, and i,
' j, k, n and cf are reused counters. Once generation ends, the leftover template row is deleted,
' every cell goes through CGXTR, and redraw is restored.
Imports FlexCell

Partial Public Class CG_QD
    '清单表-的调节 漂移 i,j,k,m,n,objnode 兼容2003
    Public Sub Jcdjhzb()
        ' Every error is ignored, so execution always reaches the closing lines that restore
        ' redraw and hide the progress bar.
        On Error Resume Next
        FrmMAIN.ToolStripProgressBar1.Visible = True
        FCGXT.Grid1.AutoRedraw = False
        Dim msg As String, dj As String, zj As String
        Dim SName() As Object
        pd = False
        ' Scans row by row for the first {XMMC} cell; pd lets the outer loop stop too, leaving m
        ' on the template row.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                    pd = True
                    Exit For
                End If
            Next
            If pd = True Then Exit For '修改标签未被找到时跳出内循环的错误
        Next
        LSH = 0
        ' The three fixed rows come first; "C0" & 101 + i adds before concatenating because &
        ' binds looser than +, giving codes C0102, C0103 and C0104.
        For i = 1 To 3 Step 1
            LSH = LSH + 1
            ' Inserting at m+LSH-1 pushes the template down to m+LSH, which is then copied into
            ' the new row; with m=5, the first pass fills row 5 and the template moves to 6, and
            ' the second fills 6 and moves it to 7.
            FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
            FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
            For cf = 1 To 2
                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
            Next
            ' The lookup runs only when XTGZMS is 1 to 3; otherwise, or when no code matches, msg,
            ' dj and zj keep whatever they last held.
            Select Case XTGZMS
                Case 1 To 3
                    For j = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(j, 1).Text = "C0" & 101 + i Then
                            msg = FCLK.GRID1.Cell(j, 2).Text
                            dj = FCLK.GRID1.Cell(j, 4).Text
                            zj = FCLK.GRID1.Cell(j, 5).Text
                            Exit For
                        End If
                    Next j
            End Select
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' Only cells of the fresh copy whose whole text is a listed tag are replaced; {DW}
                ' takes dj from lookup column 4, and {HJ} takes zj from column 5.
                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                    Case "{XH}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                    Case "{XMMC}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = msg
                    Case "{DW}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = dj
                    Case "{GGXH}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    Case "{RGF}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    Case "{CLF}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    Case "{JXF}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    Case "{HJ}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = zj
                    Case "{BZ}"
                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                End Select
            Next n
        Next i

        Dim Gird1 As Grid = FJCDJ.GridM
        ' qddjfxb runs only while hc is 0, and setting hc to 1 keeps later calls from running it
        ' again.
        If hc = 0 Then
            CLSJCL.qddjfxb()
            hc = 1
        End If

        For k = 1 To Gird1.Rows - 1
            ' A row is listed only when column 5 is tagged "1" and column 15 is nonzero.
            If Gird1.Cell(k, 5).Tag = "1" And Gird1.Cell(k, 15).DoubleValue <> 0 Then '去掉数量为0的增加项
                ' Column 27 is a comma list read at indexes 0, 1, 2 and 10; a shorter list makes
                ' that assignment fail and be skipped, leaving the tag text in the cell.
                SName = Split(Gird1.Cell(k, 27).Text, ",")
                LSH = LSH + 1
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()

                For cf = 1 To 2
                    FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                Next
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        Case "{XH}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                        Case "{XMMC}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(k, 6).Text
                        Case "{DW}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(k, 10).Text
                        Case "{GGXH}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                        Case "{RGF}"
                            ' Parts are divided by 100 and shown with two decimals, so "12345"
                            ' becomes 123.45; {CLF} adds parts 1 and 10 first, so "500" and "250"
                            ' give 7.50.
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FormatNumber(Val(SName(0)) / 100, 2)
                        Case "{CLF}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FormatNumber((Val(SName(1)) + Val(SName(10))) / 100, 2)
                        Case "{JXF}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FormatNumber(Val(SName(2)) / 100, 2)
                        Case "{HJ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(k, 15).Text
                        Case "{BZ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    End Select
                Next n
            End If
        Next k

        Gird1 = Nothing

        ' After every insertion the unfilled template sits at m+LSH; with m=5 and five generated
        ' rows, row 10 is removed.
        FCGXT.Grid1.Row(m + LSH).Delete()
        ' CGXTR is applied to every cell of the grid, not just the generated block.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
        FrmMAIN.ToolStripProgressBar1.Visible = False
    End Sub
    ''' <summary>
    ''' Lists the child rows of the tree node belonging to source row kr. It takes the rows that
    ''' directly follow kr in FXMQD.GridM, one template copy per row.
    ''' </summary>
    Public Sub TJFXB(ByVal kr As Short)
        On Error Resume Next
        FCGXT.Grid1.AutoRedraw = False
        Dim Gird1 As Grid = FXMQD.GridM
        Dim names() As String
        Dim name As String, rh As Short
        ' The node is found by key kr + 1, and its ChildrenCount sets how many source rows are
        ' listed.
        objNode = m_Root.FindNode(kr + 1)
        pd = False
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Or FCGXT.Grid1.Cell(m, n).Text = "{XMMCTZ}" Then
                    ' The tag row's height is kept as the minimum for rows whose text is
                    ' auto-fitted below.
                    rh = FCGXT.Grid1.Row(m).Height '得到标签行的高度,以免由于换行而改变行高
                    pd = True
                    Exit For
                End If
            Next
            If pd = True Then Exit For
        Next
        LSH = 0
        ' When neither tag exists, nothing is generated and LSH stays 0.
        If pd = True Then
            ' With kr=10 and three children, rows 11 to 13 are copied.
            For i = kr + 1 To kr + objNode.ChildrenCount
                ' Column 38 is split on ┊, and the first piece is split again on ┆; "a┆b┊c┊d"
                ' yields name "a". Text of exactly "┊┊" or an empty first piece gives an empty
                ' name.
                names = Gird1.Cell(i, 38).Text.Split("┊")
                If Gird1.Cell(i, 38).Text <> "┊┊" And names(0) <> "" Then
                    name = names(0).Split("┆").GetValue(0)
                Else
                    name = ""
                End If
                LSH = LSH + 1
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                For cf = 1 To 2
                    FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                Next
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        Case "{XH}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 3).Text
                        Case "{QDBM}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 5).Text
                        Case "{XMMC}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 6).Text
                        Case "{XMTZ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 7).Text
                        Case "{XMMCTZ}"
                            ' Name and feature are joined by a line feed. AutoFit grows the row to
                            ' the wrapped text, and the check below stops it shrinking under the
                            ' template height.
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 6).Text + Chr(10) + Gird1.Cell(i, 7).Text
                            FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                            If FCGXT.Grid1.Row(m + LSH - 1).Height < rh Then
                                FCGXT.Grid1.Row(m + LSH - 1).Height = rh '得到标签行的高度,以免由于换行而改变行高
                            End If
                        Case "{DW}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 10).Text
                        Case "{GCL}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 12).Text
                        Case "{JSS}"
                            ' {JSS} is the only tag that depends on name, and EXCEL converts it.
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = EXCEL(name)
                        Case "{JADJ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 15).Text
                        Case "{SBDJ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 16).Text
                        Case "{JAHJ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 17).Text
                        Case "{SBHJ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 18).Text
                        Case "{TKBM}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 19).Text
                        Case "{BZ}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 21).Text
                        Case "{GZSM}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 22).Text
                        Case "{DELB}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 23).Text
                        Case "{QFLB}"
                            FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 24).Text
                    End Select
                Next n
            Next i
        End If
        ' Removes the template row that the insertions pushed to m+LSH.
        FCGXT.Grid1.Row(m + LSH).Delete()
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
        Gird1 = Nothing
    End Sub
    ''' <summary>
    ''' Lists rows marked as provisional-price items under the node at row r and sums their totals
    ''' into {ZJ}. Unlike TJFXB, the range starts at row r itself.
    ''' </summary>
    Public Sub zdxmhbz(ByVal r As Short)
        ' On an exception, the Catch restores redraw, hides the progress bar and shows the error
        ' text; rows already inserted remain in the grid.
        Try
            FrmMAIN.ToolStripProgressBar1.Visible = True
            Dim ZDBJ As Double
            Dim Gird1 As Grid = FXMQD.GridM
            FrmMAIN.ToolStripProgressBar1.Visible = True
            FCGXT.Grid1.AutoRedraw = False

            Dim rh As Short
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{QDMC}" Then
                        rh = FCGXT.Grid1.Row(m).Height '得到标签行的高度,以免由于换行而改变行高
                        pd = True
                        Exit For
                    End If
                Next
                If pd = True Then Exit For
            Next
            Dim mynode As Node = m_Root.FindNode(r + 1)
            ' k is the last child row, so the loop covers r through r + ChildrenCount.
            k = r + mynode.ChildrenCount
            LSH = 0
            ZDBJ = 0
            For i = r To k
                ' Progress is the share of k reached; with r=10, k=14 and i=12, Int(12/14*100) is
                ' 85.
                FrmMAIN.ToolStripProgressBar1.Value = Int(i / k * 100)
                ' Trim lets the marker match despite surrounding spaces.
                If Gird1.Cell(i, 23).Text.Trim = "暂定价项目" Then
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{QDXH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 3).Text
                            Case "{QDBM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 5).Text
                            Case "{QDMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 6).Text
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < rh Then
                                    FCGXT.Grid1.Row(m + LSH - 1).Height = rh '得到标签行的高度,以免由于换行而改变行高
                                End If
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 10).Text
                            Case "{GCL}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 12).Text
                            Case "{JADJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 15).Text
                            Case "{SBDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 16).Text
                            Case "{SM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 20).Text
                            Case "{HJ}"
                                ' The row total is (column 15 + column 16) × column 12; for 100,
                                ' 20 and quantity 3 that is 360.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Gird1.Cell(i, 15).DoubleValue * Gird1.Cell(i, 12).DoubleValue + Gird1.Cell(i, 16).DoubleValue * Gird1.Cell(i, 12).DoubleValue
                        End Select
                    Next n
                    ' The same amount is added, unrounded, to ZDBJ for the grand total.
                    ZDBJ = ZDBJ + Gird1.Cell(i, 15).DoubleValue * Gird1.Cell(i, 12).DoubleValue + Gird1.Cell(i, 16).DoubleValue * Gird1.Cell(i, 12).DoubleValue
                End If
            Next i
            FCGXT.Grid1.Row(m + LSH).Delete()
            ' {ZJ} tags are filled only after the template row is gone. Math.Round(ZDBJ, 0) rounds
            ' halves to even, so 360.5 becomes 360.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{ZJ}"
                            FCGXT.Grid1.Cell(m, n).Text = Math.Round(ZDBJ, 0)
                    End Select
                Next n
            Next m
            Gird1 = Nothing
            ' CGXTR runs last, so it also sees the filled {ZJ} value.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
                Next
            Next
            FCGXT.Grid1.AutoRedraw = True
            FCGXT.Grid1.Refresh()
            FrmMAIN.ToolStripProgressBar1.Visible = False
        Catch ex As Exception
            FCGXT.Grid1.AutoRedraw = True
            FCGXT.Grid1.Refresh()
            FrmMAIN.ToolStripProgressBar1.Visible = False
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class

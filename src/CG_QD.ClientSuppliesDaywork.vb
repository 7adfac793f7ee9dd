' Fills the template grid FCGXT.Grid1 from other grids. One routine copies a fixed block of cells.
' The others each find the first cell holding an anchor placeholder, then clone that template row
' once per source record and replace the placeholders in each clone with that record's columns.
' They then delete the template row, pass every template cell through CGXTR, and turn redraw back
' on. Across these steps m keeps the anchor row found by the search, pd records whether it was
' found, and LSH counts the rows inserted so far.
Imports FlexCell

Partial Public Class CG_QD

    ''' <summary>
    ''' Copies a 14-by-4 block. Template rows 3 to 16, columns 3 to 6, take source rows 1 to 14 of
    ''' FSLRG.BG_RGDJJS in the same columns, so template row i reads source row i - 2 (row 3 reads
    ''' row 1). Any cell error is skipped by On Error Resume Next and the copy goes on.
    ''' </summary>
    Public Sub bbslrgdj()
        On Error Resume Next
        With FCGXT.Grid1
            ' Painting stays off during the bulk writes and is turned back on with a Refresh at
            ' the end, as in every routine here.
            .AutoRedraw = False
            For i = 3 To 16
                For j = 3 To 6
                    .Cell(i, j).Text = FSLRG.BG_RGDJJS.Cell(i - 2, j).Text
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Expands the material template row: the row holding {CLMC} is cloned once per data row of
    ''' FJGCL.Grid1, and each clone's placeholders take that row's columns 1 to 8.
    ''' </summary>
    Public Sub Jgcl()
        On Error Resume Next
        Dim FGC1 As Grid : pd = False
        ' Row-major search for the first {CLMC} cell. The Exit For leaves m on the anchor row,
        ' which the expansion below depends on; if nothing matches, pd stays False and no rows are
        ' inserted.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{CLMC}" Then pd = True : Exit For
            Next
            If pd = True Then Exit For
        Next
        LSH = 0
        With FCGXT.Grid1
            .AutoRedraw = False
            FGC1 = FJGCL.Grid1
            If pd = True Then
            ' With the anchor at row 5 and three source rows, clones land at rows 5, 6 and 7 and
            ' the template is pushed to row 8, which is m + LSH. The code relies on InsertRow
            ' putting the new row at m + LSH - 1 and shifting the template down by one on each
            ' pass.
            For i = 1 To FGC1.Rows - 1
                LSH = LSH + 1
                .InsertRow(m + LSH - 1, 1)
                ' The template row's data is copied into the new row, so the clone carries the
                ' same placeholders that the Select below matches.
                .Range(m + LSH, 1, m + LSH, .Cols - 1).CopyData()
                For cf = 1 To 2
                    .Range(m + LSH - 1, 1, m + LSH - 1, .Cols - 1).PasteData()
                Next
                For n = 1 To FCGXT.Grid1.Cols - 1
                    ' Only cells whose whole text equals a listed placeholder are replaced; any
                    ' other text, including unlisted placeholders, is left for the CGXTR pass.
                    Select Case .Cell(m + LSH - 1, n).Text
                        Case "{XH}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 1).Text
                        Case "{CLMC}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 2).Text
                        Case "{CLGG}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 3).Text
                        Case "{DW}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 4).Text
                        Case "{GYJG}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 5).Text
                        Case "{YSJG}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 6).Text
                        Case "{GYTJ}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 7).Text
                        Case "{BZ}" : .Cell(m + LSH - 1, n).Text = FGC1.Cell(i, 8).Text
                    End Select
                Next
            Next
            ' After all inserts the template sits at m + LSH. With an empty source grid LSH is 0,
            ' so this deletes the anchor row itself and leaves no placeholder row behind.
            .Row(m + LSH).Delete()
            End If
            ' Every cell of the whole template goes through CGXTR, whether or not an anchor was
            ' found.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
            FGC1 = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Same expansion as Jgcl, anchored on {JXMC} and fed from FJGJX.Grid1, whose columns 1 to 16
    ''' fill the sixteen placeholders.
    ''' </summary>
    Public Sub Jgjx()
        On Error Resume Next
        With FCGXT.Grid1
            .AutoRedraw = False
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{JXMC}" Then pd = True : Exit For
                Next
                If pd = True Then Exit For
            Next
            LSH = 0
            If pd = True Then
            ' Inside this With the dot means the source grid, so the template is named in full as
            ' FCGXT.Grid1. The Delete after End With is back on the template.
            With FJGJX.Grid1
                For i = 1 To .Rows - 1
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 1).Text
                            Case "{JXMC}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 2).Text
                            Case "{JXGG}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 3).Text
                            Case "{ZJF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 4).Text
                            Case "{WXF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 5).Text
                            Case "{ACF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 6).Text
                            Case "{RGF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 7).Text
                            Case "{QYF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 8).Text
                            Case "{CYF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 9).Text
                            Case "{DF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 10).Text
                            Case "{FF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 11).Text
                            Case "{SF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 12).Text
                            Case "{MF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 13).Text
                            Case "{MCF}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 14).Text
                            Case "{XJ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 15).Text
                            Case "{HJ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 16).Text
                        End Select
                    Next
                Next
            End With
            .Row(m + LSH).Delete()
            End If

            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Reads the same FJGJX.Grid1 as Jgjx but anchors on {XMMC} and maps only columns 1 to 5, to
    ''' {XH}, {XMMC}, {DW}, {SL} and {BZ}.
    ''' </summary>
    Public Sub StandJgjx()
        On Error Resume Next
        With FCGXT.Grid1
            .AutoRedraw = False
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then pd = True : Exit For
                Next
                If pd = True Then Exit For
            Next
            LSH = 0
            If pd = True Then
            With FJGJX.Grid1
                For i = 1 To .Rows - 1
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 1).Text
                            Case "{XMMC}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 2).Text
                            Case "{DW}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 3).Text
                            Case "{SL}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 4).Text
                            Case "{BZ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJGJX.Grid1.Cell(i, 5).Text
                        End Select
                    Next
                Next
            End With

            ' As in Jgcl, an empty source leaves LSH at 0 and this deletes the anchor row.
            .Row(m + LSH).Delete()
            End If

            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Same expansion anchored on {MC}, fed from columns 1 to 6 of FJRG.Grid1.
    ''' </summary>
    Public Sub Jrg()
        On Error Resume Next
        With FCGXT.Grid1
            .AutoRedraw = False
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{MC}" Then pd = True : Exit For
                Next
                If pd = True Then Exit For
            Next
            LSH = 0
            If pd = True Then
            With FJRG.Grid1
                For i = 1 To .Rows - 1
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 1).Text
                            Case "{MC}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 2).Text
                            Case "{XHGG}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 3).Text
                            Case "{DW}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 4).Text
                            Case "{DJ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 5).Text
                            Case "{BZ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FJRG.Grid1.Cell(i, 6).Text
                        End Select
                    Next
                Next
            End With

            .Row(m + LSH).Delete()
            End If

            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Fills the same {MC} template as Jrg, but from FXMQD.GridM. Only rows whose column 6 Tag is
    ''' the literal 计日工项目 act as headers, and each header's child rows are cloned. There is no On
    ''' Error Resume Next here, so a runtime error stops the routine and goes to the caller.
    ''' </summary>
    Public Sub JRG_xs()
        With FCGXT.Grid1
            .AutoRedraw = False
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{MC}" Then pd = True : Exit For
                Next
                If pd = True Then Exit For
            Next
            LSH = 0
            If pd = True Then
            Dim FM As Grid = FXMQD.GridM
            With FM
                For i = 1 To .Rows - 1
                    ' LSH keeps counting across headers, so the children of every marked row are
                    ' laid out one after another above the template.
                    If (.Cell(i, 6).Tag = "计日工项目") Then
                        Dim Node As Node
                        ' The node found with key i + 1 supplies only ChildrenCount; the data
                        ' comes from grid rows i + 1 to i + ChildrenCount. For a header at row 4
                        ' with 3 children, rows 5, 6 and 7 are copied.
                        Node = m_Root.FindNode(i + 1)
                        For j = 1 To Node.ChildrenCount
                            LSH = LSH + 1
                            FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                            FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                            For cf = 1 To 2
                                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                            Next

                            For n = 1 To FCGXT.Grid1.Cols - 1
                                Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                    Case "{XH}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FM.Cell(i + j, 3).Text
                                    Case "{MC}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FM.Cell(i + j, 6).Text
                                    ' {XHGG} gets an empty string because no GridM column is
                                    ' mapped to it.
                                    Case "{XHGG}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                    Case "{DW}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FM.Cell(i + j, 10).Text
                                    Case "{DJ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FM.Cell(i + j, 15).Text
                                    Case "{BZ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FM.Cell(i + j, 20).Text
                                End Select
                            Next
                        Next
                    End If
                Next
            End With
            FM = Nothing

            ' If no row carries the tag or no header has children, LSH is 0 and this deletes the
            ' anchor row itself.
            .Row(m + LSH).Delete()
            End If

            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

End Class

' Expands a template row in the report grid FCGXT.Grid1 into one filled row per qualifying child
' of a tree node, reading values from FXMQD.GridM, then deletes the template row. The template row
' is the first row holding the {XMMC} placeholder. BZ_ZSM separately rewrites every report cell
' through CGXTR and redraws the grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class CG_QD

    Public Sub qdjss(ByVal kr As Short)
        On Error Resume Next
        Dim RR As Short
        Dim strRR1, strRR As String
        Dim RR1() As String
        Call Application.DoEvents()
        Dim GR As FlexCell.Grid
        GR = FXMQD.GridM
        FCGXT.Grid1.AutoRedraw = False
        ' Node kr + 1 supplies ChildrenCount, which bounds the GridM rows read, starting at row kr
        ' + 1.
        objNode = m_Root.FindNode(kr + 1)
        pd = False
        ' When the search exits early, m keeps the template row index that the inserts below use.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                    RR = FCGXT.Grid1.Row(m).Height
                    pd = True
                    Exit For
                End If
            Next
            If pd = True Then Exit For
        Next
        LSH = 0
        If pd = True Then
            For i = kr + 1 To kr + objNode.ChildrenCount
                RR1 = GR.Cell(i, 38).Text.Split("┊"c)
                ' Column 38 is split on ┊. A row is skipped when the text is exactly "┊┊" or its
                ' first piece is empty. Otherwise the part of that piece before ┆ becomes the
                ' formula text.
                If GR.Cell(i, 38).Text <> "┊┊" And RR1(0) <> "" Then
                    strRR1 = CStr(RR1(0).Split("┆"c).GetValue(0))
                    LSH = LSH + 1
                    ' Each insert goes directly above the template, pushing it down to m + LSH.
                    ' For example, with the template at row 5, the first child inserts row 5 and
                    ' the template moves to row 6.
                    FCGXT.Grid1.InsertRow(CInt(m + LSH - 1), 1)
                    ' The template's cells are copied into the new row, so placeholders are
                    ' replaced in the copy and the template stays intact for the next child.
                    FCGXT.Grid1.Range(CInt(m + LSH), 1, CInt(m + LSH), FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(CInt(m + LSH - 1), 1, CInt(m + LSH - 1), FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = CStr(LSH)
                            Case "{XMMC}"
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = GR.Cell(i, 6).Text
                            Case "{DW}"
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = GR.Cell(i, 10).Text
                            Case "{JSS}"
                                ' Every Q in the formula becomes the column 12 value from the
                                ' GridM row just above the child's parent node, and EXCEL's result
                                ' fills the cell.
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = EXCEL(strRR1.Replace("Q", CStr(GR.Cell(m_Root.FindNode(i + 1).Parent.AbsIndex - 1, 12).DoubleValue)))
                            Case "{GCL}"
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = GR.Cell(i, 12).Text
                            Case "{BZ}"
                                FCGXT.Grid1.Cell(CInt(m + LSH - 1), n).Text = GR.Cell(i, 21).Text
                        End Select
                    Next
                End If
            Next
        End If
        ' After all inserts the template sits at m + LSH and is removed.
        FCGXT.Grid1.Row(CInt(m + LSH)).Delete()

        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
            Next
        Next
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
        GR = Nothing
    End Sub

    Public Sub BZ_ZSM()
        Dim GR As FlexCell.Grid
        GR = FCGXT.Grid1
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' Every cell from row 1 and column 1 onward is replaced by CGXTR of its own text.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        GR.AutoRedraw = True
        GR.Refresh()
        GR = Nothing
    End Sub

End Class

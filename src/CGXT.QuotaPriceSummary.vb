' Copies each FXMQD row whose column-23 code passes Module1.DEMC into Grid1 from row 5 down,
' numbering them, then writes the GetPValuebyCode values for D1 to D4 into column 6 of the last
' four rows and the project name into row 3.
Imports FlexCell.Grid
Imports ADODB

Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    '对下面的分项工程表格进行汇总计算
    Sub Dedjhzb()
        ' Any failing cell read or lookup is skipped silently and execution continues with the
        ' next statement.
        On Error Resume Next
        Dim code, bm, xh, dw, mc, dj, sl, je As String
        ' Rows - 1 is the last row index, so the loop covers rows 1 through the last and skips row
        ' 0.
        Dim rownum As Short = Module4.FXMQD.GridM.Rows - 1
        With Grid1
            Grid1.Locked = False
            .AutoRedraw = 0
            k = 1
            For i = 1 To rownum
                bm = Module4.FXMQD.GridM.Cell(i, 23).Text
                If Module1.DEMC(bm) Then

                    dw = Module4.FXMQD.GridM.Cell(i, 6).Text
                    sl = Module4.FXMQD.GridM.Cell(i, 10).Text
                    dj = Module4.FXMQD.GridM.Cell(i, 15).Text
                    je = Module4.FXMQD.GridM.Cell(i, 20).Text
                    mc = Module4.FXMQD.GridM.Cell(i, 5).Text
                    xh = Module4.FXMQD.GridM.Cell(i, 29).Text
                    code = Module4.FXMQD.GridM.Cell(i, 30).Text
                    ' k counts copied rows, so the first match lands on row 5 with sequence number
                    ' 1.
                    .Cell(4 + k, 1).Text = k
                    .Cell(4 + k, 2).Text = bm & mc
                    .Cell(4 + k, 3).Text = dw
                    .Cell(4 + k, 4).Text = sl
                    .Cell(4 + k, 5).Text = dj
                    .Cell(4 + k, 6).Text = xh
                    .Cell(4 + k, 7).Text = code
                    .Cell(4 + k, 8).Text = je
                    ' Grid1 gains one row per copied item.
                    .InsertRow(.Rows - 1, 1)
                    k = k + 1
                End If


            Next
            ' Two rows are removed and four are added, so the last four rows receive the D1 to D4
            ' values.
            .Rows = .Rows - 2
            .Rows = .Rows + 4
            .Cell(.Rows - 4, 6).Text = GetPValuebyCode("D1")
            .Cell(.Rows - 3, 6).Text = GetPValuebyCode("D2")
            .Cell(.Rows - 2, 6).Text = GetPValuebyCode("D3")
            .Cell(.Rows - 1, 6).Text = GetPValuebyCode("D4")
            .Cell(3, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")

            .AutoRedraw = 1
            .Refresh()

        End With 'Grid1
    End Sub
End Class

' Fills two report templates in the form's FlexCell grid. ZJXMHZB expands one placeholder row into
' a row per lump-sum item under a tree node, sums their amounts and writes the sum into the
' {ZJXMHJ} cell. Zyclysjgjs loads the material budget price template, lists the materials flagged
' in Grid4 and takes their details from the FCLK material grid. Both keep redraw off while rows
' change, pass every cell through CGXTR, then redraw.
Imports ADODB
Imports System.Web.UI
Imports FlexCell
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans GridM rows le through le plus the child count of tree node le + 1. Only rows whose
    ''' column 23 reads 总价项目 are output, and only when FrmMAIN.CheckBox20 is checked.
    ''' </summary>
    Public Sub ZJXMHZB(ByRef le As Short) '-----建安费项目汇总表
        Try
            Dim 总金额 As Double
            Dim GridM As FlexCell.Grid = FXMQD.GridM '造价项目汇总--名称
            Dim t As String
            Dim TheNode As Node
            Dim c As Short
            Dim qdhz As String, qdmc As String
            Dim leH As Short

            总金额 = 0

            Grid1.AutoRedraw = False
            pd = False
            ' Finds the first cell holding {QDMC}; m then marks the template row and leH its
            ' height, the minimum height for each filled row.
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    If Grid1.Cell(m, n).Text = "{QDMC}" Then
                        leH = Grid1.Row(m).Height
                        pd = True
                        Exit For
                    End If
                Next
                If pd Then Exit For
            Next
            k = GridM.Rows - 1

            LSH = 0
            c = 1
            TheNode = m_Root.FindNode(le + 1)
            For i = le To le + TheNode.ChildrenCount
                If FrmMAIN.CheckBox20.Checked Then
                    If GridM.Cell(i, 23).Text = "总价项目" Then
                        LSH = LSH + 1
                        ' Each match inserts above the template, shifting it to m + LSH, then
                        ' copies it into the new row. With the template at row 6, the first match
                        ' fills row 6 and the template moves to 7; the second fills row 7 and the
                        ' template moves to 8.
                        FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                        FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                        For cf = 1 To 2
                            FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                        Next
                        For n = 1 To FCGXT.Grid1.Cols - 1
                            Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                                Case "{QDXH}" '序号
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                Case "{QDBM}" '编码
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 5).Text
                                Case "{QDMC}" '名称
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                    FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                    ' AutoFit can shrink short names, so the template height is
                                    ' restored as a floor.
                                    If FCGXT.Grid1.Row(m + LSH - 1).Height < leH Then FCGXT.Grid1.Row(m + LSH - 1).Height = leH
                                Case "{DW}" '单位
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                Case "{GCL}" '工程量
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 12).Text
                                Case "{DJ}" '单价
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 15).Text
                                Case "{HJ}" '合计
                                    ' The displayed text is copied as is, while the running total
                                    ' uses the cell's numeric value.
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 17).Text
                                    总金额 = 总金额 + FXMQD.GridM.Cell(i, 17).DoubleValue
                                Case "{SM}" '说明
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(i, 20).Text
                            End Select
                        Next
                    End If
                End If
            Next
            ' Removes the template row after the LSH inserted rows; with no matches LSH is 0 and
            ' row m itself goes.
            FCGXT.Grid1.Row(m + LSH).Delete()
            '造价项目汇总总金额
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{ZJXMHJ}" '建安费项目汇总小计
                            ' Every {ZJXMHJ} cell in the sheet receives the same total.
                            FCGXT.Grid1.Cell(m, n).Text = 总金额
                    End Select
                Next
            Next
            GridM = Nothing


            ' CGXTR runs on every cell after filling, so it also sees the values just written.
            For m = 1 To Grid1.Rows - 1
                For n = 1 To Grid1.Cols - 1
                    Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                Next
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
        Catch Msg As Exception
            MsgBox(Msg.ToString)
        End Try
    End Sub

    Public Sub Zyclysjgjs()
        ' Any failing statement is skipped and the next one runs, so a missing template file or a
        ' short price list produces no message.
        On Error Resume Next
        Dim t As String
        Dim K1 As Short
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\材料表格\" & "材料预算价格表.flx")
        Grid1.AutoRedraw = False
        Grid1.Refresh()
        With Grid4
            ' Materials go into column 1 from row 5. Once k reaches 19, after the fourteenth
            ' material, a row is inserted at k after each write, so an empty row is always ready
            ' for the next one.
            k = 5
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" Then
                    Grid1.Cell(k, 1).Text = .Cell(i, 2).Text '名称
                    k = k + 1

                    If k >= 19 Then
                        Grid1.InsertRow(k, 1)
                    End If
                End If
            Next
        End With
        With Grid1
            ' The last four rows are excluded from the lookup; each row takes the first FCLK row
            ' whose column 1 matches its text.
            For i = 5 To .Rows - 5
                For j = 1 To FCLK.GRID1.Rows - 1
                    t = .Cell(i, 1).Text
                    If FCLK.GRID1.Cell(j, 1).Text = t Then
                        .Cell(i, 2).Text = FCLK.GRID1.Cell(j, 2).Text & " " & FCLK.GRID1.Cell(j, 3).Text '名称
                        .Cell(i, 3).Text = FCLK.GRID1.Cell(j, 4).Text '单位
                        ' The tax-excluded price is always written with two decimals; the factory
                        ' price only when it is positive.
                        .Cell(i, 9).Text = Format(FCLK.GRID1.Cell(j, 8).DoubleValue, "#0.00") '除税价
                        If FCLK.GRID1.Cell(j, 7).DoubleValue > 0 Then .Cell(i, 10).Text = FCLK.GRID1.Cell(j, 7).Text '出厂价
                        If FCLK.CheckBox11.Checked And FCLK.GRID1.Cell(j, GRID_COL("主材")).Text <> "" Then '明细价格
                            Dim P1() As String
                            ' The comma-separated price breakdown fills columns 4 to 8, one part
                            ' each, in order.
                            P1 = Split(FCLK.GRID1.Cell(j, GRID_COL("主材价格计算")).Text, ",")
                            For k = 4 To 8
                                .Cell(i, k).Text = P1(k - 4)
                            Next
                        End If
                        Exit For
                    End If
                Next
            Next
        End With

        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next
        Next

        ' The grid is left unlocked so the filled report can be edited.
        Grid1.Locked = False
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub

End Class

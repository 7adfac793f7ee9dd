Imports ADODB
Imports System.Math

Partial Public Class CG_QD
#Region "汇总概算"
    Sub GLJDJHZB()
        ' Any runtime error skips only the failing statement. For example, if Ar has fewer than
        ' ten parts, the Ar(9) assignment is skipped and that cell keeps its placeholder text
        ' until the final CGXTR pass.
        On Error Resume Next
        Dim j, x As Short
        Dim Ar() As String
        Dim bchz As Boolean = False
        ' pd is not declared here. It becomes True only when a section's template placeholder is
        ' found, and it gates every insert in that section.
        pd = False
        '一、管理机电金属结构设备及安装工程费
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{RGMCGG}" Or FCGXT.Grid1.Cell(m, n).Text = "{RGMC}" Then
                    pd = True
                    bchz = True
                    GoTo pd1
                End If
            Next
        Next
pd1:
        ' In this first section, LSH is both the serial number and the offset below the template
        ' row. This works only because it starts at 0 here.
        LSH = 0
        ' Redraw is switched off for the many inserts and pastes, and it is restored at the end
        ' together with one Refresh.
        FCGXT.Grid1.AutoRedraw = False
        With FCGXT.Grid4
            For i = 1 To .Rows - 1
                ' Only Grid4 rows with "1" in column 1 and category 10 are listed; the category
                ' comes from DM.gljfl on the column 2 code.
                If .Cell(i, 1).Text = "1" And DM.gljfl(.Cell(i, 2).Text) = 10 And pd Then
                    ' CGCLCX returns one "┆"-separated record. Parts 0, 1, 2, 3, 4, 5 and 9 are
                    ' read below, so at least ten parts are needed.
                    Ar = CGCLCX(.Cell(i, 2).Text).Split("┆"c)
                    LSH = LSH + 1
                    ' Inserting at m+LSH-1 pushes the template down to m+LSH. For example, with
                    ' the template at row 5, the first match inserts row 5 (template moves to 6)
                    ' and the second inserts row 6 (template moves to 7). Listed rows therefore
                    ' stay in Grid4 order.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    ' The template row, still holding its placeholders, is copied so the new row
                    ' gets the same layout and tags before they are replaced.
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        ' Only cells whose whole text is exactly a placeholder are replaced. Other
                        ' text copied from the template stays as it is, and the template row
                        ' itself keeps its tags.
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                            Case "{DSH}"
                                ' With CheckBox7 checked, the {DSH} cell prefers Grid4 column 5
                                ' and falls back to the column 2 code when column 5 is empty.
                                ' Unchecked, it always uses column 2.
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
                            Case "{RGMCGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(0) + Ar(1)
                            Case "{RGMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(0)
                            Case "{RGGG}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(1)
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(2)
                            Case "{YSJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(3)
                            Case "{XXJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(5)
                            Case "{BZ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(9)
                            Case "{GCL}"
                                ' Column 4 is rounded to three decimals, so 12.34567 becomes
                                ' 12.346.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Round(.Cell(i, 4).DoubleValue, 3)
                            Case "{BCJ}"
                                ' The value part Ar(4) is shown only when Val gives a positive
                                ' number. Zero, negative or non-numeric text leaves the cell
                                ' blank.
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "补差：" & Ar(4)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{BCJ1}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Ar(4)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJ}"
                                ' The {XJ} variants show Ar(3), but only when Ar(4) is positive,
                                ' which is the same test the {BCJ} cells use.
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = "限价：" & Val(Ar(3))
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJ1}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = Val(Ar(3))
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                        End Select
                    Next
                End If
            Next
        End With
        ' After the loop the template has been pushed down by LSH rows, so m+LSH is exactly where
        ' it now sits.
        FCGXT.Grid1.Row(m + LSH).Delete()
        pd = False
        '二、材料代价汇总(甲供部分)
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{CLMCGG}" Or FCGXT.Grid1.Cell(m, n).Text = "{CLMC}" Then
                    pd = True
                    bchz = True
                    GoTo pd2
                End If
            Next
        Next
pd2:
        With FCGXT.Grid4
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = "1" And DM.gljfl(.Cell(i, 2).Text) = 20 And pd Then
                    Ar = CGCLCX(.Cell(i, 2).Text).Split("┆"c)
                    ' LSH keeps counting on from the first section, so {XH} continues (three rows
                    ' there make the first row here 4). Meanwhile j, which starts at 0, gives the
                    ' offset below this section's own template.
                    LSH = LSH + 1
                    j = j + 1
                    ' This uses the same insert-copy-paste scheme as the first section, with j in
                    ' place of LSH as the row offset.
                    FCGXT.Grid1.InsertRow(m + j - 1, 1)
                    FCGXT.Grid1.Range(m + j, 1, m + j, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + j - 1, 1, m + j - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + j - 1, n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = LSH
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
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = dshdm
                            Case "{CLMCGG}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(0) + Ar(1)
                            Case "{CLMC}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(0)
                            Case "{CLGG}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(1)
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(2)
                            Case "{YSJ}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(3)
                            Case "{XXJ}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(5)
                            Case "{BZ}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(9)
                            Case "{GCL}"
                                FCGXT.Grid1.Cell(m + j - 1, n).Text = Round(.Cell(i, 4).DoubleValue, 3)
                            Case "{BCJ}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = "补差：" & Ar(4)
                                Else
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = ""
                                End If
                            Case "{BCJ1}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = Ar(4)
                                Else
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = ""
                                End If
                            Case "{XJ}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = "限价：" & Val(Ar(3))
                                Else
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = ""
                                End If
                            Case "{XJ1}"
                                If Val(Ar(4)) > 0 Then
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = Val(Ar(3))
                                Else
                                    FCGXT.Grid1.Cell(m + j - 1, n).Text = ""
                                End If
                        End Select
                    Next
                End If
            Next
        End With
        ' The template row sits j rows below where it was found, so it is deleted at m+j.
        FCGXT.Grid1.Row(m + j).Delete()
        '三	主要设备及安装工程量
        With FJXK.GRID1
            ' The template search still runs over FCGXT.Grid1. Inside this With block, only the
            ' bare .Cell and .Rows calls refer to FJXK.GRID1.
            pd = False
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    If FCGXT.Grid1.Cell(m, n).Text = "{JXMCGG}" Or FCGXT.Grid1.Cell(m, n).Text = "{JXMC}" Then
                        pd = True
                        bchz = True
                        GoTo pd3
                    End If
                Next
            Next
pd3:
            For i = 1 To .Rows - 1
                ' A source row is listed only when its column 15 value is greater than zero. Here
                ' the fields come straight from FJXK.GRID1 columns rather than from a CGCLCX
                ' record.
                If .Cell(i, 15).DoubleValue > 0 And pd Then
                    LSH = LSH + 1
                    x = x + 1
                    ' The offset x starts at 0 and grows by one per listed row, which keeps the
                    ' template row at m+x.
                    FCGXT.Grid1.InsertRow(m + x - 1, 1)
                    FCGXT.Grid1.Range(m + x, 1, m + x, FCGXT.Grid1.Cols - 1).CopyData()
                    FCGXT.Grid1.Range(m + x - 1, 1, m + x - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + x - 1, n).Text
                            Case "{XH}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = LSH
                            Case "{DSH}"
                                If FrmMAIN.CheckBox7.Checked Then
                                    ' The {DSH} choice works as in the earlier sections, but it
                                    ' uses column 16 with a fallback to column 1.
                                    If .Cell(i, 16).Text <> "" Then
                                        dshdm = .Cell(i, 16).Text
                                    Else
                                        dshdm = .Cell(i, 1).Text
                                    End If
                                Else
                                    dshdm = .Cell(i, 1).Text
                                End If
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = dshdm
                            Case "{JXMCGG}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 2).Text & .Cell(i, 3).Text
                            Case "{JXMC}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 2).Text
                            Case "{JXGG}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 3).Text
                            Case "{DW}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 4).Text
                            Case "{YSJ}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 5).Text
                            Case "{XXJ}"
                                FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 8).Text
                            Case "{BCJ}"
                                ' The difference is column 8 minus column 5, shown only when
                                ' positive. For example, 120 and 100 give "补差：20", while 100 and
                                ' 120 give a blank cell.
                                If .Cell(i, 8).DoubleValue - .Cell(i, 5).DoubleValue > 0 Then
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = "补差：" & (.Cell(i, 8).DoubleValue - .Cell(i, 5).DoubleValue)
                                Else
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = ""
                                End If
                            Case "{BCJ1}"
                                If .Cell(i, 8).DoubleValue - .Cell(i, 5).DoubleValue > 0 Then
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = (.Cell(i, 8).DoubleValue - .Cell(i, 5).DoubleValue)
                                Else
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = ""
                                End If
                            Case "{XJ}"
                                ' The {XJ} variants show the column 5 text only when column 8 is
                                ' the larger value, which is the same condition as a positive
                                ' {BCJ} difference.
                                If .Cell(i, 8).DoubleValue > .Cell(i, 5).DoubleValue Then
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = "限价：" & .Cell(i, 5).Text
                                Else
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = ""
                                End If
                            Case "{XJ1}"
                                If .Cell(i, 8).DoubleValue > .Cell(i, 5).DoubleValue Then
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = .Cell(i, 5).Text
                                Else
                                    FCGXT.Grid1.Cell(m + x - 1, n).Text = ""
                                End If
                        End Select
                    Next
                End If
            Next
            ' This removes the third template row, now x rows below where it was found.
            FCGXT.Grid1.Row(m + x).Delete()
        End With
        '准备文件
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                ' Every cell in the grid, filled rows and fixed text alike, is replaced by what
                ' CGXTR returns for its text. This runs after all three sections have finished
                ' inserting rows.
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        ' The grid is redrawn once here, after all inserts and replacements are done.
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
    End Sub
#End Region
End Class

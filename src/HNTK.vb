''' <summary>
''' A form for editing a concrete library and the material breakdown of each concrete row. The upper
''' grid BG_HNT keeps each row's breakdown in hidden column 12 as comma-separated triples of code,
''' consumption and adjustment factor. Clicking a row unpacks those triples into the lower grid
''' BG_HNT_SJBJ. jshnt then looks each code up in FCLK.GRID1 to fill in name and prices, and puts
''' the budget and difference totals in Label25 and Label26. Button1 packs the lower grid back into
''' column 12 and copies the totals into columns 9 to 11. The loop counters i, k, j, l and x are not
''' declared in this class, so every handler that uses them shares the same variables.
''' </summary>
Public Class HNTK

    Sub New()
        MyBase.New()
        '该调用是Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        With BG_HNT
            ' The grid layout and data are loaded from a file under the application's startup
            ' folder, so the column numbers used throughout the form depend on that file.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\混凝土库.FLX")
            If RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
            End If

            ' Column 12 holds the triple string read by BG_HNT_Click and written by Button1_Click;
            ' hiding it keeps the raw text out of view.
            .Column(12).Visible = False '混凝土第一条预留数据
            .Column(14).Visible = False '混凝土第二条预留数据

            .AutoRedraw = True
            .Refresh()
        End With

        With BG_HNT_SJBJ
            If RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
            End If
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromName("Indigo")
            .BackColorFixedSel = Color.FromName("LightBlue")
            .DisplayRowNumber = True
            .DefaultRowHeight = 22
            ' Seven columns give indexes 0 to 6, where column 0 shows row numbers. Two rows give
            ' the header plus one empty entry row.
            .Cols = 7
            .Rows = 2

            ' Columns 4 and 6 are locked because jshnt overwrites them from FCLK.GRID1 on every
            ' recalculation.
            .Column(4).Locked = True '预算价
            .Column(6).Locked = True '补差

            ' The items in this drop-down are built as "name spec →(price元) →code". HNSJXGBC and
            ' BG_HNT_SJBJ_Click split on the arrow and take the code from piece 2.
            .Column(2).CellType = FlexCell.CellTypeEnum.ComboBox
            .Column(3).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(5).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(6).Alignment = FlexCell.AlignmentEnum.RightCenter

            .Cell(0, 1).Text = "电算号"
            .Cell(0, 2).Text = "材料名称"
            .Cell(0, 3).Text = "消耗量"
            .Cell(0, 4).Text = "预算价"
            .Cell(0, 5).Text = "调整系数"
            .Cell(0, 6).Text = "补差价"

            .Column(1).Width = 50
            .Column(2).Width = 150
            .Column(3).Width = 70
            .Column(4).Width = 70
            .Column(5).Width = 70
            .Column(6).Width = 70

            .AutoRedraw = True
            .Refresh()
        End With

        ' The lower panel is kept at roughly 300 pixels, whatever the form height.
        SplitContainer1.SplitterDistance = SplitContainer1.Height - 300
    End Sub

    Private Sub HNTK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista = True Then
            BG_HNT.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
            BG_HNT_SJBJ.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
        End If
    End Sub
    Private Sub BG_HNT_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles BG_HNT.Click
        On Error Resume Next
        ' k is the next detail row to fill. Setting Rows to 1 clears every data row and keeps only
        ' the header.
        k = 1
        BG_HNT_SJBJ.Rows = 1
        i = BG_HNT.ActiveCell.Row
        ' The aggregate-combination selector is enabled only when column 6 of the chosen concrete
        ' row has text.
        If BG_HNT.Cell(i, 6).Text = "" Then
            ComboBox1.Enabled = False
        Else
            ComboBox1.Enabled = True
        End If
        If BG_HNT.Cell(i, 12).Text <> "" Then
            Dim parts() As Object
            parts = Split(BG_HNT.Cell(i, 12).Text, ",")
            With BG_HNT_SJBJ
                '添加一行 
                .AutoRedraw = False
                ' Each material takes three parts. For example "A,0.3,1,B,0.5,1.04" splits into 6
                ' parts, so j runs 0 to 1 and fills two rows.
                For j = 0 To parts.Length / 3 - 1
                    .AddItem("", True)
                    .Cell(k, 1).Text = parts(j * 3)
                    .Cell(k, 3).Text = parts(j * 3 + 1)
                    .Cell(k, 5).Text = parts(j * 3 + 2)
                    k = k + 1
                Next
                ' A blank row is always left at the end so the user can type a new material code.
                .AddItem("", True)
                .ComboBox(2).Items.Clear()
                ' i is reused here as the loop index, so after this loop it no longer holds the
                ' active concrete row.
                For i = 1 To FCLK.GRID1.Rows - 1
                    Select Case FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text
                        ' Only these material categories are offered: cement, sand, crushed stone,
                        ' gravel, fly ash and admixture.
                        Case "水泥", "砂", "碎石", "卵石", "砾石", "粉煤灰", "外加剂"
                            .ComboBox(2).DropDownWidth = 200
                            .ComboBox(2).Items.Add(FCLK.GRID1.Cell(i, 2).Text & FCLK.GRID1.Cell(i, 3).Text & " →(" & FCLK.GRID1.Cell(i, 8).Text & "元)                           →" & FCLK.GRID1.Cell(i, 1).Text)
                    End Select
                Next i
                .AutoRedraw = True
                .Refresh()
                Button1.Enabled = True
            End With
            jshnt()
        Else
            BG_HNT_SJBJ.Rows = 1
            Button1.Enabled = False
        End If
    End Sub

    '计算混凝土
    Sub jshnt()
        On Error Resume Next
        Dim jl1, jl2 As Double
        jl1 = 0
        jl2 = 0
        With BG_HNT_SJBJ
            .AutoRedraw = False '关闭自动画表
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text <> "" Then
                    ' A linear search by code in which the first match wins. When no code matches,
                    ' columns 2, 4 and 6 keep their previous text, but the row is still totalled.
                    For l = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(l, 1).Text = .Cell(i, 1).Text Then
                            .Cell(i, 2).Text = FCLK.GRID1.Cell(l, 2).Text & FCLK.GRID1.Cell(l, 3).Text
                            .Cell(i, 4).Text = FCLK.GRID1.Cell(l, 5).Text
                            .Cell(i, 6).Text = FCLK.GRID1.Cell(l, 6).Text
                            Exit For
                        End If
                    Next l
                    ' Consumption times factor is rounded to 3 decimals, then times budget price
                    ' rounded to 2. For example 0.3333 × 1.04 = 0.346632 → 0.347, and 0.347 × 250
                    ' = 86.75. Digit grouping is turned off so Val does not stop at a thousands
                    ' comma.
                    jl1 = jl1 + Val(FormatNumber(FormatNumber(.Cell(i, 3).DoubleValue * .Cell(i, 5).DoubleValue, 3) * .Cell(i, 4).DoubleValue, 2, , , TriState.False))
                    ' Same rounding chain as jl1, but using the difference price in column 6.
                    jl2 = jl2 + Val(FormatNumber(FormatNumber(.Cell(i, 3).DoubleValue * .Cell(i, 5).DoubleValue, 3) * .Cell(i, 6).DoubleValue, 2, , , TriState.False))
                End If
            Next i
            .AutoRedraw = True   '继续自动画表
            .Refresh() '重新画出表格
        End With
        ' These labels carry the totals that Button1_Click and BG_HNT_SJBJ_KeyUp copy into the
        ' upper grid.
        Label25.Text = jl1
        Label26.Text = jl2
    End Sub
    '修改混凝土数据
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim str_hnt As String
        ' Runs first so that a pending combo choice becomes a code, blank rows are removed and the
        ' labels are recalculated before they are read.
        HNSJXGBC()
        str_hnt = ""
        i = BG_HNT.ActiveCell.Row
        ' Packing stops at the first row with no code. After HNSJXGBC compacts the grid, that is
        ' the trailing entry row.
        For x = 1 To BG_HNT_SJBJ.Rows - 1
            If Len(BG_HNT_SJBJ.Cell(x, 1).Text) = 0 Then
                Exit For
            End If
            str_hnt = str_hnt & "," & BG_HNT_SJBJ.Cell(x, 1).Text & "," & BG_HNT_SJBJ.Cell(x, 3).Text & "," & BG_HNT_SJBJ.Cell(x, 5).Text
        Next x
        ' Mid from position 2 drops the leading comma added by the loop. If there are no
        ' materials, the result is an empty string.
        BG_HNT.Cell(i, 12).Text = Mid(str_hnt, 2)
        BG_HNT.Cell(i, 9).Text = Label25.Text
        BG_HNT.Cell(i, 10).Text = Label26.Text
        ' Column 11 is the sum of the budget total in column 9 and the difference total in column
        ' 10.
        BG_HNT.Cell(i, 11).Text = BG_HNT.Cell(i, 9).DoubleValue + BG_HNT.Cell(i, 10).DoubleValue
    End Sub

    Private Sub HNSJXGBC()
        On Error Resume Next
        Dim splitstr() As String
        With BG_HNT_SJBJ
            ' The drop-down text is turned into a code only when the cursor is on the
            ' material-name column.
            If .ActiveCell.Col = 2 Then
                If InStr(1, .Cell(.ActiveCell.Row, 2).Text, "→") <> 0 Then
                    splitstr = Split(.Cell(.ActiveCell.Row, 2).Text, "→")
                    ' Piece 2 is the text after the second arrow, which is the code appended when
                    ' the item was built.
                    .Cell(.ActiveCell.Row, 1).Text = splitstr(2)
                End If
            End If
            ' Walks upward from the second-to-last row so that removing a row does not shift rows
            ' not yet visited. The last row is skipped because it is the entry row.
            For i = .Rows - 2 To 1 Step -1
                If .Cell(i, 1).Text = "" Then
                    .RemoveItem(i)
                End If
            Next
            ' Re-adds an empty entry row if the last row has been filled in.
            If .Cell(.Rows - 1, 1).Text <> "" Then
                .AddItem("", True)
            End If
        End With
        jshnt() '重新计算混凝土
    End Sub

    Private Sub BG_HNT_SJBJ_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles BG_HNT_SJBJ.Click
        On Error Resume Next
        Dim splitstr() As String
        With BG_HNT_SJBJ
            ' Each click also reapplies the same click logic as HNSJXGBC but skips the blank-row
            ' cleanup.
            ToolTip1.SetToolTip(BG_HNT_SJBJ, "双击材料名称可以下拉选择材料")
            If .ActiveCell.Col = 2 Then
                If InStr(1, .Cell(.ActiveCell.Row, 2).Text, "→") <> 0 Then
                    splitstr = Split(.Cell(.ActiveCell.Row, 2).Text, "→")
                    .Cell(.ActiveCell.Row, 1).Text = splitstr(2)
                End If
            End If
        End With
        jshnt() '重新计算混凝土
    End Sub

    Private Sub BG_HNT_SJBJ_ComboClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ComboClickEventArgs) Handles BG_HNT_SJBJ.ComboClick
        On Error Resume Next
        With BG_HNT_SJBJ
            ' The list is rebuilt each time the drop-down opens, so prices reflect the current
            ' contents of FCLK.GRID1. The separator spacing differs from BG_HNT_Click, but
            ' splitting on the arrow is unaffected.
            .ComboBox(2).Items.Clear()
            For i = 1 To FCLK.GRID1.Rows - 1
                Select Case FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text
                    Case "水泥", "砂", "碎石", "卵石", "砾石", "粉煤灰", "外加剂"
                        .ComboBox(2).DropDownWidth = 200
                        .ComboBox(2).Items.Add(FCLK.GRID1.Cell(i, 2).Text & FCLK.GRID1.Cell(i, 3).Text & "  →(" & FCLK.GRID1.Cell(i, 8).Text & "元)                           →" & FCLK.GRID1.Cell(i, 1).Text)
                End Select

            Next i

        End With
    End Sub

    ''' <summary>
    ''' Packs the lower grid the same way as Button1_Click, but without calling HNSJXGBC first, so
    ''' it uses whatever totals the labels already show.
    ''' </summary>
    Private Sub BG_HNT_SJBJ_KeyUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next
        Dim str_hnt As String
        str_hnt = ""
        i = BG_HNT.ActiveCell.Row
        For x = 1 To BG_HNT_SJBJ.Rows - 1
            If Len(BG_HNT_SJBJ.Cell(x, 1).Text) = 0 Then
                Exit For
            End If
            str_hnt = str_hnt & "," & BG_HNT_SJBJ.Cell(x, 1).Text & "," & BG_HNT_SJBJ.Cell(x, 3).Text & "," & BG_HNT_SJBJ.Cell(x, 5).Text
        Next x
        BG_HNT.Cell(i, 12).Text = Strings.Right(str_hnt, Len(str_hnt) - 1)
        BG_HNT.Cell(i, 9).Text = Label25.Text
        BG_HNT.Cell(i, 10).Text = Label26.Text
        BG_HNT.Cell(i, 11).Text = BG_HNT.Cell(i, 9).DoubleValue + BG_HNT.Cell(i, 10).DoubleValue
    End Sub
    Private Sub BG_HNT_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_HNT_SJBJ.KeyDown, BG_HNT.KeyDown
        ' Ctrl+C is marked handled on both grids, so the grids do not run their own copy action.
        If e.Control = True And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub
    Private Sub BG_HNT_KeyUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_HNT.KeyUp
        On Error Resume Next
        With BG_HNT
            ' Only for rows with no breakdown string: editing the total in column 11 back-solves
            ' the difference. For example 300 − 260 = 40 in column 10.
            If .Cell(.ActiveCell.Row, 12).Text = "" And .ActiveCell.Col = 11 Then
                .Cell(.ActiveCell.Row, 10).Text = .Cell(.ActiveCell.Row, 11).DoubleValue - .Cell(.ActiveCell.Row, 9).DoubleValue
            End If
        End With
    End Sub

    Private Sub TreeView3_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView3.NodeMouseClick
        On Error Resume Next
        Dim result As Short
        ' The action is chosen by the clicked node's text. qdlx tells F_HNTZJ which mode to open
        ' in; 1 is used here.
        Select Case e.Node.Text
            Case "增加混凝土"
                F_HNTZJ.qdlx = 1
                F_HNTZJ.ShowDialog()
            Case "删除混凝土"
                With BG_HNT
                    result = MsgBox("您真的需要删除选择的混凝土数据？", vbYesNo, "系统提示")
                    If result = vbYes Then
                        ' Row 0 is the header, so it is never deleted.
                        If .ActiveCell.Row > 0 Then
                            .Row(.ActiveCell.Row).Delete()
                        End If
                    End If
                End With
        End Select
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        On Error Resume Next
        Dim lx As String
        ' The help page is opened by starting Internet Explorer directly. A second install path is
        ' tried when the first Shell call yields 0.
        lx = "http://www.help.example/2005/help/CAIDAN/JG/HNTSJ.htm"
        Dim retval As Object
        retval = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & lx, vbNormalFocus)
        If retval = 0 Then
            retval = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & lx, vbNormalFocus)
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' The menu opens the same dialog with qdlx 2, while the tree node uses 1.
        F_HNTZJ.qdlx = 2
        F_HNTZJ.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim result As Short
        With BG_HNT
            ' Cancel and No both leave the row in place; only Yes deletes.
            result = MsgBox("您真的需要删除选择的混凝土数据？", vbYesNoCancel, "系统提示")
            If result = vbYes Then
                If .ActiveCell.Row > 0 Then
                    .Row(.ActiveCell.Row).Delete()
                End If
            End If
        End With
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        With BG_HNT_SJBJ
            ' Sets the adjustment factors of detail rows 1 to 4 for the chosen stone and sand
            ' combination, relying on those rows' fixed order. Totals are not recalculated here;
            ' they change on the next jshnt call.
            Select Case ComboBox1.Text
                Case "砾石+粗砂"
                    .Cell(1, 5).Text = "1"
                    .Cell(2, 5).Text = "1"
                    .Cell(3, 5).Text = "1"
                    .Cell(4, 5).Text = "1"
                Case "砾石+中细砂"
                    .Cell(1, 5).Text = "1.04"
                    .Cell(2, 5).Text = "0.98"
                    .Cell(3, 5).Text = "0.98"
                    .Cell(4, 5).Text = "1.04"
                Case "碎石+粗砂"
                    .Cell(1, 5).Text = "1.06"
                    .Cell(2, 5).Text = "1.06"
                    .Cell(3, 5).Text = "0.98"
                    .Cell(4, 5).Text = "1.06"
                Case "碎石+中细砂"
                    .Cell(1, 5).Text = "1.10"
                    .Cell(2, 5).Text = "1.04"
                    .Cell(3, 5).Text = "0.96"
                    .Cell(4, 5).Text = "1.10"
            End Select
        End With
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        With BG_HNT_SJBJ
            ' Converting cement grade scales row 1's consumption and rounds to 3 decimals, for
            ' example 0.3 × 0.86 = 0.258. It also writes the new grade to column 5 of the active
            ' concrete row. The paired factors are not exact inverses: 0.86 × 1.16 = 0.9976.
            Select Case ComboBox2.Text
                Case "32.5换42.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 0.86, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "42.5"
                Case "32.5换52.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 0.76, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "52.5"
                Case "42.5换32.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 1.16, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "32.5"
                Case "42.5换52.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 0.88, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "52.5"
                Case "52.5换32.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 1.31, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "32.5"
                Case "52.5换42.5"
                    .Cell(1, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * 1.13, 3)
                    BG_HNT.Cell(BG_HNT.ActiveCell.Row, 5).Text = "42.5"
            End Select
        End With
    End Sub
End Class

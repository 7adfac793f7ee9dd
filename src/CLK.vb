''' <summary>
''' Material price library form. GRID1 holds one material per row and is loaded from a layout file.
''' BG_CL_YSJG is a fixed seven-row worksheet that builds a material's total price from its original
''' price, packaging, freight, insurance and a procurement-and-storage fee. Clicking a GRID1 row
''' copies that row into the worksheet, and clysjgjs recomputes the fee and total whenever the
''' worksheet changes. Button3 writes the total back to GRID1 column 8 together with a comma-joined
''' breakdown, and edits to GRID1 columns 7 or 8 re-derive columns 5 and 6. TreeView4 nodes route
''' through dj, which filters GRID1 rows or opens import, export, price-adjustment and
''' reverse-lookup forms; the remaining routines fill or clear tax rates and flag provisional-price
''' materials.
''' </summary>
Public Class CLK
    ''' <summary>
    ''' Sets up both grids before the form loads; because of On Error Resume Next, a missing layout
    ''' file or a failing property is skipped and the rest of the setup still runs.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        On Error Resume Next

        With GRID1
            ' The layout file supplies GRID1's columns and rows, so every fixed column index and
            ' GRID_COL lookup in this form depends on its structure.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库营改增.FLX")
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP  'Try to use the System Theme
            End If
            ' Written after OpenFile, so this header replaces whatever the file put in the corner
            ' cell.
            .Cell(0, 0).Text = "序号"
            .SelectionMode = FlexCell.SelectionModeEnum.Cell
            .Refresh()
        End With
        With BG_CL_YSJG
            ' Redraw is held off while the worksheet is styled and labelled and is switched back
            ' on at the end, so the grid paints once.
            .AutoRedraw = False
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP  'Try to use the System Theme
            End If
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowNumber = True
            .DefaultRowHeight = 26
            .Cell(0, 1).Text = "项目名称"
            .Cell(0, 2).Text = "项目值"
            ' Rows 1 to 7 are the fixed breakdown lines: name, original price, packaging, freight,
            ' transport insurance, procurement-and-storage fee and total; clysjgjs, GRID1_Click
            ' and Button3_Click address them by these row numbers.
            .Cell(1, 1).Text = "材料名称"
            .Cell(2, 1).Text = "材料原价"
            .Cell(3, 1).Text = "包装费"
            .Cell(4, 1).Text = "运杂费"
            .Cell(5, 1).Text = "运输保险费"
            .Cell(6, 1).Text = "采购及保管费"
            .Cell(7, 1).Text = "材料总价"
            ' Rows 6 and 7 are locked because clysjgjs computes them from rows 2 to 5.
            .Cell(6, 2).Locked = True
            .Cell(7, 2).Locked = True
            ' Column 0 is hidden, and with FixedCols = 2 the label column 1 stays fixed beside the
            ' editable values in column 2.
            .Column(0).Visible = False
            .Column(1).Width = 80
            .Column(2).Alignment = FlexCell.AlignmentEnum.RightCenter
            .FixedCols = 2
            .DisplayRowArrow = True
            .ExtendLastCol = True
            ' Eight rows give header row 0 plus the seven labelled rows; three columns give the
            ' hidden column 0, the labels and the values.
            .Rows = 8
            .Cols = 3
            .AutoRedraw = True
            .Refresh()
        End With

        TreeView4.ExpandAll()
    End Sub

    Private Sub CLK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If PublicValue.RunOnVista Then
            GRID1.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP  'Try to use the System Theme
            BG_CL_YSJG.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP  'Try to use the System Theme
        End If
        With GRID1
            ' Columns 5 and 6 are hidden even though GRID1_CellChange keeps writing them; they
            ' hold the derived 除税价 and the difference between the unit price and column 7.
            .Column(5).Visible = False
            .Column(6).Visible = False
            .Column(GRID_COL("其他")).Visible = False
            .Column(GRID_COL("主材价格计算")).Visible = False
            .Column(GRID_COL("引用单价数据保存")).Visible = False
            .Column(GRID_COL("材料计算式数据")).Visible = False
            .Column(GRID_COL("用户自定义候选母材料数据")).Visible = False
            .Column(GRID_COL("招标材料GUID")).Visible = False
            ' 暂定材料 stays visible but locked, so it changes only through the set and cancel menu
            ' items further down.
            .Column(GRID_COL("暂定材料")).Locked = True
            .Column(GRID_COL("基础材料标识")).Visible = False
            .Column(GRID_COL("安吉SCLB")).Visible = False
            .Column(GRID_COL("dfsslb")).Visible = False
            ' Columns 11 to 14 are hidden by position; column 13 still carries the breakdown
            ' string that GRID1_Click reads.
            .Column(11).Visible = False
            .Column(12).Visible = False
            .Column(13).Visible = False
            .Column(14).Visible = False
        End With
    End Sub

    Private Sub CheckBox11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        ' The height is reset each time the box is shown, so a resize made elsewhere does not
        ' carry over between toggles.
        If CheckBox11.Checked Then
            GroupBox18.Visible = True
            GroupBox18.Height = 280
        Else
            GroupBox18.Visible = False
        End If
    End Sub

    Private Sub GRID1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles GRID1.CellChange
        On Error Resume Next : With GRID1
            ' Row 0 is the header, so edits there are ignored.
            If e.Row > 0 Then

                ' A column 8 entry that starts with "=" is replaced by the value
                ' SimpleRPN.ComputeRPN returns for it, before the split below reads column 8.
                If e.Col = 8 Then
                    If Microsoft.VisualBasic.Left(.Cell(e.Row, 8).Text, 1) = "=" Then
                        .Cell(e.Row, 8).Text = SimpleRPN.ComputeRPN(.Cell(e.Row, 8).Text)
                    End If
                End If


                ' Worked example: a unit price of 100 in column 8 and 30 in column 7 gives column
                ' 5 = 30 and column 6 = 70. With column 7 at 120, blank or 0, column 5 copies 100
                ' and column 6 is cleared.
                If .Cell(e.Row, 7).Text = "" Or Val(.Cell(e.Row, 7).Text) = 0 Then '没有不含除税进项的情况，除税价全为材料单价
                    .Cell(e.Row, 5).Text = .Cell(e.Row, 8).Text
                    .Cell(e.Row, 6).Text = ""
                Else
                    If .Cell(e.Row, 7).DoubleValue >= .Cell(e.Row, 8).DoubleValue Then '不含除税进项大于单价，除税价也同样为材料单价
                        .Cell(e.Row, 5).Text = .Cell(e.Row, 8).Text
                        .Cell(e.Row, 6).Text = ""
                    ElseIf .Cell(e.Row, 7).DoubleValue < .Cell(e.Row, 8).DoubleValue Then
                        .Cell(e.Row, 5).Text = .Cell(e.Row, 7).Text
                        ' The difference is rounded to two decimals, e.g. 100.456 − 30.1 = 70.356
                        ' becomes 70.36.
                        .Cell(e.Row, 6).Text = Math.Round(.Cell(e.Row, 8).DoubleValue - .Cell(e.Row, 7).DoubleValue, 2)
                    End If
                End If
            End If
        End With
    End Sub
    Private Sub GRID1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GRID1.Click
        On Error Resume Next
        ' The worksheet values are cleared first, so nothing from the previously clicked row
        ' survives if a later step fails under Resume Next.
        BG_CL_YSJG.Cell(6, 2).Text = ""
        BG_CL_YSJG.Cell(7, 2).Text = ""
        BG_CL_YSJG.Range(1, 2, 5, 2).ClearText()
        i = GRID1.ActiveCell.Row
        ' Row 1 joins GRID1 columns 2 and 3 as the material name; row 7 starts as the row's unit
        ' price.
        BG_CL_YSJG.Cell(1, 2).Text = GRID1.Cell(i, 2).Text & GRID1.Cell(i, 3).Text
        BG_CL_YSJG.Cell(7, 2).Text = GRID1.Cell(i, 8).Text
        ' When a breakdown exists, column 13 is split at commas into original price, packaging,
        ' freight, insurance and fee, the order Button3_Click writes. clysjgjs then recomputes
        ' rows 6 and 7, so the stored fee is replaced by one based on the current TextBox13 rate.
        ' If fewer than five parts exist, the failing GetValue lines are skipped.
        If GRID1.Cell(i, GRID_COL("主材价格计算")).Text <> "" Then
            With Split(GRID1.Cell(i, 13).Text, ",")
                BG_CL_YSJG.Cell(2, 2).Text = .GetValue(0)
                BG_CL_YSJG.Cell(3, 2).Text = .GetValue(1)
                BG_CL_YSJG.Cell(4, 2).Text = .GetValue(2)
                BG_CL_YSJG.Cell(5, 2).Text = .GetValue(3)
                BG_CL_YSJG.Cell(6, 2).Text = .GetValue(4)
                clysjgjs()
            End With
        Else
            ' Without a breakdown, the unit price itself is taken as the original price.
            BG_CL_YSJG.Cell(2, 2).Text = GRID1.Cell(i, 8).Text
        End If

        ' Locked cells get a tooltip saying where 电 prices come from and that 风 and 水 follow the
        ' same method; other categories leave the tooltip unchanged.
        If GRID1.ActiveCell.Locked = True Then
            Select Case GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("材料分类")).Text
                Case "电"
                    FrmMAIN.ToolTip1.SetToolTip(GRID1, "当前进行了电价软件计算,请到电价库进行设置！")
                Case "风"
                    FrmMAIN.ToolTip1.SetToolTip(GRID1, "当前风价采用按照电价计算方式！")
                Case "水"
                    FrmMAIN.ToolTip1.SetToolTip(GRID1, "当前水价采用按照电价计算方式！")
            End Select
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        ' An original price is required, and the total is recomputed before copying so column 8
        ' receives a current figure.
        If BG_CL_YSJG.Cell(2, 2).Text <> "" Then
            clysjgjs()
            i = GRID1.ActiveCell.Row
            GRID1.Cell(i, 8).Text = BG_CL_YSJG.Cell(7, 2).Text

            ' The five inputs are stored comma-joined, e.g. "100,2,5,1,3.24", which GRID1_Click
            ' later splits back into rows 2 to 6.
            GRID1.Cell(i, GRID_COL("主材价格计算")).Text = BG_CL_YSJG.Cell(2, 2).Text & "," & BG_CL_YSJG.Cell(3, 2).Text & "," & BG_CL_YSJG.Cell(4, 2).Text & "," & BG_CL_YSJG.Cell(5, 2).Text & "," & BG_CL_YSJG.Cell(6, 2).Text
        Else
            MsgBox("请输入材料原价")
        End If
    End Sub
    ''' <summary>
    ''' Every worksheet edit recomputes the fee and the total.
    ''' </summary>
    Public Sub bg_clysjg(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles BG_CL_YSJG.CellChange
        clysjgjs()
    End Sub
    Sub clysjgjs()
        On Error Resume Next
        ' Fee = (original + packaging + freight + insurance) × TextBox13 / 100, rounded to two
        ' decimals. For example, 100 + 2 + 5 + 1 = 108 at a rate of 3 gives 3.24, and row 7
        ' becomes 111.24. Val reads a blank TextBox13 as 0, giving a fee of 0.
        BG_CL_YSJG.Cell(6, 2).Text = Math.Round((BG_CL_YSJG.Cell(2, 2).DoubleValue + BG_CL_YSJG.Cell(3, 2).DoubleValue + BG_CL_YSJG.Cell(4, 2).DoubleValue + BG_CL_YSJG.Cell(5, 2).DoubleValue) * (Val(TextBox13.Text) / 100), 2)
        ' The total includes the fee just written, so row 6 must be set before this line.
        BG_CL_YSJG.Cell(7, 2).Text = BG_CL_YSJG.Cell(2, 2).DoubleValue + BG_CL_YSJG.Cell(3, 2).DoubleValue + BG_CL_YSJG.Cell(4, 2).DoubleValue + BG_CL_YSJG.Cell(5, 2).DoubleValue + BG_CL_YSJG.Cell(6, 2).DoubleValue
    End Sub

    ''' <summary>
    ''' Action nodes are empty cases here, so merely selecting them does nothing; their actions run
    ''' from NodeMouseClick. Any other node filters the grid on selection.
    ''' </summary>
    Private Sub TreeView4_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView4.AfterSelect
        Select Case e.Node.Text
            Case "新增材料"
            Case "反查该材料"
            Case "导入材料数据"
            Case "导出材料数据"
            Case "统一单价浮动"
            Case "恢复原来单价"
            Case Else
                dj(e.Node.Text)
        End Select
    End Sub

    Private Sub TreeView4_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView4.NodeMouseClick
        ' Calls dj for every clicked node, so a filter node can be applied from both events;
        ' filtering twice gives the same result.
        dj(e.Node.Text)
    End Sub
    ''' <summary>
    ''' Dispatches on the node text. Each filter case loops over all data rows with redraw off, sets
    ''' every row's visibility, then selects cell (1,1) to reset the active cell. Text matching no
    ''' case does nothing.
    ''' </summary>
    Sub dj(ByRef MC As String)
        On Error Resume Next
        Select Case MC
            Case "全部材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        .Row(i).Visible = True
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "主要材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' Main materials are those whose 主材 cell is exactly "1".
                        If .Cell(i, GRID_COL("主材")).Text = "1" Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "混凝土类材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        Select Case .Cell(i, GRID_COL("材料分类")).Text
                            Case "水泥", "粉煤灰", "外加剂", "卵石", "碎石", "砂", "石子"
                                .Row(i).Visible = True
                            Case Else
                                .Row(i).Visible = False
                        End Select
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "机械类材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        Select Case .Cell(i, GRID_COL("材料分类")).Text
                            Case "汽油", "柴油", "电", "风", "水", "煤", "木柴"
                                .Row(i).Visible = True
                            Case Else
                                .Row(i).Visible = False
                        End Select
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "砂石料类材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        Select Case .Cell(i, GRID_COL("材料分类")).Text
                            Case "卵石", "碎石", "砂", "石子", "砂石料", "块石", "砂石料"
                                .Row(i).Visible = True
                            Case Else
                                .Row(i).Visible = False
                        End Select
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "混凝土运输搅拌"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        Select Case .Cell(i, GRID_COL("材料分类")).Text
                            Case "混凝土拌制", "砂浆拌制", "混凝土运输", "砂浆运输", "预制混凝土运输"
                                .Row(i).Visible = True
                            Case Else
                                .Row(i).Visible = False
                        End Select
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "预制构件类材料"
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' Only rows whose 材料分类 is "d" pass this filter.
                        If .Cell(i, GRID_COL("材料分类")).Text = "d" Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "用到材料"
                ' CLSJCL.p is called before the comparison below reads FrmMAIN.BG_SJCL.
                Call CLSJCL.p()
                With GRID1
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' A row is shown as soon as its code in column 1 matches column 3 of any
                        ' BG_SJCL row, and is hidden otherwise. If BG_SJCL has no data rows, the
                        ' inner loop never runs and each row keeps its earlier visibility.
                        For j = 1 To FrmMAIN.BG_SJCL.Rows - 1
                            If .Cell(i, 1).Text = FrmMAIN.BG_SJCL.Cell(j, 3).Text Then
                                .Row(i).Visible = True
                                Exit For
                            Else
                                .Row(i).Visible = False
                            End If
                        Next
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With

            Case "反查该材料"
                ' Switches FrmMAIN to tab 3, then opens the reverse lookup for the active row's
                ' code non-modally at the left edge, 100 pixels down.
                FrmMAIN.TabControl3.SelectTab(3)
                Dim frm As New 材料反查定额
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = 0
                frm.Top = 100
                frm.cx(GRID1.Cell(GRID1.ActiveCell.Row, 1).Text)
                frm.Show()
            Case "统一单价浮动"
                Dim frm As New CLKTZDJ
                frm.ShowDialog()
            Case "恢复原来单价"
                With GRID1
                    For i = 1 To .Rows - 1
                        ' Only rows with a non-empty Tag are restored; the other rows keep their
                        ' current price. The Tag holds the 含税价 that 统一单价浮动 scaled.
                        If .Cell(i, 8).Tag <> "" Then
                            .Cell(i, GRID_COL("含税价")).Text = .Cell(i, 8).Tag
                        End If
                    Next
                End With
            Case "新增材料"
                xzcl(0)
            Case "导入材料数据"
                Call CLDRDCCLJG.loadclk()
            Case "导出材料数据"
                DCCLK.ShowDialog()
            Case "快速填充税率"
                Call quicksl()
            Case "税率设置0"
                Call slsz0()
        End Select
    End Sub
    ''' <summary>
    ''' Clears the tax rate on every row; sl0 does the same.
    ''' </summary>
    Sub slsz0()
        With GRID1
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("税率")).Text = ""
            Next
        End With
    End Sub
    Sub quicksl()
        Dim SCLX As String
        With GRID1
            For i = 1 To .Rows - 1
                ' Rates are filled only for rows where DM.gljfl returns 20. The rate is blank for
                ' 电, 风 and 水, 3 for sand and stone categories and 商品混凝土, and 17 otherwise.
                If DM.gljfl(.Cell(i, 1).Text) = 20 Then
                    SCLX = .Cell(i, GRID_COL("材料分类")).Text
                    Select Case SCLX
                        Case "电", "风", "水"
                            .Cell(i, GRID_COL("税率")).Text = ""
                        Case "砂", "石", "碎石", "卵石", "砂石料", "块石", "商品混凝土"
                            .Cell(i, GRID_COL("税率")).Text = "3"
                        Case Else
                            .Cell(i, GRID_COL("税率")).Text = "17"
                    End Select
                End If
            Next
            ' Second pass: every row with a 含税价 gets column 8 = 含税价 / (1 + rate / 100), rounded to
            ' two decimals; for example, 117 at 17 gives 100. Rows skipped in the first pass use
            ' whatever rate they already had.
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("含税价")).Text <> "" Then
                    .Cell(i, 8).Text = Val(FormatNumber((.Cell(i, GRID_COL("含税价")).DoubleValue) / (1 + (.Cell(i, GRID_COL("税率")).DoubleValue) / 100), 2, , , TriState.False))
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Copies each non-empty column 8 price into 含税价, the reverse direction of quicksl's second
    ''' loop.
    ''' </summary>
    Sub hsj()
        With GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 8).Text <> "" Then
                    .Cell(i, GRID_COL("含税价")).Text = .Cell(i, 8).Text
                End If
            Next
        End With
    End Sub
    Sub sl0()
        With GRID1
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("税率")).Text = ""
            Next
        End With
    End Sub
    ''' <summary>
    ''' Shows progress in the main form's status bar while scanning FXMQD.GridM, and ends on tab 3
    ''' with the progress bar hidden.
    ''' </summary>
    Sub fccl()
        On Error Resume Next
        FrmMAIN.ToolStripStatusLabel5.Text = "正在进行处理....."
        FrmMAIN.ToolStripProgressBar1.Visible = True
        k = FXMQD.GridM.Rows - 1
        FrmMAIN.ToolStripProgressBar1.Maximum = k
        For i = 1 To FXMQD.GridM.Rows - 1
            FrmMAIN.ToolStripProgressBar1.Value = Int(i / k * k)
            ' Only rows whose column 15 passes DEMC are searched. Column 23 is read as groups of
            ' five comma-separated items, and the first item of each group is compared with the
            ' active material code.
            If DEMC(FXMQD.GridM.Cell(i, 15).Text) Then
                Dim CLMG As Object() = Split(FXMQD.GridM.Cell(i, 23).Text, ",")
                For n As Short = 0 To CLMG.Length / 5 - 1
                    ' Each match scrolls to and selects that row, so with several matches the last
                    ' one found stays selected.
                    If GRID1.Cell(GRID1.ActiveCell.Row, 1).Text = CLMG(n * 5) Then
                        FXMQD.GridM.TopRow = i
                        FXMQD.GridM.Range(i, 0, i, 0).SelectCells()
                    End If
                Next
            End If


        Next
        FrmMAIN.TabControl3.SelectTab(3)
        FrmMAIN.ToolStripProgressBar1.Visible = False
        FrmMAIN.ToolStripStatusLabel5.Text = "材料反查处理完毕！"
    End Sub

    Private Sub BG_CL_ButtonClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ButtonClickEventArgs) Handles GRID1.ButtonClick
        ' Uses the default F_YYJCDJ instance and calls qd(1) on it before showing it modally.
        F_YYJCDJ.qd(1)
        F_YYJCDJ.ShowDialog()
    End Sub

    Private Sub qjzbjto(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles BG_CL_YSJG.CellChange, GRID1.CellChange
        On Error Resume Next
        ' Handles CellChange for both grids. Sender is late-bound, so the same ActiveCell call
        ' works for either grid, and the ToDBC result replaces the cell text.
        With Sender
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub

    Private Sub ToolStripMenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem29.Click
        ' A new instance is created and disposed after its modal run, unlike the button handler
        ' above, which reuses the default instance.
        Dim myform As New F_YYJCDJ
        myform.qd(1)
        myform.ShowDialog()
        myform.Dispose()
    End Sub


    Private Sub 取消引用ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消引用ToolStripMenuItem1.Click, ToolStripMenuItem4.Click
        On Error Resume Next
        ' Cancelling a reference clears the active row's saved reference data, its category and
        ' its unit price together.
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("引用单价数据保存")).Text = ""
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("引用类别")).Text = ""
        GRID1.Cell(GRID1.ActiveCell.Row, 8).Text = ""
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim jsl As New F_SXBDS
        ' qdlx is set to 2 and the right panel is collapsed before the modal run.
        jsl.qdlx = 2
        jsl.SplitContainer1.Panel2Collapsed = True
        jsl.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        With New XYJSCT
            .QDLX = 2
            .Show()
            ' Position is set after Show: the window sits 460 pixels in from the right screen
            ' edge, at the top, and is 15 pixels shorter than this form.
            .Left = My.Computer.Screen.Bounds.Width - 460
            .Top = 0
            .Height = Me.Height - 15
        End With
    End Sub
    Private Sub 删除该材料行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DELCLToolStripMenuItem.Click
        On Error Resume Next
        Dim delh As Short
        ' Rows covered by the current selection of FCLK.GRID1 are deleted only after a Yes answer.
        delh = MsgBox("确认要删除行吗?", vbYesNo, "系统提示")
        If delh = vbYes Then
            FCLK.GRID1.Selection.DeleteByRow()
            Exit Sub

        End If
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Dim frm As New 材料反查定额
        FrmMAIN.TabControl3.SelectTab(3)
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = 0
        frm.Top = 100
        frm.cx(GRID1.Cell(GRID1.ActiveCell.Row, 1).Text)
        frm.Show()
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        On Error Resume Next
        Dim url As String = "http://help.vendor.example/菜单/价格/材料单价.htm"
        Dim ret As Object : ret = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & url, 1)
        ' A Shell result of 0 makes it retry the same command from the D: drive path.
        If ret = 0 Then
            ret = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & url, 1)
        End If
    End Sub
    Private Sub GRID1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GRID1.KeyDown
        ' Ctrl+C is marked handled so the grid does not act on it.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        ' Flags the active row by writing "TRUE" into 用户自定义候选母材料数据.
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("用户自定义候选母材料数据")).Text = "TRUE"
    End Sub

    Private Sub ZT_SetZDPrieMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZT_SetZDPrieMenuItem.Click
        ' Marks the active row as 暂定价材料 and gives it a fresh upper-case GUID; the cancel item
        ' below clears both cells together.
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("暂定材料")).Text = "暂定价材料"
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
    End Sub

    Private Sub ZT_CacellZDPrieMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZT_CacellZDPrieMenuItem.Click
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("暂定材料")).Text = ""
        GRID1.Cell(GRID1.ActiveCell.Row, GRID_COL("招标材料GUID")).Text = ""
    End Sub

    Private Sub GRID1_MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GRID1.MouseDown

        ' The provisional-price items and the delete item are visible only when ZT_PType is 2, and
        ' this is rechecked on every mouse press in the grid.
        If ZT_PType <> 2 Then
            ZT_ZDPriebar.Visible = False
            ZT_CacellZDPrieMenuItem.Visible = False
            ZT_SetZDPrieMenuItem.Visible = False
            DELCLToolStripMenuItem.Visible = False

        Else
            ZT_ZDPriebar.Visible = True
            ZT_CacellZDPrieMenuItem.Visible = True
            ZT_SetZDPrieMenuItem.Visible = True
            DELCLToolStripMenuItem.Visible = True
        End If
    End Sub


End Class

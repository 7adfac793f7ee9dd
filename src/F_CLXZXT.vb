' Shows a pick list whose rows depend on the text in LX, and writes the chosen row's column 0
' value into the active cell of F_TQDE.Grid1. On load the grid gets six columns and a header row,
' then jzsj fills it from one of three sources: FHNTK.BG_HNT for concrete and mortar, the 机械库
' table of a Jet OLEDB database for the listed machine categories, or FCLK.GRID1 for any other
' value. LX and de are public fields that are read when jzsj runs, so they must be set before the
' form loads. A choice is returned either by double-clicking a row or by ticking column 5 and
' pressing Button2, and both paths close and dispose the form.
Imports System
Imports System.Windows.Forms
Imports FlexCell
Public Class F_CLXZXT
    ''' <summary>
    ''' LX selects the branch in jzsj and forms the window title. de is placed between DEStpath and
    ''' the ".xdh" extension to build the database file path.
    ''' </summary>
    Public LX, de As String
    Private Sub F_CLXZXT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            ' Column layout: 0 code, 1 name, 2 spec, 3 unit, 4 price, 5 checkbox. The price header
            ' cell is right-aligned, but its data cells are left-aligned.
            .Cols = 6
            ' The two rows set here do not last, because jzsj immediately cuts the grid back to
            ' the header row.
            .Rows = 2
            .DefaultRowHeight = 24
            .AllowUserResizing = ResizeEnum.Both
            .Column(0).Width = 50
            .Column(1).Width = 130
            .Column(2).Width = 130
            .Column(3).Width = 40
            .Column(5).Width = 20
            .Cell(0, 4).Alignment = AlignmentEnum.RightCenter
            .Column(3).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.LeftCenter
            ' A ticked checkbox cell reads as "1", which is the text Button2 tests for.
            .Column(5).CellType = FlexCell.CellTypeEnum.Checkbox
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "材料名称"
            .Cell(0, 2).Text = "规格类型"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "预算价"
            .Cell(0, 5).Text = "选择"
            If PublicValue.RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Custom

            ' jzsj runs during Load, so whatever LX and de hold at Show time decide the list.
            Call jzsj()
        End With
    End Sub
    Public Sub jzsj()
        ' With On Error Resume Next, a failing line is skipped and the next one runs. If CNN.Open
        ' fails, RST is not open, so the loop's State test ends at once and the grid keeps only
        ' its header.
        On Error Resume Next
        With Grid1
            ' Keeping only header row 0 lets k start at 1. Each AddItem then appends exactly the
            ' row that k is about to fill.
            .Rows = 1
            Me.Text = LX & "选择"
            Select Case LX
                Case "混凝土"
                    k = 1
                    For i = 1 To FHNTK.BG_HNT.Rows - 1
                        ' The concrete list leaves out the two mortar kinds in column 3, and the
                        ' mortar branch takes only those two. Each BG_HNT row therefore lands in
                        ' exactly one of the two lists.
                        If FHNTK.BG_HNT.Cell(i, 3).Text <> "砌筑砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "接缝砂浆" Then
                            .AddItem("", True)
                            .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                            .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text & "/" & FHNTK.BG_HNT.Cell(i, 3).Text
                            ' Concrete joins three spec columns and mortar joins two. For example,
                            ' values "a", "b", "c" in columns 4 to 6 display as "a/b/c".
                            .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text & "/" & FHNTK.BG_HNT.Cell(i, 5).Text & "/" & FHNTK.BG_HNT.Cell(i, 6).Text
                            .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                            .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                            k = k + 1
                        End If
                    Next
                    ' Button1 is enabled only in the concrete and mortar branches, which are the
                    ' only cases Button1_Click can rebuild.
                    Button1.Enabled = True
                Case "砂浆"
                    k = 1
                    For i = 1 To FHNTK.BG_HNT.Rows - 1
                        If FHNTK.BG_HNT.Cell(i, 3).Text = "砌筑砂浆" Or FHNTK.BG_HNT.Cell(i, 3).Text = "接缝砂浆" Then
                            .AddItem("", True)
                            .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                            .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text & "/" & FHNTK.BG_HNT.Cell(i, 3).Text
                            .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text & "/" & FHNTK.BG_HNT.Cell(i, 5).Text
                            .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                            .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                            k = k + 1
                        End If
                    Next
                    Button1.Enabled = True

                Case "拖轮", "锚艇", "机艇", "挖泥船", "桥式起重机"
                    k = 1
                    ' Each machine branch fills columns 0 to 3 only, so the price column stays
                    ' empty for these rows.
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    ' Any connection still open is closed first, so Open always starts from a
                    ' closed state.
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    ' The loop stops either at end of data or when the recordset did not open.
                    Do Until RST.State <> 1 OrElse RST.EOF
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST!电算号
                        .Cell(k, 1).Text = RST!名称
                        .Cell(k, 2).Text = RST!规格
                        .Cell(k, 3).Text = RST!单位
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case "挖(吹)泥船"
                    k = 1
                    ' This case needs two category names, so it uses an OR query instead of
                    ' matching LX itself.
                    strSQL = "select * from  机械库   where   类别='挖泥船'  or  类别='吹泥船'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do Until RST.State <> 1 OrElse RST.EOF
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST!电算号
                        .Cell(k, 1).Text = RST!名称
                        .Cell(k, 2).Text = RST!规格
                        .Cell(k, 3).Text = RST!单位
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case "洗砂机", "螺旋分级机", "混凝土搅拌楼", "平仓机", "高压冲毛机", "交通艇", "振动碾及牵引设备"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do Until RST.State <> 1 OrElse RST.EOF
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST!电算号
                        .Cell(k, 1).Text = RST!名称
                        .Cell(k, 2).Text = RST!规格
                        .Cell(k, 3).Text = RST!单位
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case "电磁给料机"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do Until RST.State <> 1 OrElse RST.EOF
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST!电算号
                        .Cell(k, 1).Text = RST!名称
                        .Cell(k, 2).Text = RST!规格
                        .Cell(k, 3).Text = RST!单位
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case "筛分机", "振动筛", "给料机", "给料机槽式", "振动给料机", _
                "胶带输送机", "胶带输送机800", "胶带输送机1200", "冲击式破碎机B9000", "圆锥式破碎机HP500", "破碎机", "缆索起重机20t"
                    k = 1
                    ' LIKE with % on both sides matches any category containing LX. For example,
                    ' LX "胶带输送机" also returns rows whose category is "胶带输送机800".
                    strSQL = "select * from  机械库   where   类别 LIKE '%" & LX & "%'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do Until RST.State <> 1 OrElse RST.EOF
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST!电算号
                        .Cell(k, 1).Text = RST!名称
                        .Cell(k, 2).Text = RST!规格
                        .Cell(k, 3).Text = RST!单位
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case Else
                    k = 1
                    ' For any other LX, rows come from FCLK.GRID1, and columns 1 to 5 are copied
                    ' straight across, price included.
                    For i = 1 To FCLK.GRID1.Rows - 1
                        ' The category column is located through GRID_COL by its header name, not
                        ' by a fixed index. The match must be exact.
                        If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = LX Then
                            .AddItem("", True)
                            .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                            .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text
                            .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 3).Text
                            .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 4).Text
                            .Cell(k, 4).Text = FCLK.GRID1.Cell(i, 5).Text
                            k = k + 1
                        End If
                    Next

            End Select
        End With
    End Sub
    Private Sub Grid1_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.DoubleClick
        On Error Resume Next
        ' The code comes from column 0 of the double-clicked row and is written into whichever
        ' cell of F_TQDE.Grid1 is active at that moment.
        F_TQDE.Grid1.ActiveCell.Text = Grid1.Cell(Grid1.ActiveCell.Row, 0).Text
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        ' qdlx is set before ShowDialog. ShowDialog blocks until that dialog closes, so the
        ' rebuild below reads BG_HNT as it stands afterwards.
        F_HNTZJ.qdlx = 1
        F_HNTZJ.ShowDialog()
        With Grid1
            .Rows = 1
            ' The grid is cleared for every LX, but only concrete and mortar refill it. These
            ' repeat the matching branches of jzsj.
            If LX = "混凝土" Then
                Me.Text = "混凝土选择"
                k = 1
                For i = 1 To FHNTK.BG_HNT.Rows - 1
                    If FHNTK.BG_HNT.Cell(i, 3).Text <> "砌筑砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "接缝砂浆" Then
                        .AddItem("", True)
                        .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                        .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text & "/" & FHNTK.BG_HNT.Cell(i, 3).Text
                        .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text & "/" & FHNTK.BG_HNT.Cell(i, 5).Text & "/" & FHNTK.BG_HNT.Cell(i, 6).Text
                        .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                        .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                        k = k + 1
                    End If
                Next
            ElseIf LX = "砂浆" Then
                ' Text here is the form's own title, the same property as Me.Text in the concrete
                ' branch.
                Text = "砂浆选择"
                k = 1
                For i = 1 To FHNTK.BG_HNT.Rows - 1
                    If FHNTK.BG_HNT.Cell(i, 3).Text = "砌筑砂浆" Or FHNTK.BG_HNT.Cell(i, 3).Text = "接缝砂浆" Then
                        .AddItem("", True)
                        .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                        .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text & "/" & FHNTK.BG_HNT.Cell(i, 3).Text
                        .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text & "/" & FHNTK.BG_HNT.Cell(i, 5).Text
                        .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                        .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                        k = k + 1
                    End If
                Next
            End If
        End With

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        With Grid1
            ' Every row ticked "1" writes to the same target, so the last ticked row would win.
            ' Grid1_MouseClick keeps at most one row ticked. If no row is ticked, the target cell
            ' is left unchanged and the form still closes.
            For i = 1 To .Rows - 1
                If .Cell(i, 5).Text = "1" Then
                    F_TQDE.Grid1.ActiveCell.Text = Grid1.Cell(i, 0).Text
                End If
            Next
        End With
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Grid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseClick
        ' sender is typed Object, so ActiveCell, Rows and Cell are resolved at run time on the
        ' grid that raised the event.
        With sender
            ' Clicking in the checkbox column clears column 5 on every other row. This makes the
            ' ticks act as a single choice, for example ticking row 3 unticks row 1.
            If .ActiveCell.Col = 5 Then
                For i = 1 To .Rows - 1
                    If i <> .ActiveCell.Row Then .Cell(i, 5).Text = ""
                Next
            End If
        End With
    End Sub
End Class

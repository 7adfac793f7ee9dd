''' <summary>
''' Loads machinery rows of one category from the 机械库 table into a checkbox grid, then copies the
''' rows the user ticks into F_TQDE.Grid1. LX (category) and de (database file) must be set before
''' the form loads, because the Load handler sets up the grid and then calls jzsj, which reads both.
''' jzsj opens the shared CNN and RST objects anew for each call and closes them again afterwards.
''' Button2 appends each ticked row to F_TQDE.Grid1, filling in values from that grid's active row.
''' If anything was appended, it deletes the active row so the new rows take its place.
''' </summary>
Public Class F_JXBZ

    ''' <summary>
    ''' Category. It chooses the jzsj branch and its SQL filter, and it is appended to the window
    ''' title. A value matching no Case leaves only the header row.
    ''' </summary>
    Public LX As String
    ''' <summary>
    ''' Base name of the database file. It is joined as DEStpath &amp; de &amp; ".xdh".
    ''' </summary>
    Public de As String

    Private Sub F_CLXZXT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing setup line is skipped and the rest still run, so a partly styled grid raises
        ' no error.
        On Error Resume Next
        With Me.Grid1
            .BackColor1 = System.Drawing.Color.FromArgb(CType(231, Byte), CType(235, Byte), CType(247, Byte))
            .BackColor2 = System.Drawing.Color.FromArgb(CType(239, Byte), CType(243, Byte), CType(255, Byte))
            .GridColor = System.Drawing.Color.FromArgb(CType(148, Byte), CType(190, Byte), CType(231, Byte))

            ' Row 0 is the fixed header. Column 5 holds the checkbox that Button2 reads, and
            ' column 4 holds the quantity it copies.
            .Cols = 6
            .Rows = 2
            .DefaultRowHeight = 24
            .AllowUserResizing = FlexCell.ResizeEnum.Columns '设置用户可以调整列宽
            .Column(0).Width = 50
            .Column(1).Width = 130
            .Column(2).Width = 130
            .Column(3).Width = 40
            .Column(5).Width = 20
            .Cell(0, 4).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(3).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(5).CellType = FlexCell.CellTypeEnum.CheckBox  '复选框  

            '标题
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "材料名称"
            .Cell(0, 2).Text = "规格类型"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "数量"
            .Cell(0, 5).Text = "选择"

            ' The highlighted header style is applied only when this flag is set.
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Highlight
            End If

            Call jzsj() '加载数据

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the list. k is the next grid row to fill, starting at 1 just below the header, and
    ''' rises with every AddItem so cell writes land on the row just added. Every listed row gets
    ''' quantity "1".
    ''' </summary>
    Public Sub jzsj()
        On Error Resume Next

        With Grid1
            ' Drops earlier data rows, so calling this again reloads the list instead of appending
            ' duplicates.
            .Rows = 1
            Me.Text = "机械班组选择-----" & LX
            Select Case LX
                Case "拖轮", "锚艇", "机艇", "挖泥船", "桥式起重机", "插板船"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    ' Under Resume Next a failed Open leaves State not equal to 1, so the loop is
                    ' skipped instead of reading a closed recordset.
                    Do While RST.State = 1 AndAlso RST.EOF = False
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST("电算号").Value
                        .Cell(k, 1).Text = RST("名称").Value
                        .Cell(k, 2).Text = RST("规格").Value
                        .Cell(k, 3).Text = RST("单位").Value
                        .Cell(k, 4).Text = "1"
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                ' This single choice lists both the 挖泥船 and 吹泥船 categories.
                Case "挖(吹)泥船"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='挖泥船'  or  类别='吹泥船'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do While RST.State = 1 AndAlso RST.EOF = False
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST("电算号").Value
                        .Cell(k, 1).Text = RST("名称").Value
                        .Cell(k, 2).Text = RST("规格").Value
                        .Cell(k, 3).Text = RST("单位").Value
                        .Cell(k, 4).Text = "1"
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                Case "洗砂机", "螺旋分级机", "混凝土搅拌楼", "平仓机", "高压冲毛机", "交通艇", "振动碾及牵引设备"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do While RST.State = 1 AndAlso RST.EOF = False
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST("电算号").Value
                        .Cell(k, 1).Text = RST("名称").Value
                        .Cell(k, 2).Text = RST("规格").Value
                        .Cell(k, 3).Text = RST("单位").Value
                        .Cell(k, 4).Text = "1"
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()

                Case "电磁给料机"
                    k = 1
                    strSQL = "select * from  机械库   where   类别='" & LX & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do While RST.State = 1 AndAlso RST.EOF = False
                        .AddItem("", True)
                        .Cell(k, 0).Text = RST("电算号").Value
                        .Cell(k, 1).Text = RST("名称").Value
                        .Cell(k, 2).Text = RST("规格").Value
                        .Cell(k, 3).Text = RST("单位").Value
                        .Cell(k, 4).Text = "1"
                        k = k + 1
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
                ' LIKE with % on both sides matches any category containing LX. For example,
                ' "胶带输送机" also picks up a "胶带输送机800" category.
                Case "筛分机", "振动筛", "给料机", "给料机槽式", "振动给料机", "胶带输送机", "胶带输送机800", "胶带输送机1200", "冲击式破碎机B9000", "圆锥式破碎机HP500", "破碎机", "缆索起重机20t", "水泥", "骨料"
                    k = 1
                    strSQL = "select * from  机械库   where   类别 LIKE '%" & LX & "%'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & de & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do While RST.State = 1 AndAlso RST.EOF = False
                        ' Records with a null 章节 are skipped. k advances only for rows actually
                        ' added, so no gaps appear.
                        If IsDBNull(RST("章节").Value) = False Then
                            .AddItem("", True)
                            .Cell(k, 0).Text = RST("电算号").Value
                            .Cell(k, 1).Text = RST("名称").Value
                            .Cell(k, 2).Text = RST("规格").Value
                            .Cell(k, 3).Text = RST("单位").Value
                            .Cell(k, 4).Text = "1"
                            k = k + 1
                        End If
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()
            End Select
        End With
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        On Error Resume Next

        ' Row count before appending, used afterwards to tell whether anything was added.
        Dim n As Integer = F_TQDE.Grid1.Rows
        With Grid1
            For i = 1 To .Rows - 1
                ' A ticked checkbox cell reads "1".
                If .Cell(i, 5).Text = "1" Then
                    ' Builds a tab-separated row. 电算号 goes to column 0, and the active row's
                    ' columns 5 and 6 go to columns 4 and 5. The quantity goes to column 6, and a
                    ' final 1 lands in column 16 after ten more tabs.
                    F_TQDE.Grid1.AddItem(.Cell(i, 0).Text & vbTab & vbTab & vbTab & vbTab & F_TQDE.Grid1.Cell(F_TQDE.Grid1.ActiveCell.Row, 5).Text & vbTab & F_TQDE.Grid1.Cell(F_TQDE.Grid1.ActiveCell.Row, 6).Text & vbTab & .Cell(i, 4).Text & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & 1, True)
                End If
            Next
        End With

        ' The appended rows replace the row that was active. If nothing was ticked, that row
        ' stays.
        If F_TQDE.Grid1.Rows > n Then F_TQDE.Grid1.Row(F_TQDE.Grid1.ActiveCell.Row).Delete()

        ' The form is closed and disposed whether or not anything was copied.
        Me.Close()
        Me.Dispose()
    End Sub

End Class

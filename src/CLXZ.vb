''' <summary>
''' A picker dialog for choosing a labour, material, machinery or concrete item and sending its code
''' back to another form. A tree built from an XML file decides which of five grids is shown and how
''' it is filled. Grids are filled either by copying rows from grids on other open forms or by
''' reading Jet databases through the shared CNN connection, which is closed before each open and
''' again after reading. Grid visibility is the state that links the tree handlers, the tab control
''' and the sort button. The caller must set qdlx before the user double-clicks, because DC combines
''' it with the main form's tab index to pick the target grid.
''' </summary>
Public Class CLXZ
    ''' <summary>
    ''' Selects the target form in DC: 1 writes to the Module4 form that matches the main tab, and 2
    ''' writes to F_TQDE.Grid1. Any other value writes nothing, but the dialog still closes on
    ''' double-click.
    ''' </summary>
    Public qdlx As Int16
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
        Dim bjzlx As String
        ' Cell(10,2) of the main settings grid picks the quota folder. If its text matches neither
        ' case, bjzlx is never assigned, and the XML path below has no folder name.
        Select Case FrmMAIN.RJCSGRID.Cell(10, 2).Text
            Case "浙江水利"
                bjzlx = "[01]浙江水利"
            Case "部颁水利"
                bjzlx = "[03]部颁水利"
        End Select
        ' Node texts loaded from this file are the strings that the AfterSelect and NodeMouseClick
        ' handlers match against.
        TreeViewDataAccess.LoadTreeViewData(TreeView1, Application.StartupPath & "\SYSTEM\" & bjzlx & "\工料机.xml")
    End Sub
    Private Sub CLXZ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing step, such as a missing FLX template or a column index beyond Cols, is
        ' skipped and the rest of the setup continues.
        On Error Resume Next

        ' Grid1 takes its columns and formatting from the FLX template, then its data row by row
        ' from Module4.FCLK.GRID1.
        With Me.Grid1
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库营改增.FLX")
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Column(5).Visible = False
            .Column(6).Visible = False
            For j = 9 To .Cols - 1
                .Column(j).Visible = False
            Next
            ' This sort runs on the template rows before they are overwritten, so the rows end up
            ' in the source grid's order. Button3 re-sorts them on demand.
            .Column(2).Sort(FlexCell.SortEnum.Ascending)
            ' The row count is matched to the source, so row i here mirrors row i there. Only
            ' columns 1 to 20 are copied, and any later template columns keep their template text.
            .Rows = Module4.FCLK.GRID1.Rows
            For i = 1 To .Rows - 1
                For j = 1 To 20
                    .Cell(i, j).Text = Module4.FCLK.GRID1.Cell(i, j).Text
                Next
            Next
            .Dock = DockStyle.Fill
            .AutoRedraw = True
            .Refresh()
        End With

        ' Only formatting is done here. Rows are filled later by Jzjxtb or by Dj("机械台班").
        With Me.Grid2
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\机械库.FLX")
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Cell(0, 0).Text = "序号"
            .Column(2).Width = 175
            .Column(3).Width = 160
            For i = 5 To .Cols - 1
                .Column(i).Visible = False
            Next
            .Dock = DockStyle.Fill
        End With

        ' The concrete/mortar grid is formatted here and filled by Hntjz.
        With Me.Grid3
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\混凝土库.FLX")
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Column(2).Width = 100
            For k = 6 To .Cols - 1
                .Column(k).Visible = False
            Next
            .Dock = DockStyle.Fill
        End With

        ' Grid4 holds name-search results from Button1. Rows = 1 leaves just the header until a
        ' search runs.
        With Me.Grid4
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库.FLX")
            If PublicValue.RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            End If
            .Column(2).Sort(FlexCell.SortEnum.Ascending)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Column(5).Visible = False
            .Column(6).Visible = False
            For j = 9 To .Cols - 1
                .Column(j).Visible = False
            Next
            .Rows = 1
            .Dock = DockStyle.Fill
            .AutoRedraw = True
            .Refresh()
        End With

        ' Grid5 uses the same material template as Grid4 and is filled by Jzclk with the system or
        ' supplementary material library.
        With Me.Grid5
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库.FLX")
            If PublicValue.RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            End If
            .Column(2).Sort(FlexCell.SortEnum.Ascending)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Column(5).Visible = False
            .Column(6).Visible = False
            For j = 9 To .Cols - 1
                .Column(j).Visible = False
            Next
            .Rows = 1
            .Dock = DockStyle.Fill
            .AutoRedraw = True
            .Refresh()
        End With

        ' Column 1 of the main form's Grid3 lists database file names. Button1 opens the name in
        ' ComboBox1, which defaults to row 1, the same name Jzclk("XT") uses.
        With FrmMAIN.Grid3
            '填充当前待搜索的数据库名称列表
            For i = 1 To .Rows - 1
                ComboBox1.Items.Add(.Cell(i, 1).Text)
            Next
            ComboBox1.Text = .Cell(1, 1).Text
        End With
        Me.SplitContainer2.Dock = DockStyle.Fill
    End Sub
    ''' <summary>
    ''' With "123" this selects a fixed node three levels deep, which raises AfterSelect and loads
    ''' that view. Other values do nothing, and a tree without that node path raises an error that
    ''' is skipped.
    ''' </summary>
    Public Sub lx(ByRef lx As String)
        On Error Resume Next
        Select Case lx
            Case "123"
                TreeView1.SelectedNode = TreeView1.Nodes(1).Nodes(0).Nodes(1)
        End Select
        Exit Sub

    End Sub
    ''' <summary>
    ''' One handler serves all five grids. Row 0 is the header, so only data rows are copied. Column
    ''' 1 of the clicked row is written into column 1 of the target grid's active row. Main tab 3
    ''' targets FXMQD and tab 4 targets FJCDJ when qdlx is 1. Any other tab index writes nothing.
    ''' </summary>
    Public Sub DC(ByVal Sender As FlexCell.Grid, ByVal e As System.EventArgs) Handles Grid1.DoubleClick, Grid2.DoubleClick, Grid3.DoubleClick, Grid4.DoubleClick, Grid5.DoubleClick
        On Error Resume Next
        With Sender
            If .ActiveCell.Row > 0 Then
                Select Case FrmMAIN.TabControl3.SelectedIndex
                    Case 3
                        If qdlx = 1 Then
                            Module4.FXMQD.Grid1.Cell(Module4.FXMQD.Grid1.ActiveCell.Row, 1).Text = .Cell(.ActiveCell.Row, 1).Text
                        ElseIf qdlx = 2 Then
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.ActiveCell.Row, 1).Text = .Cell(.ActiveCell.Row, 1).Text
                        End If

                    Case 4
                        If qdlx = 1 Then
                            Module4.FJCDJ.Grid1.Cell(Module4.FJCDJ.Grid1.ActiveCell.Row, 1).Text = .Cell(.ActiveCell.Row, 1).Text
                        ElseIf qdlx = 2 Then
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.ActiveCell.Row, 1).Text = .Cell(.ActiveCell.Row, 1).Text
                        End If

                End Select

            End If
        End With
        ' The dialog closes and disposes on every double-click, even when nothing was written, for
        ' example on the header row.
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds Grid3 as a full copy of Module4.FHNTK.BG_HNT, every column after column 0, with the
    ''' row count matched first. Each call replaces what was there before.
    ''' </summary>
    Public Sub Hntjz()
        On Error Resume Next
        With Me.Grid3
            .AutoRedraw = False
            .Rows = Module4.FHNTK.BG_HNT.Rows
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    .Cell(i, j).Text = Module4.FHNTK.BG_HNT.Cell(i, j).Text
                Next
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        Exit Sub

    End Sub
    ''' <summary>
    ''' Node level sets the view: level 0 is a category, level 1 is a section, and level 2 is an
    ''' item whose text is passed straight to Dj. A level-0 node other than the two listed leaves
    ''' the display as it was.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        On Error Resume Next
        Dim vals() As String
        Select Case e.Node.Level
            Case 0 '大项
                Select Case e.Node.Text
                    Case "混凝土/砂浆"
                        SplitContainer2.Visible = True
                        SplitContainer3.Visible = False
                        Grid1.Visible = False
                        Grid2.Visible = False
                        Grid5.Visible = False
                        Grid4.Visible = False
                        SplitContainer2.Visible = True
                        Call Hntjz()
                    Case "人工"
                        Grid1.Visible = True
                        Grid2.Visible = False
                        Grid5.Visible = False
                        Grid4.Visible = False
                        SplitContainer2.Visible = False
                        Call Dj(e.Node.Text)
                    Case Else

                End Select

            ' For sections under "机械台班", only the part before the first "、" is used as the chapter
            ' key. For example, "A、B" passes "A" to Jzjxtb, and a text without "、" passes the
            ' whole text.
            Case 1 '节
                If e.Node.Parent.Text = "机械台班" Then
                    SplitContainer2.Visible = False
                    SplitContainer3.Visible = True
                    Grid1.Visible = False
                    Grid2.Visible = True
                    Grid4.Visible = False
                    Grid5.Visible = False
                    SplitContainer2.Visible = False
                    vals = e.Node.Text.Split("、"c)
                    Call Jzjxtb(vals(0))
                Else
                    If e.Node.Text = "系统数据库" Then
                        SplitContainer2.Visible = False
                        SplitContainer3.Visible = True
                        Grid1.Visible = False
                        Grid2.Visible = False
                        Grid5.Visible = True
                        SplitContainer2.Visible = False
                        Call Jzclk("XT")
                    Else
                        If e.Node.Text = "补充数据库" Then
                            SplitContainer2.Visible = False
                            SplitContainer3.Visible = True
                            Grid1.Visible = False
                            Grid2.Visible = False
                            Grid5.Visible = True
                            SplitContainer2.Visible = False
                            Call Jzclk("BC")
                        End If
                    End If
                End If
            ' Dj only acts on item texts it recognises. Any other text just leaves Grid1 shown
            ' with its current row filter.
            Case 2 '项

                Grid1.Visible = True
                Grid2.Visible = False
                Grid5.Visible = False
                SplitContainer2.Visible = False
                Call Dj(e.Node.Text)

        End Select
    End Sub

    ''' <summary>
    ''' Repeats the AfterSelect logic for mouse clicks, so clicking a node that is already selected,
    ''' where AfterSelect does not fire, still reloads its view. Unlike AfterSelect, its level-1
    ''' branches do not change SplitContainer3.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        On Error Resume Next
        Dim vals() As String
        Select Case e.Node.Level
            Case 0 '大项
                Select Case e.Node.Text
                    Case "混凝土/砂浆"
                        Grid1.Visible = False
                        Grid2.Visible = False
                        Grid5.Visible = False
                        Grid4.Visible = False
                        SplitContainer2.Visible = True
                        Call Hntjz()
                    Case "人工"
                        Grid1.Visible = True
                        Grid2.Visible = False
                        Grid5.Visible = False
                        Grid4.Visible = False
                        SplitContainer2.Visible = False

                        Call Dj(e.Node.Text)
                    Case Else
                End Select
            Case 1 '节
                If e.Node.Parent.Text = "机械台班" Then
                    Grid1.Visible = False
                    Grid2.Visible = True
                    Grid4.Visible = False
                    Grid5.Visible = False
                    SplitContainer2.Visible = False
                    vals = e.Node.Text.Split("、"c)
                    Call Jzjxtb(vals(0))
                Else
                    If e.Node.Text = "系统数据库" Then
                        Grid1.Visible = False
                        Grid2.Visible = False
                        Grid5.Visible = True
                        Grid4.Visible = False
                        SplitContainer2.Visible = False
                        Call Jzclk("XT")
                    Else
                        If e.Node.Text = "补充数据库" Then
                            Grid1.Visible = False
                            Grid2.Visible = False
                            Grid5.Visible = True
                            Grid4.Visible = False
                            SplitContainer2.Visible = False
                            Call Jzclk("BC")
                        End If
                    End If
                End If
            Case 2 '项
                Grid1.Visible = True
                Grid2.Visible = False
                Grid5.Visible = False
                Grid4.Visible = False
                SplitContainer2.Visible = False
                Call Dj(e.Node.Text)
        End Select
    End Sub
    ''' <summary>
    ''' Filters Grid1 by hiding and showing rows instead of reloading them, so switching between
    ''' filters is reversible and "所有材料" shows every row again. Columns are found through GRID_COL
    ''' by header name. For example, a row whose 材料分类 is "碎石" is visible under both "混凝土材料" and
    ''' "砂石料材料".
    ''' </summary>
    Public Sub Dj(ByRef MC As String)
        On Error Resume Next
        Select Case MC
            Case "所有材料"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        .Row(i).Visible = True
                    Next
                    ' Each filter moves the selection back to row 1, column 1, whether or not that
                    ' row is currently visible.
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "主要材料"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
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
            Case "混凝土材料"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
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
            Case "砂石料材料"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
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
            Case "砼搅拌运输"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        Select Case .Cell(i, GRID_COL("材料分类")).Text
                            Case "混凝土拌制", "砂浆拌制", "混凝土运输", "混凝水平土运输", "混凝土垂直运输", "砂浆运输", "预制混凝土运输"
                                .Row(i).Visible = True
                            Case Else
                                .Row(i).Visible = False
                        End Select
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "预制构件类"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        If .Cell(i, GRID_COL("材料分类")).Text = "预制构件" Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With

            Case "人工"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Grid1
                    .Visible = True
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' Labour rows are recognised by their unit in column 4, which is "工日" or
                        ' "工时", rather than by category.
                        If (.Cell(i, 4).Text = "工日") = True Or (.Cell(i, 4).Text = "工时") = True Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
                    .Range(1, 1, 1, 1).SelectCells()
                    .AutoRedraw = True
                    .Refresh()
                End With

            ' Replaces Grid2's contents with a copy of Module4.FJXK.GRID1, overwriting any chapter
            ' loaded by Jzjxtb.
            Case "机械台班"
                SplitContainer2.Visible = False
                SplitContainer3.Visible = True
                With Me.Grid2
                    .Visible = True
                    .AutoRedraw = False
                    .Rows = Module4.FJXK.GRID1.Rows
                    For i = 1 To .Rows - 1
                        For j = 1 To .Cols - 1
                            .Cell(i, j).Text = Module4.FJXK.GRID1.Cell(i, j).Text
                        Next
                    Next
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "混凝土/砂浆"
                SplitContainer2.Visible = True
                SplitContainer3.Visible = False
                Call Hntjz()
        End Select
        Exit Sub
    End Sub
    ''' <summary>
    ''' Loads the 机械库 rows for one chapter into Grid2 with a parameterised query. Unlike the other
    ''' loaders it uses Try/Catch, so an error stops the load and is reported in a message box.
    ''' </summary>
    Public Sub Jzjxtb(ByVal s As String)
        Try
            Dim rs As New ADODB.Recordset
            Dim cmd As New ADODB.Command
            Dim zj As String
            ' Two rows remain: the header and one blank row. Each record fills row k and then
            ' AddItem appends a row, so one blank row always trails the data. With 3 records, rows
            ' 1 to 3 are filled, row 4 is blank, and Rows ends at 5.
            Grid2.Rows = 2
            Grid2.AutoRedraw = False
            Select Case s
                Case "补充机械库"
                    strSQL = "Select * from 机械库 WHERE 章节 = ?"
                    ' The supplementary library is filtered by XTGZMS converted to text rather
                    ' than by the node text, and it opens the single file at BCDEStpath.
                    zj = CStr(XTGZMS)
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst(), "", "")
                Case Else
                    strSQL = "Select * from 机械库 WHERE 章节 = ?"
                    zj = s
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    Dim dbnm As String
                    ' XTGZMS 1 or 2 picks the quota database file name. For 3 or any other value
                    ' dbnm is left unassigned, the file name in the connection string is
                    ' incomplete, and the open error falls into Catch.
                    Select Case XTGZMS
                        Case 1
                            dbnm = "浙江水利建筑"
                        Case 2
                            dbnm = "02部水建筑预算"
                        Case 3
                    End Select
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dbnm & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst(), "", "")
            End Select
            cmd.ActiveConnection = CNN
            cmd.CommandText = strSQL
            ' The parameter size is held at 1 or more, so an empty chapter string still gives a
            ' valid variable-length parameter.
            cmd.Parameters.Append(cmd.CreateParameter("章节", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(zj)), zj))
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs.Open(cmd)
            k = 1
            Do While Not rs.EOF
                ' 名称 and 单位 are assigned directly, so a Null there throws into Catch, while a Null
                ' 规格 is turned into an empty cell.
                Grid2.Cell(k, 1).Text = rs.Fields("电算号").Value
                Grid2.Cell(k, 2).Text = rs.Fields("名称").Value
                Grid2.Cell(k, 3).Text = IIf(IsDBNull(rs.Fields("规格").Value), "", rs.Fields("规格").Value)
                Grid2.Cell(k, 4).Text = rs.Fields("单位").Value
                k += 1
                Grid2.AddItem("", True)
                rs.MoveNext()
            Loop
            rs.Close()
            CNN.Close()
            Grid2.AutoRedraw = True
            Grid2.Refresh()
            Exit Sub
        Catch ex As Exception
            ' Redraw is restored and the connection closed so that the grid and the shared CNN are
            ' usable again. Rows filled before the error stay in the grid.
            Grid2.AutoRedraw = True
            Grid2.Refresh()
            If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the whole 材料库 table into Grid5. "XT" opens the database named in row 1 of the main
    ''' form's Grid3, and any other value opens the supplementary file at BCDEStpath. It uses the
    ''' same fill pattern, with a trailing blank row, as Jzjxtb.
    ''' </summary>
    Public Sub Jzclk(ByRef lx As String)
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        Grid5.Rows = 2
        Grid5.AutoRedraw = False

        strSQL = "Select * from 材料库"
        If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()

        If lx = "XT" Then
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & FrmMAIN.Grid3.Cell(1, 1).Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst(), "", "")
        Else
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst(), "", "")
        End If

        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        rs.Open(strSQL, CNN)
        k = 1
        Do While Not rs.EOF
            Grid5.Cell(k, 1).Text = rs.Fields("电算号").Value
            Grid5.Cell(k, 2).Text = rs.Fields("名称").Value
            Grid5.Cell(k, 3).Text = IIf(IsDBNull(rs.Fields("规格").Value), "", rs.Fields("规格").Value)
            Grid5.Cell(k, 4).Text = rs.Fields("单位").Value
            k += 1
            Grid5.AddItem("", True)
            rs.MoveNext()
        Loop
        rs.Close()
        CNN.Close()
        Grid5.AutoRedraw = True
        Grid5.Refresh()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Tab 0 only hides Grid4 and leaves the other grids as the tree last set them. Tab 1 shows the
    ''' search results alone.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
                Me.Grid4.Visible = False
            Case 1
                Me.Grid1.Visible = False
                Me.Grid2.Visible = False
                Me.Grid5.Visible = False
                Me.Grid4.Visible = True
                Me.Grid4.Dock = DockStyle.Fill
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Searches the database chosen in ComboBox1 for materials whose name contains the TextBox1
    ''' text, and lists code, name, spec and unit in Grid4.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        Dim cmd As New ADODB.Command
        Grid4.Rows = 2
        Grid4.AutoRedraw = False

        strSQL = "Select 电算号,名称,规格,单位 from 材料库 WHERE 名称 LIKE ?"
        If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()

        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst(), "", "")

        cmd.ActiveConnection = CNN
        cmd.CommandText = strSQL
        ' The text is wrapped in % wildcards, so "水泥" becomes "%水泥%" and matches any name
        ' containing it. The size is the text length plus 2 to hold the two added characters.
        cmd.Parameters.Append(cmd.CreateParameter("名称", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(TextBox1.Text) + 2, "%" & TextBox1.Text & "%"))

        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        rs.Open(cmd)
        ' If the recordset did not open, for example because the database failed to open, redraw
        ' is restored and the grid is left with its two starting rows.
        If rs.State <> ADODB.ObjectStateEnum.adStateOpen Then
            Grid4.AutoRedraw = True
            Grid4.Refresh()
            Exit Sub
        End If
        k = 1
        Do While Not rs.EOF
            Grid4.Cell(k, 1).Text = rs.Fields("电算号").Value
            Grid4.Cell(k, 2).Text = rs.Fields("名称").Value
            Grid4.Cell(k, 3).Text = IIf(IsDBNull(rs.Fields("规格").Value), "", rs.Fields("规格").Value)
            Grid4.Cell(k, 4).Text = rs.Fields("单位").Value
            k += 1
            Grid4.AddItem("", True)
            rs.MoveNext()
        Loop
        rs.Close()
        CNN.Close()
        Grid4.AutoRedraw = True
        Grid4.Refresh()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the concrete mix editor modally with its own qdlx set to 1, then rebuilds Grid3 from
    ''' FHNTK.BG_HNT so that edits made in the dialog appear here.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        F_HNTZJ.qdlx = 1
        F_HNTZJ.ShowDialog()
        Call Hntjz()
    End Sub
    ''' <summary>
    ''' Ctrl+C is marked handled on every grid, so the grid's own handling of that key is
    ''' suppressed.
    ''' </summary>
    Private Sub Grid1_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown, Grid2.KeyDown, Grid3.KeyDown, Grid4.KeyDown, Grid5.KeyDown
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sorts column 2 of the first visible grid, checked in the order Grid1, Grid2, Grid4, Grid5.
    ''' The concrete grid Grid3 is never sorted here.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Grid1.Visible = True Then
            Grid1.Column(2).Sort(FlexCell.SortEnum.Ascending)
        ElseIf Grid2.Visible = True Then
            Grid2.Column(2).Sort(FlexCell.SortEnum.Ascending)
        ElseIf Grid4.Visible = True Then
            Grid4.Column(2).Sort(FlexCell.SortEnum.Ascending)
        ElseIf Grid5.Visible = True Then
            Grid5.Column(2).Sort(FlexCell.SortEnum.Ascending)
        End If
    End Sub
End Class

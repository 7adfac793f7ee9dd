''' <summary>
''' A one-row editor, Grid1, lets the user look up, edit or add a single material held in
''' FCLK.GRID1. chaxun fills the editor from the main grid row whose code matches the code typed in
''' cell (1,1). Button2 writes the edited values back to the matching main-grid row, or appends a
''' new row and can also insert it into the 材料库 table. It then hands the row's code to the caller
''' through xzcldsh. Button1 cancels and sets xzcldsh to an empty string.
''' </summary>
Public Class F_CLJGXG

    ''' <summary>
    ''' The caller sets this before Button2 runs. Both listed values assign the same code to
    ''' xzcldsh, and any other value leaves xzcldsh untouched.
    ''' </summary>
    Public lx As Short '1是定额换材 2是修改材料
    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        On Error Resume Next
        ' Because of On Error Resume Next, a failing styling call is skipped and the form still
        ' opens.
        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Column(0).Width = 0
            .Column(1).Width = 70 : .Column(2).Width = 100 : .Column(3).Width = 100 : .Column(4).Width = 60
            .Column(4).CellType = FlexCell.CellTypeEnum.ComboBox
            .Cell(0, 5).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Cell(0, 6).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Cell(1, 5).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Cell(1, 6).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(5).Width = 80
            .Column(6).Width = 80
            ' Row 0 is the header and row 1 is the only editable row, which every other method
            ' reads and writes.
            .Rows = 2
            .Cols = 7
            .Cell(0, 1).Text = "电算号" : .Cell(0, 2).Text = "材料名称" : .Cell(0, 3).Text = "规格类型" : .Cell(0, 4).Text = "单位" : .Cell(0, 5).Text = "含税价" : .Cell(0, 6).Text = "限价"
            .ComboBox(4).Items.Add("m3")
            .ComboBox(4).Items.Add("m2")
            .ComboBox(4).Items.Add("m")
            .ComboBox(4).Items.Add("kg")
            .ComboBox(4).Items.Add("t")
            If RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Office2007
            End If
        End With

    End Sub

    ''' <summary>
    ''' Clears columns 2 to 5 of the editor, then looks for an exact text match of the code in
    ''' column 1 of FCLK.GRID1. The first match wins. If there is no match, a message is shown and
    ''' the cleared fields stay empty.
    ''' </summary>
    Public Sub chaxun()
        On Error Resume Next
        Dim th As String, b As Boolean
        With FCLK.GRID1
            Grid1.Range(1, 2, 1, 5).ClearText()
            b = False
            th = Grid1.Cell(1, 1).Text
            For i = 1 To .Rows - 1
                ' Exit For keeps i on the matching row, and the copy below reads that row.
                If .Cell(i, 1).Text = th Then b = True : Exit For
            Next
            If b Then
                Grid1.Cell(1, 2).Text = .Cell(i, 2).Text
                Grid1.Cell(1, 3).Text = .Cell(i, 3).Text
                Grid1.Cell(1, 4).Text = .Cell(i, 4).Text
                Grid1.Cell(1, 5).Text = .Cell(i, GRID_COL("含税价")).Text
                ' Main-grid column 7 holds the cap price that is shown in the editor's column 6.
                Grid1.Cell(1, 6).Text = .Cell(i, 7).Text
            Else
                MsgBox("没有这种材料", MsgBoxStyle.Information)
            End If
        End With
        Grid1.Cell(1, 5).Alignment = FlexCell.AlignmentEnum.CenterCenter
        Grid1.Cell(1, 6).Alignment = FlexCell.AlignmentEnum.CenterCenter
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        xzcldsh = ""
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' A row matches only when code and name, joined together, equal the editor's code and name.
    ''' For example, changing the name from 水泥 to 砂 for code C001 gives "C001砂". If no row has that
    ''' key, a new row is appended and the original row is not edited.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim b As Boolean, ss$
        With FCLK.GRID1
            ' Repainting stays suspended until the update ends, when AutoRedraw is turned back on.
            .AutoRedraw = False
            .Refresh()
            ss = Grid1.Cell(1, 1).Text & Grid1.Cell(1, 2).Text
            For i = 1 To .Rows - 1
                b = False
                If .Cell(i, 1).Text & .Cell(i, 2).Text = ss Then
                    .Cell(i, 2).Text = Grid1.Cell(1, 2).Text
                    .Cell(i, 3).Text = Grid1.Cell(1, 3).Text
                    .Cell(i, 4).Text = Grid1.Cell(1, 4).Text
                    .Cell(i, GRID_COL("含税价")).Text = Grid1.Cell(1, 5).Text
                    .Cell(i, 7).Text = Grid1.Cell(1, 6).Text
                    b = True
                    Exit For
                End If
            Next
            If b = False Then
                .AddItem("", True)
                ' A lowercase c in the code becomes C in the grid, but the INSERT below uses the
                ' code exactly as typed.
                .Cell(.Rows - 1, 1).Text = Grid1.Cell(1, 1).Text.Replace("c", "C")
                .Cell(.Rows - 1, 2).Text = Grid1.Cell(1, 2).Text
                .Cell(.Rows - 1, 3).Text = Grid1.Cell(1, 3).Text
                .Cell(.Rows - 1, 4).Text = Grid1.Cell(1, 4).Text
                .Cell(.Rows - 1, GRID_COL("含税价")).Text = Grid1.Cell(1, 5).Text
                .Cell(.Rows - 1, 7).Text = Grid1.Cell(1, 6).Text
                ' New rows get a default tax rate of 17.
                .Cell(.Rows - 1, GRID_COL("税率")).Text = "17"
                If CheckBox1.Checked Then
                    ' Single quotes are doubled so the text can sit inside SQL literals. The
                    ' prices are inserted as quoted strings.
                    strsql = "INSERT INTO  材料库 (电算号,名称,规格,单位,信息价,限价) values ('" & Replace(Grid1.Cell(1, 1).Text, "'", "''") & "','" & Replace(Grid1.Cell(1, 2).Text, "'", "''") & "','" & Replace(Grid1.Cell(1, 3).Text, "'", "''") & "','" & Replace(Grid1.Cell(1, 4).Text, "'", "''") & "','" & Replace(Grid1.Cell(1, 5).Text, "'", "''") & "','" & Replace(Grid1.Cell(1, 6).Text, "'", "''") & "'); "
                    ' Closes an already-open connection so the Open call below starts from a
                    ' closed state.
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
                    CNN.Execute(strsql)
                    CNN.Close()
                End If
            End If
            ' Row i is the matched row, or for a new material the row just appended. Both cases
            ' pass its code on through xzcldsh.
            Select Case lx
                Case 1 '定额换材
                    xzcldsh = .Cell(i, 1).Text
                Case 2 '修改材料
                    xzcldsh = .Cell(i, 1).Text
            End Select
            .AutoRedraw = True
            .Refresh()
        End With
        Me.Close()
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' After each key release, the active cell's text is replaced with ToDBC's result. Sender is
    ''' late-bound here.
    ''' </summary>
    Private Sub qjzbj(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        With Sender
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub
End Class

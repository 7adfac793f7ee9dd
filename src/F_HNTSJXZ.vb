''' <summary>
''' Dialog for picking a concrete or mortar code for the active cell of F_TQDE.Grid1, appending
''' matching spec text to F_TQDE.TextBox2. On load it fills Grid1 from FHNTK.BG_HNT, filtered by the
''' mode in LX, and fills Grid2 with the "商品混凝土" rows of FCLK.GRID1. It also loads TreeView1 from an
''' XML file whose folder is chosen by a setting in FrmMAIN.RJCSGRID. A pick comes from a
''' double-click, from a ticked row via Button3 or Button5, or from a new mix built out of a tree
''' node through F_HNTZJ in Button2, and each path that writes a pick then closes the form. Button1
''' lets the user add mixes in F_HNTZJ and then rebuilds Grid1, while both grids share one click
''' handler that clears the other ticks in column 5.
''' </summary>
Public Class F_HNTSJXZ

    ''' <summary>
    ''' Mode set by the caller before the form loads; jzsj and Button1 fill Grid1 only for "混凝土" or
    ''' "砂浆", and any other value leaves Grid1 with just its header row.
    ''' </summary>
    Public LX As String

    Private Sub F_HNTSJXZ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub
    Private Sub F_CLXZXT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are ignored, so a failing statement is skipped and loading goes on with the next
        ' one.
        On Error Resume Next

        Dim path As String = ""


        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)

            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Cols = 6
            ' Two rows are only a starting size; jzsj resets Grid1 to its header row before
            ' filling it.
            .Rows = 2
            .DefaultRowHeight = 24

            .AllowUserResizing = FlexCell.ResizeEnum.Columns
            .Column(0).Width = 40
            .Column(1).Width = 130
            .Column(2).Width = 130
            .Column(3).Width = 40
            .Column(5).Width = 20

            .Cell(0, 4).Alignment = 10
            .Column(3).Alignment = 10
            .Column(4).Alignment = 14
            ' Column 5 is the tick box read by Button5; Grid1_MouseClick clears the other ticks
            ' when one is clicked.
            .Column(5).CellType = FlexCell.CellTypeEnum.CheckBox


            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "材料名称"
            .Cell(0, 2).Text = "规格类型"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "预算价"
            .Cell(0, 5).Text = "选择"

            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
            End If
            ' jzsj runs after the header texts are set, since it keeps row 0 and rebuilds only the
            ' data rows.
            Call jzsj()
        End With


        With Grid2 '商品混凝土表格

            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)

            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .Cols = 6
            .Rows = 1
            .DefaultRowHeight = 24

            .AllowUserResizing = FlexCell.ResizeEnum.Columns
            .Column(0).Width = 40
            .Column(1).Width = 130
            .Column(2).Width = 130
            .Column(3).Width = 40
            .Column(5).Width = 20

            .Cell(0, 4).Alignment = 10
            .Column(3).Alignment = 10
            .Column(4).Alignment = 14
            .Column(5).CellType = FlexCell.CellTypeEnum.CheckBox

            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "材料名称"
            .Cell(0, 2).Text = "规格类型"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "预算价"
            .Cell(0, 5).Text = "选择"

            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XPStyle
            End If

            ' Each row of FCLK.GRID1 whose column found by GRID_COL("材料分类") reads "商品混凝土" is
            ' appended, taking its columns 1 to 4 and 8 into columns 0 to 4 here.
            For i = 1 To FCLK.GRID1.Rows - 1
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "商品混凝土" Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                    .Cell(.Rows - 1, 1).Text = FCLK.GRID1.Cell(i, 2).Text
                    .Cell(.Rows - 1, 2).Text = FCLK.GRID1.Cell(i, 3).Text
                    .Cell(.Rows - 1, 3).Text = FCLK.GRID1.Cell(i, 4).Text
                    .Cell(.Rows - 1, 4).Text = FCLK.GRID1.Cell(i, 8).Text
                End If
            Next
        End With

        ' Only these two settings choose a folder under SYSTEM; with any other text, path keeps
        ' its initial value.
        Select Case FrmMAIN.RJCSGRID.Cell(10, 2).Text
            Case "浙江水利"
                path = "[01]浙江水利"
            Case "部颁水利"
                path = "[03]部颁水利"
        End Select

        TreeViewDataAccess.LoadTreeViewData(Me.TreeView1, Application.StartupPath + "\SYSTEM\" + path + "\混凝土砂浆.xml")

    End Sub

    ''' <summary>
    ''' Fills Grid1 from FHNTK.BG_HNT according to LX, then fills TextBox1 and TextBox2 from columns
    ''' 6 and 7 of FXMQD.GridM at row Tree_qd.AbsIndex - 1, where Tree_qd is the parent of the node
    ''' m_Root.FindNode(TQDErow + 1).
    ''' </summary>
    Sub jzsj()
        On Error Resume Next
        With Grid1
            Dim Qdname, TZvalue() As String

            Dim Tree_qd As Node = m_Root.FindNode(TQDErow + 1).Parent
            ' Drops all data rows; k then tracks the row index that each AddItem has just
            ' appended, starting at 1 under the header.
            .Rows = 1

            ' This title stays only when LX matches neither case, since both cases set their own
            ' title.
            Me.Text = LX + "选择"

            Select Case LX
                Case "混凝土"
                    k = 1


                    For i = 1 To (FHNTK.BG_HNT.Rows - 1)
                        ' Every row whose column 3 is not one of the three mortar types counts as
                        ' concrete, including rows with an empty column 3.
                        If FHNTK.BG_HNT.Cell(i, 3).Text <> "砌筑砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "接缝砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "水泥砂浆" Then
                            .AddItem("", True)
                            .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                            .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text + "/" + FHNTK.BG_HNT.Cell(i, 3).Text
                            ' Concrete joins columns 4, 5 and 6 with "/", e.g. "a", "b", "c" gives
                            ' "a/b/c"; Button5 later appends only the part before the first "/".
                            .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text + "/" + FHNTK.BG_HNT.Cell(i, 5).Text + "/" + FHNTK.BG_HNT.Cell(i, 6).Text
                            .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                            .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                            k = k + 1


                        End If

                    Next
                    Me.Text = "请选择混凝土"

                    TextBox1.Text = FXMQD.GridM.Cell((Tree_qd.AbsIndex - 1), 6).Text

                    ' Column 7 is split on line feeds and re-joined with NewLine so each part
                    ' shows on its own TextBox line, e.g. "x" & Lf & "y" gives the two lines "x"
                    ' and "y".
                    TZvalue = FXMQD.GridM.Cell((Tree_qd.AbsIndex - 1), 7).Text.Split(ControlChars.Lf)
                    For i = 0 To TZvalue.Length - 1
                        If i = 0 Then
                            TextBox2.Text = Replace(TZvalue(i).ToString, ControlChars.Lf, "")
                        Else
                            TextBox2.AppendText(ControlChars.NewLine & Replace(TZvalue(i).ToString, ControlChars.Lf, ""))
                        End If
                    Next

                    ' Both handled modes enable Button1 here; other LX values leave it as it was.
                    Button1.Enabled = True
                Case "砂浆"
                    k = 1
                    For i = 1 To (FHNTK.BG_HNT.Rows - 1)
                        Select Case FHNTK.BG_HNT.Cell(i, 3).Text
                            Case "砌筑砂浆", "接缝砂浆", "水泥砂浆"

                                .AddItem("", True)
                                .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                                .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text + "/" + FHNTK.BG_HNT.Cell(i, 3).Text
                                ' Mortar rows join only columns 4 and 5, unlike the three-part
                                ' concrete text.
                                .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text + "/" + FHNTK.BG_HNT.Cell(i, 5).Text
                                .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                                .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                                k = k + 1
                        End Select


                    Next
                    Me.Text = "请选择砂浆"
                    TextBox1.Text = FXMQD.GridM.Cell((Tree_qd.AbsIndex - 1), 6).Text

                    TZvalue = FXMQD.GridM.Cell((Tree_qd.AbsIndex - 1), 7).Text.Split(ControlChars.Lf)
                    For i = 0 To TZvalue.Length - 1
                        If i = 0 Then
                            TextBox2.Text = Replace(TZvalue(i).ToString, ControlChars.Lf, "")
                        Else
                            TextBox2.AppendText(ControlChars.NewLine & Replace(TZvalue(i).ToString, ControlChars.Lf, ""))
                        End If
                    Next

                    Button1.Enabled = True

            End Select


        End With
    End Sub
    Private Sub Grid1_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.DoubleClick
        On Error Resume Next
        ' The code in column 0 of the clicked row goes to the active cell of F_TQDE.Grid1; unlike
        ' Grid2's double-click, nothing is appended to F_TQDE.TextBox2.
        F_TQDE.Grid1.ActiveCell.Text = Grid1.Cell(Grid1.ActiveCell.Row, 0).Text
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        ' qdlx is set before the modal ShowDialog, and the grid is rebuilt only after F_HNTZJ
        ' closes, so mixes added there appear in Grid1.
        F_HNTZJ.qdlx = 1
        F_HNTZJ.ShowDialog()
        With Grid1
            ' Same filters and columns as jzsj, but with a different title and the text boxes left
            ' untouched.
            .Rows = 1


            If LX = "混凝土" Then
                Me.Text = "混凝土选择"
                k = 1
                For i = 1 To (FHNTK.BG_HNT.Rows - 1)
                    If FHNTK.BG_HNT.Cell(i, 3).Text <> "砌筑砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "接缝砂浆" And FHNTK.BG_HNT.Cell(i, 3).Text <> "水泥砂浆" Then
                        .AddItem("", True)
                        .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                        .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text + "/" + FHNTK.BG_HNT.Cell(i, 3).Text
                        .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text + "/" + FHNTK.BG_HNT.Cell(i, 5).Text + "/" + FHNTK.BG_HNT.Cell(i, 6).Text
                        .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                        .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                        k = k + 1
                    End If
                Next
            ElseIf LX = "砂浆" Then
                Me.Text = "砂浆选择"
                k = 1
                For i = 1 To (FHNTK.BG_HNT.Rows - 1)
                    Select Case FHNTK.BG_HNT.Cell(i, 3).Text
                        Case "砌筑砂浆", "接缝砂浆", "水泥砂浆"

                            .AddItem("", True)
                            .Cell(k, 0).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                            .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 2).Text + "/" + FHNTK.BG_HNT.Cell(i, 3).Text
                            .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 4).Text + "/" + FHNTK.BG_HNT.Cell(i, 5).Text
                            .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                            .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 9).Text
                            k = k + 1
                    End Select


                Next

            End If
        End With


    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 1

        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim F_hntsjx As New F_HNTZJ
        ' The node text is split on "-" and parts 1 to 4 are used, so a node needs at least five
        ' parts; with no node selected or fewer parts nothing is done. Parts 2 and 3 go to Combo3
        ' and Combo2, crossed over.
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim str() As String = TreeView1.SelectedNode.Text.Split("-")
        If str.Length < 5 Then Exit Sub

        ' F_HNTZJ is shown modeless, so the following lines run at once; e.g. node "p-A-B-C-D"
        ' puts A, C, B, D into Combo1 to Combo4, while Combo5 and Combo6 copy ComboBox1 and
        ' ComboBox2.
        F_HNTZJ.Show()
        F_HNTZJ.qdlx = 1
        F_HNTZJ.Combo1.Text = str(1)
        F_HNTZJ.Combo2.Text = str(3)
        F_HNTZJ.Combo3.Text = str(2)
        F_HNTZJ.Combo4.Text = str(4)
        F_HNTZJ.Combo5.Text = ComboBox1.Text
        F_HNTZJ.Combo6.Text = ComboBox2.Text

        F_HNTZJ.Button1.PerformClick()
        F_HNTZJ.Button1.PerformClick()
        F_HNTZJ.save()

        ' The code written is whatever sits in column 1 of the last FHNTK.BG_HNT row after save()
        ' returns, and part 2 of the node text is appended to TextBox2.
        F_TQDE.Grid1.ActiveCell.Text = FHNTK.BG_HNT.Cell(FHNTK.BG_HNT.Rows - 1, 1).Text
        F_TQDE.TextBox2.AppendText("  " & str(2))
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        With Grid2
            ' Every ticked row is written; with several ticks the last row's code stays in the
            ' cell while each spec is appended.
            For i = 1 To .Rows - 1
                If .Cell(i, 5).Text = "1" Then
                    F_TQDE.Grid1.ActiveCell.Text = .Cell(i, 0).Text
                    F_TQDE.TextBox2.AppendText("  " & .Cell(i, 2).Text)
                End If
            Next
        End With

        ' CheckBox1 also raises the shared flag SF_SPHNT and adjusts column 6 of the rows of
        ' F_TQDE.Grid1.
        If Me.CheckBox1.Checked Then

            Dim SF As Boolean = True
            SF_SPHNT = True

            With F_TQDE.Grid1
                ' SF turns False if any row has code "C0200", which switches off the 25 reduction
                ' below for every row.
                For j = 1 To .Rows - 1
                    If .Cell(j, 1).Text = "C0200" Then

                        SF = False

                    End If
                Next
                For j = 1 To .Rows - 1

                    ' A row whose code gives DM.gljfl 10 loses 25 in column 6, e.g. 100 becomes
                    ' 75; the four codes listed next are set to 0 whatever this step did.
                    If DM.gljfl(.Cell(j, 1).Text) = 10 And SF Then
                        .Cell(j, 6).Text = .Cell(j, 6).DoubleValue - 25
                    End If

                    Select Case .Cell(j, 1).Text
                        Case "J4014", "J1108", "J4016", "C0200"
                            .Cell(j, 6).Text = 0
                    End Select

                Next
            End With
        End If
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Grid2_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.DoubleClick
        F_TQDE.Grid1.ActiveCell.Text = Grid2.Cell(Grid2.ActiveCell.Row, 0).Text
        F_TQDE.TextBox2.AppendText("  " & Grid2.Cell(Grid2.ActiveCell.Row, 2).Text)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Grid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid2.MouseClick, Grid1.MouseClick

        ' sender is late bound, so the same code serves Grid1 and Grid2.
        With sender
            ' Clicking column 5 clears column 5 in every other data row, so the tick boxes act as
            ' a single choice per grid; row 0 is never touched.
            If .ActiveCell.Col = 5 Then
                For i = 1 To .Rows - 1
                    If i <> .ActiveCell.Row Then
                        .Cell(i, 5).Text = ""
                    End If
                Next
            End If

        End With

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        With Grid1


            For i = 1 To .Rows - 1
                If .Cell(i, 5).Text = "1" Then
                    F_TQDE.Grid1.ActiveCell.Text = .Cell(i, 0).Text
                    ' Only the part of column 2 before the first "/" is appended, e.g. "a/b/c"
                    ' gives "  a".
                    F_TQDE.TextBox2.AppendText("  " & .Cell(i, 2).Text.Split("/").GetValue(0))
                End If
            Next

        End With


        ' As in Button3, the form closes even when no row is ticked, leaving F_TQDE unchanged.
        Me.Close()
        Me.Dispose()
    End Sub
End Class

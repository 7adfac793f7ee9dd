''' <summary>
''' A form that edits a rate table in the FlexCell grid BG_FL. It fills the grid from XML .flk files
''' and recomputes the row totals. Clicks on tree nodes choose the action: add or delete a row,
''' import a file the user picks (drfl), or load the low, middle or high preset (jzfl). Both loaders
''' split each node's pipe-delimited text into grid columns, and fljs then sums the numeric columns.
''' The check boxes form a chain that switches dependent inputs on or off.
''' </summary>
Public Class FLK
    ''' <summary>
    ''' Shared by jzfl and drfl; each Load replaces the whole document, so only the last loaded file
    ''' is held.
    ''' </summary>
    Dim xmldoc As New System.Xml.XmlDocument
    ''' <summary>
    ''' Reassigned by both loaders to the rate-library node of the most recently loaded document.
    ''' </summary>
    Public nd As System.Xml.XmlNode = Nothing
    Private ndx As System.Xml.XmlNode = Nothing

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.TreeView1.Nodes.Add(New TreeNode("载入措施费", New TreeNode() {New TreeNode("载入-措施费低值"), New TreeNode("载入-措施费中值"), New TreeNode("载入-措施费高值")}))
        Me.TreeView1.ExpandAll()

    End Sub

    Private Sub BG_FL_LeaveCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles BG_FL.LeaveCell
        ' Recomputing whenever the user leaves a cell keeps the totals in step with hand edits.
        Call fljs()
    End Sub

    Private Sub BG_FL_KeyUp(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_FL.KeyUp

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Unchecking disables both the direct inputs and the deeper ones (TextBox11, CheckBox6,
        ' CheckBox9). Checking re-enables only TextBox4, TextBox3, CheckBox5 and CheckBox8, so the
        ' deeper ones stay under CheckBox5 and CheckBox6.
        If CheckBox1.Checked = False Then
            Me.TextBox4.Enabled = False
            Me.TextBox3.Enabled = False
            Me.TextBox11.Enabled = False
            Me.CheckBox5.Enabled = False
            Me.CheckBox6.Enabled = False
            Me.CheckBox8.Enabled = False
            Me.CheckBox9.Enabled = False
        Else
            Me.TextBox4.Enabled = True
            Me.TextBox3.Enabled = True
            Me.CheckBox5.Enabled = True
            Me.CheckBox8.Enabled = True
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = False Then
            Me.TextBox3.Enabled = False
            Me.CheckBox8.Enabled = False
            Me.CheckBox6.Enabled = False
            Me.CheckBox9.Enabled = False

            ' This toggles a check box on the separate FCLK form together with this form's
            ' controls.
            FCLK.CheckBox11.Enabled = False
            Me.TextBox11.Enabled = False
        Else
            Me.TextBox3.Enabled = True
            Me.CheckBox8.Enabled = True
            Me.CheckBox6.Enabled = True
            Me.CheckBox9.Enabled = True
            FCLK.CheckBox11.Enabled = True
            Me.TextBox11.Enabled = True
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        If CheckBox6.Checked = False Then
            Me.TextBox11.Enabled = False
            Me.CheckBox9.Enabled = False

        Else
            Me.TextBox11.Enabled = True
            Me.CheckBox9.Enabled = True
        End If
    End Sub

    Sub fljs()
        ' Any error inside the loops is skipped and execution continues, so a bad cell leaves its
        ' total unchanged instead of stopping the pass.
        On Error Resume Next
        With BG_FL
            ' Turning off redraw avoids a repaint for every cell write; it is restored, and the
            ' grid refreshed, after the Select.
            .AutoRedraw = False
            ' The column layout depends on XTGZMS. Each case sums columns 2 through N-1 into
            ' column N. Any value not listed changes nothing.
            Select Case XTGZMS
                Case 1
                    ' Scanning starts at row 2, and rows with an empty column 1 are skipped, so
                    ' blank rows are neither summed nor coloured.
                    For i = 2 To .Rows - 1
                        If .Cell(i, 1).Text <> "" Then
                            ' Example: columns 2..8 holding 1, 2, 3, 0, 0, 0, 0 give 6 in column
                            ' 9; column 12 is the separate sum of columns 10 and 11.
                            .Cell(i, 9).Text = .Cell(i, 2).DoubleValue + .Cell(i, 3).DoubleValue + .Cell(i, 4).DoubleValue + .Cell(i, 5).DoubleValue + .Cell(i, 6).DoubleValue + .Cell(i, 7).DoubleValue + .Cell(i, 8).DoubleValue
                            .Cell(i, 12).Text = .Cell(i, 10).DoubleValue + .Cell(i, 11).DoubleValue
                            .Cell(i, 9).ForeColor = Color.Red
                            .Cell(i, 12).ForeColor = Color.Red
                            .Cell(i, 13).ForeColor = Color.Red
                            .Cell(i, 14).ForeColor = Color.Red
                            .Cell(i, 15).ForeColor = Color.Red
                            .Cell(i, 16).ForeColor = Color.Red
                        End If
                    Next
                ' Sums columns 2..5 into column 6 and colours columns 6..12 red.
                Case 2, 5 '2：部颁水利，5：概算
                    For i = 2 To .Rows - 1
                        If .Cell(i, 1).Text <> "" Then
                            .Cell(i, 6).Text = .Cell(i, 2).DoubleValue + .Cell(i, 3).DoubleValue + .Cell(i, 4).DoubleValue + .Cell(i, 5).DoubleValue
                            .Cell(i, 6).ForeColor = Color.Red
                            .Cell(i, 7).ForeColor = Color.Red
                            .Cell(i, 8).ForeColor = Color.Red
                            .Cell(i, 9).ForeColor = Color.Red
                            .Cell(i, 10).ForeColor = Color.Red
                            .Cell(i, 11).ForeColor = Color.Red
                            .Cell(i, 12).ForeColor = Color.Red
                        End If
                    Next
                ' Sums columns 2..7 into column 8 and colours columns 8..13 red.
                Case 3
                    For i = 2 To .Rows - 1
                        If .Cell(i, 1).Text <> "" Then
                            .Cell(i, 8).Text = .Cell(i, 2).DoubleValue + .Cell(i, 3).DoubleValue + .Cell(i, 4).DoubleValue + .Cell(i, 5).DoubleValue + .Cell(i, 6).DoubleValue + .Cell(i, 7).DoubleValue
                            .Cell(i, 8).ForeColor = Color.Red
                            .Cell(i, 9).ForeColor = Color.Red
                            .Cell(i, 10).ForeColor = Color.Red
                            .Cell(i, 11).ForeColor = Color.Red
                            .Cell(i, 12).ForeColor = Color.Red
                            .Cell(i, 13).ForeColor = Color.Red
                        End If
                    Next
                ' Sums columns 2..6 into column 7 and colours columns 7..12 red.
                Case 4
                    For i = 2 To .Rows - 1
                        If .Cell(i, 1).Text <> "" Then
                            .Cell(i, 7).Text = .Cell(i, 2).DoubleValue + .Cell(i, 3).DoubleValue + .Cell(i, 4).DoubleValue + .Cell(i, 5).DoubleValue + .Cell(i, 6).DoubleValue
                            .Cell(i, 7).ForeColor = Color.Red
                            .Cell(i, 8).ForeColor = Color.Red
                            .Cell(i, 9).ForeColor = Color.Red
                            .Cell(i, 10).ForeColor = Color.Red
                            .Cell(i, 11).ForeColor = Color.Red
                            .Cell(i, 12).ForeColor = Color.Red
                        End If
                    Next
            End Select
            .AutoRedraw = True
            .Refresh()
        End With

    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim SETUP As Short
        Dim strtext As String = e.Node.Text
        Select Case strtext
            Case Is = "增加费率"
                BG_FL.Rows = BG_FL.Rows + 1
            Case Is = "删除费率"
                SETUP = MsgBox("确认需要删除当前选择的费率数据", MsgBoxStyle.YesNo, "系统提示")
                ' 6 is the value MsgBox returns for Yes; any other answer leaves the grid
                ' untouched.
                If SETUP = 6 Then
                    ' Rows 1 and 2 are never deleted; only an active row above 2 qualifies.
                    If BG_FL.ActiveCell.Row > 2 Then
                        BG_FL.Selection.DeleteByRow()
                    Else
                        MsgBox("对不起，当前行不能够删除！")
                    End If
                End If

            Case Is = "导入费率数据"
                Call drfl()
            Case Is = "载入-措施费低值"
                Call jzfl("低值")
            Case Is = "载入-措施费中值"
                Call jzfl("中值")
            Case Is = "载入-措施费高值"
                Call jzfl("高值")
        End Select
    End Sub
    ''载入单位工程和分部分项措施费
    Sub jzfl(ByRef STR As String)
        ' The file is chosen by XTGZMS 1 or 2. Any other value exits before the grid is touched,
        ' so fljs is not run either.
        If XTGZMS = 1 Then
            Call xmldoc.Load(Application.StartupPath + "\DATA\费率库\浙江水利费率库.flk")
        ElseIf XTGZMS = 2 Then
            Call xmldoc.Load(Application.StartupPath + "\DATA\费率库\部颁水利费率库.flk")
        Else
            Exit Sub
        End If

        nd = xmldoc.SelectSingleNode("费率库")
        ''载入数据
        Dim STR2 As String
        With BG_FL
            .AutoRedraw = False
            ' Cutting back to two rows drops every existing data row before the preset rows are
            ' appended.
            .Rows = 2
            ' The child count sets the loop, but children are fetched by name R2..R(count+1). For
            ' example, three children are read as R2, R3 and R4. A gap in that naming returns
            ' Nothing and the InnerText call throws.
            For i = 1 To nd.SelectSingleNode("费率数据" & STR).ChildNodes.Count
                STR2 = nd.SelectSingleNode("费率数据" & STR).SelectSingleNode("R" & (i + 1)).InnerText.ToString
                ' Pipes become tabs so AddItem spreads one string across the grid columns.
                .AddItem(Replace(STR2, "|", vbTab), False)
            Next
            .AutoRedraw = True
            .Refresh()
        End With

        ' Totals are computed once here, because loaded rows carry only the input columns' text.
        Call fljs()
    End Sub
    Sub drfl()
        '打开文件
        Dim myopenfiledialog As New OpenFileDialog()
        Dim STR As String
        ' The start folder is built from the text in cell (10, 2) of FrmMAIN's RJCSGRID.
        myopenfiledialog.InitialDirectory = Application.StartupPath & "\FLEXGRID\" & FrmMAIN.RJCSGRID.Cell(10, 2).Text & "\标准费率数据\"
        myopenfiledialog.Filter = "garvidor(*.flk)|*.flk|all files(*.*)|*.*"
        myopenfiledialog.FilterIndex = 1
        myopenfiledialog.ShowReadOnly = True
        myopenfiledialog.DefaultExt = "flk"
        If (myopenfiledialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            '载入所需文档
            Call xmldoc.Load(myopenfiledialog.FileName)
            ' Unlike jzfl, the rate-library node is looked up beneath the root element, so the
            ' chosen file needs it as a child of its root.
            nd = xmldoc.DocumentElement.SelectSingleNode("费率库")
            '载入数据
            With BG_FL
                ' Three rows are kept here, one more than jzfl keeps.
                .Rows = 3
                For i = 1 To nd.SelectSingleNode("费率数据").ChildNodes.Count

                    ' Children are read by position, so their element names do not matter. Totals
                    ' are not recomputed until a cell is left.
                    STR = nd.SelectSingleNode("费率数据").ChildNodes(i - 1).InnerText.ToString
                    .AddItem(Replace(STR, "|", vbTab), False)
                Next
                .Refresh()
            End With
        End If

    End Sub

End Class

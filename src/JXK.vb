' Edits a machinery cost library held in GRID1. Clicking a row splits its comma-separated cost
' strings from hidden columns 11 and 12 into Grid2 and Grid3 for editing, and Button4 joins the
' edited values back into those cells. Grid2 labels column 11's values according to the global
' mode XTGZMS, while Grid3 lists column 12 as code/value pairs and looks up each code's display
' name through CGCLCX. Toolbar buttons reload every row's name, spec, unit and both cost strings
' from the Jet database, or insert five fixed rows at the top, and a combo box filters rows by
' column 15. Saving writes to GRID1's active row, so a row should be clicked before editing.
IMPORTS SPLIT
IMPORTS SPLIT.SplitCommmands
Imports SPLIT.CheckBoxColumn
Imports SPLIT.LabelColumn
Imports FlexCell
Public Class JXK
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

        With Me.GRID1
            ' The column indexes used throughout this form refer to the layout loaded from this
            ' file.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\机械库.FLX")
            if (RunOnVista) Then
                .FixedRowColStyle = FixedRowColStyleEnum.XpThemes
            End If
            .Cell(0, 0).Text = "序号"
            .Column(7).Visible = False

            ' Columns 11 to 14 hold packed cost strings, so they are hidden and locked and can
            ' change only through the Grid2/Grid3 save in jxsjxgbc.
            .Column(11).Visible = False
            .Column(12).Visible = False
            .Column(13).Visible = False
            .Column(14).Visible = False
            .Column(17).Visible = False
            .Column(11).Locked = True
            .Column(12).Locked = True
            .Column(13).Locked = True
            .Column(14).Locked = True
            '把电算号和名称锁死
            .Column(1).Locked = True
            .Column(2).Locked = True

            .Refresh()
        End With

        With Me.Grid2
            .SelectionMode = SelectionModeEnum.ByRow
            ' Rows = 1 keeps only the header row, and each GRID1 click refills the rest.
            .Rows = 1
            .Column(1).Width = 120
            .Column(1).Locked = True
            .Cols = 3
            .Cell(0, 1).Text = "名称"
            .Cell(0, 2).Text = "值"
            .Column(1).Alignment = AlignmentEnum.RightCenter
            .Column(2).Alignment = AlignmentEnum.RightCenter
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
        End With

        With Me.Grid3
            .SelectionMode = SelectionModeEnum.ByRow
            .Rows = 1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .Cols = 4
            .Column(1).Locked = True
            .Column(1).Alignment = AlignmentEnum.RightCenter
            .Column(2).Alignment = AlignmentEnum.RightCenter
            .Column(1).Width = 120
            .Column(2).Width = 124
            ' Column 3 has zero width but holds each item's code, which jxsjxgbc reads back when
            ' it rebuilds column 12.
            .Column(3).Width = 0
            .Cell(0, 1).Text = "名称"
            .Cell(0, 2).Text = "值"
        End With
        ' Leaves about 300 pixels for the right-hand panel whatever the form width.
        Me.SplitContainer21.SplitterDistance = Me.SplitContainer21.Width - 300
    End Sub
    Private Sub JXK_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load themes all three grids, while the constructor themes only GRID1.
        If RunOnVista Then
            Me.GRID1.FixedRowColStyle = FixedRowColStyleEnum.XpThemes
            Me.Grid2.FixedRowColStyle = FixedRowColStyleEnum.XpThemes
            Me.Grid3.FixedRowColStyle = FixedRowColStyleEnum.XpThemes
        End If
    End Sub

    Private Sub ToolStripComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.TextChanged
        With Me.GRID1
            ' Redraw is paused so that toggling many rows does not repaint once per row, then
            ' restored and refreshed at the end. Any other combo text leaves row visibility
            ' unchanged.
            .AutoRedraw = False
            Select Case Me.ToolStripComboBox1.Text
                Case Is = "显示所有"
                    For i = 1 To .Rows - 1
                        .Row(i).Visible = True
                    Next
                Case Is = "显示用到项"
                    For i = 1 To .Rows - 1
                        ' A row stays visible only when its column 15 value is greater than zero.
                        If .Cell(i, 15).DoubleValue > 0 Then
                            .Row(i).Visible = True
                        Else
                            .Row(i).Visible = False
                        End If
                    Next
            End Select
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    Private Sub BG_JX_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GRID1.Click

        ' If a cost string has fewer values than the mode expects, the out-of-range index raises
        ' an error, execution resumes at the next statement, and that cell is left unfilled.
        On Error Resume Next
        If Me.GRID1.ActiveCell.Row > 0 Then
            Dim F1HJLB(), F1 As String
            Dim F2HJLB(), F2 As String

            i = FJXK.GRID1.ActiveCell.Row
            '将2类费用数据提取出来

            F2 = FJXK.GRID1.Cell(i, 12).Text

            ' For example, "J001,5,J002,3" splits into four elements: even indexes are item codes
            ' and odd indexes are their values.
            F2HJLB = Split(F2, ",")

            F1 = FJXK.GRID1.Cell(i, 11).Text

            F1HJLB = Split(F1, ",")

            With Me.Grid2
                .Rows = 1
                ' XTGZMS decides how many values are expected and how they are labelled. For
                ' example, mode 4 takes five values such as "a,b,c,d,e" and fills rows 1 to 5.
                Select Case XTGZMS
                    Case Is = 1
                        ' In mode 1 a string without a comma is a single total shown as one row.
                        ' Otherwise four separate fees are shown.
                        If UBound(F1HJLB) = 0 Then
                            .Rows = 2
                            .Cell(1, 1).Text = "一类费用"
                            .Cell(1, 2).Text = F1HJLB(0)
                        Else
                            .Rows = 5
                            .Cell(1, 1).Text = "基本折旧费"
                            .Cell(1, 2).Text = F1HJLB(0)
                            .Cell(2, 1).Text = "大修理费"
                            .Cell(2, 2).Text = F1HJLB(1)
                            .Cell(3, 1).Text = "经常性修理费"
                            .Cell(3, 2).Text = F1HJLB(2)
                            .Cell(4, 1).Text = "安装拆卸费"
                            .Cell(4, 2).Text = F1HJLB(3)
                        End If
                    Case Is = 2, 5
                        .Rows = 4
                        .Cell(1, 1).Text = "折旧费"
                        .Cell(1, 2).Text = F1HJLB(0)
                        .Cell(2, 1).Text = "修理及替换费"
                        .Cell(2, 2).Text = F1HJLB(1)
                        .Cell(3, 1).Text = "安装拆卸费"
                        .Cell(3, 2).Text = F1HJLB(2)
                    Case Is = 3
                        .Rows = 4
                        .Cell(1, 1).Text = "基本折旧费"
                        .Cell(1, 2).Text = F1HJLB(0)
                        .Cell(2, 1).Text = "大修理费"
                        .Cell(2, 2).Text = F1HJLB(1)
                        .Cell(3, 1).Text = "安装拆卸费"
                        .Cell(3, 2).Text = F1HJLB(2)
                    Case Is = 4
                        .Rows = 6
                        .Cell(1, 1).Text = "基本折旧费"
                        .Cell(1, 2).Text = F1HJLB(0)
                        .Cell(2, 1).Text = "大修理费"
                        .Cell(2, 2).Text = F1HJLB(1)
                        .Cell(3, 1).Text = "经常性修理费"
                        .Cell(3, 2).Text = F1HJLB(2)
                        .Cell(4, 1).Text = "替换设备费"
                        .Cell(4, 2).Text = F1HJLB(3)
                        .Cell(5, 1).Text = "安装拆卸费"
                        .Cell(5, 2).Text = F1HJLB(4)

                End Select
            End With
            With Me.Grid3
                Dim tem, chur() As String
                .Rows = 1
                ' Each pass reads the pair at j*2 and j*2+1. For "J001,5", CGCLCX("J001") is split
                ' on "┆" and its first part becomes the name, giving a row of name, 5 and J001.
                For j = 0 To UBound(F2HJLB)
                    tem = CGCLCX(F2HJLB(j * 2))
                    chur = tem.Split("┆")
                    ' The column order (name, value, hidden code) is the order jxsjxgbc reads when
                    ' rebuilding the string.
                    .AddItem(chur(0) & vbTab & F2HJLB(j * 2 + 1) & vbTab & F2HJLB(j * 2))
                Next
            End With
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        jxsjxgbc()
        MsgBox("修改完毕！", vbOKOnly + vbInformation)
    End Sub
    ''' <summary>
    ''' Reverses the click handler. Grid2 values 10, 20 and 30 become "10,20,30" in column 11, and
    ''' Grid3 rows (J001,5) and (J002,3) become "J001,5,J002,3" in column 12. Grids holding only a
    ''' header write empty strings.
    ''' </summary>
    Private Sub jxsjxgbc()
        On Error Resume Next
        Dim guo2 As String = ""
        Dim guo1 As String = ""

        i = Me.GRID1.ActiveCell.Row

        With Me.Grid2
            For k = 1 To .Rows - 1
                If k = 1 Then
                    guo2 = .Cell(k, 2).Text
                Else
                    guo2 = guo2 & "," & .Cell(k, 2).Text
                End If
            Next
        End With
        Me.GRID1.Cell(i, 11).Text = guo2

        With Me.Grid3
            For k = 1 To .Rows - 1
                If k = 1 Then
                    guo1 = .Cell(k, 3).Text & "," & .Cell(k, 2).Text
                Else
                    guo1 = guo1 & "," & .Cell(k, 3).Text & "," & .Cell(k, 2).Text
                End If
            Next
        End With
        '把二类费用数据写入到网格中
        Me.GRID1.Cell(i, 12).Text = guo1
    End Sub
    Private Sub BG_JX_SJBJ_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid3.KeyDown, Grid2.KeyDown, GRID1.KeyDown
        ' Marks Ctrl+C as handled in all three grids so the key is not processed further.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        ' State 1 means the connection is open. It is closed first so that Open is not called on
        ' an open connection.
        If CNN.State = 1 Then CNN.Close()
        ' The database file is DEStpath plus the name selected in FXMQD.ComboBox1 with the
        ' extension ".xdh", opened with the password from mGetString_mSst.
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & _
                 FXMQD.ComboBox1.Text & ".xdh" & _
                 ";Jet OLEDB:Database Password=" & mGetString_mSst())
        With Me.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text <> "" Then
                    ' Doubling apostrophes keeps a code that contains a quote inside the SQL
                    ' literal.
                    strSQL = "select * from  机械库  " & _
                                                  " where   电算号='" & Replace(.Cell(i, 1).Text, "'", "''") & "'"

                    If RST.State = 1 Then RST.Close
                    RST.Open(strSQL, CNN)

                    FJXK.GRID1.Cell(i, 2).Text = RST.Fields("名称").Value
                    ' A null spec becomes an empty string. Name and unit are assigned as they
                    ' come.
                    FJXK.GRID1.Cell(i, 3).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", _
                                                                         RST.Fields("规格").Value)
                    FJXK.GRID1.Cell(i, 4).Text = RST.Fields("单位").Value

                    ' Both stored cost fields are passed through Lglp with the key from
                    ' mGetString_JXKMM before landing in columns 11 and 12, where the click
                    ' handler splits them.
                    FJXK.GRID1.Cell(i, 11).Text = IIf(IsDBNull(RST.Fields("一类费用数据").Value), "", Lglp(RST.Fields("一类费用数据").Value, mGetString_JXKMM()))
                    FJXK.GRID1.Cell(i, 12).Text = IIf(IsDBNull(RST.Fields("二类费用数据").Value), "", Lglp(RST.Fields("二类费用数据").Value, mGetString_JXKMM()))
                    RST.Close()
                End If
            Next
        End With
        CNN.Close()
        MsgBox("已经完成把当前机械库的数据重新从数据库重置。", )
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        With Me.GRID1
            ' If row 1 already holds "J0_1", the rows were inserted before, so running this again
            ' adds no duplicates.
            If .Cell(1, 1).Text <> "J0_1" Then
                ' Inserts five rows at row 1, pushing existing rows down. Each new row gets a
                ' code, a name, the unit "元" and "1" in columns 5 and 8.
                .InsertRow(1, 5)
                .Cell(1, 1).Text = "J0_1"
                .Cell(1, 2).Text = "基本折旧费"
                .Cell(1, 4).Text = "元"
                .Cell(1, 5).Text = "1"
                .Cell(1, 8).Text = "1"
                .Cell(2, 1).Text = "J0_2"
                .Cell(2, 2).Text = "大修理费"
                .Cell(2, 4).Text = "元"
                .Cell(2, 5).Text = "1"
                .Cell(2, 8).Text = "1"
                .Cell(3, 1).Text = "J0_3"
                .Cell(3, 2).Text = "经常性修理费"
                .Cell(3, 4).Text = "元"
                .Cell(3, 5).Text = "1"
                .Cell(3, 8).Text = "1"
                .Cell(4, 1).Text = "J0_4"
                .Cell(4, 2).Text = "安装拆卸费费"
                .Cell(4, 4).Text = "元"
                .Cell(4, 5).Text = "1"
                .Cell(4, 8).Text = "1"
                .Cell(5, 1).Text = "J0000"
                .Cell(5, 2).Text = "一类费用"
                .Cell(5, 4).Text = "元"
                .Cell(5, 5).Text = "1"
                .Cell(5, 8).Text = "1"
            Else
                MsgBox("当前机械库不需要补丁")
            End If
        End With
    End Sub


End Class

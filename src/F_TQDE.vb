' Sets up a data-entry form whose constructor loads Grid1's layout from a file, fills ComboBox1
' from the main form's Grid3, and builds Grid2 as a fixed 13-row, 7-column summary table. Grid2's
' captions and cell types follow the global XTGZMS. Load then fills ComboBox4 from FFLK.BG_FL and
' clears three cells of Grid3. Button1 normalises TextBox1 with ToDBC, resets three text boxes to
' "1", and then calls dejz and jsdj in that order. The form reads shared state from FrmMAIN, FFLK,
' FXMQD and FJCDJ, so those forms must already exist when it is constructed. It writes the globals
' DEXS and TQDErow.
Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Grid1 As FlexCell.Grid
    Friend WithEvents Grid2 As FlexCell.Grid
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Grid3 As FlexCell.Grid

    Private ycrg As Double = 1
    Private ycjx As Double = 1
    Private xg As Boolean = False

    Public Sub New()
        ' Errors are not trapped in the constructor. A failed step, such as a missing grid file,
        ' is raised to the caller, so the form does not open part-configured.
        On Error GoTo 0
        InitializeComponent()

        ' DEXS is shared state and is reset to 1 every time a new instance of this form is built.
        DEXS = 1
        ' The text is set before any items exist, and it matches the first item added, so
        ' ComboBox2 opens showing that choice out of three.
        ComboBox2.Text = "不计入"
        ComboBox2.Items.Add("不计入")
        ComboBox2.Items.Add("强涌潮地区")
        ComboBox2.Items.Add("一般涌潮地区")

        ' AutoRedraw stays off while the columns are changed, so the grid paints only once, at the
        ' Refresh at the end of this block.
        With Grid1
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\底部定额.FLX")
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow
            .DisplayFocusRect = False
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            ' Column 0 and columns 8 through 15 are hidden by zero width rather than removed, so
            ' their cells still hold data but are off screen.
            .Column(0).Width = 0
            .Column(8).Width = 0
            .Column(9).Width = 0
            .Column(10).Width = 0
            .Column(11).Width = 0
            .Column(12).Width = 0
            .Column(13).Width = 0
            .Column(14).Width = 0
            .Column(15).Width = 0
            ' Columns 3, 4, 5 and 16 are locked, so the user cannot type into them.
            .Column(3).Locked = True
            .Column(4).Locked = True
            .Column(5).Locked = True
            .Column(16).Locked = True
            ' Whether column 17 is shown follows the global DEJSCOLXS.
            .Column(17).Visible = DEJSCOLXS
            .AutoRedraw = True
            .Refresh()
        End With

        ' Row 0 is the header and is skipped, so each data row's column 1 becomes one item. For
        ' example, Rows = 4 adds rows 1, 2 and 3 and shows row 1's text. With only a header row,
        ' the combo stays empty.
        With FrmMAIN.Grid3
            If .Rows > 1 Then ComboBox1.Text = .Cell(1, 1).Text
            For i = 1 To .Rows - 1
                ComboBox1.Items.Add(CStr(.Cell(i, 1).Text))
            Next i
        End With

        ' Both branches give Grid2 13 rows: row 0 is the header, rows 1 to 10 are cost items, row
        ' 11 is the total and row 12 is the unit price. An XTGZMS value other than 1 to 5 leaves
        ' Grid2 with the control's defaults.
        Select Case XTGZMS
            Case 1, 3, 4
                With Grid2
                    .AutoRedraw = False
                    If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
                    ' These colours are the same in both branches; only the second branch also
                    ' sets BackColorSel.
                    .BackColor1 = Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(247, Byte), Integer))
                    .BackColor2 = Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(255, Byte), Integer))
                    .GridColor = Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(231, Byte), Integer))
                    .SelectionBorderColor = Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(230, Byte), Integer))
                    .BackColorFixedSel = Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(239, Byte), Integer))
                    .Cols = 7
                    .Rows = 13
                    .Column(0).Width = 0
                    .Column(1).Width = 67
                    .Column(2).Width = 200
                    .Column(3).Width = 45
                    .Column(4).Width = 60
                    .Column(5).Width = 100
                    .Column(6).Width = 90
                    .Column(3).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Column(4).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Column(5).Alignment = FlexCell.AlignmentEnum.BottomRight
                    .Column(6).Alignment = FlexCell.AlignmentEnum.BottomRight
                    .Cell(0, 5).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Cell(0, 6).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Cell(0, 1).Text = "序号"                    '设置表头内容
                    .Cell(0, 2).Text = "项目名称"
                    .Cell(0, 3).Text = "单位"
                    .Cell(0, 4).Text = "费率"
                    .Cell(0, 5).Text = "取费基数"
                    .Cell(0, 6).Text = "合计"
                    .Cell(1, 2).Text = "直接工程费小计"
                    ' Only row 2's caption differs between mode 1 and modes 3 and 4.
                    If XTGZMS = 1 Then
                        .Cell(2, 2).Text = "措施费"
                    ElseIf XTGZMS = 3 Or XTGZMS = 4 Then
                        .Cell(2, 2).Text = "其他直接费"
                    End If
                    .Cell(3, 2).Text = "间接费"
                    .Cell(4, 2).Text = "利润"
                    .Cell(5, 2).Text = "人工补差"
                    .Cell(6, 2).Text = "材料补差"
                    .Cell(7, 2).Text = "税金"
                    ' In this layout, the base cell of the unit-price row is locked and centred.
                    .Cell(12, 5).Locked = True
                    .Cell(12, 5).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    ' Rows 8 to 10 take their captions from FFLK's text boxes when the matching
                    ' FFLK check box is ticked; otherwise they get numbered placeholder captions.
                    If FFLK.CheckBox1.Checked Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text
                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text
                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If
                    .Cell(11, 2).Text = "合计"
                    .Cell(12, 2).Text = "单价"
                    ' Rows 2, 3, 4 and 7 to 10 get a drop-down in column 3, while rows 5 and 6
                    ' take a typed number.
                    .Cell(2, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(3, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(4, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(5, 3).CellType = FlexCell.CellTypeEnum.Numeric
                    .Cell(6, 3).CellType = FlexCell.CellTypeEnum.Numeric
                    .Cell(7, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(8, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(9, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(10, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    ' The integer 1 is stored as the cell text "1" through implicit conversion.
                    ' The numeric rows 5 and 6 start blank.
                    .Cell(2, 3).Text = 1
                    .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1
                    .Cell(5, 3).Text = ""
                    .Cell(6, 3).Text = ""
                    .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1
                    .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1
                    ' The rate cell is locked on every row whose column 3 is a drop-down.
                    .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True
                    .Cell(4, 4).Locked = True
                    .Cell(7, 4).Locked = True
                    .Cell(8, 4).Locked = True
                    .Cell(9, 4).Locked = True
                    .Cell(10, 4).Locked = True
                    .Column(1).Alignment = FlexCell.AlignmentEnum.BottomCenter

                    .AutoRedraw = True
                    .Refresh()
                End With
            ' In this layout, row 6 gets no cell type and no preset value in column 3. Row 7's
            ' rate cell is left unlocked, and column 6 keeps its default width.
            Case 2, 5
                With Grid2
                    .AutoRedraw = False
                    If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
                    .BackColor1 = Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(247, Byte), Integer))
                    .BackColor2 = Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(255, Byte), Integer))
                    .GridColor = Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(231, Byte), Integer))
                    .SelectionBorderColor = Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(230, Byte), Integer))
                    .BackColorSel = Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(238, Byte), Integer))
                    .BackColorFixedSel = Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(239, Byte), Integer))
                    .Cols = 7
                    .Rows = 13
                    .Column(0).Width = 0
                    .Column(1).Width = 50
                    .Column(2).Width = 200
                    .Column(3).Width = 50
                    .Column(4).Width = 80
                    .Column(5).Width = 100
                    .Column(4).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Column(5).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Column(6).Alignment = FlexCell.AlignmentEnum.BottomRight
                    .Cell(0, 6).Alignment = FlexCell.AlignmentEnum.BottomCenter
                    .Cell(0, 1).Text = "序号" '设置表头内容
                    .Cell(0, 2).Text = "项目名称"
                    .Cell(0, 3).Text = "单位"
                    .Cell(0, 4).Text = "费率"
                    .Cell(0, 5).Text = "基数"
                    .Cell(0, 6).Text = "合计"
                    ' Rows 1 to 7 use captions of their own in this layout. The rows 8 to 10
                    ' captions below come from FFLK in the same way as in the first layout.
                    .Cell(1, 2).Text = "单位基本直接费小计"
                    .Cell(2, 2).Text = "单位其它直接费"
                    .Cell(3, 2).Text = "单位现场经费"
                    .Cell(4, 2).Text = "单位间接费"
                    .Cell(5, 2).Text = "单位利润"
                    .Cell(6, 2).Text = "单位补差"
                    .Cell(7, 2).Text = "单位税金"
                    If FFLK.CheckBox1.Checked Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text
                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text
                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If
                    .Cell(2, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(3, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(4, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(5, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(7, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(8, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(9, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(10, 3).CellType = FlexCell.CellTypeEnum.ComboList
                    .Cell(2, 3).Text = 1
                    .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1
                    .Cell(5, 3).Text = 1
                    .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1
                    .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1
                    .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True
                    .Cell(4, 4).Locked = True
                    .Cell(5, 4).Locked = True
                    .Cell(8, 4).Locked = True
                    .Cell(9, 4).Locked = True
                    .Cell(10, 4).Locked = True

                    .Cell(11, 2).Text = "合计"
                    .Cell(12, 2).Text = "单价"
                    .AutoRedraw = True
                    .Refresh()
                End With
        End Select

        ' TextBox1 is made the active control, so input starts there when the form opens.
        TextBox1.Select()

        ' TQDErow takes the active row of FXMQD's GridM when TabControl3 is on page 3, or of
        ' FJCDJ's GridM when it is on page 4. On any other page, TQDErow keeps its previous value.
        If (FrmMAIN.TabControl3.SelectedIndex = 3) Then
            TQDErow = FXMQD.GridM.ActiveCell.Row

        ElseIf (FrmMAIN.TabControl3.SelectedIndex = 4) Then
            TQDErow = FJCDJ.GridM.ActiveCell.Row
        End If


        Label18.Text = ""

        ' This is set after the Select Case, so row selection applies to Grid2 in both layouts and
        ' in the default case.
        Grid2.SelectionMode = FlexCell.SelectionModeEnum.ByRow
    End Sub

    ''' <summary>
    ''' The instance is disposed on close, so it cannot be shown again. Reopening needs a new
    ''' F_TQDE, which reruns the constructor and reloads the grid file.
    ''' </summary>
    Private Sub F_TQDE_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The list is cleared first, so repeated loads do not duplicate entries. The fixed first entry
    ''' comes before FFLK.BG_FL's column 1 from row 3 on. For example, Rows = 6 gives the fixed
    ''' entry plus rows 3, 4 and 5. With 3 rows or fewer, only the fixed entry is added.
    ''' </summary>
    Private Sub F_TQDE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox4.Items.Clear()
        ComboBox4.Items.Add("不计费")
        For i = 3 To FFLK.BG_FL.Rows - 1
            ComboBox4.Items.Add(FFLK.BG_FL.Cell(i, 1).Text)
        Next i
        ' Column 1 of Grid3's rows 1 to 3 is emptied on every load.
        Grid3.Cell(1, 1).Text = ""
        Grid3.Cell(2, 1).Text = ""
        Grid3.Cell(3, 1).Text = ""
    End Sub

    ''' <summary>
    ''' TextBox1 is passed through ToDBC before the other steps. The three boxes are reset to "1"
    ''' ahead of dejz and jsdj, so any value those calls take from these boxes is the reset one.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox1.Text = ToDBC(TextBox1.Text)
        Me.TextBox6.Text = "1"
        Me.TextBox8.Text = "1"
        Me.TextBox9.Text = "1"
        dejz()
        jsdj()
    End Sub
End Class

' Sets up the KZJ form when it loads. First it fills the combo boxes, from FrmMAIN.Grid3 and a
' fixed list. Then it opens grid layout templates from the FLEXGRID\DEAF folder under the startup
' path and hides or locks the columns and rows the form does not use. Last it calls dibugrid1,
' which builds the fee summary in Grid3 according to the mode in XTGZMS and the custom-rate
' settings on FFLK. Shared flags RunOnVista, DEJSCOLXS and ADMUSER decide styling and visibility.
' Any exception stops the remaining setup and is shown to the user.
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

Private Sub MeLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            '-------------------------
            With FrmMAIN.Grid3
                ' Starts at 1 to skip header row 0, so only data rows are copied. If the source
                ' grid has only its header, the loop body never runs and ComboBox1 stays empty;
                ' duplicate texts are added as separate items.
                For i = 1 To .Rows - 1
                    Me.ComboBox1.Items.Add(.Cell(i, 1).Text)
                Next
            End With
            ' Grid row and column indexes start at 0, so -1 marks that no cell is recorded yet.
            mlngRow = -1
            mlngCol = -1
            ' The four entries are added in a fixed order, so they always occupy indexes 0 to 3 of
            ' ComboBox3.
            Me.ComboBox3.Items.Add("浙江水利建筑")
            Me.ComboBox3.Items.Add("浙江水利安装")
            Me.ComboBox3.Items.Add("部颁水利建筑")
            Me.ComboBox3.Items.Add("部颁水利安装")
            '--------------------------------------------
            Grid0.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\清单库数据.flx")
            Grid0.Column(0).Visible = False
            With Grid0
                ' Repainting is suspended while the layout changes and turned back on before the
                ' single Refresh below, so the user never sees a half-configured grid.
                .AutoRedraw = False
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\底部定额.FLX")
                .SelectionMode = FlexCell.SelectionModeEnum.ByRow
                ' The XP fixed-row style is applied only when RunOnVista is True; otherwise the
                ' style stored in the template file is kept.
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Locked = True
                ' Setting Cols to 6 keeps columns 0 to 5 and drops any further columns the
                ' template brought in.
                .Cols = 6
                .AutoRedraw = True
                .Refresh()
            End With


            '-----------------------------
            With Grid1
                .AutoRedraw = False
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\底部定额.FLX")
                .SelectionMode = FlexCell.SelectionModeEnum.ByRow
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .DisplayFocusRect = False
                ' A width of 0 hides a column on screen while its cells can still hold values;
                ' column 9 is hidden through Visible instead.
                .Column(0).Width = 0
                .Column(8).Width = 0
                .Column(10).Width = 0
                .Column(11).Width = 0
                .Column(12).Width = 0
                .Column(13).Width = 0
                .Column(14).Width = 0
                .Column(15).Width = 0
                ' Columns 3, 4, 5 and 16 become read-only for the user, while the other visible
                ' columns stay editable.
                .Column(3).Locked = True
                .Column(4).Locked = True
                .Column(5).Locked = True
                .Column(16).Locked = True
                .Column(9).Visible = False
                ' Whether column 17 shows depends only on DEJSCOLXS at load time.
                .Column(17).Visible = DEJSCOLXS
                .AutoRedraw = True
                .Refresh()
            End With
            '-------------------------------
            With Grid4
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额调整.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Column(0).Visible = False
                ' The preset text goes into column 2 of row 6, and rows 7 and 8 are hidden from
                ' view.
                .Cell(6, 2).Text = "不计入"
                .Row(7).Visible = False
                .Row(8).Visible = False
                .DisplayFocusRect = False
            End With
            '-------------------------------
            With Grid5
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Row(0).Visible = False
                ' Grids 5, 6 and 7 share one template; cutting Rows to 1 leaves only the hidden
                ' row 0, so each grid starts with no visible data rows.
                .Rows = 1
                .Column(2).Visible = False
                .Column(3).Visible = False
                .Column(4).Locked = True
            End With
            '----------------------------
            With Grid6
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Row(0).Visible = False
                .Rows = 1
                .Column(2).Visible = False
                .Column(3).Visible = False
                .Column(4).Locked = True
            End With
            '----------------------------------
            With Grid7
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Row(0).Visible = False
                .Rows = 1
                .Column(2).Visible = False
                .Column(3).Visible = False
                .Column(4).Locked = True
            End With
            '-----------------------------------
            With Grid8
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\清单设置.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Row(0).Visible = False
                ' Grid8 is locked only when that settings cell holds exactly "1"; any other text,
                ' including empty, leaves it editable.
                If FrmMAIN.RJCSGRID.Cell(13, 2).Text = "1" Then
                    .Locked = True
                    .Refresh()
                End If
            End With
            '---------------------------------------------
            With Grid9
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\清单_引用单价.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Row(0).Visible = False
            End With
            '-------------------------------------------
            With Grid10
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\清单_引用基数.FLX")
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                .Locked = True
            End With

            ' Grid2 is loaded from the same list-library template as Grid0, with column 0 hidden
            ' the same way.
            Grid2.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\清单库数据.flx")
            Grid2.Column(0).Visible = False
            ' Runs after every template above has loaded; dibugrid1 changes only Grid3 but reads
            ' the checkbox and text box state of FFLK.
            dibugrid1()

            ' The menu item is shown only for ADMUSER; nothing here hides it, so for other users
            ' it keeps its designer setting.
            If ADMUSER = True Then
                ToolStripMenuItem23.Visible = True
            End If


        Catch ex As System.Exception
            ' An exception skips every step after the failing line, so grids further down may keep
            ' their unconfigured state.
            MsgBox(ex.ToString)
        End Try
End Sub
''' <summary>
''' Lays out Grid3 as a fee calculation table. Modes 1, 3 and 4 share one layout and modes 2 and 5
''' another; any other XTGZMS value leaves Grid3 untouched.
''' </summary>
Private Sub dibugrid1()
    Try
        ' This branch ends with Exit Sub, so the mode 2/5 block below is never reached after it.
        If XTGZMS = 1 Or XTGZMS = 3 Or XTGZMS = 4 Then
            With Grid3
                .AutoRedraw = False
                If RunOnVista = True Then
                    .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.XP
                End If
                ' The two background colors give the rows an alternating shade.
                .BackColor1 = Color.FromArgb(231, 235, 247)
                .BackColor2 = Color.FromArgb(239, 243, 255)
                .GridColor = Color.FromArgb(148, 190, 231)
                .SelectionBorderColor = Color.Indigo
                .BackColorFixedSel = Color.LightBlue
                ' With 13 rows, row 0 is the header, row 1 the subtotal, rows 2 to 7 the fee
                ' items, rows 8 to 10 the custom rates, row 11 the total and row 12 the unit
                ' price.
                .Cols = 7
                .Rows = 13
                ' Columns 0 and 1 have zero width, so the serial-number header set in column 1 is
                ' not visible.
                .Column(0).Width = 0
                .Column(1).Width = 0
                .Column(2).Width = 120
                .Column(3).Width = 45
                .Column(4).Width = 60
                .Column(5).Width = 75
                .Column(6).Width = 85
                .Column(3).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Column(4).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Column(5).Alignment = FlexCell.AlignmentEnum.RightCenter
                .Column(6).Alignment = FlexCell.AlignmentEnum.RightCenter
                .Cell(0, 5).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Cell(0, 6).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Cell(0, 1).Text = "序号"
                .Cell(0, 2).Text = "项目名称"
                .Cell(0, 3).Text = "设置"
                .Cell(0, 4).Text = "费率"
                .Cell(0, 5).Text = "取费基数"
                .Cell(0, 6).Text = "合计"

                .Cell(1, 2).Text = "直接工程费小计"
                ' Only the row 2 label differs between these modes. Mode 1 shows 措施费 and modes 3
                ' and 4 show 其他直接费.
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

                ' The base cell of the unit-price row is locked so the user cannot type a base
                ' there.
                .Cell(12, 5).Locked = True
                .Cell(12, 5).Alignment = FlexCell.AlignmentEnum.CenterCenter

                '---------------------------------------------------------
                If FFLK.CheckBox1.Checked = True Then
                    .Cell(8, 2).Text = FFLK.TextBox4.Text
                Else
                    .Cell(8, 2).Text = "自定义费率1"
                End If

                '---------------------------------------------------------

                If FFLK.CheckBox5.Checked = True Then
                    .Cell(9, 2).Text = FFLK.TextBox3.Text
                Else
                    .Cell(9, 2).Text = "自定义费率2"
                End If
                If FFLK.CheckBox6.Checked = True Then
                    .Cell(10, 2).Text = FFLK.TextBox11.Text
                Else
                    .Cell(10, 2).Text = "自定义费率3"
                End If
                '--------------------------------------------------------
                .Cell(11, 2).Text = "合计"
                .Cell(12, 2).Text = "单价"

                ' In column 3, rows 2, 3, 4 and 7 to 10 become checkboxes, while rows 5 and 6 take
                ' typed text.
                .Cell(2, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(3, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(4, 3).CellType = FlexCell.CellTypeEnum.CheckBox

                .Cell(5, 3).CellType = FlexCell.CellTypeEnum.TextBox
                .Cell(6, 3).CellType = FlexCell.CellTypeEnum.TextBox
                .Cell(7, 3).CellType = FlexCell.CellTypeEnum.CheckBox

                .Cell(8, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(9, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(10, 3).CellType = FlexCell.CellTypeEnum.CheckBox

                ' Setting a checkbox cell's text to 1 shows it as ticked, so every optional fee
                ' starts switched on; rows 5 and 6 start blank.
                .Cell(2, 3).Text = 1
                .Cell(3, 3).Text = 1
                .Cell(4, 3).Text = 1

                .Cell(5, 3).Text = ""
                .Cell(6, 3).Text = ""

                .Cell(7, 3).Text = 1

                .Cell(8, 3).Text = 1
                .Cell(9, 3).Text = 1
                .Cell(10, 3).Text = 1

                ' The rate column is locked for the checkbox rows only, so in these modes rows 5
                ' and 6 remain the rows whose rate can be edited.
                .Cell(2, 4).Locked = True
                .Cell(3, 4).Locked = True
                .Cell(4, 4).Locked = True
                .Cell(7, 4).Locked = True
                .Cell(8, 4).Locked = True
                .Cell(9, 4).Locked = True
                .Cell(10, 4).Locked = True

                .Column(1).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .AutoRedraw = True
                .Refresh()
            End With
            Exit Sub
        End If

        '-------------------------------------------------------------------------
        If XTGZMS = 2 Or XTGZMS = 5 Then
            With Grid3
                .AutoRedraw = False
                ' This branch sets no XP style, so the RunOnVista flag has no effect on Grid3 in
                ' modes 2 and 5.
                .BackColor1 = Color.FromArgb(231, 235, 247)
                .BackColor2 = Color.FromArgb(239, 243, 255)
                .GridColor = Color.FromArgb(148, 190, 231)
                .SelectionBorderColor = Color.Indigo
                .BackColorFixedSel = Color.LightBlue
                .Cols = 7

                .Column(0).Width = 0
                .Column(1).Width = 0
                .Column(2).Width = 120
                .Column(3).Width = 50
                .Column(4).Width = 80
                .Column(5).Width = 80
                .Column(4).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Column(5).Alignment = FlexCell.AlignmentEnum.CenterCenter
                .Column(6).Alignment = FlexCell.AlignmentEnum.RightCenter
                .Cell(0, 6).Alignment = FlexCell.AlignmentEnum.CenterCenter

                .Cell(0, 1).Text = "序号"
                .Cell(0, 2).Text = "项目名称"
                .Cell(0, 3).Text = "设置"
                .Cell(0, 4).Text = "费率"
                .Cell(0, 5).Text = "基数"
                .Cell(0, 6).Text = "合计"
                .Cell(1, 2).Text = "单位基本直接费小计"
                .Cell(2, 2).Text = "单位其它直接费"
                .Cell(3, 2).Text = "单位现场经费"
                .Cell(4, 2).Text = "单位间接费"
                .Cell(5, 2).Text = "单位利润"
                .Cell(6, 2).Text = "单位补差"
                .Cell(7, 2).Text = "单位税金"


                If FFLK.CheckBox1.Checked = True Then
                    .Cell(8, 2).Text = FFLK.TextBox4.Text
                Else
                    .Cell(8, 2).Text = "自定义费率1"
                End If

                If FFLK.CheckBox5.Checked = True Then
                    .Cell(9, 2).Text = FFLK.TextBox3.Text
                Else
                    .Cell(9, 2).Text = "自定义费率2"
                End If
                If FFLK.CheckBox6.Checked = True Then
                    .Cell(10, 2).Text = FFLK.TextBox11.Text
                Else
                    .Cell(10, 2).Text = "自定义费率3"
                End If


                ' Row 6 is left out of the checkbox rows here, and row 7 keeps a checkbox that
                ' starts ticked.
                .Cell(2, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(3, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(4, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(5, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(7, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(8, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(9, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(10, 3).CellType = FlexCell.CellTypeEnum.CheckBox
                .Cell(2, 3).Text = 1
                .Cell(3, 3).Text = 1
                .Cell(4, 3).Text = 1
                .Cell(5, 3).Text = 1
                .Cell(7, 3).Text = 1
                .Cell(8, 3).Text = 1
                .Cell(9, 3).Text = 1
                .Cell(10, 3).Text = 1
                ' The rate stays editable only in rows 6 and 7 in these modes, because every other
                ' fee row is locked.
                .Cell(2, 4).Locked = True
                .Cell(3, 4).Locked = True
                .Cell(4, 4).Locked = True
                .Cell(5, 4).Locked = True
                .Cell(8, 4).Locked = True
                .Cell(9, 4).Locked = True
                .Cell(10, 4).Locked = True

                .Cell(11, 2).Text = "合计"
                .Cell(12, 2).Text = "单价"

                ' The row count is set only after the labels are written, so the labels on rows 7
                ' to 12 rely on the grid already having at least 13 rows.
                .Rows = 13
                .AutoRedraw = True
                .Refresh()
            End With
        End If
DAOCHUERROE:
    Catch ex As System.Exception
        ' The new error is appended to XWSM with the date and time instead of replacing it, so
        ' each message box also repeats every earlier error text.
        XWSM = XWSM & vbCrLf & DateString & "" & TimeString & Err.Description & ex.ToString
        MsgBox(XWSM)
        ' Resets the Visual Basic Err object so this error's details are not carried into later
        ' checks of Err.
        Err.Clear()
    End Try
End Sub

End Class

''' <summary>
''' Builds the material list and unit price of one concrete or mortar mix, then writes the result as
''' a row of FHNTK.BG_HNT. The combo boxes narrow the choice in a chain: Combo1 sets the category
''' and which other combos show, Combo2 lists cement grades, and Combo3 and Combo4 list strengths
''' and gradations. zjhntsj then reads the matching 混凝土库 record into Grid1. xstz sets the
''' coefficients of rows 1–4 from the stone type in Combo5 and the sand type in Combo6, and jsdj
''' looks up names and prices in FCLK.GRID1 and totals them into Label7 and Label8. Grid7 lists one
''' material category so a Grid1 row's code can be replaced, and the global XTGZMS selects the
''' option set in almost every handler.
''' </summary>
Public Class F_HNTZJ
    ''' <summary>
    ''' Read only by save: 1 writes to a blank last row of FHNTK.BG_HNT, 2 overwrites that grid's
    ''' active row. It must be set before Button3 is clicked.
    ''' </summary>
    Public qdlx As Short
    Public Sub New()
        InitializeComponent()
        ' Combo1 starts on a prompt text that matches no Case in the handlers, so Combo2 to Combo4
        ' stay empty until a real category is picked. The Combo5/Combo6 defaults form the 碎石/粗砂
        ' pair, which xstz handles for every XTGZMS value.
        Combo1.Text = "选择类别"
        Combo6.Text = "粗砂"
        Combo5.Text = "碎石"
    End Sub
    Private Sub F_HNTZJ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The form is disposed as soon as it closes, whether the user closes it or save does, so
        ' each use needs a fresh instance.
        Me.Dispose()
    End Sub

    Private Sub F_HNTZJ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        With Grid1
            .AutoRedraw = False
            If PublicValue.RunOnVista = True Then
                .FixedRowColStyle = CType(2, FlexCell.FixedRowColStyleEnum)
            End If
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowArrow = True
            .DisplayRowNumber = True
            ' Seven columns: 0 is the fixed row-number column, then code, name, quantity, budget
            ' price, difference price and coefficient. jsdj and save address them by these
            ' indexes.
            .Cols = 7
            .Column(1).Width = 55
            .Column(2).Width = 130
            .Column(3).Width = 50
            .Column(4).Width = 60
            .Column(5).Width = 60
            .Column(6).Width = 55
            ' The name column is a drop-down. Grid1_Click turns the picked item back into a code
            ' in column 1.
            .Column(2).CellType = FlexCell.CellTypeEnum.ComboBox
            .Column(3).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Column(4).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Column(5).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Column(6).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Cell(0, 1).Text = "编号"
            .Cell(0, 2).Text = "材料名称"
            .Cell(0, 3).Text = "耗量"
            .Cell(0, 4).Text = "预算价"
            .Cell(0, 5).Text = "补差价"
            .Cell(0, 6).Text = "调整系数"
            .ComboBox(2).Items.Clear()
            ' Only FCLK.GRID1 rows whose column 10 holds one of the listed categories become
            ' choices. Each item is built as name, "→(price元)", padding, "→code" so that
            ' Grid1_Click can split it on the arrow and take piece 2 as the code. A name or price
            ' containing "→" would shift that index.
            For i = 1 To FCLK.GRID1.Rows - 1
                Select Case FCLK.GRID1.Cell(i, 10).Text
                    Case "水泥", "砂", "碎石", "卵石", "砾石", "粉煤灰", "外加剂"
                        .ComboBox(2).DropDownWidth = 200
                        .ComboBox(2).Items.Add(FCLK.GRID1.Cell(i, 2).Text & "     →(" & FCLK.GRID1.Cell(i, 7).Text & "元)                           →" & FCLK.GRID1.Cell(i, 1).Text)
                End Select
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        ' Items are appended without clearing, which relies on Load running once per instance; the
        ' form is disposed on close.
        Combo5.Items.Add("砾石")
        Combo5.Items.Add("碎石")
        ' The sand options must match the pairs that xstz knows: two sands for XTGZMS 1 and four
        ' for 2–4. Every stone/sand pair offered here has a coefficient set there. Any other
        ' XTGZMS leaves Combo6 empty.
        Select Case XTGZMS
            Case 1
                Combo6.Items.Add("粗砂")
                Combo6.Items.Add("中细砂")
            Case 2, 3, 4
                Combo6.Items.Add("粗砂")
                Combo6.Items.Add("中砂")
                Combo6.Items.Add("细砂")
                Combo6.Items.Add("特细砂")
        End Select
        ' Grid7 is the picker in the collapsible Panel2, with code, name, unit and price columns.
        ' The 选择… menu handlers fill it, and Grid7_DoubleClick reads column 0 from it.
        With Grid7
            .AutoRedraw = False
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .Cols = 4
            .Column(0).Width = 40
            .Column(1).Width = 100
            .Column(2).Width = 40
            .Column(2).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Column(3).Width = 50
            .Column(3).Alignment = CType(14, FlexCell.AlignmentEnum)
            .Cell(0, 3).Alignment = CType(10, FlexCell.AlignmentEnum)
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "名称"
            .Cell(0, 2).Text = "单位"
            .Cell(0, 3).Text = "单价"
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' The category list is rebuilt on every click, so it follows the current XTGZMS. 水泥砂浆 appears
    ''' only for 1, 砌筑砂浆 and 接缝砂浆 only for 2–4, and 泵用掺外加剂混凝土 only for 2 and 3. Any other XTGZMS
    ''' leaves the previous items.
    ''' </summary>
    Private Sub Combo1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Combo1.MouseClick
        Select Case XTGZMS
            Case 1
                Combo1.Items.Clear()
                Combo1.Items.Add("纯混凝土")
                Combo1.Items.Add("水泥砂浆")
                Combo1.Items.Add("掺外加剂混凝土")
                Combo1.Items.Add("掺20％粉煤灰混凝土")
                Combo1.Items.Add("掺25％粉煤灰混凝土")
                Combo1.Items.Add("掺30％粉煤灰混凝土")
                Combo1.Items.Add("碾压混凝土")
                Combo1.Items.Add("泵用纯混凝土")
                Combo1.Items.Add("灌注桩混凝土")
            Case 2, 3
                Combo1.Items.Clear()
                Combo1.Items.Add("纯混凝土")
                Combo1.Items.Add("砌筑砂浆")
                Combo1.Items.Add("接缝砂浆")
                Combo1.Items.Add("掺外加剂混凝土")
                Combo1.Items.Add("掺20％粉煤灰混凝土")
                Combo1.Items.Add("掺25％粉煤灰混凝土")
                Combo1.Items.Add("掺30％粉煤灰混凝土")
                Combo1.Items.Add("碾压混凝土")
                Combo1.Items.Add("泵用纯混凝土")
                Combo1.Items.Add("泵用掺外加剂混凝土")
                Combo1.Items.Add("灌注桩混凝土")
            Case 4
                Combo1.Items.Clear()
                Combo1.Items.Add("纯混凝土")
                Combo1.Items.Add("砌筑砂浆")
                Combo1.Items.Add("接缝砂浆")
                Combo1.Items.Add("掺外加剂混凝土")
                Combo1.Items.Add("掺20％粉煤灰混凝土")
                Combo1.Items.Add("掺25％粉煤灰混凝土")
                Combo1.Items.Add("掺30％粉煤灰混凝土")
                Combo1.Items.Add("碾压混凝土")
                Combo1.Items.Add("泵用纯混凝土")
        End Select
    End Sub

    ''' <summary>
    ''' The handler is bound to two events, so one pick can run it twice. Clearing Combo2 first
    ''' keeps the grade list from doubling up.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo1.SelectedIndexChanged, Combo1.SelectedValueChanged
        On Error Resume Next
        Combo2.Items.Clear()
        Select Case Combo1.Text
            Case "纯混凝土"
                Combo2.Visible = True
                Combo2.Items.Add("32.5")
                Combo2.Items.Add("42.5")
                Combo2.Items.Add("52.5")
                Combo4.Visible = True
                Combo5.Visible = True
                Combo6.Visible = True
            Case "掺外加剂混凝土", "掺20％粉煤灰混凝土", "掺25％粉煤灰混凝土", "掺30％粉煤灰混凝土", "碾压混凝土"
                Combo2.Visible = True
                Combo2.Items.Add("32.5")
                Combo2.Items.Add("42.5")
                Combo4.Visible = True
                Combo5.Visible = True
                Combo6.Visible = True
            Case "灌注桩混凝土"
                Combo2.Visible = True
                Combo2.Items.Add("42.5")
                Combo4.Visible = True
                Combo5.Visible = True
                Combo6.Visible = True
            Case "泵用纯混凝土"
                Combo2.Visible = True
                ' XTGZMS 3 and 4 offer the same grade as 2.
                If XTGZMS = 1 Then
                    Combo2.Items.Add("42.5")
                Else
                    Combo2.Items.Add("32.5")
                End If
                Combo4.Visible = True
                Combo5.Visible = True
                Combo6.Visible = True
            Case "泵用掺外加剂混凝土"
                Combo2.Visible = True
                Combo2.Items.Add("32.5")
                Combo4.Visible = True
                Combo5.Visible = True
                Combo6.Visible = True
            ' Mortars have no gradation, stone or sand, so Combo4 to Combo6 are hidden. zjhntsj
            ' also leaves out the 级配类别 condition for these categories, and save still copies
            ' Combo4's text, which is then whatever it last held.
            Case "砌筑砂浆", "接缝砂浆"
                Combo2.Visible = True
                Combo2.Items.Add("32.5")
                Combo4.Visible = False
                Combo5.Visible = False
                Combo6.Visible = False
            Case "水泥砂浆"
                Combo2.Visible = True
                Combo2.Items.Add("42.5")
                Combo4.Visible = False
                Combo5.Visible = False
                Combo6.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Fills the strength list (Combo3) and the gradation list (Combo4) from the category and
    ''' cement grade. For the concrete branches, XTGZMS 4 uses labels 2 lower than the other modes,
    ''' for example C8…C33 instead of C10…C35. A category/grade pair that matches no branch leaves
    ''' both lists empty. The 灌注桩, 碾压 and 泵用 branches ignore Combo2.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo2.SelectedIndexChanged, Combo2.SelectedValueChanged
        On Error Resume Next
        Combo3.Items.Clear()
        Combo4.Items.Clear()
        If (Combo1.Text = "纯混凝土" And Combo2.Text = "32.5") Or (Combo1.Text = "掺外加剂混凝土" And Combo2.Text = "32.5") Then
            Select Case XTGZMS
                Case 4
                    Combo3.Items.Add("C8")
                    Combo3.Items.Add("C13")
                    Combo3.Items.Add("C18")
                    Combo3.Items.Add("C23")
                    Combo3.Items.Add("C28")
                    Combo3.Items.Add("C33")
                Case Else
                    Combo3.Items.Add("C10")
                    Combo3.Items.Add("C15")
                    Combo3.Items.Add("C20")
                    Combo3.Items.Add("C25")
                    Combo3.Items.Add("C30")
                    Combo3.Items.Add("C35")
            End Select
            Combo4.Items.Add("一级配")
            Combo4.Items.Add("二级配")
            Combo4.Items.Add("三级配")
            Combo4.Items.Add("四级配")
        ElseIf Combo1.Text = "纯混凝土" And Combo2.Text = "52.5" Then
            Combo3.Items.Add("C50")
            Combo4.Items.Add("一级配")
            Combo4.Items.Add("二级配")
        ElseIf (Combo1.Text = "纯混凝土" And Combo2.Text = "42.5") Or (Combo1.Text = "掺外加剂混凝土") And Combo2.Text = "42.5" Then
            Select Case XTGZMS
                Case 4
                    Combo3.Items.Add("C18")
                    Combo3.Items.Add("C23")
                    Combo3.Items.Add("C28")
                    Combo3.Items.Add("C33")
                Case Else
                    Combo3.Items.Add("C20")
                    Combo3.Items.Add("C25")
                    Combo3.Items.Add("C30")
                    Combo3.Items.Add("C35")
                    Combo3.Items.Add("C40")
                    Combo3.Items.Add("C45")
            End Select
            Combo4.Items.Add("一级配")
            Combo4.Items.Add("二级配")
            Combo4.Items.Add("三级配")
            Combo4.Items.Add("四级配")
        ElseIf Combo1.Text = "灌注桩混凝土" Then
            Combo3.Items.Add("C20")
            Combo3.Items.Add("C25")
            Combo3.Items.Add("C30")
            Combo4.Items.Add("二级配")
        ElseIf Combo1.Text = "碾压混凝土" Then
            Combo3.Items.Add("C10")
            Combo3.Items.Add("C15")
            Combo3.Items.Add("C20")
            ' 默认级配 matches none of the gradation pairs in jsdj, so the row 3 code read from the
            ' database is kept for roller-compacted concrete.
            Combo4.Items.Add("默认级配")
        ElseIf Combo1.Text = "泵用纯混凝土" Or Combo1.Text = "泵用掺外加剂混凝土" Then
            Select Case XTGZMS
                Case 4
                    Combo3.Items.Add("C13")
                    Combo3.Items.Add("C18")
                Case Else
                    Combo3.Items.Add("C15")
                    Combo3.Items.Add("C20")
                    Combo3.Items.Add("C25")
                    Combo3.Items.Add("C30")
            End Select
            Combo4.Items.Add("一级配")
            Combo4.Items.Add("二级配")
        ElseIf (Combo1.Text = "掺20％粉煤灰混凝土" And Combo2.Text = "32.5") Or (Combo1.Text = "掺25％粉煤灰混凝土" And Combo2.Text = "32.5") Or (Combo1.Text = "掺30％粉煤灰混凝土" And Combo2.Text = "32.5") Then
            Select Case XTGZMS
                Case 4
                    Combo3.Items.Add("C8")
                    Combo3.Items.Add("C13")
                    Combo3.Items.Add("C18")
                Case Else
                    Combo3.Items.Add("C10")
                    Combo3.Items.Add("C15")
                    Combo3.Items.Add("C20")
            End Select
            Combo4.Items.Add("三级配")
            Combo4.Items.Add("四级配")
        ElseIf (Combo1.Text = "掺20％粉煤灰混凝土" And Combo2.Text = "42.5") Or (Combo1.Text = "掺25％粉煤灰混凝土" And Combo2.Text = "42.5") Or (Combo1.Text = "掺30％粉煤灰混凝土" And Combo2.Text = "42.5") Then
            Select Case XTGZMS
                Case 4
                    Combo3.Items.Add("C18")
                Case Else
                    Combo3.Items.Add("C20")
            End Select
            Combo4.Items.Add("三级配")
            Combo4.Items.Add("四级配")
        ElseIf Combo1.Text = "砌筑砂浆" And Combo2.Text = "32.5" Then
            Combo3.Items.Add("M5")
            Combo3.Items.Add("M7.5")
            Combo3.Items.Add("M10")
            Combo3.Items.Add("M12.5")
            Combo3.Items.Add("M15")
            Combo3.Items.Add("M20")
            Combo3.Items.Add("M25")
        ElseIf Combo1.Text = "水泥砂浆" And Combo2.Text = "42.5" Then
            Combo3.Items.Add("M5")
            Combo3.Items.Add("M7.5")
            Combo3.Items.Add("M10")
            Combo3.Items.Add("M12.5")
            Combo3.Items.Add("M15")
            Combo3.Items.Add("M20")
            Combo3.Items.Add("M25")
        ElseIf Combo1.Text = "接缝砂浆" And Combo2.Text = "32.5" Then
            Combo3.Items.Add("M10")
            Combo3.Items.Add("M15")
            Combo3.Items.Add("M20")
            Combo3.Items.Add("M25")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        zjhntsj()
    End Sub
    ''' <summary>
    ''' Reads the first 混凝土库 record matching the chosen category, grade, strength and, for concrete,
    ''' gradation. It fills Grid1 from that record's 工料机 list, takes its 水灰比 into TextBox3, and then
    ''' recomputes coefficients and prices.
    ''' </summary>
    Sub zjhntsj()
        On Error Resume Next
        Dim GL() As Object
        Dim cmd As New ADODB.Command
        ' ADODB binds unnamed parameters by position. They are appended in the order of the ?
        ' marks in strSQL, and the count must equal the number of marks.
        AddTextParameter(cmd, Combo1.Text)
        AddTextParameter(cmd, Combo2.Text)
        AddTextParameter(cmd, Combo3.Text)
        Select Case Combo1.Text
            ' The three mortar categories query without 级配类别, so only three parameters are added.
            ' Every other category appends Combo4 as the fourth.
            Case "砌筑砂浆", "接缝砂浆", "水泥砂浆"
                strSQL = "Select * from 混凝土库 WHERE 混凝土类别=? AND 水泥类别=? AND 强度类别=?"
            Case Else
                strSQL = "Select * from 混凝土库 WHERE 混凝土类别=? AND 水泥类别=? AND 强度类别=? AND 级配类别=?"
                AddTextParameter(cmd, Combo4.Text)
        End Select

        ' CNN and RST are shared objects, so any connection or recordset left open by other code
        ' is closed first. State 1 is ADO's open state.
        If CNN.State = 1 Then CNN.Close()
        ' The database file is DEStpath plus the project name in FXMQD.ComboBox1 plus ".xdh". The
        ' Jet password comes from mGetString_mSst.
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & FXMQD.ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        cmd.ActiveConnection = CNN
        cmd.CommandText = strSQL
        RST.Open(cmd)
        ' A recordset that is not open means the query failed. A record is present when EOF or BOF
        ' is false, and only the first one is used.
        If RST.State <> 1 Then
            MsgBox("混凝土库读取失败！", vbInformation)
        ElseIf RST.EOF = False Or RST.BOF = False Then
            GL = Split(RST.Fields("工料机").Value, ",")
            With Grid1
                ' Two rows means the header plus one blank row, so materials from any earlier
                ' query are discarded before refilling.
                .Rows = 2
                ' 工料机 holds code,quantity,coefficient triples separated by commas, as ZJHNT reads
                ' them. "A,0.3,1,B,0.5,1" fills rows 1 and 2. Each pass appends an empty row, so the
                ' grid ends with one blank row after the last material.
                For k = 0 To (GL.Length / 3 - 1)
                    .Cell(k + 1, 1).Text = GL(k * 3)
                    .Cell(k + 1, 3).Text = Val(GL(k * 3 + 1))
                    ' The stored coefficient, GL(k*3+2), is not read. Every row starts at 1, and
                    ' xstz may then overwrite rows 1–4.
                    .Cell(k + 1, 6).Text = 1
                    .AddItem("", True)
                Next
            End With
            ' 水泥砂浆 has neither a water-cement ratio nor coefficients, so its coefficients stay 1.
            ' For other categories, xstz already calls jsdj, so prices are computed twice.
            If Combo1.Text <> "水泥砂浆" Then
                TextBox3.Text = RST.Fields("水灰比").Value
                xstz()
            End If
            jsdj()
        Else
            MsgBox("请正确选择标准混凝土级配的各项数据", vbInformation)
        End If
        RST.Close()
        CNN.Close()
    End Sub
    Private Sub AddTextParameter(ByVal cmd As ADODB.Command, ByVal value As String)
        ' Each parameter is an unnamed Unicode text input of size 255, so only its position ties
        ' it to a ? mark.
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, value))
    End Sub
    Sub jsdj()
        ' Row 3 is treated as the coarse aggregate. Its code is chosen from the Combo4 gradation
        ' and the Combo5 stone type, with a separate table for each XTGZMS. A pair not listed, an
        ' empty gradation or another XTGZMS leaves row 3 as it is. Because this runs on every
        ' recompute, a code put into row 3 by hand is replaced again whenever the combos match a
        ' pair.
        On Error Resume Next
        '***************按级配重新定义材料编号*************
        Select Case XTGZMS
            Case 1
                If Combo4.Text = "一级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0404"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0405"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0407"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0408"
                ElseIf Combo4.Text = "一级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0409"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0410"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0412"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0413"
                End If
            Case 2
                ' Only in XTGZMS 2 does the code family depend on another form: cell (6,2) of
                ' FrmMAIN.RJCSGRID being "1" selects the B-prefixed codes, and any other value
                ' selects the C-prefixed ones.
                If FrmMAIN.RJCSGRID.Cell(6, 2).Text = "1" Then
                    If Combo4.Text = "一级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "B0417"
                    ElseIf Combo4.Text = "二级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "B0418"
                    ElseIf Combo4.Text = "三级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "B0419"
                    ElseIf Combo4.Text = "四级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "B0420"
                    ElseIf Combo4.Text = "一级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "B0409"
                    ElseIf Combo4.Text = "二级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "B0410"
                    ElseIf Combo4.Text = "三级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "B0411"
                    ElseIf Combo4.Text = "四级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "B0412"
                    End If
                Else
                    If Combo4.Text = "一级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "C0417"
                    ElseIf Combo4.Text = "二级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "C0418"
                    ElseIf Combo4.Text = "三级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "C0419"
                    ElseIf Combo4.Text = "四级配" And Combo5.Text = "碎石" Then
                        Grid1.Cell(3, 1).Text = "C0420"
                    ElseIf Combo4.Text = "一级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "C0409"
                    ElseIf Combo4.Text = "二级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "C0410"
                    ElseIf Combo4.Text = "三级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "C0411"
                    ElseIf Combo4.Text = "四级配" And Combo5.Text = "砾石" Then
                        Grid1.Cell(3, 1).Text = "C0412"
                    End If
                End If
            Case 3
                If Combo4.Text = "一级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0411"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0412"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0413"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0414"
                ElseIf Combo4.Text = "一级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0441"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0442"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0443"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0444"
                End If
            Case 4
                If Combo4.Text = "一级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0407"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0408"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0409"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "碎石" Then
                    Grid1.Cell(3, 1).Text = "C0410"
                ElseIf Combo4.Text = "一级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0417"
                ElseIf Combo4.Text = "二级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0418"
                ElseIf Combo4.Text = "三级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0419"
                ElseIf Combo4.Text = "四级配" And Combo5.Text = "砾石" Then
                    Grid1.Cell(3, 1).Text = "C0420"
                End If
        End Select
        ' a sums budget cost and b sums difference cost, over every row that has a code.
        Dim a As Double = 0, b As Double = 0
        With Grid1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text <> "" Then
                    ' Linear search of the material library by code, where the first match wins.
                    ' With no match, the name and price cells keep their previous text and still
                    ' count toward the totals.
                    For j = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(j, 1).Text = .Cell(i, 1).Text Then
                            ' The displayed name joins FCLK columns 2 and 3. The budget price is
                            ' taken from column 5 and the difference price from column 6.
                            .Cell(i, 2).Text = FCLK.GRID1.Cell(j, 2).Text & FCLK.GRID1.Cell(j, 3).Text
                            .Cell(i, 4).Text = FCLK.GRID1.Cell(j, 5).Text
                            .Cell(i, 5).Text = FCLK.GRID1.Cell(j, 6).Text
                            Exit For
                        End If
                    Next
                    ' Quantity times coefficient is rounded to 3 decimals before the price is
                    ' applied. Example: 0.2875 × 1.06 = 0.30475, which rounds to 0.305, and 0.305
                    ' × 300 adds 91.5 to a.
                    a = a + Math.Round(Grid1.Cell(i, 3).DoubleValue * Grid1.Cell(i, 6).DoubleValue, 3) * Grid1.Cell(i, 4).DoubleValue
                    b = b + Math.Round(Grid1.Cell(i, 3).DoubleValue * Grid1.Cell(i, 6).DoubleValue, 3) * Grid1.Cell(i, 5).DoubleValue
                Else
                    ' Blanking the other cells of a code-less row keeps stale names and prices
                    ' from showing after a code is deleted.
                    .Cell(i, 2).Text = ""
                    .Cell(i, 3).Text = ""
                    .Cell(i, 4).Text = ""
                    .Cell(i, 5).Text = ""
                    .Cell(i, 6).Text = ""
                End If
            Next
        End With
        ' save copies these two labels into the summary row and adds them for the total.
        Label7.Text = Math.Round(a, 2)
        Label8.Text = Math.Round(b, 2)
    End Sub

    Private Sub 选择水泥ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择水泥ToolStripMenuItem.Click
        On Error Resume Next
        ' Opening Panel2 shows Grid7. Double-clicking a row there then replaces the code in
        ' Grid1's active row.
        SplitContainer1.Panel2Collapsed = False
        With Grid7
            ' The picker is reset to one blank row, and k tracks the next row to fill. Each match
            ' appends a row, so the list always ends with one blank row.
            .Rows = 2
            k = 1
            For i = 1 To FCLK.GRID1.Rows - 1
                ' GRID_COL finds the 材料分类 column by its header, while name, unit and price are
                ' read at fixed columns.
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "水泥" Then
                    .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                    .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text & "" & FCLK.GRID1.Cell(i, 3).Text
                    .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 4).Text
                    ' The picker shows FCLK column 8 as the price, while jsdj totals with columns
                    ' 5 and 6.
                    .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 8).Text
                    k = k + 1
                    .AddItem("", True)
                End If
            Next
            .Cell(1, 1).SetFocus()
        End With
    End Sub

    Private Sub 选择粗骨料ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择粗骨料ToolStripMenuItem.Click
        On Error Resume Next
        Dim Text1 As String
        If Combo5.Text = "碎石" Then
            Text1 = "2"
        Else
            Text1 = "3"
        End If
        SplitContainer1.Panel2Collapsed = False
        With Grid7
            .Rows = 2
            k = 1
            For i = 1 To FCLK.GRID1.Rows - 1
                ' Every stone category is listed, whatever Combo5 says.
                Select Case FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text
                    Case "碎石", "卵石", "砾石", "石子"
                        .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                        .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text & "" & FCLK.GRID1.Cell(i, 3).Text
                        .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 4).Text
                        .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 8).Text
                        k = k + 1
                        .AddItem("", True)
                End Select
            Next
            .Cell(1, 1).SetFocus()
        End With
    End Sub

    Private Sub 选择细骨料ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择细骨料ToolStripMenuItem.Click
        On Error Resume Next
        SplitContainer1.Panel2Collapsed = False
        With Grid7
            .Rows = 2
            k = 1
            For i = 1 To FCLK.GRID1.Rows - 1
                ' Only rows whose category is exactly 砂 are listed.
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "砂" Then
                    .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                    .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text & "" & FCLK.GRID1.Cell(i, 3).Text
                    .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 4).Text
                    .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 8).Text
                    k = k + 1
                    .AddItem("", True)
                End If
            Next
            .Cell(1, 1).SetFocus()
        End With
    End Sub

    Private Sub 选择粉煤灰ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择粉煤灰ToolStripMenuItem.Click
        On Error Resume Next
        SplitContainer1.Panel2Collapsed = False
        With Grid7
            .Rows = 2
            k = 1
            For i = 1 To FCLK.GRID1.Rows - 1
                ' Same fill pattern as the cement picker, filtered on 粉煤灰.
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "粉煤灰" Then
                    .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                    .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text & "" & FCLK.GRID1.Cell(i, 3).Text
                    .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 4).Text
                    .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 8).Text
                    k = k + 1
                    .AddItem("", True)
                End If
            Next
            .Cell(1, 1).SetFocus()
        End With
    End Sub

    Private Sub 选择外加剂ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择外加剂ToolStripMenuItem.Click
        On Error Resume Next
        SplitContainer1.Panel2Collapsed = False
        With Grid7
            .Rows = 2
            k = 1
            For i = 1 To FCLK.GRID1.Rows - 1
                ' Same fill pattern, filtered on 外加剂.
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "外加剂" Then
                    .Cell(k, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                    .Cell(k, 1).Text = FCLK.GRID1.Cell(i, 2).Text & "" & FCLK.GRID1.Cell(i, 3).Text
                    .Cell(k, 2).Text = FCLK.GRID1.Cell(i, 4).Text
                    .Cell(k, 3).Text = FCLK.GRID1.Cell(i, 8).Text
                    k = k + 1
                    .AddItem("", True)
                End If
            Next
            .Cell(1, 1).SetFocus()
        End With
    End Sub

    Private Sub Grid7_DoubleClick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid7.DoubleClick
        On Error Resume Next
        ' Row 0 is the header, so a row must be active in Grid1 before a code is copied in. jsdj
        ' then fills in the name and prices for the new code.
        If Grid1.ActiveCell.Row > 0 Then
            Grid1.Cell(Grid1.ActiveCell.Row, 1).Text = Grid7.Cell(Grid7.ActiveCell.Row, 0).Text
            SplitContainer1.Panel2Collapsed = True
            jsdj()
        Else
            MsgBox("请选择要替换的行", vbInformation)
        End If
    End Sub
    Private Sub Grid1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim stz1() As String
        With Grid1
            ' Only a click in the name column that holds a drop-down item containing "→" changes
            ' the code. Example: "X     →(300元)   →C0404" splits into three pieces, and piece 2,
            ' "C0404", goes to column 1.
            If .ActiveCell.Col = 2 Then
                If InStr(1, .Cell(.ActiveCell.Row, 2).Text, "→") <> 0 Then
                    stz1 = Split(.Cell(.ActiveCell.Row, 2).Text, "→")
                    .Cell(.ActiveCell.Row, 1).Text = stz1(2)
                End If
            End If
        End With
        ' Prices are recomputed on every click, even when no code changed.
        jsdj()
    End Sub

    Private Sub Grid1_LeaveCell(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles Grid1.LeaveCell
        On Error Resume Next
        With Grid1
            ' Keeps exactly one blank row at the end. A row is added when the last row has a code,
            ' and one row is dropped when the last two rows are both blank. For example, with rows
            ' 1–5 where 4 and 5 are blank, Rows goes from 6 to 5. Only one row is dropped per
            ' call.
            If .Cell(.Rows - 1, 1).Text <> "" Then .AddItem("", True)
            If .Cell(.Rows - 1, 1).Text = "" And .Cell(.Rows - 2, 1).Text = "" Then
                .Rows -= 1
            End If
            jsdj()
        End With
    End Sub

    Private Sub Combo5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo5.TextChanged, Combo6.TextChanged
        ' The same handler serves both the stone and the sand combo. 水泥砂浆 is skipped so its
        ' coefficients stay at 1.
        If Combo1.Text <> "水泥砂浆" Then
            xstz()
        End If
    End Sub
    ''' <summary>
    ''' Sets the coefficients of rows 1–4 only, which assumes the record lists its main ingredients
    ''' first. A stone/sand pair that matches no branch leaves the coefficients unchanged. For
    ''' example, XTGZMS 2 with 碎石 and 中砂 gives 1.18, 1.08, 1.04 and 1.07.
    ''' </summary>
    Sub xstz()
        On Error Resume Next
        With Grid1
            Select Case XTGZMS
                Case 1
                    If Combo5.Text = "碎石" And Combo6.Text = "粗砂" Then
                        .Cell(1, 6).Text = 1.06
                        .Cell(2, 6).Text = 1.06
                        .Cell(3, 6).Text = 0.98
                        .Cell(4, 6).Text = 1.06
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "中细砂" Then
                        .Cell(1, 6).Text = 1.04
                        .Cell(2, 6).Text = 0.98
                        .Cell(3, 6).Text = 0.98
                        .Cell(4, 6).Text = 1.04
                    ElseIf Combo5.Text = "碎石" And Combo6.Text = "中细砂" Then
                        .Cell(1, 6).Text = 1.1
                        .Cell(2, 6).Text = 1.04
                        .Cell(3, 6).Text = 0.96
                        .Cell(4, 6).Text = 1.1
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "粗砂" Then
                        .Cell(1, 6).Text = 1
                        .Cell(2, 6).Text = 1
                        .Cell(3, 6).Text = 1
                        .Cell(4, 6).Text = 1
                    End If
                Case 2, 3, 4
                    If Combo5.Text = "碎石" And Combo6.Text = "粗砂" Then
                        .Cell(1, 6).Text = 1.1
                        .Cell(2, 6).Text = 1.1
                        .Cell(3, 6).Text = 1.06
                        .Cell(4, 6).Text = 1
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "粗砂" Then
                        .Cell(1, 6).Text = 1
                        .Cell(2, 6).Text = 1
                        .Cell(3, 6).Text = 1
                        .Cell(4, 6).Text = 1
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "中砂" Then
                        .Cell(1, 6).Text = 1.07
                        .Cell(2, 6).Text = 0.98
                        .Cell(3, 6).Text = 0.98
                        .Cell(4, 6).Text = 1.07
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "细砂" Then
                        .Cell(1, 6).Text = 1.1
                        .Cell(2, 6).Text = 0.96
                        .Cell(3, 6).Text = 0.97
                        .Cell(4, 6).Text = 1.1
                    ElseIf Combo5.Text = "砾石" And Combo6.Text = "特细砂" Then
                        .Cell(1, 6).Text = 1.16
                        .Cell(2, 6).Text = 0.9
                        .Cell(3, 6).Text = 0.95
                        .Cell(4, 6).Text = 1.16
                    ElseIf Combo5.Text = "碎石" And Combo6.Text = "中砂" Then
                        .Cell(1, 6).Text = 1.18
                        .Cell(2, 6).Text = 1.08
                        .Cell(3, 6).Text = 1.04
                        .Cell(4, 6).Text = 1.07
                    ElseIf Combo5.Text = "碎石" And Combo6.Text = "细砂" Then
                        .Cell(1, 6).Text = 1.21
                        .Cell(2, 6).Text = 1.08
                        .Cell(3, 6).Text = 1.03
                        .Cell(4, 6).Text = 1.1
                    ElseIf Combo5.Text = "碎石" And Combo6.Text = "特细砂" Then
                        .Cell(1, 6).Text = 1.28
                        .Cell(2, 6).Text = 0.99
                        .Cell(3, 6).Text = 1.01
                        .Cell(4, 6).Text = 1.16
                    End If
            End Select
        End With
        ' The totals are recomputed so that Label7 and Label8 reflect the new coefficients.
        jsdj()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        save()
    End Sub
    ''' <summary>
    ''' Writes the mix as one summary row of FHNTK.BG_HNT: a new H number, the four choices, the
    ''' water-cement ratio, the unit, both costs with their sum, and the material list. It then
    ''' closes this form.
    ''' </summary>
    Sub save()
        On Error Resume Next
        Dim tp As Double = 0, Sv1 As String, B As Short
        With FHNTK.BG_HNT
            .AutoRedraw = False
            .Refresh()
            Select Case qdlx
                Case 1
                    ' For a new entry, a blank last row is ensured and then used as the target.
                    ' For an edit, the active row is overwritten.
                    If .Cell(.Rows - 1, 1).Text <> "" Then
                        .AddItem("", True)
                    End If
                    B = .Rows - 1
                Case 2
                    B = .ActiveCell.Row
            End Select
            ' The new number is the largest numeric part of the "H" codes plus 1. For H3, H7 and
            ' H12, tp is 12 and the row gets "H13". Text that is not numeric counts as 0. In edit
            ' mode the row's own old number is counted too, so it is renumbered.
            For i = 1 To (.Rows - 1)
                If Val(Replace(.Cell(i, 1).Text, "H", "")) > tp Then
                    tp = Val(Replace(.Cell(i, 1).Text, "H", ""))
                End If
            Next i
            .Cell(B, 1).Text = "H" & tp + 1
            .Cell(B, 3).Text = Combo1.Text
            .Cell(B, 4).Text = Combo3.Text
            .Cell(B, 5).Text = Combo2.Text
            .Cell(B, 6).Text = Combo4.Text
            .Cell(B, 7).Text = TextBox3.Text
            .Cell(B, 8).Text = "m3"
            .Cell(B, 9).Text = Label7.Text
            .Cell(B, 10).Text = Label8.Text
            ' Val turns the label texts back into numbers, so column 11 is budget plus difference
            ' cost.
            .Cell(B, 11).Text = Val(Label7.Text) + Val(Label8.Text)
            Sv1 = ""
            For x = 1 To Grid1.Rows - 1
                If Len(Grid1.Cell(x, 1).Text) = 0 Then Continue For
                ' Saved as code,quantity,coefficient triples, as read from 混凝土库. Rows without a
                ' code are skipped, as jsdj skips them in the totals.
                Sv1 = Sv1 & "," & Grid1.Cell(x, 1).Text & "," & Grid1.Cell(x, 3).Text & "," & Grid1.Cell(x, 6).Text
            Next x
            ' Every triple was written with a leading comma, so the first character is dropped.
            .Cell(B, 12).Text = Strings.Right(Sv1, Len(Sv1) - 1)
            .AutoRedraw = True
            .Refresh()
            ' Rows with no strength text in column 4 are removed, walking backwards so that
            ' removing one does not shift rows not yet checked. A row just saved with an empty
            ' Combo3 is removed too.
            For i = (.Rows - 1) To 1 Step -1
                If .Cell(i, 4).Text = "" Then .RemoveItem(i)
            Next
        End With
        ' Close already triggers the Dispose in FormClosed.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error Resume Next
        ' Shows or hides the Grid7 picker panel.
        If SplitContainer1.Panel2Collapsed = True Then
            SplitContainer1.Panel2Collapsed = False
        Else
            SplitContainer1.Panel2Collapsed = True
        End If
    End Sub

    Private Sub 材料单价修改ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 材料单价修改ToolStripMenuItem.Click
        On Error Resume Next
        ' Passes the active row's code to F_CLJGXG, runs its chaxun, and shows it modally. Grid1
        ' is not recomputed afterwards, so changed prices show only after the next jsdj call.
        F_CLJGXG.Grid1.Cell(1, 1).Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
        F_CLJGXG.chaxun()
        F_CLJGXG.ShowDialog()
    End Sub

    Private Sub 插入行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 插入行ToolStripMenuItem.Click
        On Error Resume Next
        ' Rows inserted here have no code, so jsdj skips them until one is entered.
        Grid1.Selection.InsertRows()
    End Sub

    Private Sub 删除行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除行ToolStripMenuItem.Click
        ' Deleting a row does not recompute. The totals update on the next click or cell change.
        Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub qjzbj(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        On Error Resume Next
        With Sender
            ' Each key release passes the active cell's text through ToDBC. Sender is used
            ' late-bound through With.
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        On Error Resume Next
        ' Opens the help page in Internet Explorer, trying the C: install path first. If Shell
        ' returns 0, it tries the same path on D:.
        Dim path As String = "http://www.help-site.example/help/CAIDAN/JG/XZHNT.htm"

        Dim TaskID As Object
        TaskID = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & path, AppWinStyle.NormalFocus)
        If TaskID = 0 Then TaskID = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & path, AppWinStyle.NormalFocus)
    End Sub
End Class

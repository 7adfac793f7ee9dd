' Loads one quota record and its resource prices into this form from a password-protected Jet
' library file chosen by ComboBox1. dejznc and jzbz share the connection CNN and recordset RST,
' and each opens and closes them itself. jzxs fills and shows the DEXSSZ coefficient dialog from
' the three text cells of Grid3. jsdj is the pricing entry point: it calls cljdj to fill Grid1
' prices from cached strings, may let the user enter missing material prices and reprice, then
' runs deggjs and a quantity routine picked by XTGZMS. Every method uses On Error Resume Next, so
' a failing line is skipped and the next one runs.
Imports ADODB
Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    Public Sub dejznc()
        On Error Resume Next
        Dim strSQL$
        ' Quotes are doubled so a code containing an apostrophe stays inside the SQL string
        ' literal.
        strSQL = "select * from  定额库 where 电算号='" & Replace(TextBox1.Text, "'", "''") & "'"

        ' Closing first lets the shared connection be reopened on the library named by ComboBox1
        ' plus ".xdh"; opening an already open ADO connection raises an error.
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)

        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)
        ' An empty recordset has both EOF and BOF true, so this branch is skipped only when no row
        ' has the code.
        If Not RST.EOF Or Not RST.BOF Then
            TextBox2.Text = RST!名称.Value
            TextBox4.Text = IIf(IsDBNull(RST!工作内容.Value), "", RST!工作内容.Value)
            TextBox5.Text = IIf(IsDBNull(RST!适用范围.Value), "", RST!适用范围.Value)
            '定额单位（万）
            If DEXS = 1 Then
                ' The unit text shows the multiplier when DEXS is not 1, e.g. code 1-1 with DEXS 2
                ' gives "1-1×2".
                TextBox3.Text = TextBox1.Text
            Else
                TextBox3.Text = TextBox1.Text & "×" & DEXS
            End If
            Grid2.Cell(12, 3).Text = RST!单位.Value

            ' Mode 1 prefixes the first two characters of the GCDJ parameter to the fee category,
            ' e.g. "XY" and category "3" give "XY3"; modes 2 and 3 use the category alone, other
            ' modes leave the box unchanged.
            If XTGZMS = 1 Then
                ComboBox4.Text = Strings.Left(GetPValuebyCode("GCDJ"), 2) & IIf(IsDBNull(RST!取费类别.Value), "", RST!取费类别.Value)
            ElseIf XTGZMS = 2 Or XTGZMS = 3 Then
                ComboBox4.Text = IIf(IsDBNull(RST!取费类别.Value), "", RST!取费类别.Value)
            End If

            '规定值
            Select Case XTGZMS
                ' Modes 1, 3 and 4 put the divisor in row 12 through Val, so null or non-numeric
                ' text becomes 0; modes 2 and 5 put the raw value in row 11.
                Case 1, 3, 4
                    Grid2.Cell(7, 4).Text = GetPValuebyCode("GCSJ") ''子目编制时已计算过
                    TextBox7.Text = GetPValuebyCode("JDXS")


                    '费率值已在定额查询中处理
                    Grid2.Cell(12, 5).Text = Val(RST!除数.Value)

                Case 2, 5

                    Grid2.Cell(7, 4).Text = GetPValuebyCode("GCSJ") ''子目编制时已计算过
                    TextBox7.Text = GetPValuebyCode("JDXS")
                    Grid2.Cell(11, 5).Text = RST!除数.Value
            End Select


            Grid1.Refresh()
            ' The suffix marks the code as adjusted, so calling dejznc again would search for the
            ' suffixed code.
            TextBox1.Text = TextBox1.Text & "调"
        Else
            MsgBox("对不起，该定额号不存在", vbInformation + vbOKOnly)
        End If
        RST.Close()
        CNN.Close()

    End Sub
    ''' <summary>
    ''' Shows the note of the chapter named in TextBox13, reopening CNN and RST and closing both
    ''' afterwards.
    ''' </summary>
    Private Sub jzbz()
        On Error Resume Next
        Dim timj$, TIMJ1$()
        If TextBox13.Text <> "" Then
            timj = TextBox13.Text
            ' Only the text before the first 、 is used as the chapter key.
            TIMJ1 = timj.Split("、")
            strSQL = "select 备注 from 章节说明 where 章节='" & Replace(TIMJ1(0), "'", "''") & "'"
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)

            If RST.State = 1 Then RST.Close()
            RST.Open(strSQL, CNN)
            ' A missing row and a null remark both give the same "no note" text.
            If RST.EOF Then
                RichTextBox1.Text = "该节没有说明"
            Else
                RichTextBox1.Text = IIf(IsDBNull(RST!备注.Value), "该节没有说明", RST!备注.Value)
            End If
            RST.Close()
            CNN.Close()
        End If
    End Sub
    '计算定额系数
    Public Sub jzxs()
        On Error Resume Next
        Dim tempj As Short, timjf$(), temps$, tempz$, JGF$, JGSLT$(), B$
        Dim SHOW As Boolean = False

        ' Cells (1,1) and (2,1) hold fields split by │ in groups of three; each group adds one row
        ' ordered second field, blank, third field, first field.
        If Grid3.Cell(1, 1).Text <> "" Then
            SHOW = True
            With DEXSSZ.Grid1
                tempj = 0
                timjf = Grid3.Cell(1, 1).Text.Split("│")
                For i = 0 To (timjf.Length - 1) / 3
                    .AddItem(timjf(i * 3 + 1) & vbTab & vbTab & timjf(i * 3 + 2) & vbTab & timjf(i * 3))
                    tempj = tempj + 23
                Next
            End With
            ' Each row adds 23 to the box height plus 25 for the frame, e.g. two rows give 71; an
            ' empty cell collapses the box to height 0.
            DEXSSZ.GroupBox1.Height = tempj + 25
            DEXSSZ.GroupBox1.Visible = True
        Else
            DEXSSZ.GroupBox1.Height = 0
            DEXSSZ.GroupBox1.Visible = False
        End If

        If Grid3.Cell(2, 1).Text <> "" Then
            SHOW = True
            With DEXSSZ.Grid2
                tempj = 0
                timjf = Grid3.Cell(2, 1).Text.Split("│")
                For i = 0 To (timjf.Length - 1) / 3
                    .AddItem(timjf(i * 3 + 1) & vbTab & vbTab & timjf(i * 3 + 2) & vbTab & timjf(i * 3))
                    tempj = tempj + 23
                Next
            End With
            DEXSSZ.GroupBox2.Height = tempj + 25
            DEXSSZ.GroupBox2.Visible = True
        Else
            DEXSSZ.GroupBox2.Height = 0
            DEXSSZ.GroupBox2.Visible = False
        End If

        If Grid3.Cell(3, 1).Text <> "" Then
            SHOW = True
            With DEXSSZ.Grid3
                tempj = 0
                ' Cell (3,1) holds comma-separated resource codes, each priced from the material
                ' or machinery cache.
                timjf = Grid3.Cell(3, 1).Text.Split(",")
                For i = 0 To timjf.Length - 1
                    B = timjf(i)
                    ' Classes 10, 20–27 and 50 are looked up with CGCLCX, and 30–33 and 39 with
                    ' CGJXCX; any other class gets two empty price fields.
                    Select Case DM.gljfl(B)
                        Case 10, 20, 21, 22, 23, 24, 25, 26, 27, 50
                            JGF = CGCLCX(B)
                            If JGF Is Nothing Then
                                ZJCL(B, ComboBox1.Text, 0)
                            End If
                            ' The cache is queried again so that an entry just added by ZJCL is
                            ' used.
                            JGSLT = CGCLCX(B).Split("┆")
                        Case 30, 31, 32, 33, 39
                            JGF = CGJXCX(B)
                            If JGF Is Nothing Then
                                ' A blank row is appended to FJXK.GRID1 only when its last row is
                                ' already filled, before ZJJX adds the machine.
                                If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text <> "" Then FJXK.GRID1.AddItem("")
                                ZJJX(Trim(B), ComboBox1.Text)
                            End If
                            JGSLT = CGJXCX(B).Split("┆")
                        Case Else
                            JGSLT = New String() {"", ""}
                    End Select

                    ' Only the first Grid1 row with this code adds a line, marked "1" when its
                    ' column 6 is above zero; a code with no row adds nothing.
                    For j = 1 To Grid1.Rows - 1
                        If Grid1.Cell(j, 1).Text = timjf(i) Then
                            If Grid1.Cell(j, 6).DoubleValue > 0 Then
                                .AddItem("1" & vbTab & vbTab & timjf(i) & vbTab & JGSLT(0) & JGSLT(1))
                            Else
                                .AddItem(vbTab & vbTab & timjf(i) & vbTab & JGSLT(0) & JGSLT(1))
                            End If
                            Exit For
                        End If
                    Next
                    ' The height grows for every code, even one without a matching Grid1 row.
                    tempj = tempj + 23
                Next
            End With
            DEXSSZ.GroupBox3.Height = tempj + 25
            DEXSSZ.GroupBox3.Visible = True
        Else
            DEXSSZ.GroupBox3.Height = 0
            DEXSSZ.GroupBox3.Visible = False
        End If

        ' The dialog is shown modally only when at least one of the three cells had text.
        If SHOW = True Then
            DEXSSZ.ShowDialog()
        End If


    End Sub
    Public Sub jsdj()
        On Error Resume Next
        Dim ZCLT(), ZDDJHS() As String
        Dim CLDJXGB As String = ""
        ' Nothing is repriced while no quota code is entered.
        If TextBox1.Text <> "" Then
            ' For the supplementary library, TextBox13 supplies the library name instead of
            ' ComboBox1.
            If ComboBox1.Text = "补充定额" Then
                cljdj(TextBox13.Text)
            Else
                cljdj(ComboBox1.Text)
            End If
            If FrmMAIN.CheckBox6.Checked Then
                Dim clmc As String
                With Grid1
                    For i = 1 To .Rows - 1
                        clmc = .Cell(i, 1).Text
                        Select Case DM.gljfl(clmc)
                            Case 10, 20, 21, 22, 23, 24, 25, 26, 27, 50
                                ' Material rows whose column 4 price is zero are gathered as a
                                ' comma-led list, e.g. ",A,B".
                                If .Cell(i, 4).DoubleValue = 0 Then
                                    CLDJXGB = CLDJXGB & "," & .Cell(i, 1).Text
                                End If
                        End Select
                    Next
                End With

                ' VB compares Nothing equal to an empty string, so this runs only when a code was
                ' gathered; splitting ",A,B" gives {"", "A", "B"}, hence the loop starting at 1.
                If CLDJXGB <> Nothing Then
                    CLLDJXG.Grid1.Rows = 1
                    ZDDJHS = CLDJXGB.Split(",")
                    For i = 1 To ZDDJHS.Length - 1
                        CLLDJXG.Grid1.AddItem(ZDDJHS(i))
                    Next
                    CLLDJXG.cx()
                    CLLDJXG.ShowDialog()
                    ' Pricing runs again so prices entered in the dialog reach Grid1.
                    If ComboBox1.Text = "补充定额" Then
                        cljdj(TextBox13.Text)
                    Else
                        cljdj(ComboBox1.Text)
                    End If
                End If
            End If
            deggjs()
            ' Modes 1 and 3, 2 and 5, and 4 each use their own quantity routine; any other mode
            ' runs none.
            Select Case XTGZMS
                Case 1, 3
                    jszjsl()
                Case 2, 5
                    bbsljs()
                Case 4
                    jssxsl()
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Fills price columns 2, 3, 4 and 8 of each Grid1 row from the ┆-separated cache entry for its
    ''' code, adding missing entries from library a.
    ''' </summary>
    Public Sub cljdj(ByVal a$)
        On Error Resume Next
        Dim temps$, tempz$, ZCLT$()
        With Grid1
            ' Redraw stays off during the loop and is restored at the end, also on the concrete
            ' early exit.
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                tempz = .Cell(i, 1).Text
                Select Case DM.gljfl(tempz)
                    Case 10, 20, 21, 22, 23, 24, 25, 26, 27, 50
                        temps = CGCLCX(tempz)
                        ' A missing material is added and queried again; if it is still missing
                        ' the row keeps its old values.
                        If temps Is Nothing Then ZJCL(tempz, a, 0)
                        temps = CGCLCX(tempz)
                        If temps Is Nothing Then Continue For
                        ZCLT = temps.Split("┆")
                        .Cell(i, 2).Text = ZCLT(0) & ZCLT(1)
                        .Cell(i, 3).Text = ZCLT(2)

                        .Cell(i, 4).Text = ZCLT(3)
                        .Cell(i, 8).Text = ZCLT(4) '现价
                    Case 30, 31, 32, 33, 39
                        temps = CGJXCX(tempz)
                        If temps Is Nothing Then
                            If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text <> "" Then FJXK.GRID1.AddItem("")

                            '39 机械税
                            If DM.gljfl(tempz) = 39 Then
                                ZJJXZJF(Trim(tempz), a)
                            Else
                                ZJJX(Trim(tempz), a)
                            End If
                        End If

                        ZCLT = CGJXCX(tempz).Split("┆")
                        .Cell(i, 2).Text = ZCLT(0) & ZCLT(1)
                        .Cell(i, 3).Text = ZCLT(2)

                        .Cell(i, 4).Text = ZCLT(3)
                        ' Field 7 is the unadjusted part of the current price and is kept in the
                        ' tag, e.g. field 4 "120" and field 7 "20" show 100.
                        .Cell(i, 8).Text = Val(ZCLT(4)) - Val(ZCLT(7)) '现价
                        .Cell(i, 8).Tag = ZCLT(7) '现价中未调差价
                    Case 40
                        temps = CGHNTCX(tempz)
                        If temps Is Nothing Then
                            ' A missing class 40 concrete opens the concrete editor with the code,
                            ' then leaves cljdj, so later rows are not repriced.
                            MsgBox("没有电算号为" & tempz & "的混凝土，请去混凝土库新建一个电算号为" & tempz & "的混凝土数据")
                            F_HNTZJ.TextBox2.Text = tempz
                            F_HNTZJ.qdlx = 1
                            F_HNTZJ.ShowDialog()
                            .AutoRedraw = True
                            .Refresh()
                            Exit Sub
                        End If
                        ZCLT = CGHNTCX(tempz).Split("┆")
                        .Cell(i, 2).Text = ZCLT(0) & ZCLT(1)
                        .Cell(i, 3).Text = ZCLT(2)
                        .Cell(i, 4).Text = ZCLT(3)
                        .Cell(i, 8).Text = ZCLT(4)

                    Case 41 '混凝土批量搅拌费也是用混凝土，只是混凝土的类别不同
                        temps = CGHNTCX(tempz)
                        If temps Is Nothing Then
                            ' Class 41 concrete is added from library a without asking the user.
                            ZJHNT(tempz, a)
                        End If
                        ZCLT = CGHNTCX(tempz).Split("┆")
                        .Cell(i, 2).Text = ZCLT(0) & ZCLT(1)
                        .Cell(i, 3).Text = ZCLT(2)
                        .Cell(i, 4).Text = ZCLT(3)
                        .Cell(i, 8).Text = ZCLT(4)
                End Select
            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

End Class

' Recalculates price columns in several library grids from other grids on the form, writing
' results back as cell text. Material rows marked 引用 take their price from FJCDJ.GridM, and rows
' marked 引用基数 sum values from FXMQD.GridM. The concrete and machine routines look up codes in
' column 1 of FCLK.GRID1 and multiply its columns 5 and 6 by quantities, so they see whatever that
' grid holds when they are called. Jsjx can also fill machine codes from an Access database
' through ADODB, and Checkfl validates fee names on FXMQD.GridM, reporting failure through sfzd.
Imports ADODB
Imports FlexCell
Partial Public Class CXJS
#Region "更新价差单价"

    ''' <summary>
    ''' Matches each 引用 row's saved reference against the Tag of column 2 in FJCDJ.GridM and copies
    ''' column 15 into 含税价; only the first matching row is used. Column 7 gets FJCDJ_limitPrice only
    ''' when CheckBox10 is checked and the matched item is not 自采材料, otherwise it is blanked.
    ''' </summary>
    Public Sub Gxjcdj()
        ' Any failing statement is skipped and the loop carries on with the next one.
        On Error Resume Next
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("引用单价数据保存")).Text <> "" And .Cell(i, GRID_COL("引用类别")).Text = "引用" Then
                    For j = 1 To FJCDJ.GridM.Rows - 1
                        If FJCDJ.GridM.Cell(j, 2).Tag = .Cell(i, GRID_COL("引用单价数据保存")).Text Then
                            .Cell(i, GRID_COL("含税价")).Text = FJCDJ.GridM.Cell(j, 15).Text
                            If FrmMAIN.CheckBox10.Checked Then
                                If FJCDJ.GridM.Cell(j, 2).Text <> "自采材料" Then
                                    .Cell(i, 7).Text = FJCDJ_limitPrice(j)
                                Else
                                    .Cell(i, 7).Text = ""
                                End If
                            Else
                                .Cell(i, 7).Text = ""
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next
        End With
    End Sub

#Region "快捷键-更新主材设备材料库中的材料价格"
    ''' <summary>
    ''' The saved reference is expected as "prefix-code1-code2...,flag"; the part before the first
    ''' "-" is skipped and scanning stops at the first empty code. For example "X-A-B,1", with A at
    ''' 10 and 2 in columns 17/18 and B at 5 and 1, gives 18; any other flag sums column 17 only,
    ''' giving 15.
    ''' </summary>
    Public Sub gxclkjs()
        On Error Resume Next
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("引用单价数据保存")).Text <> "" And .Cell(i, GRID_COL("引用类别")).Text = "引用基数" Then
                    Dim ZBGrid As Grid = FXMQD.GridM
                    ' Declared inside the row loop but explicitly set to 0, so each row starts a
                    ' fresh sum.
                    Dim RLjj As Double = 0
                    Dim vttext() = Split(FCLK.GRID1.Cell(i, GRID_COL("引用单价数据保存")).Text, ",")
                    Dim vtext() = Split(vttext(0), "-")
                    Dim count As Short
                    If vttext(1) = "1" Then
                        For count = 1 To vtext.Length - 1
                            If vtext(count) = "" Then Exit For
                            For l = 1 To ZBGrid.Rows - 1
                                If ZBGrid.Cell(l, 2).Tag = vtext(count) Then
                                    RLjj += ZBGrid.Cell(l, 17).DoubleValue + ZBGrid.Cell(l, 18).DoubleValue
                                    Exit For
                                End If
                            Next
                        Next
                        .Cell(i, 8).Text = RLjj   '预算价
                    Else
                        For count = 1 To vtext.Length - 1
                            If vtext(count) = "" Then Exit For
                            For l = 1 To ZBGrid.Rows - 1
                                If ZBGrid.Cell(l, 2).Tag = vtext(count) Then
                                    RLjj += ZBGrid.Cell(l, 17).DoubleValue
                                    Exit For
                                End If
                            Next
                        Next
                        .Cell(i, 8).Text = RLjj   '预算价
                    End If
                End If
            Next
        End With
    End Sub

#End Region

#End Region


#Region "计算混凝土库"
    ''' <summary>
    ''' Column 12 holds flat triples "code,qty1,qty2". Each triple adds round2(price ×
    ''' round3(qty1×qty2)) using FCLK.GRID1 columns 5 and 6. For example, "C1,2,0.5" with column 5
    ''' at 3.2 adds 3.20 to column 9. An unknown code contributes 0.
    ''' </summary>
    Public Sub Jshnt()
        On Error Resume Next
        Dim vdlh As String
        Dim LJCLJF, HNTCBDJS, HNTJFDJS As Double
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 12).Text <> "" Then
                    Dim mt As Double
                    LJCLJF = 0
                    mt = 0
                    Dim sk() = Split(.Cell(i, 12).Text, ",")
                    ' The triple count comes from the array length divided by 3.
                    For j = 0 To sk.Length / 3 - 1
                        vdlh = sk(j * 3)
                        HNTJFDJS = 0 : HNTCBDJS = 0
                        For k = 1 To FCLK.GRID1.Rows - 1
                            If FCLK.GRID1.Cell(k, 1).Text = vdlh Then
                                HNTJFDJS = FCLK.GRID1.Cell(k, 5).DoubleValue
                                HNTCBDJS = FCLK.GRID1.Cell(k, 6).DoubleValue
                                Exit For
                            End If
                        Next
                        LJCLJF += FormatNumber(HNTJFDJS * FormatNumber(Val(sk(j * 3 + 1)) * Val(sk(j * 3 + 2)), 3), 2, TriState.True)
                        mt += FormatNumber(HNTCBDJS * FormatNumber(Val(sk(j * 3 + 1)) * Val(sk(j * 3 + 2)), 3), 2, TriState.True)
                    Next
                    .Cell(i, 9).Text = LJCLJF
                    ' Column 11 is the row total: column 9 plus column 10.
                    .Cell(i, 11).Text = Val(LJCLJF) + Val(mt)
                    .Cell(i, 10).Text = mt
                ElseIf Left(.Cell(i, 1).Text, 1) = "H" Then
                    ' Rows with no mix data are only reported when their code starts with "H";
                    ' other empty rows are left unchanged.
                    MsgBox("混凝土库中的第" & i & "行混凝土数据没有级配，请检查重新套取。或者联系400-000-0000电话处理！")
                End If
            Next
            ' The second pass runs after every row total exists, so a row naming another code in
            ' column 14 can copy that row's column 11 into column 9. With several matches the last
            ' one wins, because the inner loop does not stop, and column 10 becomes the remainder
            ' of the row's own total.
            For i = 1 To .Rows - 1
                If .Cell(i, 14).Text <> "" Then
                    For j = 1 To .Rows - 1
                        If .Cell(j, 1).Text = .Cell(i, 14).Text Then
                            .Cell(i, 9).Text = .Cell(j, 11).Text
                        End If
                    Next
                    .Cell(i, 10).Text = .Cell(i, 11).DoubleValue - .Cell(i, 9).DoubleValue
                End If
            Next
        End With
    End Sub

#End Region

#Region "计算机械"
    ''' <summary>
    ''' Column 11 feeds the fee in column 9, and column 12 holds "code,qty" pairs priced from
    ''' FCLK.GRID1. Results go to column 10 (column 5 sum), column 6 (column 6 sum), column 5
    ''' (column 10 plus column 9) and column 8 (everything).
    ''' </summary>
    Public Sub Jsjx()
        On Error Resume Next
        Dim YLFY, jxfy, vjxdm As Double
        Dim HBF As Double = 0
        Dim vdj As Double
        Dim vjj, vdm As String
        Dim vjjs() As String
        Dim jxzffy As Double
        Dim jjs() As String
        Dim jxzffyjj As Double
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 11).Text <> "" Or .Cell(i, 12).Text <> "" Then
                    ' YLFY is reset only for rows that have data; if ComboBox2 matches neither
                    ' case it stays 0, and so does column 9.
                    YLFY = 0
                    If .Cell(i, 11).Text <> "" Then
                        vjjs = .Cell(i, 11).Text.Split(","c)
                        Select Case FrmMAIN.ComboBox2.Text
                            Case "营业税"
                                For Each vjj In vjjs
                                    YLFY += Val(vjj)
                                Next
                            Case "增值税"
                                If .Cell(i, 11).Text.Contains(",") Then
                                    Select Case XTGZMS
                                        Case 1
                                            ' Under 增值税 the comma-separated parts are divided per
                                            ' XTGZMS mode. For example, mode 2 with "115,110,5"
                                            ' gives 100 + 100 + 5 = 205.
                                            YLFY = Val(vjjs(0)) / 1.1 + Val(vjjs(1)) / 1.1 + Val(vjjs(2)) / 1.1 + Val(vjjs(3))
                                        Case 2, 5
                                            YLFY = Val(vjjs(0)) / 1.15 + Val(vjjs(1)) / 1.1 + Val(vjjs(2))
                                        Case 3
                                            YLFY = Val(vjjs(0)) / 1.15 + Val(vjjs(1)) / 1.1 + Val(vjjs(2))
                                        Case 4
                                            YLFY = Val(vjjs(0)) / 1.15 + Val(vjjs(1)) / 1.1 + Val(vjjs(2)) / 1.1 + Val(vjjs(3)) + Val(vjjs(4))
                                    End Select
                                Else
                                    ' A single value without commas is divided by 1.1 as a whole.
                                    YLFY = .Cell(i, 11).DoubleValue / 1.1
                                End If
                                YLFY = FormatNumber(YLFY, 2)
                        End Select
                    End If
                    ' The fee is the YLFYXS parameter times YLFY, rounded to 2 decimals.
                    jxzffy = FormatNumber(CDbl(GetPValuebyCode("YLFYXS")) * YLFY, 2, TriState.True)
                    .Cell(i, 9).Text = jxzffy
                    jxfy = 0
                    vjxdm = 0
                    jxzffyjj = 0
                    If .Cell(i, 12).Text <> "" Then
                        jjs = Split(.Cell(i, 12).Text, ",")
                        ' Pairs are read from the flat array two at a time, and each product is
                        ' rounded to 2 decimals before it is added.
                        For j = 0 To jjs.Length / 2 - 1
                            vdm = jjs(j * 2)
                            HBF = 0 : vdj = 0
                            For k = 1 To FCLK.GRID1.Rows - 1
                                If FCLK.GRID1.Cell(k, 1).Text = vdm Then
                                    HBF = FCLK.GRID1.Cell(k, 5).DoubleValue
                                    vdj = FCLK.GRID1.Cell(k, 6).DoubleValue
                                    Exit For
                                End If
                            Next
                            jxfy = Val(jxfy) + FormatNumber(Val(HBF) * Val(jjs(j * 2 + 1)), 2, TriState.True)
                            vjxdm = Val(vjxdm) + FormatNumber(Val(vdj) * Val(jjs(j * 2 + 1)), 2, TriState.True)
                            If DM.gljfl(vdm) = 10 Then
                                ' This is overwritten rather than summed, so column 17 keeps only
                                ' the last pair whose code DM.gljfl classifies as 10; the value is
                                ' 0 if there is none.
                                jxzffyjj = FormatNumber(Val(vdj) * Val(jjs(j * 2 + 1)), 2, TriState.True)
                            End If
                        Next
                    End If
                    .Cell(i, 10).Text = jxfy
                    .Cell(i, 5).Text = jxfy + jxzffy
                    .Cell(i, 6).Text = vjxdm
                    .Cell(i, 8).Text = jxfy + jxzffy + vjxdm
                    .Cell(i, 17).Text = jxzffyjj
                End If
            Next
            ' When CheckBox7 is checked, the shared connection is reopened on the database in
            ' DEStpath, using the password returned by mGetString_mSst. In mode 1, every row with
            ' an empty column 16 is filled from 原代码.
            If FrmMAIN.CheckBox7.Checked Then
                If CNN.State = 1 Then CNN.Close()
                CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & "浙江水利建筑.xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                For i = 1 To .Rows - 1
                    If XTGZMS = 1 Then
                        If .Cell(i, 16).Text = "" Then
                            Dim djdm As String = .Cell(i, 1).Text
                            ' Single quotes in the code are doubled so the value stays one SQL
                            ' string literal.
                            strSQL = "select * from 机械库 where 电算号='" & djdm.Replace("'", "''") & "'"
                            If RST.State = 1 Then RST.Close()
                            Call RST.Open(strSQL, CNN)
                            If RST.EOF = False Or RST.BOF = False Then
                                ' A null 原代码 is written as an empty string.
                                .Cell(i, 16).Text = IIf(IsDBNull(RST.Fields("原代码").Value), "", RST.Fields("原代码").Value)
                            End If
                            RST.Close()
                        End If
                    End If
                Next
                CNN.Close()
            End If
        End With
    End Sub
#End Region

#Region "判断费率"
    ''' <summary>
    ''' Rows from 2 onward are checked only when DEMC accepts column 23 and column 24 is not 不计费. An
    ''' empty fee name ends the whole routine, and a name rejected by CHFLMC stops the row scan.
    ''' Both cases set sfzd to False so callers can detect failure.
    ''' </summary>
    Public Sub Checkfl()
        On Error Resume Next
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) And .Cell(i, 24).Text <> "不计费" Then
                    If .Cell(i, 24).Text.Trim = "" Then
                        MsgBox("第" & i & "行没有设置取费！请检查", 48)
                        sfzd = False
                        Exit Sub
                    Else
                        With .Cell(i, 24)
                            If CHFLMC(.Text) = False Then
                                MsgBox("第" & i & "行费率名称有误，请检测！", 48)
                                sfzd = False
                                Exit For
                            End If
                        End With

                    End If
                End If
            Next
        End With
    End Sub
#End Region
End Class

' Recomputes the whole estimate by running a fixed chain of routines over grids held on other
' forms (FXMQD, FJCDJ, FSL, FCLK, FJXK, FHNTK) and over module-level values, with each routine
' reading what earlier ones wrote. Jsdjhejzj is the full run with a progress bar and several
' repeated pricing passes, while djjs runs a shorter chain and ends by showing the elapsed time.
' The helpers fill row ids and quantities, derive material prices and shortfalls, and roll
' subtotals up the row trees. During a run cxjsing is True and YNCX is False, and both flip back
' when the run ends.
Imports FlexCell
Imports ADODB

Partial Public Class CXJS
    Dim NetDog As New Dog
    Dim cldj0 As String = ""
    ''' <summary>
    ''' SUMA is the running sum used by Jssl and Jsjcdj; it is a field, so each of them resets it
    ''' before summing.
    ''' </summary>
    Dim sumdj, SUMB, SUMA As Double
    Dim AA() As String, AAA As String
    Dim jbms As Double
    Dim objNode As Node
    Dim zz As Short
    ''' <summary>
    ''' Holds the start time of a run; djjs turns it into elapsed seconds.
    ''' </summary>
    Dim TT = DateAndTime.Timer
    Dim sfzd As Boolean
    Dim Rtn As Long
    Dim HardwareID(32) As Byte
    Dim address As Long
    Dim Length As Long = 8

    ''' <summary>
    ''' These loop counters are class fields shared by every method here, so a method looping on one
    ''' of them must not call another that loops on the same one.
    ''' </summary>
    Dim i, j, k, l, m, n As Short
    Sub Jsdjhejzj()
        ' With On Error Resume Next, a failure in any step skips only that statement and the run
        ' goes on with whatever the grids hold at that point.
        On Error Resume Next
        Dim StepCount As Double = 22
        djyhxs = FrmMAIN.TextBox3.Text
        ' gy is 1 when ZCMS is 0 and 0.97 otherwise.
        If ZCMS = 0 Then
            gy = 1
        Else : gy = 0.97
        End If
        sfzd = True
        cxjsing = True '正在计算
        FXMQD.GridM.AutoRedraw = False
        FrmMAIN.ToolStripProgressBar1.Visible = True
        FrmMAIN.ToolStripProgressBar1.Maximum = 100

        TT = DateAndTime.Timer
        ' A zero tax rate only warns. A zero 阶段系数 or 机械一类费用 aborts after restoring cxjsing, grid
        ' redraw and the bar; YNCX has not been cleared yet at this point.
        If GetPValuebyCode("GCSJ") = 0 Then MsgBox("工程税金费率为0，请检查！")
        If GetPValuebyCode("JDXS") = 0 Then MsgBox("阶段系数为0，请检查！") : cxjsing = False : FXMQD.GridM.AutoRedraw = True : FrmMAIN.ToolStripProgressBar1.Visible = False : Exit Sub
        If GetPValuebyCode("YLFYXS") = 0 Then MsgBox("机械一类费用为0，请检查！") : cxjsing = False : FXMQD.GridM.AutoRedraw = True : FrmMAIN.ToolStripProgressBar1.Visible = False : Exit Sub

        Sckh()
        qk25()
        ' StepCount is the number of progress steps, so step k shows Int(k / 22 * 100). For example,
        ' step 11 shows 50.
        FrmMAIN.ToolStripProgressBar1.Value = Int(1 / StepCount * 100)
        YNCX = False
        Jsgclhgx() '手动查询定额 
        gxxbjggcl()
        FrmMAIN.ToolStripProgressBar1.Value = Int(2 / StepCount * 100)
        Jscl() '计算材料短缺
        FrmMAIN.ToolStripProgressBar1.Value = Int(3 / StepCount * 100)
        Jsjx() '计算单项
        FrmMAIN.ToolStripProgressBar1.Value = Int(4 / StepCount * 100)
        FrmMAIN.dfsjxjg()
        FrmMAIN.ToolStripProgressBar1.Value = Int(5 / StepCount * 100)
        Jsjx()
        FrmMAIN.ToolStripProgressBar1.Value = Int(6 / StepCount * 100)
        ' FJCDJ rows whose column 23 passes DEMC are priced by Jsdedj in mode 2; FXMQD rows are
        ' priced later in mode 1.
        For zz = 1 To FJCDJ.GridM.Rows - 1
            If DEMC(FJCDJ.GridM.Cell(zz, 23).Text) Then Jsdedj(2, zz)
        Next zz
        FrmMAIN.ToolStripProgressBar1.Value = Int(7 / StepCount * 100)
        Jsjcdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(8 / StepCount * 100)
        Gxjcdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(9 / StepCount * 100)
        Jshnt()
        FrmMAIN.ToolStripProgressBar1.Value = Int(10 / StepCount * 100)
        CLSJCL.p() '计算主材超高
        ' The usage columns of the material, machine and concrete libraries are blanked before
        ' Gljxhl and Checkfl run, with redraw off during each loop and one refresh after it.
        With FCLK.GRID1
            .AutoRedraw = False
            For m = 1 To .Rows - 1

                .Cell(m, CInt(GRID_COL("用量"))).Text = ""
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        With FJXK.GRID1
            .AutoRedraw = False
            For m = 1 To .Rows - 1

                .Cell(m, 15).Text = ""
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        With FHNTK.BG_HNT
            .AutoRedraw = False
            For m = 1 To .Rows - 1

                .Cell(m, 15).Text = ""
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        Gljxhl()
        Checkfl()
        ' sfzd was set True at the start. If it is False by now, the run stops before the row unit
        ' prices, leaving the state as its end does.
        If Not sfzd Then FrmMAIN.ToolStripProgressBar1.Visible = False : YNCX = True : cxjsing = False : Exit Sub
        For zz = 1 To FXMQD.GridM.Rows - 1
            If DEMC(FXMQD.GridM.Cell(zz, 23).Text) Then Jsdedj(1, zz)

        Next zz
        FrmMAIN.ToolStripProgressBar1.Value = Int(11 / StepCount * 100)
        Jsdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(12 / StepCount * 100)

        JSYYDJ()
        Yy()
        FrmMAIN.ToolStripProgressBar1.Value = Int(13 / StepCount * 100)
        Jsdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(14 / StepCount * 100)
        ' The chain Jsdj, Jszj432, gclexcel, JSJSDJ and gxclkjs repeats three times, each pass
        ' starting from the values the previous pass wrote.
        SZJHZ()
        Jszj432()
        FrmMAIN.ToolStripProgressBar1.Value = Int(15 / StepCount * 100)
        gclexcel("XMQD")
        JSJSDJ()
        gxclkjs()
        FrmMAIN.ToolStripProgressBar1.Value = Int(16 / StepCount * 100)
        Jsdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(17 / StepCount * 100)
        Jszj432()
        FrmMAIN.ToolStripProgressBar1.Value = Int(18 / StepCount * 100)
        gclexcel("XMQD")
        JSJSDJ()
        gxclkjs()
        FrmMAIN.ToolStripProgressBar1.Value = Int(19 / StepCount * 100)
        Jsdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(20 / StepCount * 100)
        Jszj432()
        gclexcel("XMQD")
        JSJSDJ()
        gxclkjs()
        Jsdj()
        Jszj432()
        Jszj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(21 / StepCount * 100)
        xjjc()
        xjhbj()

        bxxmhj()
        FrmMAIN.ToolStripProgressBar1.Value = Int(22 / StepCount * 100)
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        FrmMAIN.ToolStripProgressBar1.Visible = False
        YNCX = True
        cxjsing = False '计算结束
        SLCJJSXZ()
        ' ZJGCF sums, over DEMC rows, the fourth comma field of column 27 times column 12 over
        ' column 28. For example "a,b,c,6" with 10 and 2 adds 30. A row with fewer than four
        ' fields errors on that line and adds nothing.
        ZJGCF = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) Then
                    Dim AA() As String = .Cell(i, 27).Text.Split(","c)
                    ZJGCF += (Val(AA(3)) * .Cell(i, 12).DoubleValue / .Cell(i, 28).DoubleValue)
                End If
            Next i
        End With
        CGQD()
        GetCom_Formula()
        With FXMQD.GridM
            ' The status total is row 1's columns 17 and 18 added together.
            FrmMAIN.ToolStripLabel1.Text = "总价=" & CStr(.Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue)
        End With
    End Sub
    ''' <summary>
    ''' A shorter run with no zero-rate checks, no progress bar and no error handler, so an
    ''' exception leaves cxjsing True and YNCX False.
    ''' </summary>
    Public Sub djjs()
        cxjsing = True '正在计算

        YNCX = False
        TT = DateAndTime.Timer
        Sckh()  '设置编码
        Jsgclhgx() '手动查询定额
        gxxbjggcl()
        Jscl() '计算材料短缺
        Jsjx() '计算单项
        FrmMAIN.dfsjxjg()
        Jsjx()
        With FJCDJ.GridM
            For zz = 1 To .Rows - 1
                If DEMC(.Cell(zz, 23).Text) Then Jsdedj(2, zz)
            Next zz
        End With
        Jsjcdj()
        Gxjcdj()
        Jshnt()
        With FXMQD.GridM
            For zz = 1 To .Rows - 1
                ' The colon puts rowcell inside the If, so it runs only for DEMC rows, right after
                ' that row's Jsdedj.
                If DEMC(.Cell(zz, 23).Text) Then Jsdedj(1, zz) : rowcell(zz)
            Next zz
        End With
        jjj()
        ' TT becomes the elapsed seconds rounded to 2 places; a start of 100.00 and an end of
        ' 103.456 give 3.46.
        TT = Math.Round(DateAndTime.Timer - TT, 2)
        YNCX = True
        cxjsing = False
        MsgBox(TT)
    End Sub
    Public Sub Sckh()
        On Error Resume Next
        Jllevel()
        Jllevel9()
        With FXMQD.GridM
            For j = 1 To .Rows - 1
                ' Only rows with an empty column-1 tag get a new upper-case GUID, so ids stay the
                ' same across runs.
                If .Cell(j, 1).Tag = "" Then .Cell(j, 1).Tag = Guid.NewGuid().ToString.ToUpper
                .Cell(j, 12).Text = .Cell(j, 12).Text.Trim
            Next j

        End With
        With FJCDJ.GridM
            For j = 1 To .Rows - 1
                If .Cell(j, 1).Tag = "" Then .Cell(j, 1).Tag = Guid.NewGuid().ToString.ToUpper
            Next j
        End With
        ' When parameter cell (6,1) is "1", every row whose column 32 is "费[17]" takes its column
        ' 23 from Grid9 cell (1,7).
        If FrmMAIN.RJCSGRID.Cell(6, 1).Text = "1" Then
            With FXMQD.GridM
                For i = 1 To .Rows - 1
                    If .Cell(i, 32).Text = "费[17]" Then
                        .Cell(i, 23).Text = FrmMAIN.Grid9.Cell(1, 7).Text
                    End If

                Next

            End With
        End If
    End Sub

    Sub Jsgclhgx()
        On Error Resume Next

        Dim s_txt As String
        Dim sl As Double = 0
        Dim ss As Short = 0
        With FSL.Grid1
            For i = 1 To .Rows - 1
                If .Cell(i, 6).Text <> "" Then
                    ' Each FSL expression in column 6 goes through MyReplace1 and then MyReplace,
                    ' is evaluated as RPN, and is written to column 7 using the decimal places set
                    ' in DomainUpDown6. Rows with an empty column 6 keep their old column 7.
                    s_txt = FSL.MyReplace(FSL.MyReplace1(.Cell(i, 6).Text))
                    .Cell(i, 7).Text = FormatNumber(SimpleRPN.ComputeRPN(s_txt), Val(FrmMAIN.DomainUpDown6.Text), TriState.True)
                End If
            Next i
        End With
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 34).Tag <> "" Then
                    ' The column-34 tag is a comma list whose first field is skipped. Each id adds
                    ' column 7 of the first FSL row with that id in column 10, so ",A,B" with
                    ' A=2.5 and B=4 gives 6.5. An id with no match adds 0.
                    Dim aa() As String = Split(.Cell(i, 34).Tag, ",")
                    sl = 0
                    For k = 1 To aa.Length - 1
                        For j = 1 To FSL.Grid1.Rows - 1
                            If FSL.Grid1.Cell(j, 10).Text = aa(k) Then
                                sl = sl + FSL.Grid1.Cell(j, 7).DoubleValue
                                Exit For
                            End If
                        Next j
                    Next k
                    .Cell(i, 12).Text = CStr(sl)
                End If
            Next i
        End With
        With FJCDJ.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 34).Tag <> "" Then
                    Dim aa() As String = Nothing
                    aa = Split(.Cell(i, 34).Tag, ",")
                    sl = 0
                    For k = 1 To aa.Length - 1
                        For j = 1 To FSL.Grid1.Rows - 1
                            If FSL.Grid1.Cell(j, 10).Text = aa(k) Then
                                sl = sl + FSL.Grid1.Cell(j, 7).DoubleValue
                                Exit For
                            End If
                        Next j
                    Next k
                    .Cell(i, 12).Text = CStr(sl)
                End If
            Next i
        End With
    End Sub

    Sub Jssl()
        On Error Resume Next
        Dim SUM As Double
        With FSL.Grid1
            ' Levels are processed deepest first, so children are already summed when their parent
            ' reads them.
            For k = TREELevel3 - 1 To 1 Step -1
                For i = 1 To .Rows - 1
                    If .Cell(i, 11).DoubleValue = k Then
                        SUMA = 0
                        ' Grid row i matches tree node i+1; only rows that have children are
                        ' rewritten.
                        SUM = m_Tree6.FindNode(i + 1).ChildrenCount

                        If SUM > 0 Then
                            jbms = .Cell(i, 11).DoubleValue
                            ' The scan stops at the next row at the same level or shallower, and
                            ' it adds only direct children, one level deeper. For example,
                            ' children of 2 and 3 give the parent 5.
                            For j = i + 1 To .Rows - 1
                                If .Cell(j, 11).DoubleValue <= jbms Then
                                    Exit For
                                ElseIf .Cell(j, 11).DoubleValue = jbms + 1 Then
                                    SUMA = SUMA + .Cell(j, 7).DoubleValue
                                End If
                            Next j
                            .Cell(i, 7).Text = SUMA
                        End If
                    End If
                Next i
            Next k

        End With
    End Sub
    Public Sub gxxbjggcl() '分解到定额行上
        On Error Resume Next
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 23).Text = "细部结构" Then
                    Dim AA() As Object, SUM As Double, abc As Short

                    ' The column-15 tag is a "-" list whose first field is skipped. Each id adds
                    ' column 12 of the first row whose column-2 tag equals it, so "-X-Y" sums the
                    ' quantities of X and Y.
                    AA = Split(.Cell(i, 15).Tag, "-")
                    SUM = 0
                    For abc = 1 To AA.Length - 1
                        For l = 1 To .Rows - 1
                            If FXMQD.GridM.Cell(l, 2).Tag = AA(abc) Then
                                SUM = SUM + FXMQD.GridM.Cell(l, 12).DoubleValue
                                Exit For
                            End If

                        Next l
                    Next abc
                    .Cell(i, 12).Text = CStr(SUM)
                End If
            Next i

        End With
    End Sub
    Sub Jscl()
        On Error Resume Next
        Dim aa As String, bsd As Short
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A blank, zero or sufficient column 7 makes column 5 equal column 8 and clears
                ' the shortfall. Otherwise column 5 takes column 7 and column 6 the gap, so 3
                ' against 5 gives 2.00.
                If .Cell(i, 7).Text = "" Or .Cell(i, 7).DoubleValue = 0 Then
                    .Cell(i, 5).Text = .Cell(i, 8).Text
                    .Cell(i, 6).Text = ""
                ElseIf .Cell(i, 7).DoubleValue >= .Cell(i, 8).DoubleValue Then
                    .Cell(i, 5).Text = .Cell(i, 8).Text
                    .Cell(i, 6).Text = ""
                ElseIf .Cell(i, 7).DoubleValue < .Cell(i, 8).DoubleValue Then
                    .Cell(i, 5).Text = .Cell(i, 7).Text
                    .Cell(i, 6).Text = FormatNumber(.Cell(i, 8).DoubleValue - .Cell(i, 7).DoubleValue, 2, TriState.True)
                End If
                ' Column 8 is recomputed only after the shortfall, so the comparison above uses
                ' the column-8 value from before this pass.
                bsd = 2
                If .Cell(i, GRID_COL("含税价")).Text <> "" Then
                    Select Case .Cell(i, CInt(GRID_COL("材料分类"))).Text
                        Case "电", "风", "水"
                            bsd = 3
                        Case Else
                            bsd = 2
                    End Select
                    ' The price before tax is 含税价 divided by 1 plus 税率/100, to 3 decimals for 电, 风
                    ' and 水 and to 2 for the rest. For example, 113 at 13 gives 100.
                    .Cell(i, 8).Text = Val(FormatNumber((.Cell(i, CInt(GRID_COL("含税价"))).DoubleValue / (1 + .Cell(i, CInt(GRID_COL("税率"))).DoubleValue / 100)), CInt(bsd), TriState.True, , TriState.False))
                End If
            Next i
        End With
        ' CNN is reopened on the library file under DEStpath. In mode XTGZMS 1, rows with an empty
        ' column 16 get 原代码 from 材料库 by matching 电算号 to column 1, and CNN is closed in either
        ' mode.
        If FrmMAIN.CheckBox7.Checked = True Then '行业惯例
            If CNN.State = ObjectStateEnum.adStateOpen Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & "浙江水利建筑.xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
            If XTGZMS = 1 Then
                With FCLK.GRID1

                    For i = 1 To .Rows - 1
                        If .Cell(i, 16).Text = "" Then
                            aa = .Cell(i, 1).Text
                            strSQL = "select * from 材料库 where 电算号=?"
                            If RST.State = 1 Then RST.Close()
                            Dim cmd As New ADODB.Command
                            cmd.ActiveConnection = CNN
                            cmd.CommandText = strSQL
                            ' The parameter size is at least 1, so an empty code still binds.
                            cmd.Parameters.Append(cmd.CreateParameter("电算号", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(aa), 1), aa))
                            RST.Open(cmd)
                            ' The test holds when the recordset has a current record. A DBNull
                            ' becomes an empty string, and no match leaves column 16 blank.
                            If RST.EOF = False Or RST.BOF = False Then .Cell(i, 16).Text = IIf(IsDBNull(RST.Fields("原代码").Value), "", RST.Fields("原代码").Value)
                            RST.Close()
                        End If
                    Next i
                End With
            End If
            CNN.Close()
        End If
    End Sub

    Public Sub Jsjcdj()
        On Error Resume Next
        With FJCDJ.GridM
            For i = 1 To .Rows - 1
                ' Every row first gets total = quantity × unit price to 2 decimals, and leaf rows
                ' keep this value.
                .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, 2)
            Next i
        End With
        With FJCDJ.GridM
            Dim SUM As Double
            ' Rows are rolled up from the last upward, so every child, at any depth, is done
            ' before its parent reads it.
            For i = .Rows - 1 To 1 Step -1
                SUMA = 0
                SUMB = 0
                SUM = m_Tree2.FindNode(i + 1).Nodes.Count
                ' Parents with a zero quantity are skipped, so they keep the product from the
                ' first loop, which is 0.
                If SUM > 0 And Not .Cell(i, 12).DoubleValue = 0 Then
                    ' A single child with the same quantity passes its unit price and total straight
                    ' up. Otherwise the children's totals are summed and divided by this row's
                    ' quantity. For example, 100 plus 50 over a quantity of 3 gives 50.00.
                    If SUM = 1 And .Cell(i, 12).DoubleValue = .Cell(i + 1, 12).DoubleValue Then
                        .Cell(i, 15).Text = .Cell(i + 1, 15).Text
                        .Cell(i, 17).Text = .Cell(i + 1, 17).Text
                    Else
                        For j = 1 To SUM
                            ' A child node's AbsIndex minus 1 gives its grid row, the inverse of
                            ' the row-to-node offset of 1.
                            SUMA = SUMA + .Cell(m_Tree2.FindNode(i + 1).Nodes(j).AbsIndex - 1, 17).DoubleValue
                        Next j
                        .Cell(i, 17).Text = CStr(SUMA)
                        If .Cell(i, 12).DoubleValue = 0 Then
                            .Cell(i, 15).Text = ""
                        Else
                            .Cell(i, 15).Text = FormatNumber(SUMA / .Cell(i, 12).DoubleValue, 2, TriState.True)
                        End If
                    End If
                End If

            Next i
        End With
    End Sub

End Class

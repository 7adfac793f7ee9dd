' Fills resource rows on this form with name, spec, unit and price by looking up each resource
' code, and shows a chapter's note from the current quota database. For each code, DM.gljfl
' returns a category number. That number picks the lookup (CGCLCX, CGJXCX or CGHNTCX) and the
' routine that creates the entry when the lookup returns Nothing. Lookup results are strings split
' on "┆" into numbered fields. CNN, CNN3 and RST are shared between calls, so each one is closed
' before it is reopened.
Imports ADODB
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes scope (ab), work content (cd) and the note for chapter TextBox2 into
    ''' RichTextBoxPrintCtrl1. The note is read from the file DEStpath &amp; TextBox3 &amp; ".xdh".
    ''' Nothing changes while TextBox2 is empty.
    ''' </summary>
    Private Sub jzbz(ByVal ab As String, ByVal cd As String)
        On Error Resume Next
        If TextBox2.Text <> "" Then
            strSQL = "select 备注 from 章节说明 where 章节=?"
            ' State 1 is adStateOpen; the shared connection is closed first so it can be reopened
            ' on the database named in TextBox3.
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & TextBox3.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
            If RST.State = 1 Then RST.Close()
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = CNN
            cmd.CommandText = strSQL
            ' The chapter text is sent as a parameter whose size is its own length, so it never
            ' becomes part of the SQL text.
            cmd.Parameters.Append(cmd.CreateParameter("章节", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(TextBox2.Text), TextBox2.Text))
            ' Both -1 arguments are ADO's unspecified cursor type and lock type.
            RST.Open(cmd, , -1, -1)
            ' Each label is separated by two vbCr, leaving a blank line between sections.
            RichTextBoxPrintCtrl1.Text = "适用范围=" & ab & vbCr & vbCr & "工作内容=" & cd & vbCr & vbCr & "定额说明="
            ' A missing or null note is shown as "该节没有说明".
            RichTextBoxPrintCtrl1.AppendText(If(RST.EOF OrElse IsDBNull(RST.Fields("备注").Value), "该节没有说明", RST.Fields("备注").Value))
        End If
    End Sub

    ''' <summary>
    ''' Completes every non-blank row of Grid1 from the resource libraries, creating missing entries
    ''' first, and sets column 8 to a price.
    ''' </summary>
    Public Sub cljdj()
        On Error Resume Next
        Dim strCX As String
        Dim Text$
        Dim strTMPSQL$
        Dim STR4() As String
        With Grid1
            .AutoRedraw = False
            ' Runs backwards from the second-to-last row so RemoveItem doesn't shift rows not yet
            ' checked. The last row is always kept. With Rows = 5, rows 3, 2 and 1 are checked and
            ' row 4 stays even if blank.
            For i = .Rows - 2 To 1 Step -1
                If .Cell(i, 1).Text = "" Then .RemoveItem(i)
            Next
            ' Rows is read again here, so it reflects the removals above.
            For i = 1 To .Rows - 1
                Text$ = .Cell(i, 1).Text
                If .Cell(i, 1).Text <> "" Then
                    Select Case DM.gljfl(Text$)
                        Case 10, 20, 21, 22, 23, 24, 25, 26, 27, 50
                            strCX = CGCLCX(Text$)
                            If strCX Is Nothing Then
                                ' A row is added to FCLK.GRID1 only when its last row is already
                                ' used, so the found material lands in an empty last row.
                                If FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 1).Text <> "" Then FCLK.GRID1.AddItem("", True)
                                strTMPSQL = "select * from 材料库 where " & "电算号=?"
                                ' The numeric part after removing "C" chooses the source: "C9001"
                                ' gives 9001 and opens the BCDEStpath database. "C0120" gives 120
                                ' and opens the dqdemc quota file.
                                If Val(Text$.Replace("C", "")) >= 9000 Then
                                    CNN3.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                                Else
                                    CNN3.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dqdemc & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
                                End If
                                If RST.State = 1 Then RST.Close()
                                Dim cmd As New ADODB.Command
                                cmd.ActiveConnection = CNN3
                                cmd.CommandText = strTMPSQL
                                cmd.Parameters.Append(cmd.CreateParameter("电算号", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(Text$), Text$))
                                RST.Open(cmd, , -1, -1)
                                ' The record counts as found unless the recordset is both at EOF
                                ' and at BOF.
                                If RST.EOF = False Or RST.BOF = False Then
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 1).Text = Text$
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 2).Text = RST.Fields("名称").Value
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 3).Text = RST.Fields("规格").Value
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 4).Text = RST.Fields("单位").Value
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 5).Text = IIf(IsDBNull(RST.Fields("预算价").Value), "", RST.Fields("预算价").Value)
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 6).Text = IIf(IsDBNull(RST.Fields("补差价").Value), "", RST.Fields("补差价").Value)
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 7).Text = IIf(IsDBNull(RST.Fields("限价").Value), "", RST.Fields("限价").Value)
                                    ' These two columns are located by header name through
                                    ' GRID_COL. A null tax rate becomes "17".
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, GRID_COL("含税价")).Text = IIf(IsDBNull(RST.Fields("信息价").Value), "", RST.Fields("信息价").Value)
                                    FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, GRID_COL("税率")).Text = IIf(IsDBNull(RST.Fields("税率").Value), "17", RST.Fields("税率").Value)
                                Else
                                    ' The message includes the Grid1 row index i.
                                    MsgBox("对不起，没有该材料，新新增" & i, 64, "提示")
                                End If
                                ' CNN3 is opened above without a state check, so both objects are
                                ' closed here before the next row reuses them.
                                RST.Close()
                                CNN3.Close()
                            End If
                            ' Looks the code up again so the row is filled from the entry that may
                            ' have just been added. Fields 0 and 1 are joined into column 2;
                            ' fields 2, 3 and 4 go to columns 3, 4 and 8. A code that is still
                            ' missing leaves the row as it is.
                            strCX = CGCLCX(Text$)
                            If strCX IsNot Nothing Then
                                STR4 = strCX.Split("┆")
                                .Cell(i, 2).Text = STR4(0) & STR4(1)
                                .Cell(i, 3).Text = STR4(2)
                                .Cell(i, 4).Text = STR4(3)
                                .Cell(i, 8).Text = STR4(4)
                            End If
                        Case 30, 31, 32, 33, 39
                            strCX = CGJXCX(Text$)
                            If strCX Is Nothing Then
                                If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text <> "" Then FJXK.GRID1.AddItem("", True)
                                ' Category 39 is created with ZJJXZJF, the other machinery
                                ' categories with ZJJX, and both receive the trimmed code.
                                If DM.gljfl(Text$) = 39 Then
                                    ZJJXZJF(Trim(Text$), dqdemc)
                                Else
                                    ZJJX(Trim(Text$), dqdemc)
                                End If
                            End If
                            ' A second lookup picks up an entry created just above.
                            STR4 = CGJXCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                            ' Column 8 holds field 4 minus field 7, and field 7 is kept in the
                            ' cell's Tag. Fields "120.5" and "20.5" give 100.
                            .Cell(i, 8).Text = Val(STR4(4)) - Val(STR4(7))
                            .Cell(i, 8).Tag = STR4(7)
                        Case 40
                            strCX = CGHNTCX(Text$)
                            ' Unlike category 41, a missing category 40 concrete is not created
                            ' here. The user gets the concrete form with the code filled in. Exit
                            ' For leaves the rows below unfilled but still redraws the grid at the end.
                            If strCX Is Nothing Then
                                MsgBox("没有电算号为" & Text$ & "的混凝土，请去混凝土库新建一个电算号为" & Text$ & "的混凝土数据")
                                F_HNTZJ.TextBox2.Text = Text$
                                ' qdlx is set to 1 before the concrete form opens as a modal
                                ' dialog.
                                F_HNTZJ.qdlx = 1
                                F_HNTZJ.ShowDialog()
                                Exit For
                            End If
                            STR4 = CGHNTCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                            .Cell(i, 8).Text = STR4(4)
                        Case 41
                            strCX = CGHNTCX(Text$)
                            ' Category 41 concrete is created immediately with ZJHNT, then looked
                            ' up again.
                            If strCX Is Nothing Then ZJHNT(Text$, dqdemc)
                            STR4 = CGHNTCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                            .Cell(i, 8).Text = STR4(4)
                    End Select
                End If
            Next
            ' Drawing stays off during the loop and is turned back on once, so the grid repaints a
            ' single time.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Fills Grid0 the way cljdj fills Grid1, with three differences. Blank rows are not removed,
    ''' and only columns 2 to 4 are set. Missing materials are created through ZJCL rather than read
    ''' into FCLK.GRID1.
    ''' </summary>
    Public Sub cljdj0(ByVal a As String)
        On Error Resume Next
        Dim strCX As String, Text As String, STR4() As String
        With Grid0
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                Text$ = .Cell(i, 1).Text
                If .Cell(i, 1).Text <> "" Then
                    Select Case DM.gljfl(Text$)
                        Case 10, 20, 21, 22, 23, 24, 25, 26, 27, 50
                            strCX = CGCLCX(Text$)
                            ' A missing material is created with ZJCL using the current quota name
                            ' and 0.
                            If strCX Is Nothing Then ZJCL(Text$, dqdemc, 0)
                            strCX = CGCLCX(Text$)
                            ' A material that is still missing after ZJCL leaves its row
                            ' unchanged.
                            If strCX Is Nothing Then Continue For
                            STR4 = strCX.Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                        Case 30, 31, 32, 33, 39
                            strCX = CGJXCX(Text$)
                            If strCX Is Nothing Then
                                ' As in cljdj, FCLK's counterpart FJXK.GRID1 gets a new row only
                                ' when its last row is filled.
                                If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text <> "" Then FJXK.GRID1.AddItem("", True)
                                If DM.gljfl(Text$) = 39 Then
                                    ZJJXZJF(Trim(Text$), dqdemc)
                                Else
                                    ZJJX(Trim(Text$), dqdemc)
                                End If
                            End If
                            STR4 = CGJXCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                        Case 40
                            strCX = CGHNTCX(Text$)
                            ' Here the concrete form is opened without setting qdlx.
                            If strCX Is Nothing Then
                                MsgBox("没有电算号为" & Text$ & "的混凝土，请去混凝土库新建一个电算号为" & Text$ & "的混凝土数据")
                                F_HNTZJ.TextBox2.Text = Text$
                                F_HNTZJ.ShowDialog()
                                ' Stops filling the rows below, but the grid is still redrawn
                                ' after the loop.
                                Exit For
                            End If
                            STR4 = CGHNTCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                        Case 41
                            strCX = CGHNTCX(Text$)
                            If strCX Is Nothing Then ZJHNT(Text$, dqdemc)
                            STR4 = CGHNTCX(Text$).Split("┆")
                            .Cell(i, 2).Text = STR4(0) & STR4(1)
                            .Cell(i, 3).Text = STR4(2)
                            .Cell(i, 4).Text = STR4(3)
                    End Select
                End If
            Next
            ' Drawing is restored and the grid repainted once after all rows are filled.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

End Class

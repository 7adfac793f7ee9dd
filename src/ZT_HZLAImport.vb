' Imports a tender package into the open pricing project. Button_Click copies the selected file to
' ZT_TempPath, opens it through the shared CNN connection and runs the importers in a fixed order:
' project header, manage node, the three budget sections, measures, other items, basic materials,
' then audit parameters and the memo. Each importer appends rows to FXMQD.GridM, so grid row order
' follows call order. All methods share the global recordset RST and the class-level mysuccess
' flag. The temporary copy is deleted and the connection closed on both the success path and the
' early-failure path.
Imports ADODB
Public Class ZT_HZLAImport
    ''' <summary>
    ''' Starts True for each import. Any importer that finds a required node missing sets it False.
    ''' Only Button_Click reads it, to choose between locking and closing the form or reporting
    ''' failure.
    ''' </summary>
    Dim mysuccess As Boolean
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path returns before anything is copied or connected, so no cleanup is needed on
        ' this exit.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim mynodeGuid, FileName As String

        FileName = Tenderfrm.TextBox1.Text

        ' mysuccess is reset before initPath and the file copy, so a failure left over from a
        ' previous run does not carry into this one.
        mysuccess = True
        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads the copy at ZT_TempPath, not the user's file. Both exit paths below
        ' delete that copy.
        FileCopy(FileName, ZT_TempPath)

        Call connectdatebase()

        ' These three globals are set for the duration of the import and given back the values
        ' True, False, True on both exit paths. The early return just below must restore them too.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A False result stops the import before any grid row is touched. The header checks, such
        ' as the area-ID match, therefore leave the current project grid unchanged.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Call Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If

        ' Redraw is suspended while hundreds of AddItem calls run. Rows = 2 keeps only the header
        ' and row 1, which ImportManageNode then tags as the root.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this order, each under its own status text. A
        ' missing node only shows a message and clears mysuccess, and the later sections still
        ' import.
        mynodeGuid = GetGuidByAtype(1)
        If mynodeGuid <> "" Then
            ImportBudgetNode(mynodeGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
      
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        mynodeGuid = GetGuidByAtype(2)
        If mynodeGuid <> "" Then
            ImportBudgetNode(mynodeGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If




        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        mynodeGuid = GetGuidByAtype(11)

        If mynodeGuid <> "" Then
            ImportBudgetNode(mynodeGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()

        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs twice: once with the import flags still set, and again after they are
        ' restored. Jllevel runs only after the second call.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()

        Tenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Even on failure the grid keeps the rows imported so far. Only the locking, menu update
        ' and form close are skipped.
        If mysuccess = True Then
            Call LockFXMQD_GridM()
            Call LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            Call UpdateZTMenuItem()
            Call CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()

            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        ' The connection is closed and the temp copy deleted on both the success and failure
        ' branches.
        Call Closeconnectdatebase()

        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    Function ImportManageNode() As Boolean
        Dim sqlstr As String
        sqlstr = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 (adOpenStatic) with lock type 1 (adLockReadOnly) gives a static cursor, so
        ' RecordCount is a real count rather than -1.
        RST.Open(sqlstr, CNN, 3, 1)
        With FXMQD.GridM
            If RST.RecordCount > 0 Then
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            Else
                MsgBox("招标文件管理节点不正确！（缺少专业节点）")
                mysuccess = False
            End If
        End With
        RST.Close()
        ' This returns True even when the type-1 node is missing. That case shows a message and
        ' clears mysuccess.
        Return True
    End Function
    Function ImportTenderFile() As Boolean
        Dim tmprow As Integer
        Dim sqlstr As String
        sqlstr = "select * from TenderFile  "
        ' Every query checks State = 1 (adStateOpen) before opening RST. RST is shared, and
        ' earlier methods, including the early returns below, can leave it open.
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        sqlstr = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode returns -1 when the code has no row, and in that case the value is
            ' skipped. Only the project name cell is locked against editing.
            tmprow = GetPRowbyCode("GCMC")
            If tmprow > -1 Then
                FrmMAIN.Grid8.Cell(tmprow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(tmprow, 2).Locked = True
            End If

            tmprow = GetPRowbyCode("HTBH")
            If tmprow > -1 Then
                FrmMAIN.Grid8.Cell(tmprow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        sqlstr = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so trailing spaces in either value do not
            ' cause a mismatch.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("vein_AreaID").Value.ToString + "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sqlstr As String
        ' ASpecType is an Integer, so concatenating it needs no quote escaping. Only the first
        ' matching node's ID is returned, and "" means none was found.
        sqlstr = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Appends two blank rows, each tagged in column 5 with level ALevel + 1. For example, ALevel 2
    ''' gives two level-3 rows.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1

        End With
    End Sub
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim tmplevel As Integer
        Dim rsttemp = New Recordset
        Dim sqlstr As String
        ' Single quotes in the GUID are doubled so the value stays a valid SQL string literal. The
        ' rows are ordered by IdxCode, so children follow their parents in the grid.
        sqlstr = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rsttemp.State = 1 Then rsttemp.Close()
        ' The default forward-only cursor gives no reliable RecordCount, so the loop walks the
        ' rows with EOF instead.
        rsttemp.Open(sqlstr, CNN)
        While Not rsttemp.EOF

            With FXMQD.GridM
                ' The level is one more than the number of whole three-character groups in
                ' IdxCode. "001" gives 1 + 1 = 2, "001002" gives 2 + 1 = 3, and a 4-character code
                ' gives Int(1.33) + 1 = 2.
                tmplevel = Int(rsttemp.Fields("buno_IdxCode").Value.ToString.Length() / 3) + 1
                .AddItem("", True)
                ' Rows with IdxCode "001" and "002" are tagged with the manage-node ID, not their
                ' own ID. Their column-21 tags are AType and 6, and every other row carries its
                ' budget-node ID.
                If rsttemp.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rsttemp.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf rsttemp.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = rsttemp.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = rsttemp.Fields("buno_BudgetNodeID").Value.ToString
                End If


                ' After AddItem, Rows counts the new row, so this tag is its index plus one. A new
                ' row at index 4 gets tag 5.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = tmplevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rsttemp.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rsttemp.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rsttemp.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rsttemp.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rsttemp.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rsttemp.Fields("buno_JobContent").Value.ToString
                ' Quantities are filled only for buno_Type "2". A null amount becomes blank, and
                ' any other value goes through Val, so "12.50" shows as 12.5.
                If rsttemp.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rsttemp.Fields("buno_Amount").Value), "", Val(rsttemp.Fields("buno_Amount").Value).ToString)
                End If

                ' For BudgetType "1" the row gets the provisional-price label. Each Hyder price is
                ' copied only when it is both non-null and non-zero, otherwise the cell stays
                ' empty.
                If rsttemp.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(rsttemp.Fields("buno_BidPriceHyder").Value) Then

                    Else
                        If Val(rsttemp.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = rsttemp.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If


                    If IsDBNull(rsttemp.Fields("buno_EquPriceHyder").Value) Then

                    Else
                        If Val(rsttemp.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = rsttemp.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If


                End If

                .Cell(.Rows - 1, 20).Text = rsttemp.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = rsttemp.Fields("buno_PonitBill").Value.ToString
            End With
            rsttemp.MoveNext()

        End While

        rsttemp.Close()

        Return True
    End Function


    Function ImportMeasuresNode() As Boolean
        Dim tmplevel As Integer
        Dim rsttemp = New Recordset
        Dim sqlstr As String
        sqlstr = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rsttemp.State = 1 Then rsttemp.Close()
        rsttemp.Open(sqlstr, CNN)
        While Not rsttemp.EOF

            With FXMQD.GridM
                ' Measures use the same level rule as budget nodes: "001" is level 2.
                tmplevel = Int(rsttemp.Fields("meno_IdxCode").Value.ToString.Length() / 3) + 1
                .AddItem("", True)
                ' The "001" root gets a fresh upper-case GUID instead of a database ID and the
                ' column-21 tag "4". Other rows keep a BudgetType tag only when it equals "415".
                If rsttemp.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = rsttemp.Fields("meno_MeasuresNodeID").Value.ToString
                    If rsttemp.Fields("meno_BudgetType").Value.ToString = "415" Then
                        .Cell(.Rows - 1, 21).Tag = rsttemp.Fields("meno_BudgetType").Value.ToString
                    End If


                End If


                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = tmplevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag holds "Hyder,Under" on one line. Hyder 5 with Under 3 gives
                ' "5,3", and Hyder 5 with Under 0 gives "5,". The comma is always appended.
                If Val(rsttemp.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rsttemp.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(rsttemp.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + rsttemp.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rsttemp.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rsttemp.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rsttemp.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rsttemp.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rsttemp.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rsttemp.Fields("meno_JobContent").Value.ToString
                If rsttemp.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rsttemp.Fields("meno_Amount").Value), "", Val(rsttemp.Fields("meno_Amount").Value).ToString)
                End If
                .Cell(.Rows - 1, 20).Text = rsttemp.Fields("meno_Memo").Value.ToString
                If rsttemp.Fields("meno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(rsttemp.Fields("meno_BidPriceHyder").Value) Then

                    Else
                        If Val(rsttemp.Fields("meno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = rsttemp.Fields("meno_BidPriceHyder").Value.ToString
                        End If
                    End If
                End If
            End With
            rsttemp.MoveNext()

        End While

        rsttemp.Close()

        Return True
    End Function

    Function ImportOtherNode() As Boolean
        Dim tmplevel As Integer
        Dim rsttemp = New Recordset
        Dim sqlstr As String
        sqlstr = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rsttemp.State = 1 Then rsttemp.Close()
        rsttemp.Open(sqlstr, CNN)
        While Not rsttemp.EOF
            ' The "001" root row of other items is skipped. Both branches call MoveNext, so the
            ' loop always advances.
            If rsttemp.Fields("otno_IdxCode").Value.ToString = "001" Then
                rsttemp.MoveNext()
            Else
                With FXMQD.GridM
                    ' Unlike the other importers, no 1 is added here: "001002" gives level 2, the
                    ' same level that budget and measures assign to "001".
                    tmplevel = Int(rsttemp.Fields("otno_IdxCode").Value.ToString.Length() / 3)
                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Tag = rsttemp.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(rsttemp.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = tmplevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1

                    .Cell(.Rows - 1, 3).Text = rsttemp.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = rsttemp.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = rsttemp.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = rsttemp.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rsttemp.Fields("otno_Amount").Value), "", Val(rsttemp.Fields("otno_Amount").Value).ToString)
                    .Cell(.Rows - 1, 15).Text = rsttemp.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = rsttemp.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = rsttemp.Fields("otno_Memo").Value.ToString
                    If rsttemp.Fields("otno_PaySign").Value.ToString = "1" Then
                        .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    End If
                    ' Type 51 adds a child formula row at tmplevel + 1 using AQSCRate as a
                    ' percent. Type 521 adds one using YQXRate / 10, so 15 shows as 1.5%.
                    Select Case Val(rsttemp.Fields("otno_Type").Value)
                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = tmplevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") + "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = tmplevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' The price is AssurePrice × 10000 × ZRXRate / 1000. AssurePrice 2 and
                            ' ZRXRate 5 give 100, the same value xmxx writes to GridZB.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select
                End With
                rsttemp.MoveNext()
            End If

        End While

        rsttemp.Close()

        Return True
    End Function
    Function ImportBasicList() As Boolean
        Dim i As Integer

        Dim rsttemp = New Recordset
        Dim sqlstr As String
        Dim myflag As Boolean
        sqlstr = "select * from td_BasicList   "
        If rsttemp.State = 1 Then rsttemp.Close()
        rsttemp.Open(sqlstr, CNN)
        With FCLK.GRID1
            While Not rsttemp.EOF
                myflag = False
                ' Every material row whose code matches is updated and locked, with no early exit.
                ' Duplicate codes in the grid are therefore all overwritten.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = rsttemp.Fields("bali_Code").Value.ToString Then

                        .Cell(i, 2).Text = rsttemp.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rsttemp.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rsttemp.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rsttemp.Fields("bali_Price").Value.ToString
                        If Val(rsttemp.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rsttemp.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = rsttemp.Fields("bali_Memo").Value.ToString
                        If rsttemp.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rsttemp.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        myflag = True
                    End If
                Next
                ' A record that matched no existing row is appended as a new material row with the
                ' same fields.
                If Not myflag Then


                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Text = rsttemp.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rsttemp.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rsttemp.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rsttemp.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rsttemp.Fields("bali_Price").Value.ToString
                    If Val(rsttemp.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rsttemp.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rsttemp.Fields("bali_Memo").Value.ToString
                    If rsttemp.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rsttemp.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                rsttemp.MoveNext()
            End While

            .AutoRedraw = True
            .Refresh()
        End With
        rsttemp.Close()

        Return True
    End Function
    Function Getxmxx(ByVal ASpecType As String) As String
        ' With On Error Resume Next, errors raised while reading the parameter are suppressed
        ' rather than thrown. Callers use the result directly in string and arithmetic
        ' expressions.
        On Error Resume Next
        Dim sqlstr As String
        ' Parameter names are quote-escaped. The value comes from the first row whose
        ' aupa_ParaName matches.
        sqlstr = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    Sub xmxx()
        With FrmMAIN.GridZB


            ' GridZB rows 1–4 of column 3 get the upper limit, the AQSC percent, YQXRate / 10 as a
            ' percent and the computed guarantee amount.
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") + "%"
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' Dividing by 100 and then by 10 equals dividing by 1000, which matches the type-522
            ' price set in ImportOtherNode.
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim sqlstr As String
        sqlstr = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sqlstr, CNN, 3, 1)
        ' The memo comes from the project's first row. On Error Resume Next suppresses errors
        ' during the read, so a failed read does not stop the import.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function


End Class

' Imports a packaged tender file into the open project. The archive is unpacked to a temporary
' path and opened as a database, and its tables are read through ADO recordsets into several
' targets: the project info grid, the bill grid FXMQD.GridM, the materials grid and the main
' form's tender console. Button_Click drives the whole sequence and advances the progress bar and
' status label as it goes. Each helper handles one table and appends rows to the shared bill grid,
' so the order in which they are called fixes the row order of the bill. Every helper that reuses
' the module-level recordset RST first closes it if it is open, and all helpers query through CNN.
Imports FlexCell
Public Class ZT_TZXJImport
    ''' <summary>
    ''' Reset to True at the start of each import and cleared whenever a required manage node is
    ''' missing. Once cleared it stays False for the rest of the run, so a single missing node turns
    ''' the whole import into a failure message, while rows already appended stay in the grids.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Runs the import from the path typed in Tenderfrm.TextBox1. A blank or whitespace-only path
    ''' only refocuses the box and returns before anything is unpacked.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim ZJMB_File As String = Tenderfrm.TextBox1.Text
        Dim budGuid As String
        ' Reset here so that a failure recorded by a previous run does not carry over into this
        ' one.
        mysuccess = True
        '解压文件到临时目录
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' On an unpack failure the routine ends before a connection is opened, so nothing needs
        ' closing or deleting.
        If Not UnzipZTFile(ZJMB_File, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        connectdatebase()
        ' These three flags are set here and restored to their opposite values on both later exit
        ' paths, so they hold only while rows are being added.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A missing project record or a region mismatch stops the import before the bill grid is
        ' touched. The flags are restored, the connection is closed and the unpacked file is
        ' deleted before returning.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        FXMQD.GridM.AutoRedraw = False
        ' Rows = 2 keeps the fixed row 0 and a single data row 1 and discards any previous bill.
        ' Row 1 is the row that ImportManageNode tags as the top node.
        FXMQD.GridM.Rows = 2
        Call ImportManageNode()

        '导入永久工程量清单表-----------------------------------------------------
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this order, so their sections appear in the grid
        ' in that sequence. A missing node warns and marks failure, but the remaining sections are
        ' still imported.
        budGuid = GetGuidByAtype(1)
        If budGuid <> "" Then
            Call ImportBudgetNode(budGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        budGuid = GetGuidByAtype(2)
        If budGuid <> "" Then
            Call ImportBudgetNode(budGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        budGuid = GetGuidByAtype(11)
        If budGuid <> "" Then
            Call ImportBudgetNode(budGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' Measures and other items are not looked up by manage node, so they are always appended
        ' after the three spec sections.
        Call ImportMeasuresNode()

        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Call ImportOtherNode()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        Call ImportBasicList()

        Call xmxx()
        Call Getzbbzsm()

        Tenderfrm.ProgressBar1.Value = 80
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        Call XMQDJLS() '写入项目流水号
        Call Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()

        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Only reached as True when the type-1 node and all three spec manage nodes were found.
        If mysuccess Then
            ' Only on success are the bill grid and project info locked, the shared lists myAL and
            ' myhf cleared, the menu updated and totals recomputed before the tender form closes.
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            Module1.CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            Module1.CLstsx.Sxym()
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If

        ' Runs after both the success and the failure branch, so the connection is closed and the
        ' unpacked file is removed in either case.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    ''' <summary>
    ''' Tags grid row 1, which Button_Click has just reset, with the ID of the first manage node of
    ''' type 1. Columns 20 and 22 receive the same "1" tags that the row importers put on every row.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim SQLstr As String
        SQLstr = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        ' Row 1 takes the first type-1 manage node. If none exists this warns and marks the import
        ' failed, and the function still returns True.
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = CStr(1)
                .Cell(1, 22).Tag = CStr(1)
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ImportManageNode = True
    End Function

    ''' <summary>
    ''' Reads the file version and project header. The version is taken only when TenderFile has a
    ''' row, so an empty table leaves ZT_ZBVersion unchanged. Returns False when td_Project is empty
    ''' or its region differs from ZT_AreaID, comparing both values after trimming.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim SQLstr As String
        Dim RowPosition As Integer
        SQLstr = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        SQLstr = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode returns -1 when the code is absent, and that field is then skipped.
            ' Only the name cell is locked; the code cell stays editable.
            RowPosition = GetPRowbyCode("GCMC")
            If RowPosition > -1 Then
                FrmMAIN.Grid8.Cell(RowPosition, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(RowPosition, 2).Locked = True
            End If
            RowPosition = GetPRowbyCode("HTBH")
            If RowPosition > -1 Then
                FrmMAIN.Grid8.Cell(RowPosition, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
            ' The name and code have already been written to Grid8 by this point, so a region
            ' mismatch stops the import but leaves those two values in place.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns the ID of the first manage node whose mano_SpecType equals the argument, or "" when
    ''' there is none. When a row is found RST is left open, and the next helper closes it before
    ''' reuse.
    ''' </summary>
    Public Function GetGuidByAtype(ASpecType As Integer) As String
        Dim SQLstr As String
        SQLstr = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
        Return ""
    End Function

    '增加空行
    Public Sub AddNullRow(ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    ''' <summary>
    ''' Appends one grid row per budget node under the given manage node. Sorting by buno_IdxCode
    ''' places each parent before its children. Column 1 is tagged with the manage node ID instead
    ''' of the row's own ID for the top codes "001" and "002". Column 21 then carries AType for
    ''' "001" and 6 for "002"; all other rows carry their own budget node ID.
    ''' </summary>
    Public Function ImportBudgetNode(AGuid As String, ByRef AType As Integer) As Boolean
        Dim SQLstr As String
        Dim RECORDSET1 As New ADODB.Recordset
        Dim Alength As Integer
        ' Apostrophes in the ID are doubled so the value stays a single SQL string literal.
        SQLstr = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RECORDSET1.State = 1 Then RECORDSET1.Close()
        ' Opened with the default cursor, which is enough because the loop only walks forward with
        ' EOF and MoveNext and never reads RecordCount.
        RECORDSET1.Open(SQLstr, CNN)
        Do While Not RECORDSET1.EOF
            With FXMQD.GridM
                ' Each three characters of index code is one level, plus one: "001" gives
                ' Int(3/3)+1 = 2 and "001002" gives Int(6/3)+1 = 3. The result goes into the
                ' column 5 tag.
                Alength = Int(RECORDSET1.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RECORDSET1.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RECORDSET1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RECORDSET1.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RECORDSET1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RECORDSET1.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Rows is read after AddItem, so the tag is the new row's index plus one. A grid
                ' that grows to five rows gives its new row 4 the tag "5".
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(Alength)
                .Cell(.Rows - 1, 10).Tag = "True"
                ' A row is marked as a provisional price item either by buno_IsPriceAnalysis = 1
                ' or, further down, by buno_BudgetType = "1".
                If Val(RECORDSET1.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RECORDSET1.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RECORDSET1.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RECORDSET1.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RECORDSET1.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RECORDSET1.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RECORDSET1.Fields("buno_JobContent").Value.ToString

                If RECORDSET1.Fields("buno_Type").Value.ToString = "2" Then
                    ' The quantity is filled only for buno_Type "2", and a null amount gives an
                    ' empty cell rather than 0.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RECORDSET1.Fields("buno_Amount").Value), "", CStr(Val(RECORDSET1.Fields("buno_Amount").Value)))
                End If
                If RECORDSET1.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' The two limit prices are copied only when they are non-null and nonzero, so
                    ' a stored 0 leaves columns 15 and 16 empty.
                    If IsDBNull(RECORDSET1.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RECORDSET1.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RECORDSET1.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If

                    If IsDBNull(RECORDSET1.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RECORDSET1.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RECORDSET1.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If

                End If

                .Cell(.Rows - 1, 20).Text = RECORDSET1.Fields("buno_Memo").Value.ToString '备注
                .Cell(.Rows - 1, 48).Text = RECORDSET1.Fields("buno_PonitBill").Value.ToString '工程师注释
            End With
            RECORDSET1.MoveNext()
        Loop
        RECORDSET1.Close()
        ImportBudgetNode = True
    End Function

    ''' <summary>
    ''' Appends measure rows with the same column layout and level rule as budget rows. The "001"
    ''' root gets a newly generated upper-case GUID instead of its record ID, and category tag "4".
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim SQLstr As String
        Dim RECORDSET1 As New ADODB.Recordset
        Dim Alength As Integer
        SQLstr = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RECORDSET1.State = 1 Then RECORDSET1.Close()
        RECORDSET1.Open(SQLstr, CNN)
        Do While Not RECORDSET1.EOF
            With FXMQD.GridM
                Alength = Int(RECORDSET1.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RECORDSET1.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RECORDSET1.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(Alength)
                .Cell(.Rows - 1, 10).Tag = "True"
                ' The column 17 tag holds "high,low". Each part is written only when it is
                ' nonzero, but the comma is always present: high 120 with low 0 gives "120,", and
                ' high 0 with low 80 gives ",80".
                If Val(RECORDSET1.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then .Cell(.Rows - 1, 17).Tag = RECORDSET1.Fields("meno_BidPriceHyder").Value.ToString
                If Val(RECORDSET1.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RECORDSET1.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RECORDSET1.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RECORDSET1.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RECORDSET1.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RECORDSET1.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RECORDSET1.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RECORDSET1.Fields("meno_JobContent").Value.ToString
                If RECORDSET1.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RECORDSET1.Fields("meno_Amount").Value), "", CStr(Val(RECORDSET1.Fields("meno_Amount").Value))) '工程数量定额单位
                End If

                .Cell(.Rows - 1, 20).Text = RECORDSET1.Fields("meno_Memo").Value.ToString
            End With
            RECORDSET1.MoveNext()
        Loop
        RECORDSET1.Close()
        ImportMeasuresNode = True
    End Function

    ''' <summary>
    ''' Appends the other-item rows. Unlike the budget and measure importers, the level here has no
    ''' +1: "001002" gives Int(6/3) = 2. Column 21 takes the numeric value of otno_Type.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim SQLstr As String
        Dim RECORDSET1 As New ADODB.Recordset
        Dim Alength As Integer
        SQLstr = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RECORDSET1.State = 1 Then RECORDSET1.Close()
        RECORDSET1.Open(SQLstr, CNN)
        Do While Not RECORDSET1.EOF
            ' The "001" record gets no grid row. The code moves past it and jumps straight to
            ' Loop, where the EOF test runs again for the next record.
            If RECORDSET1.Fields("otno_IdxCode").Value.ToString = "001" Then
                RECORDSET1.MoveNext()
                GoTo LoopExit
            End If
            With FXMQD.GridM
                Alength = Int(RECORDSET1.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RECORDSET1.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(RECORDSET1.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(Alength)
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RECORDSET1.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RECORDSET1.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RECORDSET1.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RECORDSET1.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RECORDSET1.Fields("otno_Amount").Value), "", CStr(Val(RECORDSET1.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RECORDSET1.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RECORDSET1.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RECORDSET1.Fields("otno_Memo").Value.ToString
            End With
            RECORDSET1.MoveNext()
LoopExit:
        Loop
        RECORDSET1.Close()
        ImportOtherNode = True
    End Function

    ''' <summary>
    ''' Merges each td_BasicList record into FCLK.GRID1 by matching bali_Code against column 1.
    ''' Every matching row is overwritten and locked, because the scan does not stop at the first
    ''' match. A code with no match is appended as a new row. Records with state "2" are marked as
    ''' provisional materials, carry their list ID and get the main-material flag.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim SQLstr As String
        Dim RECORDSET1 As New ADODB.Recordset
        Dim Rpos As Integer = 1
        Dim YNadd As Boolean
        SQLstr = "select * from td_BasicList   "
        If RECORDSET1.State = 1 Then RECORDSET1.Close()
        RECORDSET1.Open(SQLstr, CNN)
        Dim FCLKGrid As Grid
        FCLKGrid = FCLK.GRID1
        Do While Not RECORDSET1.EOF
            YNadd = False
            ' The scan restarts from row 1 for each record, so the merge costs records × grid rows
            ' comparisons.
            For Rpos = 1 To FCLKGrid.Rows - 1
                If FCLKGrid.Cell(Rpos, 1).Text = RECORDSET1.Fields("bali_Code").Value.ToString Then
                    FCLKGrid.Cell(Rpos, 2).Text = RECORDSET1.Fields("bali_Name").Value.ToString
                    FCLKGrid.Cell(Rpos, 3).Text = RECORDSET1.Fields("bali_Spec").Value.ToString
                    FCLKGrid.Cell(Rpos, 4).Text = RECORDSET1.Fields("bali_Unit").Value.ToString
                    FCLKGrid.Cell(Rpos, 8).Text = RECORDSET1.Fields("bali_Price").Value.ToString

                    ' A zero or empty high price leaves column 7 as it was rather than clearing
                    ' it.
                    If Val(RECORDSET1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        FCLKGrid.Cell(Rpos, 7).Text = RECORDSET1.Fields("bali_PriceHyder").Value.ToString
                    End If

                    ' The memo, provisional, GUID and main-material columns are located by header
                    ' name through GRID_COL rather than by fixed index.
                    FCLKGrid.Cell(Rpos, GRID_COL("备注")).Text = RECORDSET1.Fields("bali_Memo").Value.ToString
                    If RECORDSET1.Fields("bali_State").Value.ToString = "2" Then
                        FCLKGrid.Cell(Rpos, GRID_COL("暂定材料")).Text = "暂定价材料"
                        FCLKGrid.Cell(Rpos, GRID_COL("招标材料GUID")).Text = RECORDSET1.Fields("bali_BasicListID").Value.ToString
                        FCLKGrid.Cell(Rpos, GRID_COL("主材")).Text = CStr(1)
                    End If
                    FCLKGrid.Row(Rpos).Locked = True
                    YNadd = True
                End If
            Next
            If Not YNadd Then
                With FCLKGrid
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RECORDSET1.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RECORDSET1.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RECORDSET1.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RECORDSET1.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RECORDSET1.Fields("bali_Price").Value.ToString

                    If Val(RECORDSET1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        FCLKGrid.Cell(Rpos, 7).Text = RECORDSET1.Fields("bali_PriceHyder").Value.ToString
                    End If

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RECORDSET1.Fields("bali_Memo").Value.ToString
                    If RECORDSET1.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RECORDSET1.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = CStr(1)
                    End If
                    FCLKGrid.Row(Rpos).Locked = True
                End With
            End If
            RECORDSET1.MoveNext()
        Loop
        ' Redraw is enabled here and the grid refreshed once after the whole merge, rather than
        ' after each row.
        FCLKGrid.AutoRedraw = True
        FCLKGrid.Refresh()
        FCLKGrid = Nothing
        RECORDSET1.Close()
        ImportBasicList = True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue from the first td_AuditPara row with the given name. Because of On
    ''' Error Resume Next, a missing row or a value that cannot become a String skips the Return,
    ''' and the function ends returning Nothing.
    ''' </summary>
    Public Function Getxmxx(ASpecType As String) As String
        On Error Resume Next
        Dim SQLstr As String
        SQLstr = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Writes six audit parameters into column 3, rows 1 to 6, of FrmMAIN.GridZB. Each call
    ''' requeries RST, so the parameters are read one at a time.
    ''' </summary>
    Public Sub xmxx() '项目信息写入招标控制台
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(2, 3).Text = Getxmxx("BlockLowerLimit")
            .Cell(3, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(4, 3).Text = Getxmxx("AQSCRate") & "%"
            ' YQXRate is divided by 10 before the percent sign is added: a stored "25" displays as
            ' "2.5%".
            .Cell(5, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' The amount is AssurePrice × 10000 × ZRXRate / 100 / 10. For example, AssurePrice 2
            ' and ZRXRate 5 give 2 × 10000 × 5 / 100 / 10 = 100.
            .Cell(6, 3).Text = CDbl(Getxmxx("AssurePrice")) * 10000 * CDbl(Getxmxx("ZRXRate")) / 100 / 10
        End With
    End Sub


    ''' <summary>
    ''' Copies Proj_Memo from the first td_Project row into FrmMAIN.RichTextBoxPrintCtrl1. Errors
    ''' are ignored, so an empty table leaves the box unchanged, and the function returns no value.
    ''' </summary>
    Public Function Getzbbzsm() As String '招标编制说明
        On Error Resume Next
        Dim SQLstr As String
        SQLstr = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLstr, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class

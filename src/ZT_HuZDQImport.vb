Imports FlexCell
Imports ADODB
Public Class ZT_HuZDQImport
    ''' <summary>
    ''' Shared by the import steps: Button_Click sets it to True before importing, ImportManageNode
    ''' and the missing-node checks set it to False, and its final value decides between the success
    ''' branch and the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Runs the whole import in a fixed order: check the input path, work on a copy of the file,
    ''' validate the project, rebuild the grid from the manage, budget, measures and other nodes,
    ''' fill the materials, parameters and memo, then recalculate and lock on success.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty or blank path stops here, before any file is copied or any connection opened,
        ' so nothing needs cleaning up.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim MdbFileName As String = Tenderfrm.TextBox1.Text
        ' Reset on every run so that a failure from an earlier attempt does not carry over.
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads from a copy at ZT_TempPath rather than the selected file; both exit
        ' paths below delete that copy after closing the connection.
        FileCopy(MdbFileName, ZT_TempPath)
        connectdatebase()
        ' These three flags are switched for the duration of the import and restored to their
        ' normal values on both the early exit and the normal path.
        YNCX = False '不查询
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A missing project record, missing version record or area mismatch aborts the import
        ' before the grid is touched, so the grid keeps its earlier contents.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        '**********************输入底行***********************************
        FXMQD.GridM.AutoRedraw = False
        ' Cuts the grid back to the header plus row 1; ImportManageNode writes its IDs into row 1,
        ' and every later importer appends below it with AddItem.
        FXMQD.GridM.Rows = 2
        '********************************************************************************
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this order, so the three bill sections appear in
        ' the grid in that order; a missing node only marks the run failed and the remaining
        ' sections are still imported.
        Dim aNodeGuid As String = GetGuidByAtype(1)
        If aNodeGuid <> "" Then
            ImportBudgetNode(aNodeGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        aNodeGuid = GetGuidByAtype(2)
        If aNodeGuid <> "" Then
            ImportBudgetNode(aNodeGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        aNodeGuid = GetGuidByAtype(11)
        If aNodeGuid <> "" Then
            ImportBudgetNode(aNodeGuid, 11)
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
        ' Runs after the basic list, so the rates read from td_AuditPara are written to GridZB and
        ' the memo is loaded while the connection to the copy is still open.
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS is called twice: once with the import-time flags still set and once after they
        ' are restored.
        XMQDJLS()
        YNCX = True '查询
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        '********************************************************************************
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()

        '*************输入更新总价
        freshAmount()

        Tenderfrm.ProgressBar1.Value = 100
        ' Even on failure the rows already added stay in the grid, and the form remains open; the
        ' connection is closed and the temporary copy deleted in both branches.
        If mysuccess = True Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()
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
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub


    ''' <summary>
    ''' Always returns True; a missing type-1 node shows a message and marks the import failed.
    ''' </summary>
    Function ImportManageNode() As Boolean
        ' Only the first type-1 record is used; its ID goes into row 1's column 1 tag, with tags
        ' 20 and 22 set to 1 in the same way as on every imported row.
        Dim StrSQL As String
        StrSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    Function ImportTenderFile() As Boolean
        Dim StrSQL As String
        Dim aRow As Integer
        StrSQL = "select * from TenderFile  "
        ' RST is shared across methods, and some exits leave it open, so each query closes it
        ' first when its State is 1 (open).
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Only the first TenderFile record is read; with no record ZT_ZBVersion keeps its
            ' earlier value.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()
        End If
        RST.Close()
        StrSQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString()
            '名称
            aRow = GetPRowbyCode("GCMC")
            If aRow > -1 Then
                FrmMAIN.Grid8.Cell(aRow, 2).Text = RST.Fields("proj_Name").Value.ToString()
                ' The project name is locked against editing; the contract code written next is
                ' left editable.
                FrmMAIN.Grid8.Cell(aRow, 2).Locked = True
            End If
            '合同编号
            aRow = GetPRowbyCode("HTBH")
            If aRow > -1 Then
                FrmMAIN.Grid8.Cell(aRow, 2).Text = RST.Fields("proj_Code").Value.ToString()
            End If

            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        StrSQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed before comparing, so only a real difference in the area ID
            ' rejects the file; the message shows both IDs.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString()) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString() & "）")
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
        Dim strSQL As String
        ' Returns the ID of the first manage node with the given spec type, or an empty string
        ' when there is none, which Button_Click treats as a missing section.
        strSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Appends two empty rows, each tagged in column 5 with one level below ALevel.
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
        Dim myrst As New Recordset
        Dim StrSQL As String
        Dim alevel As Integer

        ' Quotes in the GUID are doubled before it goes into the SQL text; sorting by buno_IdxCode
        ' puts each parent before its children, because the level comes from the code length.
        StrSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If myrst.State = 1 Then myrst.Close()
        myrst.Open(StrSQL, CNN)

        ' Each budget node becomes one grid row; rows are only appended, so the grid order follows
        ' the sort order.
        Do While Not myrst.EOF
            With FXMQD.GridM
                ' The level grows by one for every three characters of the index code: "001" gives
                ' Int(3/3)+1 = 2, and "001002" gives Int(6/3)+1 = 3.
                alevel = Int(myrst.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The top two codes carry the manage node ID instead of their own ID: "001" is
                ' tagged with the section type passed in, and "002" is always tagged 6.
                If myrst.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType '1:建设工程；2：机电设备及安装工程；11:金属结构设备及安装工程
                ElseIf myrst.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Stores the row count after AddItem, which is one more than the new row's index:
                ' with 2 rows before, the row lands at index 2 and gets tag 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                '节点信息
                .Cell(.Rows - 1, 3).Text = myrst.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myrst.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myrst.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myrst.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myrst.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myrst.Fields("buno_JobContent").Value.ToString
                If myrst.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantities are only written for nodes of type "2"; a null amount leaves the
                    ' cell empty, and Val normalises text such as "12.50" to "12.5".
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("buno_Amount").Value), "", CStr(Val(myrst.Fields("buno_Amount").Value)))
                End If
                ' For provisional-price items the empty first branch keeps DBNull away from Val,
                ' and a zero price leaves the cell blank rather than showing 0.
                If myrst.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If (IsDBNull(myrst.Fields("buno_BidPriceHyder").Value)) Then
                    ElseIf (Val(myrst.Fields("buno_BidPriceHyder").Value) <> 0) Then
                        .Cell(.Rows - 1, 15).Text = myrst.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If (IsDBNull(myrst.Fields("buno_EquPriceHyder").Value)) Then
                    ElseIf (Val(myrst.Fields("buno_EquPriceHyder").Value) <> 0) Then
                        .Cell(.Rows - 1, 16).Text = myrst.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = myrst.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = myrst.Fields("buno_PonitBill").Value.ToString
            End With
            myrst.MoveNext()
        Loop
        myrst.Close()
        Return True
    End Function
    Function ImportMeasuresNode() As Boolean
        Dim myrst As New Recordset
        Dim StrSQL As String
        Dim alevel As Integer

        ' Same row layout as the budget nodes, but the section type in column 21 comes from each
        ' record except the root.
        StrSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If myrst.State = 1 Then myrst.Close()
        myrst.Open(StrSQL, CNN)

        Do While Not myrst.EOF
            With FXMQD.GridM
                alevel = Int(myrst.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" root has no stored ID to reuse, so it gets a fresh upper-case GUID and
                ' is tagged as section type "4".
                If myrst.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    .Cell(.Rows - 1, 21).Tag = "4" '4 施工临时工程
                Else
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = myrst.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                'BidPrice
                If Val(myrst.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = myrst.Fields("meno_BidPriceHyder").Value.ToString
                End If

                If Val(myrst.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myrst.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                '节点信息
                .Cell(.Rows - 1, 3).Text = myrst.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myrst.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myrst.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myrst.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myrst.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myrst.Fields("meno_JobContent").Value.ToString
                If myrst.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("meno_Amount").Value), "", CStr(Val(myrst.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = myrst.Fields("meno_Memo").Value.ToString
            End With
            myrst.MoveNext()
        Loop
        myrst.Close()
        Return True
    End Function
    Function ImportOtherNode() As Boolean
        Dim myrst As New Recordset
        Dim StrSQL As String
        Dim alevel As Integer

        ' Unlike the other importers, the "001" root is skipped and no +1 is added, so "001002"
        ' becomes level 2.
        StrSQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If myrst.State = 1 Then myrst.Close()
        myrst.Open(StrSQL, CNN)

        Do While Not myrst.EOF
            If myrst.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' MoveNext is called in both branches, because the loop has no shared advance at
                ' the end.
                myrst.MoveNext()
            Else
                With FXMQD.GridM
                    alevel = Int(myrst.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("otno_OtherNodeID").Value.ToString
                    '* 1-索赔与现场签证费用、2-对单位自行管理的工程的管理费、3-建设期贷款利息、4-施工临时工程费、5-建设项目前期工作费
                    '*11-预备费、12-技术转让费、13-总承包管理费、14-甲方供材费、15-建设管理费、
                    '*16-供应及运杂费、17-税金、21-建设项目实施准备费、22-建设期中介机构费用、
                    '*23-工程保险费、24-其他业主费用、25-联合试运转费、26-生产准备费、27-工器具购置费、28-工程监理费、29-竣工决算编制与审计费、
                    '*30-水土保持监测费、31-地质灾害防治费、32-水土保持及地质灾害防治设施验收费 
                    '* 31-建设管理费、
                    '* 51-养护修理费、52-水库移民后期扶持人员开发与管理费、53-工程前期工作费
                    '* 521 忠实履约担保费,522 建设工程质量保证金

                    .Cell(.Rows - 1, 21).Tag = Val(myrst.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = alevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1

                    '节点信息
                    .Cell(.Rows - 1, 3).Text = myrst.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = myrst.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = myrst.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = myrst.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("otno_Amount").Value), "", CStr(Val(myrst.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = myrst.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = myrst.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = myrst.Fields("otno_Memo").Value.ToString
                    ' Val turns the type into a number, and each case string is compared after
                    ' conversion, so type 51 matches "51".
                    Select Case Val(myrst.Fields("otno_Type").Value)
                        Case "51"
                            ' Types 51 and 521 each get an extra child row one level deeper,
                            ' holding a rate from td_AuditPara and a formula in column 38.
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = alevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = alevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' The stored rate is divided by 10 before the percent sign is added: a
                            ' stored "30" shows as "3%".
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' Type 522 gets no extra row; the amount goes straight into the node's
                            ' own column 15: AssurePrice 2 and ZRXRate 5 give 2*10000*5/1000 =
                            ' 100.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select
                End With
                myrst.MoveNext()
            End If
        Loop
        myrst.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges the bid material list into FCLK.GRID1 by material code; matched rows are overwritten
    ''' and locked, and codes not yet in the grid are appended.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim myrst As New Recordset
        Dim StrSQL As String
        Dim aRow As Integer
        Dim aIsrow As Boolean
        StrSQL = "select * from td_BasicList   "
        If myrst.State = 1 Then myrst.Close()
        myrst.Open(StrSQL, CNN)
        With FCLK.GRID1
            Do While Not myrst.EOF
                aIsrow = False
                ' The scan does not stop at the first match, so if a code appears on several rows,
                ' every one of them is updated and locked.
                For aRow = 1 To .Rows - 1
                    If .Cell(aRow, 1).Text = myrst.Fields("bali_Code").Value.ToString Then
                        .Cell(aRow, 2).Text = myrst.Fields("bali_Name").Value.ToString
                        .Cell(aRow, 3).Text = myrst.Fields("bali_Spec").Value.ToString
                        .Cell(aRow, 4).Text = myrst.Fields("bali_Unit").Value.ToString
                        .Cell(aRow, 8).Text = myrst.Fields("bali_Price").Value.ToString
                        ' A zero or empty upper price leaves column 7 as it was instead of writing
                        ' 0.
                        If (Val(myrst.Fields("bali_PriceHyder").Value.ToString) <> 0) Then
                            .Cell(aRow, 7).Text = myrst.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(aRow, GRID_COL("备注")).Text = myrst.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: it is labelled, keeps the
                        ' bid list's own ID and is flagged as a main material.
                        If myrst.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(aRow, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(aRow, GRID_COL("招标材料GUID")).Text = myrst.Fields("bali_BasicListID").Value.ToString
                            .Cell(aRow, GRID_COL("主材")).Text = 1 '主材
                        End If

                        .Row(aRow).Locked = True
                        aIsrow = True
                    End If

                Next
                ' aIsrow stays False only when no existing row had this code, so each code is
                ' appended at most once per record.
                If aIsrow = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = myrst.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = myrst.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = myrst.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = myrst.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = myrst.Fields("bali_Price").Value.ToString
                    If (Val(myrst.Fields("bali_PriceHyder").Value.ToString) <> 0) Then
                        .Cell(aRow, 7).Text = myrst.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = myrst.Fields("bali_Memo").Value.ToString
                    If myrst.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = myrst.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1 '主材
                    End If
                    .Row(aRow).Locked = True
                End If
                myrst.MoveNext()
            Loop
            ' Redrawing is switched back on here so the material grid is repainted once, after all
            ' records are merged.
            .AutoRedraw = True
            .Refresh()
        End With

        myrst.Close()
        Return True
    End Function
    Function Getxmxx(ByVal ASpecType As String) As String
        ' With errors suppressed, a missing parameter row or a failed query does not stop the
        ' import; the call then returns the function's default value instead of a rate.
        On Error Resume Next
        Dim STRSQL As String
        ' Looks up a single parameter by name in td_AuditPara, doubling any quotes in the name;
        ' callers treat the result as text or a number as they need.
        STRSQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(STRSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    Sub xmxx()
        With FrmMAIN.GridZB
            ' Fills column 3 of the first three GridZB rows; the arithmetic matches the type-521
            ' and type-522 rows built in ImportOtherNode, since /100/10 equals /1000.
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(3, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the project memo into the rich text box; no value is returned, and errors are
    ''' suppressed in the same way as in Getxmxx.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim STRSQL As String
        STRSQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(STRSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

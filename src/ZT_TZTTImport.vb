''' <summary>
''' Imports a tender database into the open project's grids and forms. Button_Click copies the
''' chosen file to ZT_TempPath and opens the shared connection CNN. It then runs the importers in a
''' fixed order: project and version info, the management node, the three specialty budget trees,
''' temporary works, other items, the designated cost, materials, audit parameters and the memo.
''' Most readers reuse the shared recordset RST, so each one closes it if it is open before
''' reopening it. Several steps can clear mysuccess. The grids are locked and the form closed only
''' if it is still True at the end.
''' </summary>
Public Class ZT_TZTTImport
    ''' <summary>
    ''' Set True at the start of each run. It is cleared when the management node is missing, when a
    ''' specialty node is missing, or when ImportOtherCost fails. A failed ImportTenderFile aborts
    ''' the run instead.
    ''' </summary>
    Dim mysuccess As Boolean '导入是否成功

    '***********************************
    '*描述: 导入招标数据
    '*返回:
    Public Sub Button_Click()
        ' Resets the progress display so a repeated click starts from zero.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' With no path entered, nothing is copied or opened; focus returns to the box for input.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim str As String
        Dim ZT_Name As String
        ZT_Name = Tenderfrm.TextBox1.Text
        ' Reset on every click so that a failure from an earlier run does not carry over.
        mysuccess = True

        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The selected file is copied to ZT_TempPath. That copy is deleted on both exit paths
        ' below, after the connection is closed.
        FileCopy(ZT_Name, ZT_TempPath)
        connectdatebase()

        ' These three flags hold one set of values while the import runs. Both exits restore them
        ' to True, False, True.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A failure here ends the import before GridM is touched. Grid8 cells for the project name
        ' and other fields may already have been written if only the area check failed.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw stays off during the bulk AddItem calls and is turned back on after the tree is
        ' complete. Setting Rows to 2 drops earlier data rows and keeps row 1, which
        ' ImportManageNode tags next.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        If ImportManageNode() = False Then mysuccess = False

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Specialty types 1, 2 and 11 are looked up in turn. An empty ID means no node of that
        ' type exists, and the type number is passed on to tag the tree's first row.
        str = GetGuidByAtype(1) '建设工程管理节点
        If str <> "" Then
            ImportBudgetNode(str, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        str = GetGuidByAtype(2) '机电设备及安装工程
        If str <> "" Then
            ImportBudgetNode(str, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        str = GetGuidByAtype(11) '金属结构设备及安装工程
        If str <> "" Then
            ImportBudgetNode(str, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' The return values of these two importers are not checked, so they never affect
        ' mysuccess.
        ImportMeasuresNode()
        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        Tenderfrm.Label2.Text = "正在导入招标指定分析费用项表..."
        ' Only this step's result, not the text status, decides whether a missing designated cost
        ' fails the import.
        If ImportOtherCost() = False Then mysuccess = False
        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Fills the material grid FCLK.GRID1, not GridM.
        ImportBasicList()
        ' Both readers use On Error Resume Next, so a missing parameter or memo does not clear
        ' mysuccess.
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs twice, first under the import-time flag values and then under the restored
        ' values.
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
        ' On failure the form stays open, and the rows already added to GridM remain unlocked.
        If mysuccess = True Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()
            '******删除修建中友情提示造成闪烁******
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            '************************************************
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        ' Runs after both outcomes, so the temporary copy is closed before it is deleted.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    '***********************************
    '*描述: 导入项目划分表
    '*返回:
    Function ImportManageNode() As Boolean
        ' Reads management nodes of mano_Type 1 and uses only the first record's ID. That ID is
        ' stored as the tag of row 1, the row kept when GridM was cut to two rows.
        Dim SQL As String
        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 and lock type 1 are ADO's static, read-only cursor. A static cursor
        ' reports a real RecordCount, which the check below relies on.
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            RST.Close()
            Return False
        End If
        RST.Close()
        Return True
    End Function
    '***********************************
    '*描述: 导入招标相关信息,包括工程名称,网页内容,项目合同编号、业主、设计单位
    '*返回:
    Function ImportTenderFile() As Boolean
        ' Runs three checks in order. A missing TenderFile record is tolerated and only leaves
        ' ZT_ZBVersion unchanged. A missing project or version record fails, and so does an area
        ' ID that differs from ZT_AreaID.
        Dim SQL As String
        Dim pRow As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString '招标文件版本号
        End If
        RST.Close()

        SQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString '项目ID
            ' Each field is written only when GetPRowbyCode returns a row above -1. A missing row
            ' in Grid8 is skipped without error.
            pRow = GetPRowbyCode("GCMC") '工程名称在主界面中的行号
            If pRow > -1 Then
                FrmMAIN.Grid8.Cell(pRow, 2).Text = RST.Fields("proj_Name").Value.ToString '工程名称
                ' Only the project-name cell is locked. The contract number, owner and design unit
                ' remain editable.
                FrmMAIN.Grid8.Cell(pRow, 2).Locked = True
            End If
            pRow = GetPRowbyCode("HTBH") '合同编号在主界面中的行号
            If pRow > -1 Then
                FrmMAIN.Grid8.Cell(pRow, 2).Text = RST.Fields("proj_Code").Value.ToString '合同编号
            End If
            pRow = GetPRowbyCode("ZBRMC") '业主单位在主界面中的行号
            If pRow > -1 Then
                FrmMAIN.Grid8.Cell(pRow, 2).Text = RST.Fields("proj_Investor").Value.ToString '业主单位
            End If
            pRow = GetPRowbyCode("DLRMC") '设计单位在主界面中的行号
            If pRow > -1 Then
                FrmMAIN.Grid8.Cell(pRow, 2).Text = RST.Fields("proj_WriteUnit").Value.ToString '设计单位
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        SQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so a template area " 53" matches a file area "53".
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()

        Return True
    End Function
    '***********************************
    '*描述: 获取专业节点id
    '*返回:
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        ' Returns the first matching node's ID, or an empty string when no node has that specialty
        ' type. RST is left open, and the next reader closes it through its State check.
        Dim SQL As String
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function
    '***********************************
    '*描述: 增加一行空行
    '***********************************
    Sub AddNullRow(ByVal ALevel As Integer)
        ' Appends two blank rows, each tagged one level below ALevel. For example, ALevel 2 tags
        ' both rows with level 3.
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    '***********************************
    '*描述: 根据招标预算节点-导入预算节点
    '*返回:
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        ' Uses its own recordset with the default cursor, so the loop ends on EOF rather than on
        ' RecordCount. Ordering by buno_IdxCode places each parent's code just before the codes
        ' that extend it.
        Dim myRec As ADODB.Recordset
        Dim Alevel As Integer
        myRec = New ADODB.Recordset
        Dim SQL As String
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If myRec.State = 1 Then myRec.Close()
        myRec.Open(SQL, CNN)
        Do While Not myRec.EOF
            With FXMQD.GridM
                ' Each 3-character segment of the index code adds a level. "001" gives Int(3/3)+1
                ' = 2, and "001002" gives Int(6/3)+1 = 3.
                Alevel = Int(myRec.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Row "001" carries the management node ID and the specialty type passed in. Row
                ' "002" carries the same node ID with type 6. Every other row carries its own
                ' budget node ID.
                If myRec.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = myRec.Fields("buno_ManageNodeID").Value.ToString   '子目节点ID
                    .Cell(.Rows - 1, 21).Tag = AType  '专业类型
                ElseIf myRec.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = myRec.Fields("buno_ManageNodeID").Value.ToString   '子目节点ID
                    .Cell(.Rows - 1, 21).Tag = 6  '专业类型
                Else
                    .Cell(.Rows - 1, 1).Tag = myRec.Fields("buno_BudgetNodeID").Value.ToString   '子目节点ID
                End If
                ' Set after AddItem, so the tag is the new row's index plus one. For example, a
                ' new row 7 gets the tag 8.
                .Cell(.Rows - 1, 2).Tag = .Rows                '分项号
                .Cell(.Rows - 1, 5).Tag = Alevel               '节点级次
                .Cell(.Rows - 1, 10).Tag = "True"              '检查框
                ' Column 17's tag collects four prices separated by commas, with zero or empty
                ' values left blank. For example, Hyder 100, Under 0, EquHyder 0 and EquUnder 50
                ' give "100,,,50".
                If Val(myRec.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = myRec.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(myRec.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myRec.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(myRec.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myRec.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(myRec.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myRec.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1   '项目节点级次
                .Cell(.Rows - 1, 22).Tag = 1   '父节点级次
                .Cell(.Rows - 1, 3).Text = myRec.Fields("buno_Idx").Value.ToString    '序号
                .Cell(.Rows - 1, 5).Text = myRec.Fields("buno_Code").Value.ToString    '编码
                .Cell(.Rows - 1, 6).Text = myRec.Fields("buno_Name").Value.ToString    '名称
                .Cell(.Rows - 1, 7).Text = myRec.Fields("buno_JobIdentity").Value.ToString    '工程项目特征
                .Cell(.Rows - 1, 10).Text = myRec.Fields("buno_Unit").Value.ToString    '单位
                .Cell(.Rows - 1, 19).Text = myRec.Fields("buno_JobContent").Value.ToString    '工程内容
                ' Quantity is filled only for type "2" rows. A null amount gives an empty cell,
                ' and Val normalises text such as "12.50" to "12.5".
                If myRec.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myRec.Fields("buno_Amount").Value), "", CStr(Val(myRec.Fields("buno_Amount").Value)))    '工程量
                End If
                ' Provisional-price rows get a label. Their upper prices are copied to columns 15
                ' and 16 only when the value is neither null nor zero.
                If myRec.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull((myRec.Fields("buno_BidPriceHyder").Value)) Then

                    ElseIf Val(myRec.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = myRec.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull((myRec.Fields("buno_EquPriceHyder").Value)) Then

                    ElseIf Val(myRec.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = myRec.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                ' Column 20's text holds the memo, while its tag, set above, is fixed at 1. Tag
                ' and text are used independently.
                .Cell(.Rows - 1, 20).Text = myRec.Fields("buno_Memo").Value.ToString    '备注
                .Cell(.Rows - 1, 48).Text = myRec.Fields("buno_PonitBill").Value.ToString '图纸编号
            End With
            myRec.MoveNext()
        Loop
        myRec.Close()
        Return True
    End Function
    '***********************************
    '*描述: 导入施工临时项目
    '*返回:
    Function ImportMeasuresNode() As Boolean
        ' Works like ImportBudgetNode for the temporary-works table, including the level formula
        ' and the ordering by code.
        Dim myRec As ADODB.Recordset
        Dim Alevel As Integer
        myRec = New ADODB.Recordset
        Dim SQL As String
        SQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If myRec.State = 1 Then myRec.Close()
        myRec.Open(SQL, CNN)
        Do While Not myRec.EOF
            With FXMQD.GridM
                Alevel = Int(myRec.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The source root row has no ID of its own here, so a new upper-case GUID is
                ' generated, and the row is typed "4" as a string.
                If myRec.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()   '子目节点ID
                    .Cell(.Rows - 1, 21).Tag = "4"   '专业类型
                Else
                    .Cell(.Rows - 1, 1).Tag = myRec.Fields("meno_MeasuresNodeID").Value.ToString   '子目节点ID
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows                '分项号
                .Cell(.Rows - 1, 5).Tag = Alevel               '节点级次
                .Cell(.Rows - 1, 10).Tag = "True"              '检查框
                ' Only two prices are joined here. Bid 80 with Under 0 gives "80,", and Bid 0 with
                ' Under 20 gives ",20".
                If Val(myRec.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = myRec.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(myRec.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myRec.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1   '施工临时设施费
                .Cell(.Rows - 1, 22).Tag = 1   '施工临时设施费
                .Cell(.Rows - 1, 3).Text = myRec.Fields("meno_Idx").Value.ToString    '序号
                .Cell(.Rows - 1, 5).Text = myRec.Fields("meno_Code").Value.ToString    '编码
                .Cell(.Rows - 1, 6).Text = myRec.Fields("meno_Name").Value.ToString    '名称
                .Cell(.Rows - 1, 7).Text = myRec.Fields("meno_JobIdentity").Value.ToString    '工程项目特征
                .Cell(.Rows - 1, 10).Text = myRec.Fields("meno_Unit").Value.ToString    '单位
                .Cell(.Rows - 1, 19).Text = myRec.Fields("meno_JobContent").Value.ToString    '工程内容
                If myRec.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myRec.Fields("meno_Amount").Value), "", CStr(Val(myRec.Fields("meno_Amount").Value)))   '工程量
                End If
                .Cell(.Rows - 1, 20).Text = myRec.Fields("meno_Memo").Value.ToString    '备注
            End With
            myRec.MoveNext()
        Loop
        myRec.Close()
        Return True
    End Function
    '***********************************
    '*描述: 导入其他项目费
    '*返回:
    Function ImportOtherNode() As Boolean
        ' Loads the other-items table into GridM after the temporary works.
        Dim myRec As ADODB.Recordset
        Dim Alevel As Integer
        myRec = New ADODB.Recordset
        Dim SQL As String
        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If myRec.State = 1 Then myRec.Close()
        myRec.Open(SQL, CNN)
        Do While Not myRec.EOF
            ' The "001" root row is skipped. MoveNext is called in both branches so the loop
            ' always advances.
            If myRec.Fields("otno_IdxCode").Value.ToString = "001" Then
                myRec.MoveNext()
            Else
                With FXMQD.GridM
                    ' Unlike the other importers there is no +1, so child code "001002" gets level
                    ' 2, the same level the budget and temporary-works roots receive.
                    Alevel = Int(myRec.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = myRec.Fields("otno_OtherNodeID").Value.ToString   '子目节点ID
                    ' The specialty type comes from each record's otno_Type through Val, so a null
                    ' or non-numeric value gives 0.
                    .Cell(.Rows - 1, 21).Tag = Val(myRec.Fields("otno_Type").Value)   '专业类型
                    .Cell(.Rows - 1, 2).Tag = .Rows                '分项号
                    .Cell(.Rows - 1, 5).Tag = Alevel               '节点级次
                    .Cell(.Rows - 1, 10).Tag = "True"              '检查框
                    .Cell(.Rows - 1, 20).Tag = 1   '其他项目费
                    .Cell(.Rows - 1, 22).Tag = 1   '其他项目费
                    .Cell(.Rows - 1, 3).Text = myRec.Fields("otno_Idx").Value.ToString    '序号
                    .Cell(.Rows - 1, 5).Text = myRec.Fields("otno_Code").Value.ToString    '编码
                    .Cell(.Rows - 1, 6).Text = myRec.Fields("otno_Name").Value.ToString    '名称
                    .Cell(.Rows - 1, 10).Text = myRec.Fields("otno_Unit").Value.ToString    '单位
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myRec.Fields("otno_Amount").Value), "", CStr(Val(myRec.Fields("otno_Amount").Value)))   '工程量
                    .Cell(.Rows - 1, 15).Text = myRec.Fields("otno_Price").Value.ToString   '招标指定单价
                    .Cell(.Rows - 1, 17).Text = myRec.Fields("otno_Total").Value.ToString    '费用总计
                    .Cell(.Rows - 1, 20).Text = myRec.Fields("otno_Memo").Value.ToString    '备注
                End With
                myRec.MoveNext()
            End If
        Loop
        myRec.Close()
        Return True
    End Function
    '***********************************
    '*描述: 导入招标指定分析费用项
    '*返回:
    Function ImportOtherCost() As Boolean
        ' Writes the first cost record's formula into the total-investment row and locks it. An
        ' empty table fails the step.
        Dim myRec As ADODB.Recordset
        Dim pRow As Integer
        myRec = New ADODB.Recordset
        Dim SQL As String
        SQL = "select * from td_OtherCost "
        If myRec.State = 1 Then myRec.Close()
        myRec.Open(SQL, CNN, 3, 1)
        If myRec.RecordCount > 0 Then
            pRow = GetPRowbyCode("GCSJ") '工程总投资在主界面中的行号
            If pRow > -1 Then
                FrmMAIN.Grid8.Cell(pRow, 2).Text = myRec.Fields("otco_Formula").Value.ToString '工程总投资
                FrmMAIN.Grid8.Cell(pRow, 2).Locked = True
            End If
        Else
            MsgBox("招标指定分析费用项表不存在！")
            myRec.Close()
            Return False
        End If
        FrmMAIN.Grid8.Refresh()
        myRec.Close()
        Return True
    End Function
    '***********************************
    '*描述: 导入材料表
    '*返回:
    Function ImportBasicList() As Boolean
        ' Merges materials into FCLK.GRID1 by the code in column 1. Every row with a matching code
        ' is updated and locked, because the scan does not stop at the first match. A code with no
        ' match is appended as a new row.
        Dim myRec As ADODB.Recordset
        Dim pRow2 As Integer
        Dim LK_valid As Boolean
        myRec = New ADODB.Recordset
        Dim SQL As String
        SQL = "select * from td_BasicList   "
        If myRec.State = 1 Then myRec.Close()
        myRec.Open(SQL, CNN)
        With FCLK.GRID1
            Do While Not myRec.EOF
                LK_valid = False
                ' Row 0 is excluded from the search.
                For pRow2 = 1 To .Rows - 1
                    If .Cell(pRow2, 1).Text = myRec.Fields("bali_Code").Value.ToString Then
                        .Cell(pRow2, 2).Text = myRec.Fields("bali_Name").Value.ToString
                        .Cell(pRow2, 3).Text = myRec.Fields("bali_Spec").Value.ToString
                        .Cell(pRow2, 4).Text = myRec.Fields("bali_Unit").Value.ToString
                        .Cell(pRow2, 8).Text = myRec.Fields("bali_Price").Value.ToString
                        If Not IsDBNull(myRec.Fields("bali_PriceHyder").Value) AndAlso Val(myRec.Fields("bali_PriceHyder").Value) <> 0 Then
                            .Cell(pRow2, 7).Text = myRec.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(pRow2, GRID_COL("备注")).Text = myRec.Fields("bali_Memo").Value.ToString '备注
                        ' State "2" marks a provisional material. It also records the tender's
                        ' material GUID and flags the row as a main material.
                        If myRec.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(pRow2, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(pRow2, GRID_COL("招标材料GUID")).Text = myRec.Fields("bali_BasicListID").Value.ToString
                            .Cell(pRow2, GRID_COL("主材")).Text = 1
                        End If
                        .Row(pRow2).Locked = True '行锁定
                        LK_valid = True
                    End If
                Next
                ' When the For loop ends, pRow2 equals the old row count, which is the index of
                ' the row AddItem appends. With 5 rows the loop leaves pRow2 at 5, and the new row
                ' is row 5. The pRow2 references below therefore address the new row.
                If Not LK_valid Then '没找到，在后面添加
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = myRec.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = myRec.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = myRec.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = myRec.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = myRec.Fields("bali_Price").Value.ToString
                    If Not IsDBNull(myRec.Fields("bali_PriceHyder").Value) AndAlso Val(myRec.Fields("bali_PriceHyder").Value) <> 0 Then
                        .Cell(pRow2, 7).Text = myRec.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = myRec.Fields("bali_Memo").Value.ToString         '备注
                    If myRec.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = myRec.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(pRow2).Locked = True '行锁定
                End If
                myRec.MoveNext()
            Loop
            ' Redraw is turned on and the grid refreshed once, after all rows are merged.
            .AutoRedraw = True
            .Refresh()
        End With
        myRec.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of the named audit parameter. On Error Resume Next skips any failure, such
    ''' as a missing parameter, and the function then returns its default value.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        Dim SQL As String
        On Error Resume Next
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills the four value cells of GridZB. Row 3 divides the rate by 10, so 5 becomes "0.5%". Row
    ''' 4 computes AssurePrice×10000×ZRXRate/100/10, so AssurePrice 2 and ZRXRate 3 give 60.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = CDbl(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(4, 3).Text = CDbl(Getxmxx("AssurePrice")) * 10000 * CDbl(Getxmxx("ZRXRate")) / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the project memo into the rich text box. No return value is ever assigned, and errors
    ''' are skipped by On Error Resume Next.
    ''' </summary>
    Public Function Getzbbzsm() As String
        Dim SQL As String
        On Error Resume Next
        SQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        '获取"招标编制说明"
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

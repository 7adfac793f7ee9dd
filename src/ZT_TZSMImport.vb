' Imports a tender file, which is a database, into the program's grids. The chosen file is copied
' to ZT_TempPath and opened as CNN, then Button_Click runs the steps in a fixed order.
' ImportTenderFile checks the project and area first, GridM is cut back to one data row, and
' ImportManageNode fills that row. After that, each section is appended to GridM in turn, so the
' grid keeps the order of these calls. The materials grid, project parameters and memo are filled
' last. The single-row queries share the module recordset RST, while the row-appending methods
' open their own recordsets. mysuccess collects missing-node failures and decides whether the
' result is locked.
Imports ADODB
Imports FlexCell
Public Class ZT_TZSMImport
    ''' <summary>
    ''' Cleared when the type-1 node or any of the three specialty management nodes is missing. It
    ''' decides whether the grids are locked and the form closed.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Runs the whole import and drives the progress bar from 0 to 100. On success it locks the
    ''' imported grids and closes Tenderfrm. On failure it leaves the form open and the grids
    ''' editable. The temp copy and the connection are released on every path that gets past the
    ''' empty-path check.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty or blank path only moves focus back to the box, so no file is copied and no
        ' connection is opened.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim Aguid As String
        Dim myFile As String
        Dim AzbFile As String = Tenderfrm.TextBox1.Text
        ' Reset on every run so a failure from an earlier attempt does not carry over.
        mysuccess = True
        ModuleZTcontrol.initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All queries work on this copy rather than on the user's file, and the copy is deleted at
        ' the end.
        FileCopy(AzbFile, ModuleZTcontrol.ZT_TempPath)
        ModuleZTcontrol.connectdatebase()
        ' These global flags hold one set of values while rows are appended. Both exit paths put
        ' them back to the opposite values.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A missing project row, a missing version row or an area mismatch stops the import before
        ' any GridM row is touched. The flags are restored and the temp file is deleted here as
        ' well.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            ModuleZTcontrol.Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Repainting is suspended while many rows are appended and turned back on once XMQDJLS and
        ' Jllevel have run.
        FXMQD.GridM.AutoRedraw = False
        ' Leaves the fixed header row and one data row, row 1, which ImportManageNode fills; every
        ' section below is appended after it.
        FXMQD.GridM.Rows = 2
        ' Always returns True. A missing type-1 node shows a message and clears mysuccess.
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in that order. A missing node shows a message and
        ' clears mysuccess, but the remaining sections are still imported so the user sees
        ' everything that exists.
        Aguid = GetGuidByAtype(1)
        If Aguid <> "" Then
            ImportBudgetNode(Aguid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Aguid = GetGuidByAtype(2)
        If Aguid <> "" Then
            ImportBudgetNode(Aguid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Aguid = GetGuidByAtype(11)
        If Aguid <> "" Then
            ImportBudgetNode(Aguid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' The measures, other-item and other-spec sections are appended unconditionally; their
        ' return values are always True and are not checked.
        ImportMeasuresNode()
        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        Tenderfrm.Label2.Text = "正在导入其他专业表..."
        ImportOtherSpec()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Fills the materials grid FCLK.GRID1, not GridM.
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flag values and again after they are restored.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        ModuleZTcontrol.freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Only when every node check passed are the grids locked, the menu updated, myAL and myhf
        ' cleared, and the form closed.
        If mysuccess Then
            ModuleZTcontrol.LockFXMQD_GridM()
            ModuleZTcontrol.LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            ModuleZTcontrol.UpdateZTMenuItem()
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
        ' Runs after both the success and the failure message, so the temp copy never outlives the
        ' import.
        ModuleZTcontrol.Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    ''' <summary>
    ''' Writes the type-1 management node ID onto row 1 of GridM. It must run after GridM is reset
    ''' to two rows and before any section appends rows; otherwise row 1 would hold a section row.
    ''' Only the first matching record is used.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim mySql As String
        Dim t_GridM As Grid
        mySql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' A static cursor is opened so RecordCount holds the real count; the emptiness test
        ' depends on that.
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            t_GridM = FXMQD.GridM
            t_GridM.Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString '招标文件专业节点ID
            t_GridM.Cell(1, 20).Tag = 1
            t_GridM.Cell(1, 22).Tag = 1
            t_GridM = Nothing
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Makes three checks in order, each against the module recordset. First it reads the file
    ''' version when present. It then requires a project row, which sets ZT_PGuid and fills the
    ''' project grid. Finally it requires a version row whose area ID matches ZT_AreaID.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim mySql As String
        Dim N As Integer
        mySql = "select * from TenderFile  "
        ' Each query first closes RST if it is still open, because earlier steps and other methods
        ' can leave it open.
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString '招标文件版本
        End If
        RST.Close()
        mySql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString '项目ID
            ' GetPRowbyCode gives -1 when the code row is absent, and the cell is then skipped.
            ' Only the project-name cell is locked; the code cell stays editable.
            N = GetPRowbyCode("GCMC")
            If N > -1 Then
                FrmMAIN.Grid8.Cell(N, 2).Text = RST.Fields("proj_Name").Value.ToString '项目名称
                FrmMAIN.Grid8.Cell(N, 2).Locked = True
            End If
            N = GetPRowbyCode("HTBH")
            If N > -1 Then
                FrmMAIN.Grid8.Cell(N, 2).Text = RST.Fields("proj_Code").Value.ToString '项目编号
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        mySql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed before comparing, so IDs that differ only in surrounding
            ' spaces still match.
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
    ''' <summary>
    ''' Returns the ID of the first management node with the given spec type, or "" when there is
    ''' none; Button_Click treats "" as the missing-node case. RST is left open, so the next query
    ''' using RST closes it first.
    ''' </summary>
    Function GetGuidByAtype(ASpecType As Integer) As String
        GetGuidByAtype = ""
        Dim mySql As String
        mySql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString '招标文件专业节点ID
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows to GridM and gives both the level ALevel+1 in the column-5 tag. For
    ''' example, ALevel 2 gives two rows tagged 3.
    ''' </summary>
    Sub AddNullRow(ALevel As Integer)
        Dim t_GridM As Grid
        t_GridM = FXMQD.GridM
        With t_GridM
            .AddItem("", True) '第一层节点  层次代码是3位数 
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True) '第一层节点  层次代码是3位数 
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
        t_GridM = Nothing
    End Sub
    ''' <summary>
    ''' Appends one GridM row per budget node under the given management node. Rows come in IdxCode
    ''' order, so with 3-digit segments a parent such as "001" sorts before "001002". A separate
    ''' recordset is used so that RST is left untouched.
    ''' </summary>
    Function ImportBudgetNode(AGuid As String, ByRef AType As Integer) As Boolean
        Dim mySql As String
        Dim Alevel As Integer
        Dim t_Recordset As ADODB.Recordset
        t_Recordset = New ADODB.Recordset
        mySql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If t_Recordset.State = 1 Then t_Recordset.Close()
        t_Recordset.Open(mySql, CNN)
        Dim ss As String
        Do Until t_Recordset.EOF
            With FXMQD.GridM
                ' The level comes from the code length in 3-character segments, plus one. "001"
                ' gives Int(1)+1 = 2, "001002" gives 3, and a 4-character code gives Int(1.33)+1 =
                ' 2.
                Alevel = Int(t_Recordset.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1 '6位
                .AddItem("", True) '第一层节点  层次代码是3位数 
                ' Code "001" takes the management node ID and the AType tag in column 21. "002"
                ' takes the management node ID and tag 6. Every other row keeps its own budget
                ' node ID.
                If t_Recordset.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("buno_ManageNodeID").Value.ToString '编码001替换管理节点ID
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf t_Recordset.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("buno_ManageNodeID").Value.ToString '编码002替换管理节点ID
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Read after AddItem, .Rows is the new row's index plus one. For example, if the
                ' new row is row 4, the tag is 5.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = t_Recordset.Fields("buno_Idx").Value.ToString '序号
                .Cell(.Rows - 1, 5).Text = t_Recordset.Fields("buno_Code").Value.ToString '编码
                .Cell(.Rows - 1, 6).Text = t_Recordset.Fields("buno_Name").Value.ToString '名称
                .Cell(.Rows - 1, 7).Text = t_Recordset.Fields("buno_JobIdentity").Value.ToString '项目特征
                .Cell(.Rows - 1, 10).Text = t_Recordset.Fields("buno_Unit").Value.ToString '单位
                .Cell(.Rows - 1, 19).Text = t_Recordset.Fields("buno_JobContent").Value.ToString '工程内容
                ' Quantity is filled only for type "2" rows. Val normalises the number, so "12.50"
                ' is shown as "12.5" and NULL gives an empty cell.
                If t_Recordset.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(t_Recordset.Fields("buno_Amount").Value), "", CStr(Val(t_Recordset.Fields("buno_Amount").Value))) '数量
                End If
                ' For provisional-price rows (BudgetType "1"), each price column is filled only
                ' when its value is neither NULL nor zero; otherwise the cell keeps whatever it
                ' already holds.
                If t_Recordset.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目" '是否暂定
                    If IsDBNull(t_Recordset.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(t_Recordset.Fields("buno_BidPriceHyder").Value) = 0 Then
                        Else
                            .Cell(.Rows - 1, 15).Text = t_Recordset.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(t_Recordset.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(t_Recordset.Fields("buno_EquPriceHyder").Value) = 0 Then
                        Else
                            .Cell(.Rows - 1, 16).Text = t_Recordset.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = t_Recordset.Fields("buno_Memo").Value.ToString '备注
                .Cell(.Rows - 1, 48).Text = t_Recordset.Fields("buno_PonitBill").Value.ToString
            End With
            t_Recordset.MoveNext()
        Loop
        t_Recordset.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the measures section to GridM in IdxCode order, using the same level rule as
    ''' ImportBudgetNode.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim mySql As String
        Dim Alevel As Integer
        Dim t_Recordset As ADODB.Recordset
        t_Recordset = New ADODB.Recordset
        mySql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If t_Recordset.State = 1 Then t_Recordset.Close()
        t_Recordset.Open(mySql, CNN)
        Dim ss As String
        Do Until t_Recordset.EOF
            With FXMQD.GridM
                Alevel = Int(t_Recordset.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1 '6位
                .AddItem("", True) '第一层节点  层次代码是3位数 
                ' The "001" row gets a freshly generated upper-case GUID instead of a stored ID,
                ' plus the string tag "4".
                If t_Recordset.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Builds a "hyder,under" pair in the column-17 tag, leaving out whichever side is
                ' zero. Hyder 100 and under 80 give "100,80"; hyder 0 and under 80 give ",80";
                ' hyder 100 and under 0 give "100,".
                If Val(t_Recordset.Fields("meno_BidPriceHyder").Value.ToString) = 0 Then
                Else
                    .Cell(.Rows - 1, 17).Tag = t_Recordset.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(t_Recordset.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & t_Recordset.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = t_Recordset.Fields("meno_Idx").Value.ToString '序号
                .Cell(.Rows - 1, 5).Text = t_Recordset.Fields("meno_Code").Value.ToString '编码
                .Cell(.Rows - 1, 6).Text = t_Recordset.Fields("meno_Name").Value.ToString '名称
                .Cell(.Rows - 1, 7).Text = t_Recordset.Fields("meno_JobIdentity").Value.ToString '项目特征
                .Cell(.Rows - 1, 10).Text = t_Recordset.Fields("meno_Unit").Value.ToString '单位
                .Cell(.Rows - 1, 19).Text = t_Recordset.Fields("meno_JobContent").Value.ToString
                ' Quantity is filled only for type "2" rows, as in the budget section.
                If t_Recordset.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(t_Recordset.Fields("meno_Amount").Value), "", CStr(Val(t_Recordset.Fields("meno_Amount").Value))) '数量
                End If
                .Cell(.Rows - 1, 20).Text = t_Recordset.Fields("meno_Memo").Value.ToString '备注
            End With
            t_Recordset.MoveNext()
        Loop
        t_Recordset.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the other-items section to GridM, skipping the "001" record. Quantity, unit price
    ''' and total are filled for every row.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim mySql As String
        Dim Alevel As Integer
        Dim t_Recordset As ADODB.Recordset
        t_Recordset = New ADODB.Recordset
        mySql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If t_Recordset.State = 1 Then t_Recordset.Close()
        t_Recordset.Open(mySql, CNN)
        Dim ss As String
        Do Until t_Recordset.EOF
            ' The cursor is moved forward in both branches, so a skipped row cannot stall the
            ' loop.
            If t_Recordset.Fields("otno_IdxCode").Value.ToString = "001" Then '其他列表都没有001节点 
                t_Recordset.MoveNext()
            Else
                With FXMQD.GridM
                    ' This level has no +1, unlike the other sections: "002" gives 1 and "002001"
                    ' gives 2.
                    Alevel = Int(t_Recordset.Fields("otno_IdxCode").Value.ToString.Length / 3) '3位
                    .AddItem("", True) '第一层节点  层次代码是3位数 
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("otno_OtherNodeID").Value.ToString
                    ' Val turns a NULL or non-numeric type into 0.
                    .Cell(.Rows - 1, 21).Tag = Val(t_Recordset.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = Alevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = t_Recordset.Fields("otno_Idx").Value.ToString '序号
                    .Cell(.Rows - 1, 5).Text = t_Recordset.Fields("otno_Code").Value.ToString '编码
                    .Cell(.Rows - 1, 6).Text = t_Recordset.Fields("otno_Name").Value.ToString '名称
                    .Cell(.Rows - 1, 10).Text = t_Recordset.Fields("otno_Unit").Value.ToString '单位
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(t_Recordset.Fields("otno_Amount").Value), "", CStr(Val(t_Recordset.Fields("otno_Amount").Value))) '数量
                    .Cell(.Rows - 1, 15).Text = t_Recordset.Fields("otno_Price").Value.ToString '综合单价
                    .Cell(.Rows - 1, 17).Text = t_Recordset.Fields("otno_Total").Value.ToString '合价
                    .Cell(.Rows - 1, 20).Text = t_Recordset.Fields("otno_Memo").Value.ToString '备注
                End With
                t_Recordset.MoveNext()
            End If
        Loop
        t_Recordset.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the AWHL node section to GridM, using the same level rule and "001" handling as the
    ''' budget section but with tag 6.
    ''' </summary>
    Function ImportOtherSpec() As Boolean
        Dim mySql As String
        Dim Alevel As Integer
        Dim t_Recordset As ADODB.Recordset
        t_Recordset = New ADODB.Recordset
        mySql = "select * from td_AWHLNode  order by ahno_IdxCode asc"
        If t_Recordset.State = 1 Then t_Recordset.Close()
        t_Recordset.Open(mySql, CNN)
        Dim ss As String
        Do Until t_Recordset.EOF
            With FXMQD.GridM
                Alevel = Int(t_Recordset.Fields("ahno_IdxCode").Value.ToString.Length / 3) + 1 '6位
                .AddItem("", True) '第一层节点  层次代码是3位数 
                If t_Recordset.Fields("ahno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("ahno_ManageNodeID").Value.ToString '编码001替换管理节点ID
                    .Cell(.Rows - 1, 21).Tag = 6
                    .Cell(.Rows - 1, 3).Text = t_Recordset.Fields("ahno_Idx").Value.ToString '序号
                Else
                    .Cell(.Rows - 1, 1).Tag = t_Recordset.Fields("ahno_AWHLNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = t_Recordset.Fields("ahno_Idx").Value.ToString '序号
                .Cell(.Rows - 1, 5).Text = t_Recordset.Fields("ahno_Code").Value.ToString '编码
                .Cell(.Rows - 1, 6).Text = t_Recordset.Fields("ahno_Name").Value.ToString '名称
                .Cell(.Rows - 1, 10).Text = t_Recordset.Fields("ahno_Unit").Value.ToString '单位
                ' IIf evaluates both branches, so Val is also called when the amount is NULL; its
                ' result is then discarded and the cell gets "".
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(t_Recordset.Fields("ahno_Amount").Value), "", Val(t_Recordset.Fields("ahno_Amount").Value)) '数量
                ' Unlike the budget section, a non-NULL price marks the row provisional even when
                ' the price is zero, and the total is copied along with it.
                If IsDBNull(t_Recordset.Fields("ahno_BidPriceHyder").Value) Then
                Else
                    .Cell(.Rows - 1, 23).Text = "暂定价项目" '是否暂定
                    .Cell(.Rows - 1, 15).Text = t_Recordset.Fields("ahno_BidPriceHyder").Value.ToString
                    .Cell(.Rows - 1, 17).Text = t_Recordset.Fields("ahno_Total").Value.ToString '合价
                End If
                .Cell(.Rows - 1, 20).Text = t_Recordset.Fields("ahno_Memo").Value.ToString '备注
            End With
            t_Recordset.MoveNext()
        Loop
        t_Recordset.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1 by code. Every existing row whose column-1
    ''' text equals the code is filled and locked. The scan does not stop at the first match, so
    ''' duplicate codes are all updated. A code with no matching row gets a new row appended.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim mySql As String
        Dim Alevel As Integer
        Dim t_Recordset As ADODB.Recordset
        Dim t_find As Boolean
        t_Recordset = New ADODB.Recordset
        mySql = "select * from td_BasicList   "
        If t_Recordset.State = 1 Then t_Recordset.Close()
        t_Recordset.Open(mySql, CNN)
        Dim t_ZBClGrid As Grid
        t_ZBClGrid = FCLK.GRID1
        Dim ss As String
        Do Until t_Recordset.EOF
            t_find = False
            For Alevel = 1 To t_ZBClGrid.Rows - 1
                If t_ZBClGrid.Cell(Alevel, 1).Text = t_Recordset.Fields("bali_Code").Value.ToString Then
                    t_ZBClGrid.Cell(Alevel, 2).Text = t_Recordset.Fields("bali_Name").Value.ToString '名称
                    t_ZBClGrid.Cell(Alevel, 3).Text = t_Recordset.Fields("bali_Spec").Value.ToString '规格
                    t_ZBClGrid.Cell(Alevel, 4).Text = t_Recordset.Fields("bali_Unit").Value.ToString '单位
                    t_ZBClGrid.Cell(Alevel, 8).Text = t_Recordset.Fields("bali_Price").Value.ToString '原始价格
                    ' A zero or empty provisional price leaves column 7 as it was.
                    If Val(t_Recordset.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        t_ZBClGrid.Cell(Alevel, 7).Text = t_Recordset.Fields("bali_PriceHyder").Value.ToString '暂定价
                    End If
                    t_ZBClGrid.Cell(Alevel, GRID_COL("备注")).Text = t_Recordset.Fields("bali_Memo").Value.ToString '备注
                    ' State "2" marks a provisional material, stores its tender GUID and sets the
                    ' main-material column to 1. Columns here are looked up by header name through
                    ' GRID_COL.
                    If t_Recordset.Fields("bali_State").Value.ToString = "2" Then
                        t_ZBClGrid.Cell(Alevel, GRID_COL("暂定材料")).Text = "暂定价材料" '暂定材料
                        t_ZBClGrid.Cell(Alevel, GRID_COL("招标材料GUID")).Text = t_Recordset.Fields("bali_BasicListID").Value.ToString
                        t_ZBClGrid.Cell(Alevel, GRID_COL("主材")).Text = 1
                    End If
                    t_ZBClGrid.Row(Alevel).Locked = True
                    t_find = True
                End If
            Next Alevel
            If t_find = False Then
                t_ZBClGrid.AddItem("", True) '第一层节点  层次代码是3位数 
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, 1).Text = t_Recordset.Fields("bali_Code").Value.ToString '编码
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, 2).Text = t_Recordset.Fields("bali_Name").Value.ToString '名称
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, 3).Text = t_Recordset.Fields("bali_Spec").Value.ToString '规格
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, 4).Text = t_Recordset.Fields("bali_Unit").Value.ToString '单位
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, 8).Text = t_Recordset.Fields("bali_Price").Value.ToString '原始价格
                If Val(t_Recordset.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                    t_ZBClGrid.Cell(Alevel, 7).Text = t_Recordset.Fields("bali_PriceHyder").Value.ToString '暂定价
                End If
                t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, GRID_COL("备注")).Text = t_Recordset.Fields("bali_Memo").Value.ToString '备注
                If t_Recordset.Fields("bali_State").Value.ToString = "2" Then
                    t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料" '暂定材料
                    t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, GRID_COL("招标材料GUID")).Text = t_Recordset.Fields("bali_BasicListID").Value.ToString
                    t_ZBClGrid.Cell(t_ZBClGrid.Rows - 1, GRID_COL("主材")).Text = 1
                End If
                t_ZBClGrid.Row(Alevel).Locked = True
            End If
            t_Recordset.MoveNext()
        Loop
        t_ZBClGrid.AutoRedraw = True
        t_ZBClGrid.Refresh()
        t_ZBClGrid = Nothing
        t_Recordset.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of the named audit parameter from the first matching row. Errors are
    ''' skipped, so a missing parameter leaves the result unassigned instead of raising.
    ''' </summary>
    Function Getxmxx(ASpecType As String) As String
        On Error Resume Next
        Dim mySql As String
        mySql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills column 3 of GridZB from four audit parameters.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BidPriceBudg")
            ' Row 2 shows the rate followed by "%".
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' Row 3 divides the rate by 10 before adding "%", so a stored 25 shows as "2.5%".
            .Cell(3, 3).Text = (CDbl(Getxmxx("YQXRate")) / 10) & "%"
            ' Row 4 is AssurePrice×10000×ZRXRate/100/10. For example, 5 and 2 give
            ' 5×10000×2/100/10 = 100.
            .Cell(4, 3).Text = (CDbl(Getxmxx("AssurePrice")) * 10000 * CDbl(Getxmxx("ZRXRate")) / 100 / 10)
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project row's memo into the main form's rich text box; the function sets no
    ''' return value.
    ''' </summary>
    Function Getzbbzsm() As String
        ' Errors are skipped, so a missing project row leaves the text box as it
        ' was.
        On Error Resume Next

        Dim mySql As String
        mySql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(mySql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

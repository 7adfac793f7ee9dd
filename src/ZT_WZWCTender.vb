' Exports the quantities grid FXMQD.GridM and the material grid FCLK.GRID1 into a copy of a blank
' tender template, one table at a time, then copies the filled file to the path typed on
' Tenderfrm. Button_Click drives the run: it copies the template to a temporary path, opens the
' connection, calls the Out* methods in a fixed order while moving the progress bar, and closes
' the connection in Finally. Every insert carries the shared project GUID ZT_PGuid. Row GUIDs are
' written back into grid cell tags, so later methods and later exports see the same IDs. Grid rows
' are grouped into sections by the tag in column 21 and nested by the level held in the column 5
' tag, while the mysuccess field collects step failures and decides the final outcome.
Imports ADODB
Imports FlexCell
Imports System.Data.OleDb

Public Class ZT_WZWCTender
    Private mysuccess As Boolean
    Private myDataAdapter As OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow, intCurrentCol As Integer

    '公用导出
    Public Sub Button_Click()
        ' Runs the whole export. A blank target path only moves focus back to the text box and
        ' ends without touching any file or the database.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim myFilePath As String
        Dim n As Integer
        myFilePath = Tenderfrm.TextBox1.Text
        ' ZT_PGuid is kept once set, so exporting again reuses the same project ID; a new
        ' upper-case GUID is made only while it is still blank.
        If ZT_PGuid = "" Then ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        ' An existing file at the target path is removed before anything else, so a run that
        ' throws later leaves no file there at all.
        If My.Computer.FileSystem.FileExists(myFilePath) Then My.Computer.FileSystem.DeleteFile(myFilePath)
        '拷贝空白标底的标准到临时目录
        mysuccess = True
        initPath()  '初始化路径，临时目录赋值，将模版拷贝到临时文件夹
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' OutProject reports a blank project code through mysuccess, but its return value is not
        ' checked here, so the export carries on.
        OutProject()
        OutVerInfo()
        ' Order matters: OutManageNode gives the section rows tagged 1, 2 and 11 their GUID tags,
        ' which OutBudgetNode reads as the manage-node ID and OutCostSum writes as
        ' cosu_ManageNodeID.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' GetPositionBySign returns only the first row carrying the tag, so only that section's
        ' tree is exported here; -1 means no row has the tag, and the step is skipped with a
        ' message.
        n = GetPositionBySign(1)
        If n <> -1 Then
            OutBudgetNode(n)
        Else
            MsgBox("建筑工程，没有找到！") : mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        n = GetPositionBySign(2)
        If n <> -1 Then
            OutBudgetNode(n)
        Else
            MsgBox("机电设备及安装工程，没有找到！") : mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        n = GetPositionBySign(11)
        If n <> -1 Then
            OutBudgetNode(n)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！") : mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        n = GetPositionBySign(4)
        If n <> -1 Then
            OutMeasuresNode(n)
        Else
            MsgBox("施工临时工程，没有找到！") : mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        n = GetPositionBySign(5)
        If n <> -1 Then
            OutOtherNode(n)
        Else
            MsgBox("其他项目，没有找到！") : mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表..."
        OutOtherCost()

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()  '  basicdj表 弃去

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
        ' Finally closes the connection even when an insert throws; the exception still
        ' propagates, so the copy and the messages below are skipped in that case.
        Closeconnectdatebase()
        End Try

        ' The temporary file is copied to the target whether or not mysuccess is set, so a partly
        ' filled file is still produced; only a successful run deletes the temporary copy and
        ' closes the form.
        FileCopy(ZT_TempPath, myFilePath) '标底拷贝成功
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If
    End Sub

    'SQL 文本值中的单引号转义
    Private Function SqlText(ByVal value As String) As String
        ' Doubles each single quote so a text value can sit inside a quoted SQL literal, e.g. a'b
        ' becomes a''b. Only cell and field text goes through it; GUID tags and numbers are
        ' concatenated as they are.
        Return Replace(value, "'", "''")
    End Function

    '导出工程信息 
    Function OutProject() As Boolean
        ' Reads eight project fields through GetValueList6 into local strings and writes one
        ' td_Project row. A blank Proj_Code clears mysuccess and returns False without inserting
        ' anything.
        Dim str1 As String
        Dim Proj_Code As String = ""
        Dim Proj_Name As String = ""
        Dim Proj_AuditArea As String = ""
        Dim Proj_AuditCode As String = ""
        Dim Proj_AuditDate As String = ""
        Dim Proj_WriteDate As String = ""
        Dim Proj_WriteName As String = ""
        Dim Proj_Area As String = ""
        GetValueList6(Proj_Code, Proj_Area, Proj_Name, Proj_WriteName, Proj_WriteDate, Proj_AuditArea, Proj_AuditCode, Proj_AuditDate)
        If Proj_Code = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Values bind to the column list by position, so the order of the arguments after
        ' proj_Type decides which column each field fills; proj_Area gets ZT_AreaID and proj_Type
        ' the constant 2.
        str1 = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        str1 = str1 & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        str1 = str1 & ",'" & SqlText(Proj_AuditArea) & "','" & SqlText(Proj_WriteDate) & "','" & SqlText(Proj_AuditDate) & "'"
        str1 = str1 & ",'" & SqlText(Proj_WriteName) & "','" & SqlText(Proj_Code) & "','" & SqlText(Proj_AuditCode) & "')"
        CNN.Execute(str1)
        Return True
    End Function
    '导出版本信息
    Function OutVerInfo() As Boolean
        ' Writes one td_VerInfo row for the project, with vein_Budget fixed at 3 and vein_Struct
        ' at 1.
        Dim myString As String = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        myString = myString & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(myString)
        Return True
    End Function
    '回写表 标底和标准文件
    Function UpdateTenderFile() As Boolean
        ' The UPDATE has no WHERE clause, so every row of TenderFile gets the area ID and the
        ' value EncryptStr makes from the project GUID joined with a fixed suffix.
        Dim myUpdate As String
        myUpdate = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"
        CNN.Execute(myUpdate)
        Return True
    End Function

    '导出项目管理节点表td_ManageNode----水利特殊公用
    Function OutManageNode() As Boolean
        ' Builds a three-level manage-node tree: a fixed root named 整体工程, a 单位工程 node whose ID is
        ' the tag of grid row 1, and one child for each section row tagged 1, 2 or 11.
        Dim j As Integer
        Dim str1, Parentid, MNodeid As String
        ' Row 1's tag is the 单位工程 ID; a blank tag gets a new GUID that stays in the grid, so
        ' OutCostSum later writes the same ID.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        Parentid = FXMQD.GridM.Cell(1, 1).Tag
        ' Opens the connection again when its ADODB state is 0 (closed), so the inserts below have
        ' an open connection.
        If CNN.State = 0 Then connectdatebase()
        str1 = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str1 = str1 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        str1 = str1 & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(str1)
        str1 = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str1 = str1 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        str1 = str1 & "('" & ZT_PGuid & "','" & Parentid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(str1)

        ' j counts only matching rows, so section rows at grid rows 3 and 7 get codes 1 and 2 and
        ' index codes GetTreedxIndex("001001", 1) and GetTreedxIndex("001001", 2). The scan starts
        ' at row 2 because row 1 is the 单位工程 node.
        j = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    MNodeid = .Cell(i, 1).Tag
                    str1 = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    str1 = str1 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & MNodeid & "','" & Parentid & "','" & GetTreedxIndex("001001", j) & "'," & j
                    ' mano_SpecType holds the section tag itself (1, 2 or 11), concatenated
                    ' unquoted; only those numeric tags pass the test above.
                    str1 = str1 & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(str1)
                    j = j + 1
                End If
            Next i
        End With
        Return True
    End Function

    '得到项目划分表的特性行号
    Function GetPositionBySign(ByVal Asign As String) As Integer
        ' Scans every grid row from row 0 and returns the first row whose column 21 tag equals
        ' Asign, or -1 when none does. Callers pass integers such as 11, which become the string
        ' "11" for the comparison.
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    GetPositionBySign = i
                    Exit Function
                End If
            Next i
        End With
        GetPositionBySign = -1
    End Function
    '导出永久工程量清单表td_BudgetNode
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        ' Writes the section row at AIndex as the root of a td_BudgetNode tree, then walks the
        ' rows below it and turns each task row into a child node with a parent ID and a
        ' hierarchical index code.
        Dim str1 As String

        Dim MParentid() As String
        Dim Midxcode() As String
        Dim mLevel() As Integer
        Dim mchildIndex As Integer
        Dim mbudgettype As Integer
        Dim Ind As Integer
        Dim i, j As Integer, lvl As Integer, mBudget As Double
        Dim k As Integer, pokehav As Integer
        '定义关键值   
        ReDim MParentid(20)
        ReDim Midxcode(20)
        ReDim mLevel(20)
        For i = 0 To 19
            mLevel(i) = 1
        Next i
        With FXMQD.GridM
            Dim mMNodeID = ""
            mMNodeID = FXMQD.GridM.Cell(1, 1).Tag
            ' The section row's tag, set earlier by OutManageNode, ties every budget node of this
            ' tree to its manage node.
            Dim mKindID = .Cell(AIndex, 1).Tag ' 取项目节点的 guid  对应 id
            ' A column 48 text of 1 sets buno_PonitBill to 1; any other text gives 0.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then pokehav = 1 Else pokehav = 0 '保持暂定
            str1 = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            str1 = str1 & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & mKindID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            str1 = str1 & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text)
            str1 = str1 & "'," & pokehav & ")"
            CNN.Execute(str1)
            ' The section's own level is seeded as the root, so its direct children read MParentid
            ' and Midxcode one level above their own.
            lvl = Int(.Cell(AIndex, 5).Tag)
            MParentid(lvl) = "00000000-0000-0000-0000-000000000000"
            Midxcode(lvl) = "001"
            ' Visits as many rows after the section as FindNode(AIndex + 1).ChildrenCount reports;
            ' rows are read by grid position, so the grid order must follow that node's children.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                mbudgettype = -1
                k = Int(.Cell(i + AIndex, 5).Tag)

                ' Moving up to a shallower level k resets the ordinals of all deeper levels to 1,
                ' so a new subtree numbers its children from 1 again. Example: after rows at
                ' levels 2, 3, 3, a row at level 2 resets levels 3 to 19, and the next level 3 row
                ' gets ordinal 1.
                If lvl > k Then
                    For j = k + 1 To 19 : mLevel(j) = 1 : Next j
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then pokehav = 1 Else pokehav = 0 '保持暂定

                lvl = Int(.Cell(i + AIndex, 5).Tag)
                mchildIndex = mLevel(lvl)
                ' Every visited row, exported or not, gets a GUID tag and becomes the recorded
                ' parent and index code for its level.
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                MParentid(lvl) = .Cell(i + AIndex, 1).Tag
                Midxcode(lvl) = GetTreedxIndex(Midxcode(lvl - 1), mchildIndex)
                ' Type 1: code and name filled and column 12 blank. Type 2: column 12 also filled
                ' and DEMC on column 23 is False. Any other row stays -1, is not inserted, and
                ' does not advance its level's ordinal.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    mbudgettype = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    mbudgettype = 2
                End If

                If mbudgettype <> -1 Then   '任务项
                    ' Only exported rows advance the ordinal, so two task siblings separated by a
                    ' skipped row still get ordinals 1 and 2.
                    mLevel(lvl) = mchildIndex + 1  '确定本序号的子节点序号
                    ' A zero quantity in column 12 is written as an amount of 1; a quantity of 2.5
                    ' is written as 2.5.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        mBudget = 1
                    Else
                        mBudget = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    ' Rows marked 暂定价项目 also write columns 15 and 16 into the two price columns
                    ' and set buno_BudgetType to 1; other rows get 0 and leave the price columns
                    ' out. In VB an empty cell text compares equal to Nothing, so a blank price
                    ' cell is written as null.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        Ind = 1
                        str1 = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        str1 = str1 & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        str1 = str1 & "('" & ZT_PGuid & "','" & mKindID & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1)
                        str1 = str1 & "','" & Midxcode(lvl) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mBudget & "'," & mbudgettype
                        If .Cell(i + AIndex, 15).Text = Nothing Then str1 = str1 + ",null" Else str1 = str1 + "," & .Cell(i + AIndex, 15).DoubleValue
                        If .Cell(i + AIndex, 16).Text = Nothing Then str1 = str1 + ",null" Else str1 = str1 + "," & .Cell(i + AIndex, 16).DoubleValue
                        str1 = str1 & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Ind & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                        str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & pokehav & ")"
                    Else
                        Ind = 0
                        str1 = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        str1 = str1 & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        str1 = str1 & "('" & ZT_PGuid & "','" & mKindID & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1)
                        str1 = str1 & "','" & Midxcode(lvl) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mBudget & "'," & mbudgettype
                        str1 = str1 & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Ind & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                        str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & pokehav & ")"
                    End If
                    CNN.Execute(str1)
                End If
            Next i
        End With
        Return True
    End Function

    'td_MeasuresNode 插入measureID 加入标识
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        ' Same tree walk as OutBudgetNode, for the temporary-works section, writing
        ' td_MeasuresNode rows. Every row uses the fixed manage-node ID in PGuid rather than a
        ' grid tag, and meno_BudgetType receives the row's column 21 tag instead of a
        ' provisional-price flag.
        Dim str1 As String
        Dim PGuid, MParentid() As String
        Dim Midxcode() As String
        Dim mLevel() As Integer
        Dim mchildIndex As Integer
        Dim i, j, Measurestype As Integer, lvl As Integer, PGammount As Double
        Dim k As Integer
        ReDim MParentid(20)
        ReDim Midxcode(20)
        ReDim mLevel(20)
        For i = 0 To 19
            mLevel(i) = 1 '设置每阶段的子节点序号全部为1
        Next i
        With FXMQD.GridM
            PGuid = "00000000-0000-0000-0000-000000000000"  '临建工程的id是特殊命名
            str1 = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            str1 = str1 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) _
            & "'"
            ' The root row is written with amount '1' and type 0 and has no budget type column.
            str1 = str1 & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(str1)
            lvl = Int(.Cell(AIndex, 5).Tag)  '层数
            MParentid(lvl) = "00000000-0000-0000-0000-000000000000"
            Midxcode(lvl) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Measurestype = -1
                k = Int(.Cell(i + AIndex, 5).Tag) '目标层
                If lvl > k Then
                    For j = k + 1 To 19 : mLevel(j) = 1 : Next j
                End If
                lvl = Int(.Cell(i + AIndex, 5).Tag) : mchildIndex = mLevel(lvl)
                If .Cell(i + AIndex, 1).Tag = "" Then '重命名GUID
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                MParentid(lvl) = .Cell(i + AIndex, 1).Tag  '项目GuID
                Midxcode(lvl) = GetTreedxIndex(Midxcode(lvl - 1), mchildIndex)  '项目排列顺序

                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then  '与计算底稿关联继承关系确定
                    Measurestype = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    Measurestype = 2
                End If
                If Measurestype <> -1 Then    '任务项
                    mLevel(lvl) = mchildIndex + 1  '确定本序号的子节点序号
                    ' Same amount rule as the budget tree: a zero quantity becomes 1.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        PGammount = 1
                    Else
                        PGammount = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    str1 = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    str1 = str1 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1) & "','" & Midxcode(lvl) _
                    & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                    str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & PGammount & "'," & Measurestype & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 21).Tag & "')"
                    CNN.Execute(str1)
                End If
            Next i
        End With
        Return True
    End Function
    'td_OtherNode 插入OtherID
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        ' Writes the other-items section as a td_OtherNode tree with two fixed top rows: a root
        ' named 根, and the section row itself at index code 001001, whose grid tag becomes the
        ' parent of the first-level children.
        Dim str1 As String
        Dim PGuid, MParentid() As String
        Dim Midxcode() As String
        Dim mLevel() As Integer
        Dim mchildIndex As Integer

        Dim i, j As Integer, lvl As Integer
        Dim k As Integer
        ReDim MParentid(20)
        ReDim Midxcode(20)
        ReDim mLevel(20)
        For i = 0 To 19
            mLevel(i) = 1
        Next i
        Dim moneytype, Mtax As Double
        With FXMQD.GridM
            PGuid = "00000000-0000-0000-0000-000000000000"
            str1 = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            str1 = str1 & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"

            str1 = str1 & ",'根','1'"
            str1 = str1 & ",'',0,0)"
            CNN.Execute(str1)
            ' The section row needs its GUID before its own insert, since that ID is also recorded
            ' as the parent for its level.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If

            str1 = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            str1 = str1 & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            ' The section row has otno_Type 5, otno_PaySign 2 and the all-zero parent ID.
            str1 = str1 & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"

            CNN.Execute(str1)
            ' Children are numbered below 001001, so the first child's code is
            ' GetTreedxIndex("001001", 1).
            lvl = Int(.Cell(AIndex, 5).Tag)
            MParentid(lvl) = .Cell(AIndex, 1).Tag
            Midxcode(lvl) = "001001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                k = Int(.Cell(i + AIndex, 5).Tag)
                If lvl > k Then
                    For j = k + 1 To 19 : mLevel(j) = 1 : Next j
                End If
                lvl = Int(.Cell(i + AIndex, 5).Tag) : mchildIndex = mLevel(lvl)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                MParentid(lvl) = .Cell(i + AIndex, 1).Tag
                Midxcode(lvl) = GetTreedxIndex(Midxcode(lvl - 1), mchildIndex)
                ' There is no column 12 test here: any row with code and name filled and DEMC on
                ' column 23 False is exported.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    mLevel(lvl) = mchildIndex + 1
                    ' With a zero column 12 the amount is 1 and the price comes from column 17;
                    ' otherwise the amount is column 12 and the price is column 15. Example:
                    ' quantity 0 and column 17 of 500 give amount 1 and price 500.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        moneytype = 1 : Mtax = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        moneytype = .Cell(i + AIndex, 12).DoubleValue
                        Mtax = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    Dim PaySign As Integer
                    ' The column 21 tag must be numeric: it is converted here into PaySign, which
                    ' fills otno_Type, while the literal written after it fills otno_PaySign.
                    PaySign = .Cell(i + AIndex, 21).Tag
                    ' Three layouts: 暂定价项目 rows get otno_PaySign 1 with a price; rows tagged 53
                    ' get otno_PaySign 1, a price and column 17 as otno_Total; all other rows get
                    ' a null price and otno_PaySign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        str1 = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        str1 = str1 & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1) & "','" & Midxcode(lvl) _
                        & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & moneytype & "'," & Mtax _
                         & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & PaySign & ",1)"
                    Else
                        If CDbl(.Cell(i + AIndex, 21).Tag) = 53 Then
                            str1 = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            str1 = str1 & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                            str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1) & "','" & Midxcode(lvl) _
                            & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                            str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & moneytype & "'," & Mtax _
                             & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & PaySign & ",1,"
                            str1 = str1 & .Cell(i + AIndex, 17).DoubleValue & ")"
                        Else
                            str1 = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            str1 = str1 & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                            str1 = str1 & "('" & ZT_PGuid & "','" & PGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & MParentid(lvl - 1) & "','" & Midxcode(lvl) _
                            & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                            str1 = str1 & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & moneytype & "',null" _
                             & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & PaySign & ",2)"
                        End If
                    End If
                    CNN.Execute(str1)   '插入表
                End If
            Next i
        End With

        Return True
    End Function
    '导出材料表td_BasicList
    Function OutBasicList() As Boolean
        ' Exports only the rows of FCLK.GRID1 whose 暂定材料 column reads 暂定价材料 into td_BasicList.
        ' Some columns are reached by name through GRID_COL, while code, name, spec, unit and the
        ' two prices use fixed column numbers.
        Dim i, MTDJType, Newtdjcount As Integer
        Dim str1 As String
        With FCLK.GRID1
            Newtdjcount = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A blank material GUID is filled in the grid itself, so a later export writes
                    ' the same ID again.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    '类型转化
                    MTDJType = GetBasictypeByCode(.Cell(i, 1).Text)
                    str1 = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    str1 = str1 & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & .Cell(i, GRID_COL("招标材料GUID")).Text & "','" & SqlText(.Cell(i, 1).Text)
                    str1 = str1 & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    str1 = str1 & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ' bali_State is always 2, because Newtdjcount never changes, and bali_IsBudget
                    ' is 0; column 7 fills bali_PriceHyder and column 8 bali_Price.
                    str1 = str1 & "," & MTDJType & "," & Newtdjcount & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(str1)   '插入表
                End If
            Next i
        End With
        Return True
    End Function
    'td_CostSum
    Function OutCostSum() As Boolean
        ' Writes one td_CostSum row for each section total, then a 单位工程 row with the sum of the
        ' permanent sections and an 整体工程 row taken from grid row 1. Every total is column 17 plus
        ' column 18 of its row.
        Dim i As Integer, mTotalValue As Double
        Dim str1 As String, PerTotalValue As Double
        PerTotalValue = 0
        mTotalValue = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A section's cost is column 17 plus column 18. Permanent sections tagged 1, 2
                    ' and 11 also add to PerTotalValue, which is written for 单位工程.
                    ' Example: sections of 100 + 20 and 50 + 0 give 170.
                    mTotalValue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    PerTotalValue = PerTotalValue + mTotalValue
                    str1 = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & mTotalValue & ")"
                    CNN.Execute(str1)
                End If
                ' Temporary-works and other-items sections are written with cost types 2 and 3
                ' under the fixed manage-node ID and do not add to PerTotalValue.
                If .Cell(i, 21).Tag = "4" Then  '临时工程
                    mTotalValue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str1 = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & mTotalValue & ")"
                    CNN.Execute(str1)
                End If
                If .Cell(i, 21).Tag = "5" Then  '其他项目
                    mTotalValue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str1 = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & mTotalValue & ")"
                    CNN.Execute(str1)
                End If
            Next i
            '插入整体工程

            str1 = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The 单位工程 row uses row 1's tag, which OutManageNode set, so td_CostSum and
            ' td_ManageNode share that ID.
            str1 = str1 & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & PerTotalValue & ")"
            CNN.Execute(str1)
            ' 整体工程 takes row 1's own columns 17 and 18, not the sum of the rows above, so it can
            ' differ from PerTotalValue.
            mTotalValue = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            str1 = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            str1 = str1 & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & mTotalValue & ")"
            CNN.Execute(str1)
        End With
        Return True
    End Function
    '导出招标附加费用项
    Function OutOtherCost() As Boolean
        ' Writes a single td_OtherCost row named 税金 with cost type '5', whose formula is the
        ' MemberScale value returned by GetValueListEx. MemberScale starts as "0", which is
        ' written if the call leaves it unchanged; the other four values fetched are not used.
        Dim str1 As String
        Dim MemberName As String = ""
        Dim MemberCode As String = ""
        Dim MemberFB As String = ""
        Dim MemberSpec As String = ""
        Dim MemberScale As String = "0"
        GetValueListEx(MemberName, MemberCode, MemberFB, MemberSpec, MemberScale)
        Dim Mguid = "00000000-0000-0000-0000-000000000000"

        str1 = "INSERT INTO  td_OtherCost (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula) values ("
        str1 = str1 & "'" & ZT_PGuid & "','" & Mguid & "','" & Mguid & "'"
        str1 = str1 & ",' 005', 1,'税金'"
        str1 = str1 & ",'5','" & SqlText(MemberScale) & "')"
        CNN.Execute(str1)   '插入表
        Return True
    End Function

End Class

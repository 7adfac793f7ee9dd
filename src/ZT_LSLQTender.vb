' Exports a tender project from the bill grid FXMQD.GridM and the material grid FCLK.GRID1 into a
' copy of a template database, one INSERT per exported row through the shared connection CNN.
' Button_Click runs everything: it copies the template to a temporary file, opens CNN, calls the
' Out* methods in a fixed order, closes CNN in a Finally block, then copies the temporary file to
' the chosen path. OutManageNode must run before OutBudgetNode and OutCostSum, because it writes
' GUIDs into column 1 tags that those methods read back as parent IDs. Every row carries ZT_PGuid
' as its project ID, and the field mysuccess collects failures from all steps.
Imports System.Data
Imports System.Data.OleDb

Public Class ZT_LSLQTender
    ''' <summary>
    ''' Set True at the start of each export; any step that cannot find its section or its creation
    ''' date sets it False, and the remaining steps still run.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
    ''' <summary>
    ''' Calculation marker for the budget row being written; OutBudgetNode sets it again before each
    ''' insert, so no value carries over between rows.
    ''' </summary>
    Dim jsbds As String

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example a'b
    ''' becomes a''b. Every free-text grid value goes through this before it is concatenated.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Public Sub Button_Click()
        Dim SavePath As String
        Dim asign As Integer
        '清空进度提示信息
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path puts focus back in the box and returns before any file or connection is
        ' touched.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        SavePath = Tenderfrm.TextBox1.Text
        ' The project GUID is created once and then reused, so repeated exports in one session
        ' write the same project ID.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid().ToString.ToUpper
        End If

        '如果文件存在，则删除以防出错
        If My.Computer.FileSystem.FileExists(SavePath) Then
            My.Computer.FileSystem.DeleteFile(SavePath)
        End If
        '标志导出状态
        mysuccess = True

        '初始化保存路径
        initPath()
        '在临时目录下生成数据库
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into this temporary copy of the template; the file at SavePath only
        ' appears after the copy at the end.
        FileCopy(ZT_MbPath, ZT_TempPath)
        '连接数据库
        connectdatebase()
        ' Finally closes CNN even when an Execute throws, but the exception still leaves the
        ' method, so the copy to SavePath and the result message are skipped in that case.
        Try
        '导出项目划分表
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        ' OutProject returns False when the creation date is empty, but that return value is not
        ' checked here; mysuccess has already been cleared and the other exports still run.
        OutVerInfo()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sign 1 is the building section. -1 means no grid row has that tag in column 21, and that
        ' section's bill is then left out of the output.
        asign = GetPositionBySign(1)
        If asign <> -1 Then
            OutBudgetNode(asign)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        asign = GetPositionBySign(2)
        If asign <> -1 Then
            OutBudgetNode(asign)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        asign = GetPositionBySign(11)
        If asign <> -1 Then
            OutBudgetNode(asign)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        '导出施工措施项目
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        asign = GetPositionBySign(4)
        If asign <> -1 Then
            OutMeasuresNode(asign)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        '导出其他项目
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        asign = GetPositionBySign(5)
        If asign <> -1 Then
            OutOtherNode(asign)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        '导出基础数据
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' The materials come from FCLK.GRID1, not from the bill grid.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' Runs after all inserts, so the signature it stores covers the final ZT_PGuid.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
        Closeconnectdatebase()
        End Try
        ' The temporary database is copied to SavePath even after a failure. Only on success is
        ' the temporary file deleted and the form closed; on failure both stay so the user can try
        ' again.
        FileCopy(ZT_TempPath, SavePath)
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

    ''' <summary>
    ''' Writes the single project header row from the eight values that GetValueList6 returns by
    ''' reference.
    ''' </summary>
    Function OutProject() As Boolean
        Dim Createdate As String = ""
        Dim attachInfo As String = ""
        Dim WriteUnit As String = ""
        Dim Writer As String = ""
        Dim Unit As String = ""
        Dim ProjectName As String = ""
        Dim sqlstr As String
        Dim tenderunit As String = ""
        Dim projectkind As String = ""

        GetValueList6(Createdate, attachInfo, WriteUnit, Writer, Unit, ProjectName, projectkind, tenderunit)
        ' An empty creation date stops the method before anything is inserted, so td_Project gets
        ' no row for this export.
        If Createdate = "" Then
            '提示，编制时间为空
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        ' Values bind to the column list by position, not by name. ProjectName lands in proj_Code,
        ' Unit in proj_Name, tenderunit in Proj_WriteUnit and so on, so both lists must change
        ' together.
        sqlstr = "INSERT INTO  td_Project " & _
            " (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        sqlstr = sqlstr & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"  '2为招标，1为投标
        sqlstr = sqlstr & ",'" & SqlText(ProjectName) & "','" & SqlText(Unit) & "','" & SqlText(tenderunit) & "'"
        sqlstr = sqlstr & ",'" & SqlText(Writer) & "','" & SqlText(Createdate) & "','" & SqlText(projectkind) & "')"
        '写入招标工程信息
        CNN.Execute(sqlstr)
        Return True
    End Function

    Function OutVerInfo() As Boolean
        Dim sqlstr As String
        '定义工程
        sqlstr = "INSERT INTO  td_VerInfo " & _
            " (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        ' Writes one version row with the fixed values 3 for budget and 1 for struct.
        sqlstr = sqlstr & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        '写入工程版本信息
        CNN.Execute(sqlstr)
        Return True
    End Function

    Function UpdateTenderFile() As Boolean
        Dim sqlstr As String
        ' There is no WHERE clause, so every row in TenderFile gets the area and the encrypted
        ' signature. The signature is EncryptStr applied to the project GUID followed by a fixed
        ' suffix.
        sqlstr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";YOUR_FILE_SIGN_KEY") & "'"
        '写入招标工程信息
        CNN.Execute(sqlstr)
        Return True
    End Function

    ''' <summary>
    ''' Builds the management tree: a fixed root, one unit-project node under it, and one child per
    ''' grid row whose section sign is 1, 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        '在td_ManageNode写入单位工程信息 
        Dim sqlstr As String
        Dim mguid As String
        Dim mprguid As String
        ' Row 1 stands for the unit project. Its GUID is created here when missing and stored back
        ' in the tag, and OutCostSum reads it again later.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = Guid.NewGuid().ToString.ToUpper
        End If
        mprguid = FXMQD.GridM.Cell(1, 1).Tag

        ' State 0 means the connection is closed, so it is reopened before the inserts.
        If CNN.State = 0 Then
            connectdatebase()
        End If

        sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' The root node always has the all-zero GUID and IdxCode 001. The other exports use this
        ' same GUID as the parent of their top rows.
        sqlstr = sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(sqlstr)

        sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(mprguid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(sqlstr)
        '循环生成其他的管理节点
        Dim asign As Integer
        asign = 1
        With FXMQD.GridM
            ' Row 1 is skipped because it was written above. A GUID assigned here is stored in the
            ' grid tag, so OutBudgetNode later reads the same value as its manage-node ID.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid().ToString.ToUpper
                    End If
                    mguid = .Cell(i, 1).Tag
                    sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    ' asign counts only the rows that qualify. If sections sit in grid rows 3, 9
                    ' and 15, they get codes 1, 2 and 3, and GetTreedxIndex builds their IdxCode
                    ' under 001001.
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(mguid) & "','" & SqlText(mprguid) & "','" & GetTreedxIndex("001001", asign) & "'," & asign
                    ' The section sign taken from the tag is written as mano_SpecType without
                    ' quotes, so it must be numeric text.
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(sqlstr)
                    asign = asign + 1
                End If

            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the first row, counting from 0, whose column 21 tag equals Asign as a string, or -1
    ''' if no row matches. The integer arguments passed by Button_Click are turned into text before
    ''' the comparison.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function

    '需要获取下行节点的子节点
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, T2 As Integer
        ' The three arrays are indexed by level. m_fatherguid and m_fatherdx hold the last GUID
        ' and IdxCode seen at each level, and asign holds the next sibling number for each level.
        Dim m_fatherguid(0 To 20) As String
        Dim m_fatherdx(0 To 20) As String
        Dim asign(0 To 20) As Integer
        Dim templstr As String
        Dim mtype, leaf As Integer
        ' Only levels 0 to 19 start at 1; slot 20 keeps 0.
        For i = 0 To 19
            asign(i) = 1
        Next
        Dim pbuno As String
        pbuno = FXMQD.GridM.Cell(1, 1).Tag

        Dim pono As String
        ' The section row's GUID was set by OutManageNode; every row of this section is written
        ' under that manage node.
        pono = FXMQD.GridM.Cell(AIndex, 1).Tag
        With FXMQD.GridM
            ' Column 48 holding "1" sets buno_PonitBill to 1 for that row; any other text gives 0.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                mtype = 1
            Else
                mtype = 0
            End If

            templstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            templstr = templstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            ' The section row itself becomes the root of this bill, with the all-zero GUID,
            ' IdxCode 001, type 0 and amount 1.
            templstr = templstr & "('" & ZT_PGuid & "','" & SqlText(pono) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            templstr = templstr & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            templstr = templstr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "',"
            templstr = templstr & mtype & ")"


            CNN.Execute(templstr)
            Dim aaa As Integer
            aaa = Int(.Cell(AIndex, 5).Tag)
            ' The section's level becomes the parent slot for the rows below it. A child at level
            ' aaa reads its parent from slot aaa - 1, so child levels must be at least 1 and no
            ' more than 20.
            m_fatherguid(aaa) = "00000000-0000-0000-0000-000000000000"
            m_fatherdx(aaa) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                leaf = -1
                Dim T As Integer
                T = Int(.Cell(i + AIndex, 5).Tag)
                ' When the tree climbs back up, for example from level 4 to level 3, the counters
                ' for levels 4 to 19 reset to 1, so the next subtree starts numbering again.
                If aaa > T Then
                    For T2 = T + 1 To 19
                        asign(T2) = 1
                    Next
                End If


                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    mtype = 1
                Else
                    mtype = 0
                End If

                aaa = Int(.Cell(i + AIndex, 5).Tag)
                T2 = asign(aaa)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
                End If
                ' The parent GUID and IdxCode slots are updated even for rows that are not
                ' written. Since the counter only advances for written rows, the next sibling that
                ' is written reuses the same number.
                m_fatherguid(aaa) = .Cell(i + AIndex, 1).Tag
                m_fatherdx(aaa) = GetTreedxIndex(m_fatherdx(aaa - 1), T2)
                ' A row is written only when it has a code (column 3) and a name (column 6). Type
                ' 1 means the quantity in column 12 is empty. Type 2 means a quantity is present
                ' and DEMC returns False for column 23. Any other row is skipped.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    leaf = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    leaf = 2
                End If
                If leaf <> -1 Then
                    asign(aaa) = T2 + 1
                    Dim aamount As Double
                    ' The amount is never left empty. A zero quantity with no unit is written as
                    ' 1; a zero quantity with a unit stays 0.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 And .Cell(i + AIndex, 10).Text = "" Then
                        '数量必须不能为空
                        aamount = 1
                    Else
                        aamount = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    Dim mbudget As Integer
                    ' Column 23 reading "暂定价项目" sets buno_BudgetType to 1.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        mbudget = 1
                    Else
                        mbudget = 0
                    End If
                    ' The marker is the text before the first ┊ and then before the first ┆. For
                    ' example "JDJS┆x┊a┊b" gives JDJS. Any result other than JDJS, and the "┊┊"
                    ' case, is stored as empty.
                    If .Cell(i + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(i + AIndex, 38).Text.Split("┊").GetValue(0).Split("┆").GetValue(0)
                        Select Case jsbds
                            Case "JDJS"
                            Case Else
                                jsbds = ""
                        End Select
                    Else
                        jsbds = ""
                    End If
                    templstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    templstr = templstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill,buno_BidPriceBudg,buno_EquPriceBudg,buno_AmountExp) values "
                    templstr = templstr & "('" & ZT_PGuid & "','" & SqlText(pono) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(m_fatherguid(aaa - 1)) & "','" & SqlText(m_fatherdx(aaa)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    templstr = templstr & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & aamount & "'," & leaf
                    templstr = templstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & mbudget & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "',"
                    ' Columns 15 and 16 are joined in as bare numbers for the two price budgets.
                    templstr = templstr & mtype & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & ",'" & jsbds & "')"

                    CNN.Execute(templstr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Follows the same tree walk as OutBudgetNode for the temporary-works section. The
    ''' differences: every row goes under the all-zero manage node, there is no column 48 flag, and
    ''' each row also stores its section sign in meno_BudgetType.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, T2 As Integer
        Dim m_fatherguid(0 To 20) As String
        Dim m_fatherdx(0 To 20) As String
        Dim asign(0 To 20) As Integer
        Dim templstr As String
        Dim leaf As Integer
        For i = 0 To 19
            asign(i) = 1
        Next
        Dim pono As String
        pono = "00000000-0000-0000-0000-000000000000"
        With FXMQD.GridM

            templstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            templstr = templstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            templstr = templstr & SqlText(.Cell(AIndex, 6).Text) & "'"
            templstr = templstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" _
                & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" _
                & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"

            CNN.Execute(templstr)
            Dim aaa As Integer
            aaa = Int(.Cell(AIndex, 5).Tag)
            m_fatherguid(aaa) = "00000000-0000-0000-0000-000000000000"
            m_fatherdx(aaa) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                leaf = -1
                Dim T As Integer
                T = Int(.Cell(i + AIndex, 5).Tag)
                If aaa > T Then
                    For T2 = T + 1 To 19
                        asign(T2) = 1
                    Next
                End If

                aaa = Int(.Cell(i + AIndex, 5).Tag)
                T2 = asign(aaa)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
                End If
                m_fatherguid(aaa) = .Cell(i + AIndex, 1).Tag
                m_fatherdx(aaa) = GetTreedxIndex(m_fatherdx(aaa - 1), T2)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    leaf = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    leaf = 2
                End If
                If leaf <> -1 Then
                    asign(aaa) = T2 + 1
                    Dim aamount As Double
                    ' Unlike the budget export, a zero quantity becomes 1 whether or not a unit is
                    ' filled in.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        '数量必须不能为空
                        aamount = 1
                    Else
                        aamount = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    templstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    templstr = templstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(m_fatherguid(aaa - 1)) & "','" & SqlText(m_fatherdx(aaa)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    templstr = templstr & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & aamount & "'," & leaf
                    templstr = templstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) _
                        & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" _
                        & SqlText(.Cell(i + AIndex, 21).Tag) & "')"
                    CNN.Execute(templstr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section. A fixed root row is written first, then the section row
    ''' under it, and the section's rows hang below with IdxCodes that start from 001001.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, T2 As Integer
        Dim m_fatherguid(0 To 20) As String
        Dim m_fatherdx(0 To 20) As String
        Dim asign(0 To 20) As Integer
        Dim templstr As String
        For i = 0 To 19
            asign(i) = 1
        Next
        Dim pono As String
        pono = "00000000-0000-0000-0000-000000000000"
        Dim fy As Double
        Dim lsjc As Integer

        With FXMQD.GridM

            templstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            templstr = templstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"

            templstr = templstr & ",'根','1'"
            templstr = templstr & ",'',0,0)"
            CNN.Execute(templstr)

            ' The section row needs a GUID before its children are written, because they take it
            ' as their parent through m_fatherguid.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
            End If
            templstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            templstr = templstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            templstr = templstr & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            templstr = templstr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(templstr)
            Dim aaa As Integer
            aaa = Int(.Cell(AIndex, 5).Tag)
            m_fatherguid(aaa) = .Cell(AIndex, 1).Tag
            m_fatherdx(aaa) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Dim T As Integer
                T = Int(.Cell(i + AIndex, 5).Tag)
                If aaa > T Then
                    For T2 = T + 1 To 19
                        asign(T2) = 1
                    Next
                End If

                aaa = Int(.Cell(i + AIndex, 5).Tag)
                T2 = asign(aaa)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
                End If
                m_fatherguid(aaa) = .Cell(i + AIndex, 1).Tag
                m_fatherdx(aaa) = GetTreedxIndex(m_fatherdx(aaa - 1), T2)
                ' Rows qualify on code, name and a False result from DEMC only; the quantity does
                ' not decide the row type here.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    asign(aaa) = T2 + 1
                    Dim aamount As Double
                    ' The price source depends on the quantity. With quantity 0, the amount
                    ' becomes 1 and the price is the column 17 total, so a total of 5000 is
                    ' written as 1 × 5000. Otherwise the column 15 unit price is used.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        '数量必须不能为空
                        aamount = 1
                        fy = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        aamount = .Cell(i + AIndex, 12).DoubleValue
                        fy = .Cell(i + AIndex, 15).DoubleValue
                    End If

                    ' The column 21 tag is converted to Integer here, so it must hold numeric text
                    ' or the assignment throws.
                    lsjc = .Cell(i + AIndex, 21).Tag
                    ' There are three row forms. Provisional-price rows and sign-53 rows store the
                    ' price with PaySign 1, and sign 53 also stores the column 17 total. All other
                    ' rows store a null price with PaySign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then

                        templstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        templstr = templstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(m_fatherguid(aaa - 1)) & "','" & SqlText(m_fatherdx(aaa)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                        templstr = templstr & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & aamount & "'," & fy
                        templstr = templstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & lsjc & ",1)"
                    Else
                        If .Cell(i + AIndex, 21).Tag = 53 Then
                            templstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            templstr = templstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                            templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(m_fatherguid(aaa - 1)) & "','" & SqlText(m_fatherdx(aaa)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                            templstr = templstr & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & aamount & "'," & fy
                            templstr = templstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & lsjc & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                        Else
                            templstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            templstr = templstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                            templstr = templstr & "('" & ZT_PGuid & "','" & pono & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(m_fatherguid(aaa - 1)) & "','" & SqlText(m_fatherdx(aaa)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                            templstr = templstr & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & aamount & "',null"
                            templstr = templstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & lsjc & ",2)"
                        End If

                    End If
                    CNN.Execute(templstr)
                End If


            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes each material marked "暂定价材料" in FCLK.GRID1 to td_BasicList. A missing GUID is created
    ''' and stored back in the grid so later exports reuse it.
    ''' </summary>
    Function OutBasicList() As Boolean

        Dim i, Mdata, MarType As Integer
        Dim InSql As String
        With FCLK.GRID1
            MarType = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = Guid.NewGuid().ToString.ToUpper
                    End If
                    ' The material's type comes from GetBasictypeByCode on the code in column 1
                    ' and goes into bali_Type. The fixed 2 goes into bali_State and the fixed 0
                    ' into bali_IsBudget, by position in the value list.
                    Mdata = GetBasictypeByCode(.Cell(i, 1).Text)
                    InSql = "INSERT INTO td_BasicList " _
                        & "(bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    InSql = InSql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values " _
                        & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, +GRID_COL("招标材料GUID")).Text) & "'," _
                        & "'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    InSql = InSql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, +GRID_COL("用量")).DoubleValue & "'," _
                        & .Cell(i, 8).DoubleValue
                    InSql = InSql & "," & Mdata & "," & MarType _
                        & ",0," & .Cell(i, 7).DoubleValue _
                        & ",'" & SqlText(.Cell(i, +GRID_COL("备注")).Text) & "')"
                    CNN.Execute(InSql)
                End If

            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Writes the cost summary rows. Each total is column 17 plus column 18 of its row.
    ''' </summary>
    Function OutCostSum() As Boolean
        '功能：生成汇总费用，包括工程总投资，建安工程费，独立费用，预留费用
        Dim i As Integer
        Dim ATotal As Double
        Dim InSql As String
        Dim ATotal2 As Double
        ATotal2 = 0
        ATotal = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Sections with sign 1, 2 or 11 get cost type 1 under their own manage node, and
                ' their totals also add up into the unit-project figure. For example, sections of
                ' 100+20, 300+0 and 50+5 give 475.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ATotal2 = ATotal2 + ATotal
                    InSql = "INSERT INTO td_CostSum " _
                    & "(cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values " _
                    & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & ATotal & ")"
                    CNN.Execute(InSql)
                End If
                ' Sign 4 (temporary works) and sign 5 (other items) get cost types 2 and 3 under
                ' the all-zero manage node and are not added to the unit-project sum.
                If .Cell(i, 21).Tag = "4" Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    InSql = "INSERT INTO td_CostSum " _
                    & "(cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values " _
                    & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(i, 6).Text) & "'," & ATotal & ")"
                    CNN.Execute(InSql)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    InSql = "INSERT INTO td_CostSum " _
                    & "(cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values " _
                    & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(i, 6).Text) & "'," & ATotal & ")"
                    CNN.Execute(InSql)
                End If

            Next
            ' The unit-project row uses the row 1 GUID that OutManageNode stored, together with
            ' the sum built in the loop.
            InSql = "INSERT INTO td_CostSum " _
                    & "(cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values " _
                    & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & ATotal2 & ")"
            CNN.Execute(InSql)
            ' The whole-project total is read directly from row 1, not summed from the rows above.
            ATotal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            InSql = "INSERT INTO td_CostSum " _
                    & "(cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values " _
                    & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & ATotal & ")"
            CNN.Execute(InSql)
            '包括工程总投资，建安工程费，独立费用
        End With
        Return True
    End Function

End Class

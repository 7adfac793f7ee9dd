''' <summary>
''' Exports the open project into a tender database file: the project-division tree, the
''' bill-of-quantities sections of grid FXMQD.GridM, the provisional-price materials of FCLK.GRID1
''' and the cost totals. Button_Click copies the template at ZT_MbPath to ZT_TempPath, opens the
''' shared CNN connection, and calls the Out* functions in a fixed order. Each Out* function builds
''' INSERT statements by string concatenation and runs them through CNN; the working file is then
''' copied to the path typed in the form. Section rows are found by their column-21 tag through
''' GetPositionBySign. Row GUIDs are written back into column-1 cell tags, so IDs assigned by
''' OutManageNode are read again by OutBudgetNode and OutCostSum. The mysuccess field gathers
''' failures from every step and decides how the export is reported.
''' </summary>
Public Class ZT_TZSMTender

    ''' <summary>
    ''' Set to True at the start of each export; any step that misses a required section or the
    ''' write date sets it False, and Button_Click reads it once at the end.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDb.OleDbDataAdapter '定义适配器
    Private myDataSet As DataSet '定义一个数据集
    Private intTopRow As Integer
    Private intCurrentCol As Integer

    Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank target path only focuses the box and returns, before any file is deleted or
        ' copied.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim Prorecordcount As Integer
        Dim mdbfilename As String = Tenderfrm.TextBox1.Text
        ' The project GUID is created only when empty, so repeated exports in one session reuse
        ' it; every row written below carries this same project ID.
        If ZT_PGuid = "" Then ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper() '项目GUID
        ' An existing output file is removed first, because the finished data reaches that path
        ' only through the final FileCopy.
        If My.Computer.FileSystem.FileExists(mdbfilename) Then My.Computer.FileSystem.DeleteFile(mdbfilename)
        mysuccess = True '初始化标记
        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into the fresh template copy at ZT_TempPath; the user's file is produced
        ' from it only after the connection is closed.
        FileCopy(ZT_MbPath, ZT_TempPath)
        Call connectdatebase()
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' OutManageNode must run before the section exporters: it stores GUIDs in the column-1
        ' tags of the rows tagged 1, 2 and 11, and OutBudgetNode and OutCostSum read those tags
        ' back as manage-node IDs.
        Call OutProject() '导出工程信息
        ' OutProject's False return is not checked here; a missing write date shows up only
        ' through mysuccess, and the export still continues.
        Call OutVerInfo()
        Call OutManageNode()  '导出项目划分表
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Signs 1, 2 and 11 mark the three permanent-work sections, each written to td_BudgetNode;
        ' a missing section shows a message and marks the export failed, but the later sections
        ' are still written.
        Prorecordcount = GetPositionBySign(1)
        If Prorecordcount <> -1 Then
            Call OutBudgetNode(Prorecordcount)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Prorecordcount = GetPositionBySign(2)
        If Prorecordcount <> -1 Then
            Call OutBudgetNode(Prorecordcount)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Prorecordcount = GetPositionBySign(11)
        If Prorecordcount <> -1 Then
            Call OutBudgetNode(Prorecordcount)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        Prorecordcount = GetPositionBySign(4)
        If Prorecordcount <> -1 Then
            Call OutMeasuresNode(Prorecordcount)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Prorecordcount = GetPositionBySign(5)
        If Prorecordcount <> -1 Then
            Call OutOtherNode(Prorecordcount)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他专业表..."
        ' Sign 6 is optional: when no row carries it nothing is written and mysuccess is left
        ' unchanged.
        Prorecordcount = GetPositionBySign(6)
        If Prorecordcount <> -1 Then
            Call OutOtherSpec(Prorecordcount)
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        Call OutBasicList() '导出材料表
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        Call OutCostSum()
        Call UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
            Call Closeconnectdatebase()
        End Try
        ' The working copy is copied out whether or not mysuccess is set, so a failed run still
        ' leaves a file at the target path; the temporary file is deleted only on success.
        FileCopy(ZT_TempPath, mdbfilename)
        Tenderfrm.ProgressBar1.Value = 100

        If mysuccess = True Then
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
    ''' Reads the project header values through GetValueList6 and writes one td_Project row. It
    ''' returns False without inserting when no write date is supplied.
    ''' </summary>
    Function OutProject() As Boolean
        '导出工程信息
        Dim verWriteDate As String '编制时间
        Dim verWriter As String '编制人
        Dim verCheck As String '复核
        Dim verDesignNum As String '设计文号
        Dim verCode As String '工程编号
        Dim verName As String  '工程名称
        Dim verWriteUnit As String '编制单位
        Dim verExp As String
        Dim strsql As String
        ' Every value starts empty, so the date check below catches a write date that
        ' GetValueList6 did not fill.
        verWriteDate = ""
        verWriter = ""
        verCheck = ""
        verDesignNum = ""
        verName = ""
        verCode = ""
        verWriteUnit = ""
        verExp = ""
        Call GetValueList6(verWriteDate, verWriter, verCheck, verDesignNum, verName, verCode, verWriteUnit, verExp)
        If verWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' proj_Type is the fixed number 2 and ZT_AreaID is inserted unquoted as a number; text
        ' values pass through SqlStr so that embedded quotes are doubled.
        strsql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        strsql += "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        strsql += ",'" & SqlStr(verCode) & "','" & SqlStr(verName) & "','" & SqlStr(verExp) & "'"
        strsql += ",'" & SqlStr(verDesignNum) & "','" & SqlStr(verWriteDate) & "','" & SqlStr(verWriteUnit) & "')"

        CNN.Execute(strsql)
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_VerInfo row for the project with the area ID and the fixed constants 3 and 1.
    ''' </summary>
    Function OutVerInfo() As Boolean
        '导出子版信息
        Dim strsql As String
        strsql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        strsql += "'" & ZT_PGuid & "'," & ZT_AreaID & ",3,1)"
        CNN.Execute(strsql)
        Return True
    End Function

    Function UpdateTenderFile() As Boolean
        '修改表tenderfile标底费用汇总表
        Dim fsql As String
        ' The statement has no WHERE clause, so every TenderFile row in the working copy gets the
        ' area and the value Module_qzzip.EncryptStr returns for the project GUID joined to a
        ' fixed suffix.
        fsql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & Module_qzzip.EncryptStr(ZT_PGuid & ";SECRET_PLACEHOLDER") & "'"
        CNN.Execute(fsql)
        Return True
    End Function

    ''' <summary>
    ''' Builds the project-division tree in td_ManageNode. A fixed root "整体工程" is written, then a
    ''' "单位工程" node under it, then one child per permanent-work section row.
    ''' </summary>
    Function OutManageNode() As Boolean
        '导出项目划分表
        Dim strsql As String

        Dim r As System.Guid    '定义GUID
        Dim selffxm As FlexCell.Grid
        selffxm = FXMQD.GridM

        Dim t As Integer
        Dim mapnodeid As String '父节点写入项目划分表的ID值
        Dim mapnodeid2 As String

        ' Grid row 1 stands for the whole project; its tag GUID becomes the ID of the "单位工程" node.
        ' It is stored back so OutCostSum later writes the same ID.
        If selffxm.Cell(1, 1).Tag = "" Then
            r = r.NewGuid '生成一个新的GUID值 
            selffxm.Cell(1, 1).Tag = r.ToString.ToUpper  '将GUID作为字符串类型写入整体工程名称
        End If
        mapnodeid = selffxm.Cell(1, 1).Tag

        ' Reopens the connection if it was closed, so the function can also run outside
        ' Button_Click.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then Call connectdatebase()

        ' The root uses the nil GUID as its ID, an empty parent and index code "001"; the "单位工程"
        ' node below names that nil GUID as its parent and takes "001001".
        strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        strsql += "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "','"
        strsql += "','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(strsql)

        strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & "00000000-0000-0000-0000-000000000000" & "','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(strsql)

        ' t is the running ordinal of exported section nodes; it feeds both the index code and
        ' mano_Code.
        t = 1
        With selffxm
            For i = 2 To .Rows - 1
                ' Only sections tagged 1, 2 or 11 become nodes, in grid order. For example, if
                ' rows 3 and 7 carry those tags, they get GetTreedxIndex("001001", 1) with code 1
                ' and GetTreedxIndex("001001", 2) with code 2.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        r = r.NewGuid '生成一个新的GUID值 
                        ' A GUID created here stays in the cell tag, so the later exporters that
                        ' read this row see the same ID.
                        .Cell(i, 1).Tag = r.ToString.ToUpper
                    End If
                    mapnodeid2 = .Cell(i, 1).Tag

                    strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strsql += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    strsql += "('" & ZT_PGuid & "','" & mapnodeid2 & "','" & mapnodeid & "','"
                    strsql += GetTreedxIndex("001001", t) & "'," & t
                    strsql += ",'" & SqlStr(.Cell(i, 6).Text) & "',2,0,"
                    ' The section tag itself is written as mano_SpecType, so the node records
                    ' which of the three sections it came from.
                    strsql += .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(strsql)

                    t = t + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 and returns the first row whose column-21 tag equals Asign, or
    ''' -1 when none does. Integer arguments such as 11 arrive as the string "11" and are matched as
    ''' text.
    ''' </summary>
    Function GetPositionBySign(Asign As String) As Integer
        '找序号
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

    ''' <summary>
    ''' Writes one permanent-work section (the row at AIndex) and the rows after it into
    ''' td_BudgetNode. It keeps a per-level stack: idxcode(level) holds the GUID of the latest row
    ''' at that level, which becomes the parent of deeper rows; indexcode(level) holds that row's
    ''' index code; tpos(level) holds the next sibling ordinal.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim idxcode(20) As String   '指示每一层的ID
        Dim indexcode(20) As String  '指示某一分部分项的序号
        Dim tpos(20) As Integer     '指示该层的临时序号
        Dim strsql As String
        Dim projectguid As String
        Dim QingDanSign As Integer
        Dim RowType As Integer

        Dim inumber, jnumber As Integer
        Dim newLevel As Integer
        Dim myJiSuanTP As Double
        Dim onePointBill As Integer
        Dim selffxm As FlexCell.Grid
        Dim i, j As Integer

        Dim suiji As New Guid
        Dim mapnodeid As String
        ' Every level starts numbering its children at 1.
        For i = 0 To 19
            tpos(i) = 1
        Next i

        selffxm = FXMQD.GridM
        projectguid = FXMQD.GridM.Cell(1, 1).Tag

        ' The section row's tag was set by OutManageNode; it links every budget row of this
        ' section to its td_ManageNode entry.
        mapnodeid = FXMQD.GridM.Cell(AIndex, 1).Tag
        ' A "1" in column 48 sets the point-bill flag; any other text gives 0. The same test is
        ' repeated for each child row.
        If Trim(selffxm.Cell(AIndex, 48).Text) = "1" Then
            onePointBill = 1
        Else
            onePointBill = 0
        End If
        ' Header row for the section: the nil GUID as its ID, an empty parent, index code "001",
        ' amount '1' and type 0.
        strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        strsql += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & "00000000-0000-0000-0000-000000000000" & "','','001','"
        strsql += SqlStr(selffxm.Cell(AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(AIndex, 6).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 10).Text) & "','1',0"
        strsql += ",'" & SqlStr(selffxm.Cell(AIndex, 20).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 19).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 7).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 5).Text)
        strsql += "'," & onePointBill & ")"
        CNN.Execute(strsql)

        ' The section row's level slot acts as the parent for its direct children: they get the
        ' nil-GUID header as parent, and their codes are built from "001".
        j = Int(selffxm.Cell(AIndex, 5).Tag) '所在节的层次'
        idxcode(j) = "00000000-0000-0000-0000-000000000000" '项目划分在章节的父节点'
        indexcode(j) = "001"

        ' Visits grid rows AIndex+1 through AIndex+ChildrenCount, where the count comes from tree
        ' node AIndex+1 in m_Root.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            RowType = -1
            newLevel = Int(selffxm.Cell(i + AIndex, 5).Tag)
            ' When moving back up to a shallower level, the ordinals of all deeper levels reset.
            ' For example, levels 2,3,3,2,3 number the level-3 rows 1, 2 and then 1 again under
            ' the second level-2 row.
            If j > newLevel Then
                For jnumber = newLevel + 1 To 19
                    tpos(jnumber) = 1
                Next
            End If

            If Trim(selffxm.Cell(i + AIndex, 48).Text) = "1" Then
                onePointBill = 1
            Else
                onePointBill = 0
            End If

            j = Int(selffxm.Cell(i + AIndex, 5).Tag) '所在节的层次'
            ' The slot is filled and the index code computed before the row is classified. A
            ' skipped row therefore still becomes the parent slot for deeper rows, but only
            ' exported rows advance tpos.
            inumber = tpos(j)

            If selffxm.Cell(i + AIndex, 1).Tag = "" Then
                selffxm.Cell(i + AIndex, 1).Tag = suiji.NewGuid.ToString.ToUpper
            End If
            idxcode(j) = selffxm.Cell(i + AIndex, 1).Tag
            ' This relies on every child having a level of at least 1, so that j - 1 is a valid
            ' array index.
            indexcode(j) = GetTreedxIndex(indexcode(j - 1), inumber)
            ' RowType 1 means a heading (name and column 6 filled, no quantity in column 12).
            ' RowType 2 means an item with a quantity whose column 23 fails the DEMC test. Every
            ' other row stays -1 and is not written.
            If selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text = "" Then
                RowType = 1
            ElseIf selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text <> "" And DEMC(selffxm.Cell(i + AIndex, 23).Text) = False Then
                RowType = 2
            End If

            If RowType <> -1 Then
                tpos(j) = inumber + 1

                ' A zero or blank quantity is written as 1, so headings carry amount 1.
                If selffxm.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myJiSuanTP = 1
                Else
                    myJiSuanTP = selffxm.Cell(i + AIndex, 12).DoubleValue
                End If

                ' Provisional-price items also write the prices from columns 15 and 16, or null
                ' when those cells are blank, and get BudgetType 1; all other rows omit those
                ' columns and get BudgetType 0.
                If selffxm.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    QingDanSign = 1
                    strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    strsql += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                    strsql += idxcode(j - 1) & "','" & indexcode(j)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "'," & RowType
                    If selffxm.Cell(i + AIndex, 15).Text = Nothing Then
                        strsql += ",null"
                    Else
                        strsql += "," & selffxm.Cell(i + AIndex, 15).DoubleValue
                    End If
                    If selffxm.Cell(i + AIndex, 16).Text = Nothing Then
                        strsql += ",null"
                    Else
                        strsql += "," & selffxm.Cell(i + AIndex, 16).DoubleValue
                    End If
                    strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                    strsql += "'," & QingDanSign & ",'" & SqlStr(selffxm.Cell(i + AIndex, 19).Text)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 7).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 5).Text)
                    strsql += "'," & onePointBill & ")"
                Else
                    QingDanSign = 0
                    strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    strsql += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                    strsql += idxcode(j - 1) & "','" & indexcode(j)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "'," & RowType
                    strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                    strsql += "'," & QingDanSign & ",'" & SqlStr(selffxm.Cell(i + AIndex, 19).Text)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 7).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 5).Text)
                    strsql += "'," & onePointBill & ")"

                End If

                CNN.Execute(strsql)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the temporary-works section into td_MeasuresNode with the same level walk as
    ''' OutBudgetNode. Every row uses the nil GUID as manage node, and there is no provisional-price
    ''' branch or point-bill column.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim inumber As Integer
        Dim jnumber As Integer
        Dim newLevel As Integer
        Dim myJiSuanTP As Double
        Dim mapnodeid As String
        Dim strsql As String
        Dim RowType As Integer

        Dim selffxm As FlexCell.Grid
        Dim i, j As Integer

        Dim suiji As New Guid
        Dim idxcode(20) As String   '指示每一层的ID
        Dim indexcode(20) As String  '指示某一分部分项的序号
        Dim tpos(20) As Integer     '指示该层的临时序号

        For i = 0 To 19
            tpos(i) = 1
        Next i

        selffxm = FXMQD.GridM
        mapnodeid = "00000000-0000-0000-0000-000000000000"
        strsql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        strsql += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','"
        strsql += "00000000-0000-0000-0000-000000000000" & "','','001','"
        strsql += SqlStr(selffxm.Cell(AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(AIndex, 6).Text) & "'"
        strsql += ",'" & SqlStr(selffxm.Cell(AIndex, 10).Text)
        strsql += "','1',0,'" & SqlStr(selffxm.Cell(AIndex, 20).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 19).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 7).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 5).Text)
        strsql += "')"
        CNN.Execute(strsql)
        ' The header row's level slot is the parent of the first-level rows; their index codes
        ' start from "001".
        j = Int(selffxm.Cell(AIndex, 5).Tag) '所在节的层次'
        idxcode(j) = "00000000-0000-0000-0000-000000000000" '项目划分在章节的父节点'
        indexcode(j) = "001"

        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            RowType = -1
            newLevel = Int(selffxm.Cell(i + AIndex, 5).Tag)
            ' Deeper ordinals reset when the walk returns to a shallower level, exactly as in
            ' OutBudgetNode.
            If j > newLevel Then
                For jnumber = newLevel + 1 To 19
                    tpos(jnumber) = 1
                Next
            End If
            j = Int(selffxm.Cell(i + AIndex, 5).Tag) '所在节的层次'
            inumber = tpos(j)

            If selffxm.Cell(i + AIndex, 1).Tag = "" Then
                selffxm.Cell(i + AIndex, 1).Tag = suiji.NewGuid.ToString.ToUpper
            End If
            idxcode(j) = selffxm.Cell(i + AIndex, 1).Tag
            indexcode(j) = GetTreedxIndex(indexcode(j - 1), inumber)
            ' Rows are classified as headings (1) or quantified items (2) by the same column tests
            ' as OutBudgetNode; unclassified rows are skipped but still occupy their level slot.
            If selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text = "" Then
                RowType = 1
            ElseIf selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text <> "" And DEMC(selffxm.Cell(i + AIndex, 23).Text) = False Then
                RowType = 2
            End If

            If RowType <> -1 Then
                tpos(j) = inumber + 1

                ' A zero or blank quantity becomes 1.
                If selffxm.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myJiSuanTP = 1
                Else
                    myJiSuanTP = selffxm.Cell(i + AIndex, 12).DoubleValue
                End If
                strsql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                strsql += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
                strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                strsql += idxcode(j - 1) & "','" & indexcode(j)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "'," & RowType
                strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 19).Text)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 7).Text)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 5).Text)
                strsql += "')"
                CNN.Execute(strsql)

            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section to td_OtherNode. A fixed root row with index code "001" comes
    ''' first, then the section row under it as "001001", and the children are numbered beneath the
    ''' section.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim idxcode(20) As String   '指示每一层的ID
        Dim indexcode(20) As String  '指示某一分部分项的序号
        Dim tpos(20) As Integer     '指示该层的临时序号
        Dim strsql As String
        Dim mapnodeid As String
        Dim inumber, jnumber As Integer
        Dim newLevel As Integer
        Dim myJiSuanTP As Double
        Dim selffxm As FlexCell.Grid
        Dim i, j As Integer

        Dim suiji As New Guid
        Dim onePointBillSign As Integer
        Dim myCostPrice As Double
        For i = 0 To 19
            tpos(i) = 1
        Next i

        selffxm = FXMQD.GridM
        mapnodeid = "00000000-0000-0000-0000-000000000000"
        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        strsql += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','"
        ' The root row's ID is the nil GUID and its parent is empty, so the section row below
        ' names the nil GUID as its parent.
        strsql += "00000000-0000-0000-0000-000000000000" & "','','001','根','qt'"
        strsql += ",'根','1'"

        strsql += ",'',0,0)"
        CNN.Execute(strsql)

        ' The section row needs its own GUID here, because its children reference it as their
        ' parent.
        If selffxm.Cell(AIndex, 1).Tag = "" Then
            selffxm.Cell(AIndex, 1).Tag = suiji.NewGuid.ToString.ToUpper
        End If
        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        strsql += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(AIndex, 1).Tag & "','"
        strsql += "00000000-0000-0000-0000-000000000000','001001','" & SqlStr(selffxm.Cell(AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(AIndex, 6).Text)
        strsql += "','" & SqlStr(selffxm.Cell(AIndex, 10).Text) & "','1'"

        strsql += ",'" & SqlStr(selffxm.Cell(AIndex, 20).Text)
        strsql += "',5,2)"
        CNN.Execute(strsql)

        ' Unlike the other sections, the base slot holds the section row's GUID and code "001001",
        ' so first-level children are attached to the section row.
        j = Int(selffxm.Cell(AIndex, 5).Tag) '所在节的层次'
        idxcode(j) = selffxm.Cell(AIndex, 1).Tag '项目划分在章节的父节点'
        indexcode(j) = "001001"

        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            newLevel = Int(selffxm.Cell(i + AIndex, 5).Tag)
            If j > newLevel Then
                For jnumber = newLevel + 1 To 19
                    tpos(jnumber) = 1
                Next
            End If
            j = Int(selffxm.Cell(i + AIndex, 5).Tag) '所在节的层次'
            inumber = tpos(j)

            If selffxm.Cell(i + AIndex, 1).Tag = "" Then
                selffxm.Cell(i + AIndex, 1).Tag = suiji.NewGuid.ToString.ToUpper
            End If
            idxcode(j) = selffxm.Cell(i + AIndex, 1).Tag
            indexcode(j) = GetTreedxIndex(indexcode(j - 1), inumber)
            ' No heading/item split is made here: any row with columns 3 and 6 filled whose column
            ' 23 fails the DEMC test is written, and every other row is skipped.
            If selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And DEMC(selffxm.Cell(i + AIndex, 23).Text) = False Then
                tpos(j) = inumber + 1

                ' Without a quantity, the amount becomes 1 and the price is taken from column 17;
                ' otherwise the quantity and the column-15 price are used. For example, a blank
                ' quantity with 5000 in column 17 gives amount 1 and price 5000.
                If selffxm.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myJiSuanTP = 1
                    myCostPrice = selffxm.Cell(i + AIndex, 17).DoubleValue
                Else
                    myJiSuanTP = selffxm.Cell(i + AIndex, 12).DoubleValue
                    myCostPrice = selffxm.Cell(i + AIndex, 15).DoubleValue
                End If

                ' The column-21 tag is converted to Integer and stored as otno_Type.
                onePointBillSign = selffxm.Cell(i + AIndex, 21).Tag

                ' Provisional-price rows write the price with PaySign 1. Rows tagged 53 also write
                ' PaySign 1 and add column 17 as otno_Total. All others write a null price with
                ' PaySign 2.
                If selffxm.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    strsql += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                    strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                    strsql += idxcode(j - 1) & "','" & indexcode(j)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "'," & myCostPrice
                    strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                    strsql += "'," & onePointBillSign & ",1)"

                Else
                    If selffxm.Cell(i + AIndex, 21).Tag = 53 Then
                        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strsql += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                        strsql += idxcode(j - 1) & "','" & indexcode(j)
                        strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                        strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "'," & myCostPrice
                        strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                        strsql += "'," & onePointBillSign & ",1," & selffxm.Cell(i + AIndex, 17).DoubleValue & ")"

                    Else


                        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strsql += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                        strsql += idxcode(j - 1) & "','" & indexcode(j)
                        strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                        strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "',null"
                        strsql += ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                        strsql += "'," & onePointBillSign & ",2)"

                    End If


                End If
                CNN.Execute(strsql)

            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Exports the provisional-price materials of FCLK.GRID1 to td_BasicList. Named columns are
    ''' found through GRID_COL; code, name, spec, unit and the prices sit at fixed positions.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim mygrid1 As FlexCell.Grid  '定义主材表GRID
        Dim corplist As Integer
        Dim strsql As String
        Dim sjtmp As Integer '材料类型
        Dim NewGuid1 As Guid
        mygrid1 = FCLK.GRID1
        ' Fixed bali_State value written for every material row.
        corplist = 2   '公布价列表
        With mygrid1
            For i = 1 To .Rows - 1
                ' Rows whose "暂定材料" cell has any other text are skipped.
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then  '当且仅当是暂定价材料时导出
                    ' A material GUID is created only once and kept in its grid column, so later
                    ' exports reuse the same bali_BasicListID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text() = NewGuid1.NewGuid.ToString.ToUpper
                    End If
                    ' The material type comes from GetBasictypeByCode, looked up by the material
                    ' code in column 1.
                    sjtmp = GetBasictypeByCode(.Cell(i, 1).Text)
                    strsql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    strsql += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    strsql += "('" & ZT_PGuid & "','" & .Cell(i, GRID_COL("招标材料GUID")).Text & "','"
                    strsql += SqlStr(.Cell(i, 1).Text) & "','" & SqlStr(.Cell(i, 2).Text) & "'"
                    strsql += ",'" & SqlStr(.Cell(i, 3).Text) & "','" & SqlStr(.Cell(i, 4).Text) & "', '"
                    ' The quantity comes from the "用量" column and the price from column 8; column
                    ' 7 is written to bali_PriceHyder and bali_IsBudget is 0.
                    strsql += .Cell(i, GRID_COL("用量")).DoubleValue & "',"
                    strsql += .Cell(i, 8).DoubleValue & ""
                    strsql += "," & sjtmp & "," & corplist & ",0"
                    strsql += "," & .Cell(i, 7).DoubleValue
                    strsql += ",'" & SqlStr(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(strsql)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes td_CostSum. Each section total is column 17 plus column 18 of its grid row: permanent
    ''' sections (tags 1, 2, 11) are type 1 under their manage-node ID, temporary works (4) are type
    ''' 2 and other items (5) are type 3.
    ''' </summary>
    Function OutCostSum() As Boolean
        '导出单位工程名称
        Dim i As Integer
        Dim rowGrid As FlexCell.Grid
        Dim strsql As String
        Dim total As Double
        Dim DWGCTotal As Double
        rowGrid = FXMQD.GridM
        DWGCTotal = 0
        total = 0
        ' Starts at row 1, while GetPositionBySign starts at row 0; rows tagged 6 add nothing
        ' here.
        For i = 1 To rowGrid.Rows - 1
            If rowGrid.Cell(i, 21).Tag = "1" Or rowGrid.Cell(i, 21).Tag = "2" Or rowGrid.Cell(i, 21).Tag = "11" Then
                total = rowGrid.Cell(i, 17).DoubleValue + rowGrid.Cell(i, 18).DoubleValue
                ' Only the three permanent sections add to DWGCTotal. For example, sections of
                ' 100+20, 50+0 and 30+5 give rows of 120, 50 and 35, and a 单位工程 total of 205.
                DWGCTotal = DWGCTotal + total
                strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                ' The manage-node ID is the row tag that OutManageNode assigned, so each cost row
                ' matches its td_ManageNode entry.
                strsql += "('" & ZT_PGuid & "','" & rowGrid.Cell(i, 1).Tag & "',1,'" & SqlStr(rowGrid.Cell(i, 6).Text) & "'," & total & ")"
                CNN.Execute(strsql)
            End If
            If rowGrid.Cell(i, 21).Tag = "4" Then
                total = rowGrid.Cell(i, 17).DoubleValue + rowGrid.Cell(i, 18).DoubleValue
                strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                strsql += "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlStr(rowGrid.Cell(i, 6).Text) & "'," & total & ")"
                CNN.Execute(strsql)
            End If
            If rowGrid.Cell(i, 21).Tag = "5" Then
                total = rowGrid.Cell(i, 17).DoubleValue + rowGrid.Cell(i, 18).DoubleValue
                strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                strsql += "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlStr(rowGrid.Cell(i, 6).Text) & "'," & total & ")"
                CNN.Execute(strsql)
            End If
        Next
        strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        ' The 单位工程 summary uses row 1's tag, the same ID OutManageNode gave that node.
        strsql += "('" & ZT_PGuid & "','" & rowGrid.Cell(1, 1).Tag & "',1,'" & "单位工程" & "'," & DWGCTotal & ")"
        CNN.Execute(strsql)

        ' The 整体工程 total is read straight from row 1's columns 17 and 18, not summed from the
        ' section rows.
        total = rowGrid.Cell(1, 17).DoubleValue + rowGrid.Cell(1, 18).DoubleValue
        strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        strsql += "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'" & "整体工程" & "'," & total & ")"
        CNN.Execute(strsql)

        Return True
    End Function

    ''' <summary>
    ''' Writes the optional section tagged 6 into td_AWHLNode with the same level walk and row
    ''' classification as OutBudgetNode. Column 5 is also written as ahno_Code.
    ''' </summary>
    Function OutOtherSpec(ByVal AIndex As Integer) As Boolean


        '导出其他专业表
        Dim inumber As Integer
        Dim jnumber As Integer
        Dim newLevel As Integer
        Dim myJiSuanTP As Double
        Dim mapnodeid As String
        Dim strsql As String
        Dim RowType As Integer

        Dim selffxm As FlexCell.Grid
        Dim i, j As Integer

        Dim suiji As New Guid
        Dim idxcode(20) As String   '指示每一层的ID
        Dim indexcode(20) As String  '指示某一分部分项的序号
        Dim tpos(20) As Integer     '指示该层的临时序号

        For i = 0 To 19
            tpos(i) = 1
        Next i

        selffxm = FXMQD.GridM
        mapnodeid = "00000000-0000-0000-0000-000000000000"
        strsql = "INSERT INTO td_AWHLNode (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
        strsql += "ahno_Unit,ahno_Amount,ahno_Type,ahno_Memo) values "
        strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','"
        strsql += "00000000-0000-0000-0000-000000000000" & "','','001','"
        strsql += SqlStr(selffxm.Cell(AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(AIndex, 5).Text) & "','" & SqlStr(selffxm.Cell(AIndex, 6).Text) & "'"
        strsql += ",'" & SqlStr(selffxm.Cell(AIndex, 10).Text)
        strsql += "','1',0,'" & SqlStr(selffxm.Cell(AIndex, 20).Text)
        strsql += "')"
        CNN.Execute(strsql)
        ' The header's level slot is the parent of the first-level rows, which are numbered from
        ' "001".
        j = Int(selffxm.Cell(AIndex, 5).Tag) '所在节的层次'
        idxcode(j) = "00000000-0000-0000-0000-000000000000" '项目划分在章节的父节点'
        indexcode(j) = "001"

        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            RowType = -1
            newLevel = Int(selffxm.Cell(i + AIndex, 5).Tag)
            ' Deeper ordinals restart at 1 whenever the walk returns to a shallower level.
            If j > newLevel Then
                For jnumber = newLevel + 1 To 19
                    tpos(jnumber) = 1
                Next
            End If


            j = Int(selffxm.Cell(i + AIndex, 5).Tag) '所在节的层次'
            inumber = tpos(j)

            If selffxm.Cell(i + AIndex, 1).Tag = "" Then
                selffxm.Cell(i + AIndex, 1).Tag = suiji.NewGuid.ToString.ToUpper
            End If
            idxcode(j) = selffxm.Cell(i + AIndex, 1).Tag
            indexcode(j) = GetTreedxIndex(indexcode(j - 1), inumber)
            If selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text = "" Then
                RowType = 1
            ElseIf selffxm.Cell(i + AIndex, 3).Text <> "" And selffxm.Cell(i + AIndex, 6).Text <> "" And selffxm.Cell(i + AIndex, 12).Text <> "" And DEMC(selffxm.Cell(i + AIndex, 23).Text) = False Then
                RowType = 2
            End If

            If RowType <> -1 Then
                tpos(j) = inumber + 1

                ' A zero or blank quantity becomes 1.
                If selffxm.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myJiSuanTP = 1
                Else
                    myJiSuanTP = selffxm.Cell(i + AIndex, 12).DoubleValue
                End If
                strsql = "INSERT INTO td_AWHLNode (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
                strsql += "ahno_Unit,ahno_Amount,ahno_Price,ahno_Total,ahno_BidPriceHyder,ahno_Type,ahno_Memo) values "
                strsql += "('" & ZT_PGuid & "','" & mapnodeid & "','" & selffxm.Cell(i + AIndex, 1).Tag & "','"
                strsql += idxcode(j - 1) & "','" & indexcode(j)
                strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 3).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 5).Text) & "','" & SqlStr(selffxm.Cell(i + AIndex, 6).Text)
                ' Provisional-price rows write column 15 as both the price and the bid price, and
                ' column 17 as the total; all other rows write null for all three.
                If selffxm.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "','" & selffxm.Cell(i + AIndex, 15).DoubleValue
                    strsql += "','" & selffxm.Cell(i + AIndex, 17).DoubleValue & "','" & selffxm.Cell(i + AIndex, 15).DoubleValue & "'"
                Else
                    strsql += "','" & SqlStr(selffxm.Cell(i + AIndex, 10).Text) & "','" & myJiSuanTP & "',null,null,null"
                End If
                strsql += "," & RowType & ",'" & SqlStr(selffxm.Cell(i + AIndex, 20).Text)
                strsql += "')"
                CNN.Execute(strsql)
            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Prepares text for use inside a single-quoted SQL literal: Nothing becomes "", and each
    ''' single quote is doubled, so a'b becomes a''b.
    ''' </summary>
    Private Function SqlStr(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("'", "''")
    End Function
End Class

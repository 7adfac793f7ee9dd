''' <summary>
''' Exports the tender data held in the on-screen bill grids into a copy of a template database,
''' then copies that database to the path the user typed. Button_Click drives the run. It copies the
''' template to a temp path, opens the shared connection CNN, and calls the Out* writers in a fixed
''' order. Each writer turns grid rows into INSERT statements keyed by the project GUID ZT_PGuid.
''' OutManageNode must run before the node and cost writers, because it stores GUIDs in the grid's
''' column-1 tags, which those writers reuse as manage node IDs. The tree writers rebuild hierarchy
''' from each row's level tag, and any missing section clears the shared mysuccess flag.
''' </summary>
Public Class ZT_TZTTTender
    ''' <summary>
    ''' Run-wide result flag. Button_Click sets it True before exporting, and OutProject or a
    ''' missing division clears it. Export still continues and the file is still copied, but only a
    ''' True value deletes the temp copy and closes the form.
    ''' </summary>
    Dim mysuccess As Boolean
    Private myDataAdapter As OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each apostrophe so a value can sit inside a single-quoted SQL literal, e.g. it's
    ''' becomes it''s. Text cells written by the Out* methods pass through here, while GUIDs and
    ''' numbers are concatenated directly.
    ''' </summary>
    Private Function SqlStr(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path stops the run before anything is touched and returns focus to the box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim FileName_Export As String = Tenderfrm.TextBox1.Text
        ' The project GUID is generated only when empty, so repeated exports in one session reuse
        ' the same project ID.
        If ZT_PGuid = "" Then ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        ' Any existing file at the target path is removed up front; the later FileCopy writes the
        ' new result there.
        If My.Computer.FileSystem.FileExists(FileName_Export) _
          Then My.Computer.FileSystem.DeleteFile(FileName_Export)

        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into a fresh copy of the template at ZT_TempPath, so the template file
        ' itself is only read.
        FileCopy(ZT_MbPath, ZT_TempPath)
        ' The connection is opened before the Try, so a failure here skips the Finally below.
        connectdatebase()
        ' The Finally closes the connection even if an Out* call throws. In that case the
        ' exception propagates after closing, and the copy to the export path does not run.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' OutProject's False result is not checked here; it reports through mysuccess instead, and
        ' the remaining steps still run.
        OutProject()
        OutVerInfo()
        ' Must precede the node writers and OutCostSum, since it fills the grid's column-1 GUID
        ' tags that they read as manage node IDs.
        OutManageNode()


        Dim myposition As Integer

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each division is found by its sign tag in column 21, or -1 when absent. Signs 1, 2 and
        ' 11 go to the budget writer, 4 to the measures writer and 5 to the other-items writer.
        myposition = GetPositionBySign(1)
        If myposition <> -1 Then
            OutBudgetNode(myposition)
        Else
            ' A missing division is reported and marks the run failed, but the next division is
            ' still exported.
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        myposition = GetPositionBySign(2)
        If myposition <> -1 Then
            OutBudgetNode(myposition)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        myposition = GetPositionBySign(11)
        If myposition <> -1 Then
            OutBudgetNode(myposition)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        myposition = GetPositionBySign(4)
        If myposition <> -1 Then
            OutMeasuresNode(myposition)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        myposition = GetPositionBySign(5)
        If myposition <> -1 Then
            OutOtherNode(myposition)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表..."
        OutOtherCost()


        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()


        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
        Closeconnectdatebase()
        End Try
        ' The temp file is copied to the target whether or not mysuccess is set, so a run with
        ' missing sections still produces an output file.
        FileCopy(ZT_TempPath, FileName_Export)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temp copy is deleted and the form closed and disposed. On failure the
        ' temp copy stays at ZT_TempPath and the form stays open.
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
    ''' Writes the single project header row from values read back after GetValueList6. An empty
    ''' compile time shows a message, clears mysuccess and writes no row.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim sTime As String = ""
        Dim sItemName As String = ""
        Dim sID As String = ""
        Dim sArea As String = ""
        Dim sType As String = ""
        Dim sCode As String = ""
        Dim sInvestor As String = ""
        Dim sWriteUnit As String = ""
        Call GetValueList6(sTime, sItemName, sID, sArea, sType, sCode, sInvestor, sWriteUnit)
        If sTime = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Dim sql As String
        sql = "INSERT INTO  td_Project  " _
        & "(proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name" _
        & ",Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor" _
        & ") values ("
        ' Values line up positionally with the column list. proj_Type is the constant 2, proj_Code
        ' takes sCode, proj_Name takes sType and Proj_WriteUnit takes sWriteUnit. Proj_Writer
        ' takes sArea, proj_WriteDate takes sTime and proj_Investor takes sInvestor; sID is not
        ' written.
        sql = sql & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        sql = sql & ",'" & SqlStr(sCode) & "','" & SqlStr(sType) & "','" & SqlStr(sWriteUnit) & "'"
        sql = sql & ",'" & SqlStr(sArea) & "','" & SqlStr(sTime) & "','" & SqlStr(sInvestor) & "')"
        CNN.Execute(sql)
        Return True
    End Function

    ''' <summary>
    ''' Writes one version row tying the project GUID and area to the constants 5 for vein_Budget
    ''' and 1 for vein_Struct.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim sql As String
        sql = "INSERT INTO  td_VerInfo  " _
        & "(vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct" _
        & ") values ("
        sql = sql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 5 & "," & 1
        sql = sql & ")"
        CNN.Execute(sql)
        Return True
    End Function

  
    ''' <summary>
    ''' The statement has no WHERE clause, so every row in the copy's TenderFile table receives the
    ''' area. FileSourceDJ gets EncryptStr applied to the project GUID joined with a fixed suffix
    ''' after a semicolon.
    ''' </summary>
    Public Function UpdateTenderFile() As Boolean
        Dim Sql As String
     
        Sql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";ENCRYPTION_SALT_PLACEHOLDER") & "'"
        CNN.Execute(Sql)
        Return True
    End Function

    ''' <summary>
    ''' Builds the management tree: a whole-project root, one unit node under it, and one child per
    ''' division row whose column-21 tag is 1, 2 or 11.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim name As String
        Dim sql As String
        Dim levelIndex As Integer
        Dim M As FlexCell.Grid
        Dim Codeindex As Integer
        Dim ManageNodeGUID As String
        Dim ManageNodeLevel As String
        Dim ManageNodeParentGUID As String
        Dim ManageNodeChildCount As Integer

        ' Row 1 stands for the unit. Its tag gets a GUID if empty, and that same value is later
        ' used by OutBudgetNode and OutCostSum.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If
        ManageNodeParentGUID = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the shared connection if its State is 0.
        If CNN.State = 0 Then connectdatebase()

        sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' Root row with the fixed root ID, an empty parent and index code 001; mano_Measures and
        ' mano_Other are set to 1.
        sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(sql)

        sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' Unit row under the root at code 001001, with mano_Type 1 and mano_Count 1.
        sql = sql & "('" & ZT_PGuid & "','" & ManageNodeParentGUID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(sql)

        ' Codeindex counts only matching rows, so numbers run without gaps. For example, matches
        ' on rows 3, 7 and 9 get 1, 2 and 3, used both as mano_Code and as the sequence passed to
        ' GetTreedxIndex under 001001.
        Codeindex = 1
        M = FXMQD.GridM
        ' Starts at row 2 so row 1, the unit itself, is not repeated as a child.
        For i = 2 To M.Rows - 1
            ' Tags compare as strings, so "11" does not match "1".
            If M.Cell(i, 21).Tag = "1" Or M.Cell(i, 21).Tag = "2" Or M.Cell(i, 21).Tag = "11" Then
                ' The GUID is written back into the grid so OutBudgetNode and OutCostSum use the
                ' same ID for this division.
                If M.Cell(i, 1).Tag = "" Then M.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                ManageNodeGUID = M.Cell(i, 1).Tag

                sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                sql = sql & "('" & ZT_PGuid & "','" & ManageNodeGUID & "','" & ManageNodeParentGUID & "','" & GetTreedxIndex("001001", Codeindex) & "'," & Codeindex
                ' The division's sign goes into mano_SpecType; mano_Type is 2 and mano_Budget 1.
                sql = sql & ",'" & SqlStr(M.Cell(i, 6).Text) & "',2,0," & M.Cell(i, 21).Tag & ",1,0,0)"
                CNN.Execute(sql)
                Codeindex = Codeindex + 1
            End If
        Next

        M = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Scans rows from 0 upward and returns the first row whose column-21 tag equals Asign exactly,
    ''' or -1 if none matches. Callers pass integers, which convert to their string form, e.g. 11
    ''' becomes "11".
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim GridM As FlexCell.Grid
        Dim i As Integer

        GridM = FXMQD.GridM
        For i = 0 To GridM.Rows - 1
            If GridM.Cell(i, 21).Tag = Asign Then
                Return i
            End If
        Next
        GridM = Nothing
        '0 - 其它土建工程
        '1 - 建筑工程
        '2 - 机电设备及安装工程
        '3 - 临时工程
        '4 - 施工临时工程
        '5 - 其他项目
        '11 - 金属结构设备及安装工程
        Return -1
    End Function

    ''' <summary>
    ''' Writes one budget division and the rows under it to td_BudgetNode, each attached to the
    ''' division's manage node GUID from OutManageNode.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim ManageNodeGUID, BudgetNodeParentGUID As String
        Dim sqlBudgetNode, BudgetNodeGUID, BudgetNodeParentIndex As String, BudgetNodeLevel As String, NewBudgetNodeLevel As String
        Dim NewBudgetNodeParentIndex As String
        Dim TreedxIndex, CurrTreedxIndex As Integer

        Dim Investment As Double

        Dim buno_PonitBill As Integer
        Dim buno_BudgetType As Integer

        Dim GridM As FlexCell.Grid
        Dim buno_Idx As Integer, sTmp As String
        Dim PointBill As Byte
        Dim ChildIdx As Integer
        Dim ParentIndex As Integer
        Dim i As Integer
        Dim sign As Integer


        ' Per-level state indexed by the column-5 level tag: the last GUID and index code at each
        ' level, and the next sibling number. A row at level L reads its parent from entry L-1, so
        ' levels must be at least 1 and at most 20, the arrays' upper bound.
        Dim BudgetNodeLevel_GUID(20) As String
        Dim BudgetNodeLevel_DxINDEX(20) As String
        Dim CurrIdx(20) As Integer

        ' Sibling numbering starts at 1 on every level.
        For i = 0 To 19
            CurrIdx(i) = 1
        Next

        Dim ManageNodeType As Integer

        GridM = FXMQD.GridM


        BudgetNodeParentGUID = FXMQD.GridM.Cell(1, 1).Tag

        ' Read from the tag OutManageNode filled, so that method must have run first.
        ManageNodeGUID = FXMQD.GridM.Cell(AIndex, 1).Tag

        ' Column 48 holding "1" sets buno_PonitBill to 1; any other text gives 0.
        If Trim(GridM.Cell(AIndex, 48).Text) = "1" Then
            ManageNodeType = 1
        Else
            ManageNodeType = 0
        End If

        sqlBudgetNode = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        sqlBudgetNode = sqlBudgetNode & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "

        ' The division row itself becomes the budget tree root, with the fixed root ID, an empty
        ' parent, code 001 and amount 1.
        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & ManageNodeGUID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlStr(GridM.Cell(AIndex, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex, 6).Text) & "'"
        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex, 10).Text) & "','1',0" _
        & ",'" & SqlStr(GridM.Cell(AIndex, 20).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 19).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 7).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 5).Text) _
        & "'," & ManageNodeType _
        & ")"
        CNN.Execute(sqlBudgetNode)
        ' Seeds the division's level with the root ID and code 001, so rows one level deeper find
        ' their parent in entry level-1.
        TreedxIndex = Int(GridM.Cell(AIndex, 5).Tag)
        BudgetNodeLevel_GUID(TreedxIndex) = "00000000-0000-0000-0000-000000000000"
        BudgetNodeLevel_DxINDEX(TreedxIndex) = "001"

        ' Walks the ChildrenCount rows directly below the division in grid order, taking the count
        ' from the tree node at AIndex+1. Rows of any depth are visited, and their level tags
        ' rebuild the hierarchy.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            sign = -1
            ChildIdx = Int(GridM.Cell(AIndex + i, 5).Tag)
            ' Compares the previous row's level with this one. When the walk climbs back up,
            ' counters deeper than the new level reset to 1, so the next subtree numbers from 1.
            ' Example: levels 2,3,3,2,3 get sibling numbers 1,1,2,2,1.
            If TreedxIndex > ChildIdx Then
                For idx As Integer = ChildIdx + 1 To 19
                    CurrIdx(idx) = 1
                Next
            End If
            If Trim(GridM.Cell(AIndex + i, 48).Text) = "1" Then
                ManageNodeType = 1
            Else
                ManageNodeType = 0
            End If
            TreedxIndex = Int(GridM.Cell(AIndex + i, 5).Tag)
            CurrTreedxIndex = CurrIdx(TreedxIndex)
            ' A GUID and index code are assigned even to rows skipped below. A skipped row
            ' therefore still becomes the parent of deeper rows that are exported.
            If GridM.Cell(AIndex + i, 1).Tag = "" Then GridM.Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            BudgetNodeLevel_GUID(TreedxIndex) = GridM.Cell(AIndex + i, 1).Tag
            ' The index code is built from the parent level's code and the current sibling number.
            BudgetNodeLevel_DxINDEX(TreedxIndex) = GetTreedxIndex(BudgetNodeLevel_DxINDEX(TreedxIndex - 1), CurrTreedxIndex)

            ' Rows need both a code in column 3 and a name in column 6. With column 12 empty the
            ' row gets type 1. With column 12 filled it gets type 2, unless DEMC on column 23 is
            ' true, in which case it is skipped.
            If GridM.Cell(AIndex + i, 3).Text <> "" And GridM.Cell(AIndex + i, 6).Text <> "" And GridM.Cell(AIndex + i, 12).Text = "" Then
                sign = 1
            ElseIf GridM.Cell(AIndex + i, 3).Text <> "" And GridM.Cell(AIndex + i, 6).Text <> "" And GridM.Cell(AIndex + i, 12).Text <> "" And Not DEMC(GridM.Cell(AIndex + i, 23).Text) Then
                sign = 2
            End If
            If sign <> -1 Then
                ' Only exported rows advance the counter, so skipped rows leave no gap in sibling
                ' numbers.
                CurrIdx(TreedxIndex) = CurrTreedxIndex + 1 '当前这一级顺序号加一
                ' A zero quantity with an empty unit in column 10 is written as amount 1, while a
                ' zero quantity with a unit stays 0.
                If GridM.Cell(AIndex + i, 12).DoubleValue = 0 And GridM.Cell(AIndex + i, 10).Text = "" Then
                    Investment = 1
                Else
                    Investment = GridM.Cell(AIndex + i, 12).DoubleValue
                End If
                ' Only the exact 暂定价项目 text in column 23 sets buno_BudgetType to 1.
                If GridM.Cell(AIndex + i, 23).Text = "暂定价项目" Then
                    buno_BudgetType = 1
                Else
                    buno_BudgetType = 0
                End If
                sqlBudgetNode = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                sqlBudgetNode = sqlBudgetNode & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill,buno_BidPriceBudg,buno_EquPriceBudg) values "

                ' The parent is the last GUID seen at the level above; columns 15 and 16 supply
                ' buno_BidPriceBudg and buno_EquPriceBudg.
                sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & ManageNodeGUID & "','" & GridM.Cell(AIndex + i, 1).Tag & "','" & BudgetNodeLevel_GUID(TreedxIndex - 1) & "','" & BudgetNodeLevel_DxINDEX(TreedxIndex) & "','" & SqlStr(GridM.Cell(AIndex + i, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex + i, 6).Text) & "'"
                sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 10).Text) & "','" & Investment & "'," & sign _
                & ",'" & SqlStr(GridM.Cell(AIndex + i, 20).Text) _
                & "'," & buno_BudgetType _
                & ",'" & SqlStr(GridM.Cell(AIndex + i, 19).Text) _
                & "','" & SqlStr(GridM.Cell(AIndex + i, 7).Text) _
                & "','" & SqlStr(GridM.Cell(AIndex + i, 5).Text) _
                & "'," & ManageNodeType _
                & "," & GridM.Cell(AIndex + i, 15).DoubleValue _
                & "," & GridM.Cell(AIndex + i, 16).DoubleValue _
                & ")"
                CNN.Execute(sqlBudgetNode)
            End If
        Next
        GridM = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Walks the sign-4 division's rows the same way OutBudgetNode does, but writes td_MeasuresNode
    ''' rows. Every row is filed under the fixed root manage node ID rather than a division GUID. No
    ''' point-bill, budget-type or price columns are written.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim sql As String, name As String

        Dim sqlBudgetNode, BudgetNodeGUID, BudgetNodeParentIndex As String, BudgetNodeLevel As String, NewBudgetNodeLevel As String
        Dim NewBudgetNodeParentIndex As String
        Dim TreedxIndex, CurrTreedxIndex As Integer
        Dim Investment As Double

        Dim GridM As FlexCell.Grid
        Dim buno_Idx As Integer, sTmp As String
        Dim PointBill As Byte
        Dim ParentIndex As Integer
        Dim i As Integer
        Dim sign As Integer

        Dim ChildIdx As Integer

        Dim BudgetNodeLevel_GUID(20) As String
        Dim BudgetNodeLevel_DxINDEX(20) As String
        Dim CurrIdx(20) As Integer
        For i = 0 To 19
            CurrIdx(i) = 1
        Next

        Dim meno_ManageNodeGUID As String
        Dim meno_IDX As Integer
        Dim meno_CODE As String
        Dim meno_NAME As String
        Dim meno_CostQuota As String
        Dim meno_Unit As String
        Dim meno_Calculation As String
        Dim meno_Amount As String
        Dim meno_CostQuotaType As String
        Dim meno_CostQuotaCalType As String
        Dim meno_Memo As String
        Dim meno_JobContent As String
        Dim meno_JobIdentity As String


        GridM = FXMQD.GridM

        meno_ManageNodeGUID = "00000000-0000-0000-0000-000000000000"

        sqlBudgetNode = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        sqlBudgetNode = sqlBudgetNode & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "

        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlStr(GridM.Cell(AIndex, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex, 6).Text) & "'"
        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex, 10).Text) & "','1',0" _
        & ",'" & SqlStr(GridM.Cell(AIndex, 20).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 19).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 7).Text) _
        & "','" & SqlStr(GridM.Cell(AIndex, 5).Text) _
        & "')"

        CNN.Execute(sqlBudgetNode)
        TreedxIndex = Int(GridM.Cell(AIndex, 5).Tag)
        BudgetNodeLevel_GUID(TreedxIndex) = "00000000-0000-0000-0000-000000000000"
        BudgetNodeLevel_DxINDEX(TreedxIndex) = "001"
        ' Level reset, counter advance and parent lookup follow the same rules as in
        ' OutBudgetNode.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            sign = -1
            ChildIdx = Int(GridM.Cell(AIndex + i, 5).Tag)
            If TreedxIndex > ChildIdx Then
                For idx As Integer = ChildIdx + 1 To 19
                    CurrIdx(idx) = 1
                Next
            End If
            TreedxIndex = Int(GridM.Cell(AIndex + i, 5).Tag)
            CurrTreedxIndex = CurrIdx(TreedxIndex)
            If GridM.Cell(AIndex + i, 1).Tag = "" Then GridM.Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            BudgetNodeLevel_GUID(TreedxIndex) = GridM.Cell(AIndex + i, 1).Tag
            BudgetNodeLevel_DxINDEX(TreedxIndex) = GetTreedxIndex(BudgetNodeLevel_DxINDEX(TreedxIndex - 1), CurrTreedxIndex)

            If GridM.Cell(AIndex + i, 3).Text <> "" And GridM.Cell(AIndex + i, 6).Text <> "" And GridM.Cell(AIndex + i, 12).Text = "" Then
                sign = 1
            ElseIf GridM.Cell(AIndex + i, 3).Text <> "" And GridM.Cell(AIndex + i, 6).Text <> "" And GridM.Cell(AIndex + i, 12).Text <> "" And Not DEMC(GridM.Cell(AIndex + i, 23).Text) Then
                sign = 2
            End If
            If sign <> -1 Then
                CurrIdx(TreedxIndex) = CurrTreedxIndex + 1 '当前这一级顺序号加一
                ' Unlike OutBudgetNode, any zero quantity becomes amount 1, whatever the unit
                ' column holds.
                If GridM.Cell(AIndex + i, 12).DoubleValue = 0 Then
                    Investment = 1
                Else
                    Investment = GridM.Cell(AIndex + i, 12).DoubleValue
                End If

                sqlBudgetNode = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                sqlBudgetNode = sqlBudgetNode & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "

                sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','" & GridM.Cell(AIndex + i, 1).Tag & "','" & BudgetNodeLevel_GUID(TreedxIndex - 1) & "','" & BudgetNodeLevel_DxINDEX(TreedxIndex) & "','" & SqlStr(GridM.Cell(AIndex + i, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex + i, 6).Text) & "'"
                sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 10).Text) & "','" & Investment & "'," & sign _
                & ",'" & SqlStr(GridM.Cell(AIndex + i, 20).Text) _
                & "','" & SqlStr(GridM.Cell(AIndex + i, 19).Text) _
                & "','" & SqlStr(GridM.Cell(AIndex + i, 7).Text) _
                & "','" & SqlStr(GridM.Cell(AIndex + i, 5).Text) _
                & "')"

                CNN.Execute(sqlBudgetNode)
            End If
        Next
        GridM = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Writes the sign-5 division to td_OtherNode: a fixed root row, the division itself one level
    ''' below, and its rows below that.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim sql As String, name As String

        Dim sqlBudgetNode, BudgetNodeGUID, BudgetNodeParentIndex As String, BudgetNodeLevel As String, NewBudgetNodeLevel As String
        Dim NewBudgetNodeParentIndex As String
        Dim TreedxIndex, CurrTreedxIndex As Integer
        Dim Investment, Price As Double
        Dim IsEuip As Integer

        Dim GridM As FlexCell.Grid
        Dim buno_Idx As Integer, sTmp As String
        Dim PointBill As Byte
        Dim ParentIndex As Integer
        Dim i As Integer
        Dim ChildIdx As Integer

        Dim BudgetNodeLevel_GUID(20) As String
        Dim BudgetNodeLevel_DxINDEX(20) As String
        Dim CurrIdx(20) As Integer
        For i = 0 To 19
            CurrIdx(i) = 1
        Next

        Dim meno_ManageNodeGUID As String
        Dim meno_IDX As Integer
        Dim meno_CODE As String
        Dim meno_NAME As String
        Dim meno_CostQuota As String
        Dim meno_Unit As String
        Dim meno_Calculation As String
        Dim meno_Amount As String
        Dim meno_CostQuotaType As String
        Dim meno_CostQuotaCalType As String
        Dim meno_Memo As String
        Dim meno_JobContent As String
        Dim meno_JobIdentity As String


        GridM = FXMQD.GridM

        meno_ManageNodeGUID = "00000000-0000-0000-0000-000000000000"

        sqlBudgetNode = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        sqlBudgetNode = sqlBudgetNode & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "

        ' A fixed root row "根" with the all-zero GUID is written first, and the division row
        ' follows it at code "001001" with the all-zero GUID as parent.
        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"

        sqlBudgetNode = sqlBudgetNode & ",'根','1'"
        sqlBudgetNode = sqlBudgetNode & ",'',0,0)"

        CNN.Execute(sqlBudgetNode)

        ' The division needs its own GUID here because, unlike in the other writers, it is
        ' exported as a real node that its children point to.
        If GridM.Cell(AIndex, 1).Tag = "" Then GridM.Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        sqlBudgetNode = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        sqlBudgetNode = sqlBudgetNode & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "

        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','" & GridM.Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlStr(GridM.Cell(AIndex, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex, 6).Text) & "'"

        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex, 10).Text) & "','1'"
        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex, 20).Text) _
        & "',5,2)"
        CNN.Execute(sqlBudgetNode)

        ' Seeding the division's level with its GUID and code 001001, instead of the root, makes
        ' its children hang under the division row.
        TreedxIndex = Int(GridM.Cell(AIndex, 5).Tag)
        BudgetNodeLevel_GUID(TreedxIndex) = GridM.Cell(AIndex, 1).Tag
        BudgetNodeLevel_DxINDEX(TreedxIndex) = "001001"

        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            ChildIdx = Int(GridM.Cell(AIndex + i, 5).Tag)
            If TreedxIndex > ChildIdx Then
                For idx As Integer = ChildIdx + 1 To 19
                    CurrIdx(idx) = 1
                Next
            End If
            TreedxIndex = Int(GridM.Cell(AIndex + i, 5).Tag)
            CurrTreedxIndex = CurrIdx(TreedxIndex)
            If GridM.Cell(AIndex + i, 1).Tag = "" Then GridM.Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            BudgetNodeLevel_GUID(TreedxIndex) = GridM.Cell(AIndex + i, 1).Tag
            BudgetNodeLevel_DxINDEX(TreedxIndex) = GetTreedxIndex(BudgetNodeLevel_DxINDEX(TreedxIndex - 1), CurrTreedxIndex)

            ' This filter uses only code, name and DEMC on column 23, and never checks column 12,
            ' so there is no type 1 or type 2 split here.
            If GridM.Cell(AIndex + i, 3).Text <> "" And GridM.Cell(AIndex + i, 6).Text <> "" And Not DEMC(GridM.Cell(AIndex + i, 23).Text) Then
                CurrIdx(TreedxIndex) = CurrTreedxIndex + 1 '当前这一级顺序号加一
                ' For a zero quantity, amount is 1 and price comes from column 17; otherwise both
                ' come from columns 12 and 15. E.g. quantity 0 with column 17 at 5000 writes
                ' amount 1 and price 5000.
                If GridM.Cell(AIndex + i, 12).DoubleValue = 0 Then
                    Investment = 1
                    Price = GridM.Cell(AIndex + i, 17).DoubleValue
                Else
                    Investment = GridM.Cell(AIndex + i, 12).DoubleValue
                    Price = GridM.Cell(AIndex + i, 15).DoubleValue
                End If
                ' The row's column-21 tag becomes otno_Type; the implicit conversion to Integer
                ' needs a numeric tag.
                ParentIndex = GridM.Cell(AIndex + i, 21).Tag
                ' Three shapes. The 暂定价项目 label writes the price with PaySign 1. Tag 53 writes the
                ' price, PaySign 1 and column 17 as otno_Total. Any other row writes a null price
                ' and PaySign 2.
                If GridM.Cell(AIndex + i, 23).Text = "暂定价项目" Then
                    sqlBudgetNode = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    sqlBudgetNode = sqlBudgetNode & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "

                    sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','" & GridM.Cell(AIndex + i, 1).Tag & "','" & BudgetNodeLevel_GUID(TreedxIndex - 1) & "','" & BudgetNodeLevel_DxINDEX(TreedxIndex) & "','" & SqlStr(GridM.Cell(AIndex + i, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex + i, 6).Text) & "'"
                    sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 10).Text) & "','" & Investment & "'," & Price

                    sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 20).Text) _
                    & "'," & ParentIndex _
                    & ",1)"
                Else
                    If CDbl(GridM.Cell(AIndex + i, 21).Tag) = 53 Then
                        sqlBudgetNode = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sqlBudgetNode = sqlBudgetNode & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "

                        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','" & GridM.Cell(AIndex + i, 1).Tag & "','" & BudgetNodeLevel_GUID(TreedxIndex - 1) & "','" & BudgetNodeLevel_DxINDEX(TreedxIndex) & "','" & SqlStr(GridM.Cell(AIndex + i, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex + i, 6).Text) & "'"
                        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 10).Text) & "','" & Investment & "'," & Price

                        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 20).Text) _
                        & "'," & ParentIndex _
                        & ",1," & GridM.Cell(AIndex + i, 17).DoubleValue & ")"
                    Else
                        sqlBudgetNode = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sqlBudgetNode = sqlBudgetNode & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "

                        sqlBudgetNode = sqlBudgetNode & "('" & ZT_PGuid & "','" & meno_ManageNodeGUID & "','" & GridM.Cell(AIndex + i, 1).Tag & "','" & BudgetNodeLevel_GUID(TreedxIndex - 1) & "','" & BudgetNodeLevel_DxINDEX(TreedxIndex) & "','" & SqlStr(GridM.Cell(AIndex + i, 3).Text) & "','" & SqlStr(GridM.Cell(AIndex + i, 6).Text) & "'"
                        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 10).Text) & "','" & Investment & "',null"

                        sqlBudgetNode = sqlBudgetNode & ",'" & SqlStr(GridM.Cell(AIndex + i, 20).Text) _
                        & "'," & ParentIndex _
                        & ",2)"
                    End If
                End If
                CNN.Execute(sqlBudgetNode)
            End If
        Next
        GridM = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Exports one td_BasicList row for each FCLK.GRID1 row whose 暂定材料 column reads 暂定价材料; other
    ''' rows are skipped.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i As Integer
        Dim sql As String
        Dim bali_Type As Integer
        Dim bali_State As Integer
        Dim GridM As FlexCell.Grid
        Dim name As String, baseCode As String
        Dim oListItem As ListViewItem
        Dim strHelp As String

        GridM = FCLK.GRID1

        bali_State = 2

        For i = 1 To GridM.Rows - 1
            If GridM.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                ' The GUID is stored in the cell's text, so later exports reuse the same
                ' bali_BasicListID for that row.
                If GridM.Cell(i, GRID_COL("招标材料GUID")).Text = "" Then GridM.Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper

                ' The material type comes from GetBasictypeByCode on the code in column 1.
                bali_Type = GetBasictypeByCode(GridM.Cell(i, 1).Text)

                sql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                sql = sql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "

                sql = sql & "('" & ZT_PGuid & "','" & SqlStr(GridM.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlStr(GridM.Cell(i, 1).Text) & "','" & SqlStr(GridM.Cell(i, 2).Text) & "'"
                ' Amount comes from the 用量 column, price from column 8 and bali_PriceHyder from
                ' column 7. bali_State is always 2 and bali_IsBudget 0.
                sql = sql & ",'" & SqlStr(GridM.Cell(i, 3).Text) & "','" & SqlStr(GridM.Cell(i, 4).Text) & "', '" & GridM.Cell(i, GRID_COL("用量")).DoubleValue & "'," & GridM.Cell(i, 8).DoubleValue _
                & "," & bali_Type
                sql = sql & "," & bali_State & ",0," & GridM.Cell(i, 7).DoubleValue _
                & ",'" & SqlStr(GridM.Cell(i, GRID_COL("备注")).Text) & "'" _
                & ")"
                CNN.Execute(sql)
            End If
        Next
        GridM = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Writes cost summary rows: one per budget division, one for each sign-4 and sign-5 row, then
    ''' the unit and whole-project totals.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim sql As String, name As String
        Dim Money As Double
        Dim Tmp As Double
        Dim i As Integer
        Dim GridM As FlexCell.Grid
        Dim pp As Integer

        Money = 0
        Tmp = 0
        GridM = FXMQD.GridM
        For i = 1 To GridM.Rows - 1
            ' Each budget division's total is column 17 plus column 18. It is written as cost type
            ' 1 against its own manage node GUID and added to Money.
            If GridM.Cell(i, 21).Tag = "1" Or GridM.Cell(i, 21).Tag = "2" Or GridM.Cell(i, 21).Tag = "11" Then
                Tmp = GridM.Cell(i, 17).DoubleValue + GridM.Cell(i, 18).DoubleValue
                Money = Money + Tmp
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','" & GridM.Cell(i, 1).Tag & "',1,'" & SqlStr(GridM.Cell(i, 6).Text) & "'," & Tmp & ")"
                CNN.Execute(sql)
            End If

            ' Sign-4 and sign-5 rows are written as types 2 and 3 under the fixed root ID and are
            ' not added to Money.
            If GridM.Cell(i, 21).Tag = "4" Then
                Tmp = GridM.Cell(i, 17).DoubleValue + GridM.Cell(i, 18).DoubleValue
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlStr(GridM.Cell(i, 6).Text) & "'," & Tmp & ")"
                CNN.Execute(sql)
            End If
            If GridM.Cell(i, 21).Tag = "5" Then
                Tmp = GridM.Cell(i, 17).DoubleValue + GridM.Cell(i, 18).DoubleValue
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlStr(GridM.Cell(i, 6).Text) & "'," & Tmp & ")"
                CNN.Execute(sql)
            End If
        Next
        ' The unit total sums the budget divisions only. Example: divisions at 100+20, 50+0 and
        ' 30+5 give Money 205.
        sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        sql = sql & "('" & ZT_PGuid & "','" & GridM.Cell(1, 1).Tag & "',1,'单位工程'," & Money & ")"
        CNN.Execute(sql)
        ' The whole-project total is read directly from row 1's columns 17 and 18 rather than
        ' summed here.
        Tmp = GridM.Cell(1, 17).DoubleValue + GridM.Cell(1, 18).DoubleValue
        sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & Tmp & ")"
        CNN.Execute(sql)

        GridM = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Writes one tax cost row under the fixed root IDs. Of the values read back after
    ''' GetValueListEx only oct_Sign is used, as otco_Formula, and it stays "0" if the call leaves
    ''' it unchanged.
    ''' </summary>
    Public Function OutOtherCost() As Boolean

        Dim sql As String
        Dim oct_Name As String = ""
        Dim oct_Time As String = ""
        Dim oct_User As String = ""
        Dim oct_Id As String = ""
        Dim oct_Sign As String = "0"
        Dim zeroguid As String = "00000000-0000-0000-0000-000000000000"
       
        Call GetValueListEx(oct_Name, oct_Time, oct_User, oct_Id, oct_Sign)
        sql = "INSERT INTO  td_OtherCost " _
        & "(otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode" _
        & ",otco_Idx,otco_Name,otco_CostType,otco_Formula" _
        & ") values ("

        sql = sql & "'" & ZT_PGuid & "','" & zeroguid & "','" & zeroguid & "'"
        ' Index code, sequence 1 and name are fixed in the statement; cost type is 5.
        sql = sql & ",' 005', 1,'税金'"
        
        sql = sql & ",'5','" & SqlStr(oct_Sign) & "')"
        CNN.Execute(sql)
        Return True
    End Function
End Class

''' <summary>
''' Exports the budget grids held on other forms into a fresh copy of a template database, then
''' copies that file to the path typed on Tenderfrm. Button_Click runs the whole export. It deletes
''' any old target file, copies ZT_MbPath to ZT_TempPath and opens the shared connection CNN. It
''' then calls the Out* writers in a fixed order, and each builds INSERT text from FXMQD.GridM or
''' FCLK.GRID1 rows and executes it on CNN. Every row carries ZT_PGuid, and node ids are GUIDs
''' stored back into grid cell tags, so OutManageNode must run before the budget writers and
''' OutCostSum read those tags. The mysuccess field gathers failures from every step and decides
''' whether the run ends as success or failure.
''' </summary>
Public Class ZT_JXTXTender
    ''' <summary>
    ''' Set to True at the start of each export and set to False by any step that finds required
    ''' data missing; the final branch of Button_Click reads it.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Runs one export end to end and updates the label and progress bar between steps; a blank or
    ''' whitespace-only path focuses the path box and returns before anything is touched.
    ''' </summary>
    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim SysFileName As String
        SysFileName = Tenderfrm.TextBox1.Text

        ' The project GUID is created only when empty and then kept, so every table row written in
        ' this export, and in later exports, shares one project id.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If

        ' From here the old target file is gone, even if a later step throws before the final
        ' copy.
        If My.Computer.FileSystem.FileExists(SysFileName) Then
            My.Computer.FileSystem.DeleteFile(SysFileName)
        End If

        mysuccess = True
        ' Called after mysuccess is reset and before ZT_MbPath and ZT_TempPath are used for the
        ' template copy.
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' All inserts below go into this copy, so the template itself is never written.
        FileCopy(ZT_MbPath, ZT_TempPath)

        ' CNN is opened here and closed in the Finally block, so an exception in any writer still
        ' closes the connection before propagating; the temp-to-target copy after the block is
        ' then skipped.
        connectdatebase()
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' Project, version and management-node rows come first; OutManageNode also fills empty
        ' GUID tags on row 1 and the section rows, which OutBudgetNode and OutCostSum read back
        ' later.
        OutProject()
        OutVerInfo()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        Dim APos As Integer
        ' Signs 1, 2 and 11 in column 21's tag mark the three permanent-work sections;
        ' GetPositionBySign returns the first row with that sign, and a missing section only
        ' clears mysuccess while the remaining sections are still written.
        APos = GetPositionBySign(1)
        If APos <> -1 Then
            OutBudgetNode(APos)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        APos = GetPositionBySign(2)
        If APos <> -1 Then
            OutBudgetNode(APos)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        APos = GetPositionBySign(11)
        If APos <> -1 Then
            OutBudgetNode(APos)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' Sign 4 marks the temporary-works section, which goes to td_MeasuresNode through its own
        ' writer rather than td_BudgetNode.
        APos = GetPositionBySign(4)
        If APos <> -1 Then
            OutMeasuresNode(APos)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ' Sign 5 marks the other-items section, written by OutOtherNode with its extra root level.
        APos = GetPositionBySign(5)
        If APos <> -1 Then
            OutOtherNode(APos)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' OutBasicList and OutCostSum are not checked here; only a blank compile date or a missing
        ' section clears mysuccess.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()

        ' Runs last inside the Try, after every table insert, so the TenderFile stamp is written
        ' only when no earlier writer has thrown.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90

        Finally
        Closeconnectdatebase()
        End Try

        ' The temp database is copied to the target whether or not mysuccess is still True, so a
        ' failed export still leaves a file at the chosen path.
        FileCopy(ZT_TempPath, SysFileName)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temp copy is deleted and the form closed and disposed; on failure the
        ' form stays open and the temp file remains.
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
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b; Nothing gives an empty string instead of an error.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes the single td_Project row from the eight header values that GetValueList6 fills by
    ''' reference; a blank compile date clears mysuccess and returns before any insert.
    ''' </summary>
    Function OutProject() As Boolean

        Dim Slabel As String = ""        '编制时间
        Dim SPrefab As String = ""
        Dim SBudget As String = ""
        Dim SWriter As String = ""       '编制人
        Dim Sprojectname As String = ""  '工程名称
        Dim Sprojectcode As String = ""  '项目编号
        Dim SDeveloper As String = ""    '业主（建设单位）
        Dim SWriteUnit As String = ""    '编制单位

        Dim Sqrystr As String

        GetValueList6(Slabel, SPrefab, SBudget, SWriter, Sprojectname, Sprojectcode, SDeveloper, SWriteUnit)
        If Slabel = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        Sqrystr = "INSERT INTO " & " td_Project " & _
               " (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor)" & _
               " values "
        ' ZT_AreaID is placed unquoted as a numeric literal, and proj_Type is always 2; only the
        ' text fields pass through SqlText.
        Sqrystr = Sqrystr & "(" & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        Sqrystr = Sqrystr & ",'" & SqlText(Sprojectcode) & "','" & SqlText(Sprojectname) & "','" & SqlText(SWriteUnit) & "'"
        Sqrystr = Sqrystr & ",'" & SqlText(SWriter) & "','" & SqlText(Slabel) & "','" & SqlText(SDeveloper) & "')"

        CNN.Execute(Sqrystr)

        Return True
    End Function
    ''' <summary>
    ''' Writes one td_VerInfo row for the project with the fixed values 3 for vein_Budget and 1 for
    ''' vein_Struct.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim Sqrystr As String
        Sqrystr = "INSERT INTO " & " td_VerInfo " & " (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct)" & " values "

        Sqrystr = Sqrystr & "(" & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(Sqrystr)

        Return True
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every TenderFile row in the template copy receives the
    ''' area and the encrypted project GUID joined with a fixed suffix.
    ''' </summary>
    Function UpdateTenderFile() As Boolean
        Dim Sqrystr As String

        Sqrystr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid + ";FILE_SOURCE_SALT") & "'"

        CNN.Execute(Sqrystr)

        Return True
    End Function

    ''' <summary>
    ''' Builds the management tree in td_ManageNode: a root node with a fixed id, one unit-project
    ''' node under it whose id is row 1's tag, and one child under that for each grid row signed 1,
    ''' 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim APos As Integer
        Dim FCODE As String, SqlStr As String, PFCODE As String

        Dim TempGuid As System.Guid

        ' Row 1's tag becomes the unit-project node id; it is minted only when empty and stored
        ' back in the grid, so OutCostSum and later exports see the same id.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            TempGuid = System.Guid.NewGuid
            FXMQD.GridM.Cell(1, 1).Tag = TempGuid.ToString.ToUpper
        End If
        PFCODE = FXMQD.GridM.Cell(1, 1).Tag

        ' Reopens CNN only if it is closed; under Button_Click it is already open.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If

        '创建验工结算节点
        SqlStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SqlStr = SqlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        SqlStr = SqlStr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(SqlStr)

        SqlStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SqlStr = SqlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "

        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & PFCODE & "','00000000-0000-0000-0000-000000000000',"
        SqlStr = SqlStr & "'001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(SqlStr)

        ' APos numbers the children from 1, giving both mano_Code and an index code built under
        ' '001001' by GetTreedxIndex; it advances only for rows actually written, e.g. the third
        ' matching row gets 3.
        APos = 1
        With FXMQD.GridM
            ' Starts at row 2 so that row 1, already written as the unit-project node, is not
            ' added again; the row's sign goes unquoted into mano_SpecType.
            For i = 2 To .Rows - 1
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    If .Cell(i, 1).Tag = "" Then
                        TempGuid = System.Guid.NewGuid
                        .Cell(i, 1).Tag = TempGuid.ToString.ToUpper
                    End If
                    FCODE = .Cell(i, 1).Tag

                    SqlStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SqlStr = SqlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "

                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & FCODE & "','" & PFCODE & "','" & GetTreedxIndex("001001", APos) & "'," & APos
                    SqlStr = SqlStr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(SqlStr)

                    APos = APos + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Scans every row from 0 and compares column 21's tag as text, returning the first match or
    ''' -1; callers pass integers, which convert to text such as "11".
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim I As Integer
        Dim QingTag As String
        With FXMQD.GridM
            For I = 0 To .Rows - 1
                QingTag = .Cell(I, 21).Tag
                If QingTag = Asign Then
                    Return I
                End If
            Next
        End With
        Return -1
    End Function


    ''' <summary>
    ''' Writes one permanent-work section as a tree in td_BudgetNode: the section row at AIndex is
    ''' the root, then the rows below it, counted by m_Root.FindNode(AIndex + 1).ChildrenCount, are
    ''' walked in grid order. A row's level is the integer in column 5's tag; FCODE and PFCODE hold
    ''' the last node id and index code seen at each level, so a row's parent is FCODE(level - 1)
    ''' and its code extends PFCODE(level - 1).
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim I As Integer, J As Integer, K As Integer
        Dim JI As Integer, OIndex As Integer, OIndexA() As Integer
        Dim Sqrystr As String
        Dim FCODE() As String, PFCODE() As String
        Dim TenTag As Integer
        Dim TmpCost As Double

        Dim Workbalance As Integer
        Dim UpZT As Integer
        ' Levels index these arrays directly, so column-5 levels are expected between 1 and 19;
        ' the root's children read slot level - 1.
        ReDim FCODE(20)
        ReDim PFCODE(20)
        ReDim OIndexA(20)

        ' OIndexA(level) is the next sibling number to hand out at that level, and every level
        ' starts at 1.
        For I = 0 To 19
            OIndexA(I) = 1
        Next

        Dim xh As String
        Dim ZRFCODE As String
        With FXMQD.GridM
            ZRFCODE = FXMQD.GridM.Cell(1, 1).Tag
            ' xh is the section row's own tag, which OutManageNode gave it, and it becomes
            ' buno_ManageNodeID for every node in this section.
            xh = FXMQD.GridM.Cell(AIndex, 1).Tag
            '2010年改版增加的
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                Workbalance = 1
            Else
                Workbalance = 0
            End If

            Sqrystr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            Sqrystr = Sqrystr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            ' The section row is written as the root with index code '001', type 0 and amount '1',
            ' under the fixed root id.
            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            Sqrystr = Sqrystr & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            Sqrystr = Sqrystr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text)
            Sqrystr = Sqrystr & "'," & Workbalance & ")"

            CNN.Execute(Sqrystr)

            ' Seeding the root's level lets its direct children, one level deeper, find the fixed
            ' id as parent and '001' as code prefix.
            I = Int(.Cell(AIndex, 5).Tag)
            FCODE(I) = "00000000-0000-0000-0000-000000000000"
            PFCODE(I) = "001"

            For OIndex = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                TenTag = -1
                J = Int(.Cell(OIndex + AIndex, 5).Tag)
                ' When the walk climbs back up (new level J below previous level I), the counters
                ' for every deeper level restart at 1, so a new branch numbers its children from
                ' 1; e.g. moving from level 4 to level 2 resets levels 3 to 19.
                If I > J Then
                    For K = J + 1 To 19
                        OIndexA(K) = 1
                    Next
                End If

                '2010年改版增加的
                If Trim(.Cell(OIndex + AIndex, 48).Text) = "1" Then
                    Workbalance = 1
                Else
                    Workbalance = 0
                End If

                ' Id and code are recorded for this level before the write test, so children of a
                ' row that is skipped still take its id as parent and its code as prefix, while
                ' its sibling counter is not advanced.
                I = Int(.Cell(OIndex + AIndex, 5).Tag)
                JI = OIndexA(I)
                If .Cell(OIndex + AIndex, 1).Tag = "" Then
                    .Cell(OIndex + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                FCODE(I) = .Cell(OIndex + AIndex, 1).Tag

                PFCODE(I) = GetTreedxIndex(PFCODE(I - 1), JI)
                '增加修改一个工作量无数据的时候不写入的问题
                If .Cell(OIndex + AIndex, 3).Text <> "" And .Cell(OIndex + AIndex, 6).Text <> "" And (.Cell(OIndex + AIndex, 12).Text = "") Then
                    TenTag = 1
                ElseIf .Cell(OIndex + AIndex, 3).Text <> "" And .Cell(OIndex + AIndex, 6).Text <> "" And .Cell(OIndex + AIndex, 12).Text <> "" And (Not DEMC(.Cell(OIndex + AIndex, 23).Text)) Then
                    TenTag = 2
                End If

                If TenTag <> -1 Then
                    OIndexA(I) = JI + 1
                    ' A zero amount is written as 1, so such rows still go out with a nonzero
                    ' quantity.
                    If .Cell(OIndex + AIndex, 12).DoubleValue = 0 Then
                        TmpCost = 1
                    Else
                        TmpCost = .Cell(OIndex + AIndex, 12).DoubleValue
                    End If

                    ' Rows whose column 23 reads as a provisional-price item get buno_BudgetType 1
                    ' and also write columns 15 and 16 as the two price fields; other rows get
                    ' type 0 without those columns.
                    If .Cell(OIndex + AIndex, 23).Text = "暂定价项目" Then
                        UpZT = 1
                        Sqrystr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        Sqrystr = Sqrystr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                        Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "'," & TenTag
                        ' In VB a string compared with Nothing is also equal when empty, so a
                        ' blank cell writes null rather than 0.
                        If .Cell(OIndex + AIndex, 15).Text = Nothing Then
                            Sqrystr = Sqrystr & ",null"
                        Else
                            Sqrystr = Sqrystr & "," & .Cell(OIndex + AIndex, 15).DoubleValue
                        End If
                        If .Cell(OIndex + AIndex, 16).Text = Nothing Then
                            Sqrystr = Sqrystr & ",null"
                        Else
                            Sqrystr = Sqrystr & "," & .Cell(OIndex + AIndex, 16).DoubleValue
                        End If
                        Sqrystr = Sqrystr & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "'," & UpZT & ",'" & SqlText(.Cell(OIndex + AIndex, 19).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 7).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 5).Text)
                        Sqrystr = Sqrystr & "'," & Workbalance & ")"
                    Else
                        UpZT = 0
                        Sqrystr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        Sqrystr = Sqrystr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                        Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "'," & TenTag
                        Sqrystr = Sqrystr & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "'," & UpZT & ",'" & SqlText(.Cell(OIndex + AIndex, 19).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 7).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 5).Text)
                        Sqrystr = Sqrystr & "'," & Workbalance & ")"
                    End If

                    CNN.Execute(Sqrystr)
                End If
            Next

        End With

        Return True
    End Function
    ''' <summary>
    ''' Walks the temporary-works section with the same level scheme as OutBudgetNode and writes it
    ''' to td_MeasuresNode, with no column-48 flag and no provisional-price branch.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim I As Integer, J As Integer, K As Integer
        Dim JI As Integer, OIndex As Integer, OIndexA() As Integer
        Dim Sqrystr As String
        Dim FCODE() As String, PFCODE() As String
        Dim TenTag As Integer
        Dim TmpCost As Double

        ReDim FCODE(20)
        ReDim PFCODE(20)
        ReDim OIndexA(20)

        For I = 0 To 19
            OIndexA(I) = 1
        Next

        Dim xh As String
        With FXMQD.GridM
            ' Measures nodes belong to no management-tree child, so xh is the fixed root id for
            ' the whole section rather than a row tag.
            xh = "00000000-0000-0000-0000-000000000000"

            Sqrystr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            Sqrystr = Sqrystr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            Sqrystr = Sqrystr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(Sqrystr)

            I = Int(.Cell(AIndex, 5).Tag)
            FCODE(I) = "00000000-0000-0000-0000-000000000000"
            PFCODE(I) = "001"

            For OIndex = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                TenTag = -1
                J = Int(.Cell(OIndex + AIndex, 5).Tag)
                ' As in OutBudgetNode, climbing back to a shallower level restarts the sibling
                ' counters of all deeper levels.
                If I > J Then
                    For K = J + 1 To 19
                        OIndexA(K) = 1
                    Next
                End If

                I = Int(.Cell(OIndex + AIndex, 5).Tag)
                JI = OIndexA(I)
                If .Cell(OIndex + AIndex, 1).Tag = "" Then
                    .Cell(OIndex + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                FCODE(I) = .Cell(OIndex + AIndex, 1).Tag

                PFCODE(I) = GetTreedxIndex(PFCODE(I - 1), JI)
                '增加修改一个工作量无数据的时候不写入的问题
                If .Cell(OIndex + AIndex, 3).Text <> "" And .Cell(OIndex + AIndex, 6).Text <> "" And (.Cell(OIndex + AIndex, 12).Text = "") Then
                    TenTag = 1
                ElseIf .Cell(OIndex + AIndex, 3).Text <> "" And .Cell(OIndex + AIndex, 6).Text <> "" And .Cell(OIndex + AIndex, 12).Text <> "" And (Not DEMC(.Cell(OIndex + AIndex, 23).Text)) Then
                    TenTag = 2
                End If

                If TenTag <> -1 Then
                    OIndexA(I) = JI + 1
                    If .Cell(OIndex + AIndex, 12).DoubleValue = 0 Then
                        TmpCost = 1
                    Else
                        TmpCost = .Cell(OIndex + AIndex, 12).DoubleValue
                    End If

                    Sqrystr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    Sqrystr = Sqrystr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                    Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "'," & TenTag & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 19).Text)
                    ' meno_BudgetType takes the row's column-21 sign tag, quoted as text.
                    Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 7).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 5).Text) & "','" & .Cell(OIndex + AIndex, 21).Tag & "')"

                    CNN.Execute(Sqrystr)
                End If
            Next


        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes the other-items section to td_OtherNode with one more level than the other sections:
    ''' a fixed root row with index code '001', the section row itself as '001001' under it, then
    ''' its descendants through the same level walk.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim I As Integer, J As Integer, K As Integer
        Dim JI As Integer, OIndex As Integer, OIndexA() As Integer
        Dim Sqrystr As String
        Dim FCODE() As String, PFCODE() As String
        Dim TmpCost As Double

        Dim OBJ As Integer
        Dim Mprice As Double
        ReDim FCODE(20)
        ReDim PFCODE(20)
        ReDim OIndexA(20)

        For I = 0 To 19
            OIndexA(I) = 1
        Next

        Dim xh As String
        With FXMQD.GridM
            xh = "00000000-0000-0000-0000-000000000000"

            Sqrystr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Sqrystr = Sqrystr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            Sqrystr = Sqrystr & ",'根','1'"
            Sqrystr = Sqrystr & ",'',0,0)"
            CNN.Execute(Sqrystr)

            ' The section row needs a tag of its own here because it becomes a real node and the
            ' parent of its children.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If

            Sqrystr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Sqrystr = Sqrystr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            Sqrystr = Sqrystr & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            Sqrystr = Sqrystr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(Sqrystr)

            ' Seeding with the section row's tag and '001001' hangs its children under the section
            ' node rather than the fixed root.
            I = Int(.Cell(AIndex, 5).Tag)
            FCODE(I) = .Cell(AIndex, 1).Tag
            PFCODE(I) = "001001"

            For OIndex = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                J = Int(.Cell(OIndex + AIndex, 5).Tag)
                If I > J Then
                    For K = J + 1 To 19
                        OIndexA(K) = 1
                    Next
                End If
                I = Int(.Cell(OIndex + AIndex, 5).Tag)
                JI = OIndexA(I)
                If .Cell(OIndex + AIndex, 1).Tag = "" Then
                    .Cell(OIndex + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                FCODE(I) = .Cell(OIndex + AIndex, 1).Tag
                PFCODE(I) = GetTreedxIndex(PFCODE(I - 1), JI)

                ' A row is written only with text in columns 3 and 6 and a column-23 value DEMC
                ' rejects; unlike the budget walk, an empty amount alone does not qualify it.
                If .Cell(OIndex + AIndex, 3).Text <> "" And .Cell(OIndex + AIndex, 6).Text <> "" And (Not DEMC(.Cell(OIndex + AIndex, 23).Text)) Then
                    OIndexA(I) = JI + 1
                    ' With no amount, the amount becomes 1 and the price comes from column 17;
                    ' otherwise the price comes from column 15, e.g. amount 0 with column 17 at
                    ' 5000 writes amount 1 and price 5000.
                    If .Cell(OIndex + AIndex, 12).DoubleValue = 0 Then
                        TmpCost = 1
                        Mprice = .Cell(OIndex + AIndex, 17).DoubleValue
                    Else
                        TmpCost = .Cell(OIndex + AIndex, 12).DoubleValue
                        Mprice = .Cell(OIndex + AIndex, 15).DoubleValue
                    End If

                    ' The row's sign tag is converted to Integer and written as otno_Type.
                    OBJ = .Cell(OIndex + AIndex, 21).Tag
                    ' Provisional-price rows and rows signed 53 get otno_PaySign 1 with a price,
                    ' and the 53 rows also write column 17 as otno_Total; all other rows get
                    ' PaySign 2 and a null price.
                    If .Cell(OIndex + AIndex, 23).Text = "暂定价项目" Then
                        Sqrystr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Sqrystr = Sqrystr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                        Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "'," & Mprice
                        Sqrystr = Sqrystr & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "'," & OBJ & ",1)"
                    Else
                        If .Cell(OIndex + AIndex, 21).Tag = 53 Then
                            Sqrystr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            Sqrystr = Sqrystr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                            Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "'," & Mprice
                            Sqrystr = Sqrystr & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "'," & OBJ & ",1," & .Cell(OIndex + AIndex, 17).DoubleValue & ")"
                        Else
                            Sqrystr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            Sqrystr = Sqrystr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                            Sqrystr = Sqrystr & "('" & ZT_PGuid & "','" & xh & "','" & .Cell(OIndex + AIndex, 1).Tag & "','" & FCODE(I - 1) & "','" & PFCODE(I) & "','" & SqlText(.Cell(OIndex + AIndex, 3).Text) & "','" & SqlText(.Cell(OIndex + AIndex, 6).Text)
                            Sqrystr = Sqrystr & "','" & SqlText(.Cell(OIndex + AIndex, 10).Text) & "','" & TmpCost & "',null"
                            Sqrystr = Sqrystr & ",'" & SqlText(.Cell(OIndex + AIndex, 20).Text) & "'," & OBJ & ",2)"
                        End If
                    End If
                    CNN.Execute(Sqrystr)
                End If
            Next


        End With

        Return True
    End Function
    ''' <summary>
    ''' Copies each material row of FCLK.GRID1 whose provisional column holds the
    ''' provisional-material text into td_BasicList; other rows are skipped. Some columns are found
    ''' by header name through GRID_COL and others by fixed index.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim I As Integer, ATypeIndex As Integer
        Dim Astrsql As String
        Dim TmpBasicGuid As String
        Dim TmpType As Integer

        With FCLK.GRID1
            ' Every exported material gets bali_State 2 and bali_IsBudget 0.
            ATypeIndex = 2

            For I = 1 To .Rows - 1
                If .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    ' A missing material GUID is created and written into the cell text, so a
                    ' repeat export of the same grid reuses that id.
                    If .Cell(I, GRID_COL("招标材料GUID")).Text = "" Then
                        TmpBasicGuid = System.Guid.NewGuid.ToString.ToUpper
                        .Cell(I, GRID_COL("招标材料GUID")).Text = TmpBasicGuid
                    End If
                    ' bali_Type is derived from the material code in column 1 through
                    ' GetBasictypeByCode.
                    TmpType = GetBasictypeByCode(.Cell(I, 1).Text)
                    Astrsql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Astrsql = Astrsql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    Astrsql = Astrsql & "('" & ZT_PGuid & "','" & .Cell(I, GRID_COL("招标材料GUID")).Text & "','" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 2).Text) & "'"
                    Astrsql = Astrsql & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) & "', '" & .Cell(I, GRID_COL("用量")).DoubleValue & "'," & .Cell(I, 8).DoubleValue
                    Astrsql = Astrsql & "," & TmpType & "," & ATypeIndex & ",0," & .Cell(I, 7).DoubleValue & ",'" & SqlText(.Cell(I, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(Astrsql)
                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes td_CostSum totals, each the sum of columns 17 and 18 of a row. Rows signed 1, 2 or 11
    ''' go in as cost type 1 under their own management node and are added into PrjBudget; rows
    ''' signed 4 go in as type 2 and rows signed 5 as type 3, both under the fixed root id.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim I As Integer, Sbudget As Double
        Dim SqlStr As String, PrjBudget As Double

        Sbudget = 0
        PrjBudget = 0

        With FXMQD.GridM
            ' Starts at row 1, so row 1 adds a line here only if its own sign matches one of the
            ' tested values.
            For I = 1 To .Rows - 1
                If (.Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11") Then
                    Sbudget = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    PrjBudget = PrjBudget + Sbudget
                    SqlStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "',1,'" & SqlText(.Cell(I, 6).Text) & "'," & Sbudget & ")"
                    CNN.Execute(SqlStr)
                End If
                If .Cell(I, 21).Tag = "4" Then
                    Sbudget = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    SqlStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(I, 6).Text) & "'," & Sbudget & ")"
                    CNN.Execute(SqlStr)
                End If
                If .Cell(I, 21).Tag = "5" Then
                    Sbudget = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    SqlStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(I, 6).Text) & "'," & Sbudget & ")"
                    CNN.Execute(SqlStr)
                End If

            Next

            ' The unit-project row reuses row 1's tag and gets the sum of the permanent-work
            ' sections, e.g. 100 + 40 + 10 = 150.
            SqlStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & PrjBudget & ")"
            CNN.Execute(SqlStr)

            ' The whole-project total takes row 1's own columns 17 and 18 rather than a sum of the
            ' rows written above.
            Sbudget = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            SqlStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SqlStr = SqlStr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & Sbudget & ")"
            CNN.Execute(SqlStr)
        End With

        Return True
    End Function

End Class

' Exports the bid-list data held in the FXMQD and FCLK grids into a packaged tender file.
' Button_Click drives the run: it unpacks a template archive into a temporary path, opens the
' connection, calls the Out* methods in a fixed order to insert project, management-node, budget,
' measures, other, material and cost-sum rows, stamps the tender file, then zips the temporary
' path to the chosen target. Every insert is keyed by the shared ZT_PGuid and by GUIDs kept in
' each grid row's column 1 tag, which earlier methods assign and later ones read back. Most
' failures clear the shared mysuccess flag rather than stopping the run, and the flag decides the
' final outcome.
Imports System.Data.OleDb
Public Class ZT_TZYHTender
    ''' <summary>
    ''' Set True at the start of each export and cleared by any step that fails; Button_Click reads
    ''' it at the end to choose between the success and failure paths.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s; every text cell written below goes through this, while GUIDs and numbers are
    ''' concatenated directly.
    ''' </summary>
    Private Function SqlText(ByVal AText As String) As String
        Return Replace(AText, "'", "''")
    End Function

    Public Sub Button_Click()
        Dim mynum As Integer
        Dim DESFILE As String

        ' Progress and status are reset first, so a run that returns early leaves the bar at zero
        ' and the label empty.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only target path stops the export before anything is deleted or
        ' unpacked.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Return
        End If
        DESFILE = Tenderfrm.TextBox1.Text
        ' The project GUID is created only when ZT_PGuid is empty, so repeated exports in the same
        ' session reuse one project ID across all tables.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If


        ' Any existing file at the target path is removed before the new archive is written.
        If My.Computer.FileSystem.FileExists(DESFILE) Then
            My.Computer.FileSystem.DeleteFile(DESFILE)
        End If


        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' The template archive is unpacked into ZT_TempPath, and the inserts below write into the
        ' database found there; on failure the method returns with mysuccess untouched and the
        ' status label still empty.
        If Not UnzipZTFile(ZT_MbPath, ZT_TempPath) Then
            MsgBox("解压失败！")
            Return
        End If

        connectdatebase()
        ' Finally closes the connection even when an insert throws; the exception still
        ' propagates, so zipping and the final message are then skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."

        Tenderfrm.ProgressBar1.Value = 20

        ' OutManageNode must run before the budget, cost-sum and other steps, because it assigns
        ' the column 1 tags that they later use as management-node IDs.
        OutProject()

        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' Each section row is found by its column 21 tag; a missing row shows a message and clears
        ' mysuccess, but the remaining sections are still exported.
        mynum = GetPositionBySign(1)
        If mynum <> -1 Then
            OutBudgetNode(mynum)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        mynum = GetPositionBySign(2)
        If mynum <> -1 Then
            OutBudgetNode(mynum)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        mynum = GetPositionBySign(11)
        If mynum <> -1 Then
            OutBudgetNode(mynum)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."

        Tenderfrm.ProgressBar1.Value = 50
        mynum = GetPositionBySign(4)
        If mynum <> -1 Then
            OutMeasuresNode(mynum)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."

        Tenderfrm.ProgressBar1.Value = 60
        mynum = GetPositionBySign(5)
        If mynum <> -1 Then
            OutOtherNode(mynum)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' The material and cost-sum steps need no section row, so they run unconditionally.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."

        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()

        UpdateTenderFile()

        Tenderfrm.ProgressBar1.Value = 90
        Finally
            Closeconnectdatebase()
        End Try

        ' Only after the connection is closed is the temporary path zipped into the target file; a
        ' zip failure also marks the run as failed.
        If Not ZipZTFile(ZT_TempPath, DESFILE) Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If

        Tenderfrm.ProgressBar1.Value = 100

        ' On success the temporary path is deleted and the form closed and disposed; on failure
        ' both are kept, so the user can retry from the same form.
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
    '***************************************************************************************************
    '*   模块名称：导出项目划分
    '*   建立日期：2009-05-13
    '*   修改日期：2009-05-13
    '****************************************************************************************************
    Public Function OutProject() As Boolean
        ' Writes the single td_Project row; the strings are filled by GetValueList6 and checked
        ' only for an empty first value.
        Dim ProjectStr As String
        Dim pro_WriteDate As String = ""
        Dim pro_Writer As String = ""
        Dim pro_Project As String = ""
        Dim pro_WriteHaoCheng As String = ""
        Dim pro_Design As String = ""
        Dim pro_Name As String = ""
        Dim pro_Check As String = ""
        Dim writetime2 As String = ""
        GetValueList6(pro_WriteDate, pro_Writer, pro_Project, pro_WriteHaoCheng, pro_Design, pro_Name, pro_Check, writetime2)
        ' An empty first value clears mysuccess and returns False before any insert, so no project
        ' row is written.
        If pro_WriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ProjectStr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,Proj_TenderTotal,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' Because + binds tighter than &, the two row-1 cells are added as numbers before joining
        ' the text, e.g. 1200.5 and 300 give 1500.5; proj_Type is always 2.
        ProjectStr += "'" & ZT_PGuid & "'," & ZT_AreaID & "," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",2"
        ' Values go in by position: proj_Code gets pro_Name, proj_Name gets pro_Design,
        ' Proj_WriteUnit gets writetime2, Proj_Writer gets pro_WriteHaoCheng, proj_WriteDate gets
        ' pro_WriteDate and proj_Investor gets pro_Check.
        ProjectStr += ",'" & SqlText(pro_Name) & "','" & SqlText(pro_Design) & "','" & SqlText(writetime2) & "'"
        ProjectStr += ",'" & SqlText(pro_WriteHaoCheng) & "','" & SqlText(pro_WriteDate) & "','" & SqlText(pro_Check) & "')"
        CNN.Execute(ProjectStr)
        Return True
    End Function

    Public Function UpdateTenderFile() As Boolean
        Dim myPenSql As String
        ' The statement has no WHERE clause, so every TenderFile row gets the area ID and the
        ' encrypted project GUID plus its fixed suffix.
        myPenSql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"
        CNN.Execute(myPenSql)
        Return True
    End Function
    '***************************************************************************************************
    '*   模块名称：导出管理节点
    '*   建立日期：2009-05-13
    '*   修改日期：2009-05-13
    '****************************************************************************************************
    Public Function OutManageNode() As Boolean
        ' Builds the management-node tree: a whole-project root, one unit node under it, and one
        ' child under the unit for each grid row tagged 1, 2 or 11.
        Dim j As Integer
        Dim ManageNodeStr As String
        Dim mynewManageNodeID As String
        Dim TopID As String
        ' Row 1's column 1 tag becomes the unit node ID; it is created here if empty, and
        ' OutCostSum later writes the unit cost row under the same tag.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If

        TopID = FXMQD.GridM.Cell(1, 1).Tag

        ' The connection is reopened when its state is 0, so this method also works when called
        ' without Button_Click.
        If CNN.State = 0 Then
            connectdatebase()
        End If

        ManageNodeStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ManageNodeStr += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ' The root node uses the fixed root GUID with an empty parent and index code 001; its
        ' tender total is row 1's columns 17 plus 18.
        ManageNodeStr += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ManageNodeStr)
        ManageNodeStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ManageNodeStr += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ' The unit node takes TopID as its ID, the fixed root GUID as its parent and index code
        ' 001001, with the same total as the root.
        ManageNodeStr += "('" & ZT_PGuid & "','" & TopID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ManageNodeStr)
        ' j counts only matching rows, so the first matching row gets code 1 and
        ' GetTreedxIndex("001001", 1), the next code 2, whatever the rows between them hold.
        j = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1 Step 1
                ' The loop starts at row 2 and relies on the text of the column 21 tag, which is
                ' also written unquoted as mano_SpecType.
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    If .Cell(i, 1).Tag = "" Then
                        ' A GUID stored here becomes the manage-node ID that OutBudgetNode and
                        ' OutCostSum read from the same row.
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    mynewManageNodeID = .Cell(i, 1).Tag
                    ManageNodeStr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    ManageNodeStr += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
                    ManageNodeStr += "('" & ZT_PGuid & "','" & mynewManageNodeID & "','" & TopID & "','" & GetTreedxIndex("001001", j) & "'," & j
                    ManageNodeStr += ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(ManageNodeStr)
                    j = j + 1
                End If
            Next
        End With
        Return True
    End Function
    '***************************************************************************************************
    '*    模块名称：得到带sign标志的行数
    '*    建立日期：2007-08-02
    '*    修改日期：2008-04-24
    '****************************************************************************************************
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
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
    '***************************************************************************************************
    '*   模块名称：导出预算节点
    '*   建立日期：2009-05-13
    '*   修改日期：2009-05-13
    '****************************************************************************************************
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim k As Integer
        ' Three arrays indexed by level: ChildBudget holds the last node ID seen at each level,
        ' ChildList its index code, and ChildCount the next sibling number; all counters start at
        ' 1.
        Dim ChildBudget(20) As String
        Dim ChildList(20) As String
        Dim ChildCount(20) As Integer
        For i = 0 To 19
            ChildCount(i) = 1
        Next
        Dim BudgetNodeStr As String
        Dim myparentID As String
        Dim FromRow As Integer
        Dim Level As Integer
        Dim ChildLevel As Integer
        Dim jobIdentity As Integer
        Dim ManageNodeID As String
        With FXMQD.GridM
            myparentID = FXMQD.GridM.Cell(1, 1).Tag
            ' Every budget row carries the manage-node ID of its section row, assigned by
            ' OutManageNode.
            ManageNodeID = FXMQD.GridM.Cell(AIndex, 1).Tag
            BudgetNodeStr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            BudgetNodeStr += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code) values "
            ' The section row itself gets the fixed root GUID as node ID, an empty parent, index
            ' code 001, amount '1' and type 0.
            BudgetNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','"
            BudgetNodeStr += SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            BudgetNodeStr += ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(BudgetNodeStr)
            Level = Int(.Cell(AIndex, 5).Tag)
            ChildBudget(Level) = "00000000-0000-0000-0000-000000000000"
            ChildList(Level) = "001"
            ' The loop covers as many rows directly below AIndex as FindNode(AIndex + 1) reports
            ' children, so that subtree is expected to sit in contiguous rows.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount Step 1
                jobIdentity = -1
                ChildLevel = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving up to a shallower level resets the counters of every deeper level to 1,
                ' so numbering starts fresh under the next parent.
                If Level > ChildLevel Then
                    For k = ChildLevel + 1 To 19
                        ChildCount(k) = 1
                    Next
                End If
                Level = Int(.Cell(i + AIndex, 5).Tag)
                ' Example: the first exported level-2 row under a level-1 root takes
                ' GetTreedxIndex("001", 1) and raises the level-2 counter to 2; a level-3 row
                ' after it numbers from its own counter, under the level-2 code.
                FromRow = ChildCount(Level)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                ' The ID and code are recorded even when the row itself is skipped, so deeper rows
                ' take it as their parent.
                ChildBudget(Level) = .Cell(i + AIndex, 1).Tag
                ' The parent code comes from the slot one level up, so a child row needs a level
                ' tag of at least 1, and at most 19 for the counter reset above to reach it.
                ChildList(Level) = GetTreedxIndex(ChildList(Level - 1), FromRow)

                ' Rows with columns 3 and 6 filled and column 12 empty are type 1; with column 12
                ' also filled and DEMC false on column 23 they are type 2; any other row stays -1
                ' and is not written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    jobIdentity = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    jobIdentity = 2
                End If
                If jobIdentity <> -1 Then

                    ' The sibling counter moves on only for written rows, so skipped rows leave no
                    ' gaps in the numbering.
                    ChildCount(Level) = FromRow + 1


                    Dim Aund As String
                    ' A zero quantity in column 12 is written as amount 1; otherwise column 12's
                    ' text is written as it stands.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Aund = "1"
                    Else
                        Aund = .Cell(i + AIndex, 12).Text
                    End If
                    Dim myBudgetType As Integer

                    ' Rows whose column 23 reads the provisional-price text get budget type 1, all
                    ' others 0.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        myBudgetType = 1
                    Else
                        myBudgetType = 0
                    End If

                    BudgetNodeStr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ' Values go in by position: column 3 to buno_Idx, 6 to name, 10 to unit, 20 to
                    ' memo, 19 to job content, 7 to buno_JobIdentity, 5 to buno_Code, and the
                    ' computed jobIdentity to buno_Type.
                    BudgetNodeStr += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_BidPriceBudg,buno_TenderPrice,buno_BidPriceHyder,buno_BidPriceUnder,buno_EquPriceHyder,buno_EquPriceUnder) values "
                    BudgetNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & ChildBudget(Level - 1)
                    BudgetNodeStr += "','" & ChildList(Level) & "','"
                    BudgetNodeStr += SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(Aund) & "'," & jobIdentity
                    BudgetNodeStr += ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & myBudgetType & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text)
                    BudgetNodeStr += "',"
                    ' Column 15 goes to buno_BidPriceBudg and column 16 to buno_TenderPrice for
                    ' every row.
                    BudgetNodeStr += .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & ""
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ' For provisional rows column 15 also fills both BidPrice fields and
                        ' column 16 both EquPrice fields; other rows get null in all four.
                        BudgetNodeStr += "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & ")"
                    Else
                        BudgetNodeStr += ",null,null,null,null)"
                    End If
                    CNN.Execute(BudgetNodeStr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the measures section in the same tree walk as OutBudgetNode, into td_MeasuresNode and
    ''' without price fields.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim ChildBudget(20) As String
        Dim ChildList(20) As String
        Dim ChildCount(20) As Integer
        For i = 0 To 19
            ChildCount(i) = 1
        Next
        Dim MeasuresNodeStr As String
        Dim myparentID As String
        Dim FromRow As Integer
        Dim Level As Integer
        Dim ChildLevel As Integer
        Dim jobIdentity As Integer
        With FXMQD.GridM
            ' Unlike budget rows, every measures row, root included, uses the fixed root GUID as
            ' its manage-node ID.
            myparentID = "00000000-0000-0000-0000-000000000000"
            MeasuresNodeStr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            MeasuresNodeStr += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            MeasuresNodeStr += "('" & ZT_PGuid & "','" & myparentID & "','00000000-0000-0000-0000-000000000000','','001','"
            MeasuresNodeStr += SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            MeasuresNodeStr += ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            MeasuresNodeStr += ",'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            MeasuresNodeStr += ",'" & SqlText(.Cell(AIndex, 19).Text) & "'"
            MeasuresNodeStr += ",'" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(MeasuresNodeStr)
            Level = Int(.Cell(AIndex, 5).Tag)
            ChildBudget(Level) = "00000000-0000-0000-0000-000000000000"
            ChildList(Level) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount Step 1
                jobIdentity = -1
                ChildLevel = Int(.Cell(i + AIndex, 5).Tag)
                If Level > ChildLevel Then
                    For k = ChildLevel + 1 To 19
                        ChildCount(k) = 1
                    Next
                End If
                Level = Int(.Cell(i + AIndex, 5).Tag)
                FromRow = ChildCount(Level)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    '如果为措施项目指定新的任务ID
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                ChildBudget(Level) = .Cell(i + AIndex, 1).Tag
                ChildList(Level) = GetTreedxIndex(ChildList(Level - 1), FromRow)
                ' Rows qualify by the same type-1 and type-2 rules as in OutBudgetNode, and only
                ' qualifying rows advance the sibling counter.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    jobIdentity = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    jobIdentity = 2
                End If
                If jobIdentity <> -1 Then
                    ChildCount(Level) = FromRow + 1


                    Dim Aund As String
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Aund = "1"
                    Else
                        Aund = .Cell(i + AIndex, 12).Text
                    End If

                    MeasuresNodeStr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    MeasuresNodeStr += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    MeasuresNodeStr += "('" & ZT_PGuid & "','" & myparentID & "','" & .Cell(i + AIndex, 1).Tag & "','" & ChildBudget(Level - 1)
                    MeasuresNodeStr += "','" & ChildList(Level) & "','"
                    MeasuresNodeStr += SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                    MeasuresNodeStr += ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(Aund) & "'," & jobIdentity
                    MeasuresNodeStr += ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"
                    MeasuresNodeStr += ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "'"
                    MeasuresNodeStr += ",'" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"

                    CNN.Execute(MeasuresNodeStr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section: a synthetic root, the section row under it, then each
    ''' qualifying row below, with price and pay-sign chosen per row.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim k As Integer

        Dim ChildBudget(20) As String
        Dim ChildList(20) As String
        Dim ChildCount(20) As Integer

        For i = 0 To 19
            ChildCount(i) = 1
        Next
        Dim OtherNodeStr As String
        Dim FromRow As Integer
        Dim Level As Integer
        Dim ChildLevel As Integer

        Dim ManageNodeID As String
        Dim Sum As Double
        Dim Aund As String
        Dim Apaysign As Integer

        With FXMQD.GridM
            ManageNodeID = "00000000-0000-0000-0000-000000000000"
            OtherNodeStr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            OtherNodeStr += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' The synthetic root has index code 001, no parent, fixed text values and zero type
            ' and pay-sign.
            OtherNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            OtherNodeStr += ",'根','1'"
            OtherNodeStr += ",'',0,0)"
            CNN.Execute(OtherNodeStr)

            ' The section row becomes node 001001 under the root, with type 5 and pay-sign 2, and
            ' its own column 1 tag as node ID.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            OtherNodeStr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            OtherNodeStr += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            OtherNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','"
            OtherNodeStr += SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            OtherNodeStr += ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            OtherNodeStr += ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(OtherNodeStr)
            Level = Int(.Cell(AIndex, 5).Tag)
            ' The section row seeds the tree, so the first child of the walk gets an index code
            ' built from 001001 rather than 001.
            ChildBudget(Level) = .Cell(AIndex, 1).Tag
            ChildList(Level) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount Step 1
                ChildLevel = Int(.Cell(i + AIndex, 5).Tag)
                If Level > ChildLevel Then
                    For k = ChildLevel + 1 To 19
                        ChildCount(k) = 1
                    Next
                End If
                Level = Int(.Cell(i + AIndex, 5).Tag)
                FromRow = ChildCount(Level)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                ChildBudget(Level) = .Cell(i + AIndex, 1).Tag
                ChildList(Level) = GetTreedxIndex(ChildList(Level - 1), FromRow)

                ' Rows qualify when columns 3 and 6 are filled and DEMC is false on column 23;
                ' column 12 is not checked here.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then

                    ChildCount(Level) = FromRow + 1
                    ' A zero quantity writes amount 1 with column 17 as the price; otherwise
                    ' column 12's text is the amount and column 15 the price.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Aund = "1"
                        Sum = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        Aund = .Cell(i + AIndex, 12).Text
                        Sum = .Cell(i + AIndex, 15).DoubleValue
                    End If

                    ' The column 21 tag is converted to an Integer here, so it must hold a number
                    ' for any qualifying row.
                    Apaysign = .Cell(i + AIndex, 21).Tag
                    ' Values go in by position, so Apaysign lands in otno_Type and the literal in
                    ' otno_PaySign: provisional rows write Sum as price with pay-sign 1.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        OtherNodeStr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        OtherNodeStr += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        OtherNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & ChildBudget(Level - 1)
                        OtherNodeStr += "','" & ChildList(Level) & "','"
                        OtherNodeStr += SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(Aund) & "'," & Sum
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Apaysign & ",1)"
                    ' Rows tagged 53 write the same fields plus column 17 as otno_Total, also with
                    ' pay-sign 1.
                    ElseIf .Cell(i + AIndex, 21).Tag = 53 Then
                        OtherNodeStr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        OtherNodeStr += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        OtherNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & ChildBudget(Level - 1)
                        OtherNodeStr += "','" & ChildList(Level) & "','"
                        OtherNodeStr += SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(Aund) & "'," & Sum
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Apaysign & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        ' All remaining rows get a null price and pay-sign 2.
                        OtherNodeStr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        OtherNodeStr += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        OtherNodeStr += "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & ChildBudget(Level - 1)
                        OtherNodeStr += "','" & ChildList(Level) & "','"
                        OtherNodeStr += SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(Aund) & "',null"
                        OtherNodeStr += ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Apaysign & ",2)"

                    End If

                    CNN.Execute(OtherNodeStr)

                End If
            Next
        End With

        Return True
    End Function

    '***************************************************************************************************
    '*   模块名称：导出招标材料要求表
    '*   建立日期：2009-05-13
    '*   修改日期：2009-05-13
    '****************************************************************************************************
    Public Function OutBasicList() As Boolean
        Dim i As Integer
        Dim BasicListStr As String
        Dim myreplacetype As Integer

        Dim state As Integer
        With FCLK.GRID1
            ' Every exported material row is written with state 2 and bali_IsBudget 0.
            state = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing material GUID is created and stored back in the grid's text, so a
                    ' later export reuses the same ID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    myreplacetype = GetBasictypeByCode(.Cell(i, 1).Text)
                    BasicListStr = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    BasicListStr += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    BasicListStr += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The quantity is written quoted as text, while the price from column 8 and
                    ' bali_PriceHyder from column 7 go in as bare numbers.
                    BasicListStr += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    BasicListStr += "," & myreplacetype & "," & state & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(BasicListStr)

                End If

            Next


        End With
        Return True
    End Function

    '***************************************************************************************************
    '*   模块名称：标底汇总费用
    '*   建立日期：2009-05-13
    '*   修改日期：2009-05-13
    '****************************************************************************************************
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim ChangeSumStr As String
        Dim mytotal As Double
        Dim onetotal As Double
        mytotal = 0.0
        onetotal = 0.0
        With FXMQD.GridM
            ' Rows are scanned from 1, but row 1 only feeds a line when its own column 21 tag is
            ' one of the listed signs.
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Each section line is columns 17 plus 18; rows tagged 1, 2 or 11 also add it
                    ' to mytotal, e.g. lines of 120, 50 and 35 give a unit total of 205.
                    onetotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    mytotal = mytotal + onetotal
                    ChangeSumStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ChangeSumStr += "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag
                    ChangeSumStr += "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & onetotal & ")"

                    CNN.Execute(ChangeSumStr)
                End If
                ' Rows tagged 4 get cost type 2 and rows tagged 5 cost type 3, both under the
                ' fixed root GUID, and neither adds to mytotal.
                If .Cell(i, 21).Tag = "4" Then
                    onetotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    ChangeSumStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ChangeSumStr += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & onetotal & ")"

                    CNN.Execute(ChangeSumStr)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    onetotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    ChangeSumStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ChangeSumStr += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & onetotal & ")"

                    CNN.Execute(ChangeSumStr)
                End If
            Next
            ' The unit row is written with mytotal, the whole-project row with row 1's columns 17
            ' and 18.
            ChangeSumStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

            ChangeSumStr += "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag
            ChangeSumStr += "',1,'单位工程'," & mytotal & ")"

            CNN.Execute(ChangeSumStr)
            ' The whole-project figure is taken from row 1 again rather than summed, so it can
            ' differ from the unit total.
            onetotal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            ChangeSumStr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ChangeSumStr += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & onetotal & ")"

            CNN.Execute(ChangeSumStr)
        End With
        Return True

    End Function

End Class

' Exports a tender project from the in-memory grids into a fresh copy of a template database, then
' copies that database to the file the user named. Button_Click drives the run: it copies
' ZT_MbPath to ZT_TempPath, opens CNN, and calls each Out… function in a fixed order while
' updating Tenderfrm's status label and progress bar. Every inserted row is keyed by ZT_PGuid. The
' GUIDs held in the column 1 cell tags of FXMQD.GridM are filled in where empty and then read back
' by later exports as parent or manage-node IDs. A missing section clears mysuccess, but the
' remaining steps still run.
Imports System.Data
Imports System.Data.OleDb

Public Class ZT_WZTender
    ''' <summary>
    ''' Set true at the start of each export and cleared by any step that finds missing data;
    ''' Button_Click reads it after the final copy to choose between the success path and the
    ''' failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each single quote so text stays inside the single-quoted SQL literals built below,
    ''' e.g. it's becomes it''s; GUIDs, numbers and cell tags are concatenated without it.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function

    ''' <summary>
    ''' Returns early with focus on TextBox1 when the target path is blank. The call order matters:
    ''' OutManageNode assigns the GUID tags that OutBudgetNode and OutCostSum read back.
    ''' </summary>
    Public Sub Button_Click()  '导出

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim FileName As String
        Dim i As Integer
        FileName = Tenderfrm.TextBox1.Text
        ' The project GUID is created only once, so repeated exports in one session carry the same
        ' project ID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If
        ' An existing target is removed before any work, so if an exception escapes the Try block
        ' no file remains at that path.
        If My.Computer.FileSystem.FileExists(FileName) Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' Each run starts from a fresh copy of the template, and connectdatebase is called only
        ' after that copy is in place.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutVerInfo()
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' A result of -1 means the section is absent; this clears mysuccess but the following
        ' sections are still exported. The integer is converted to the string parameter, so 1
        ' compares as "1".
        i = GetPositionBySign(1)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        i = GetPositionBySign(2)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        i = GetPositionBySign(11)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        i = GetPositionBySign(4)
        If i <> -1 Then
            OutMeasuresNode(i)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        i = GetPositionBySign(5)
        If i <> -1 Then
            OutOtherNode(i)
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
        ' The temporary database is copied to the target whether or not mysuccess is still true;
        ' only on success is the temporary file deleted and the form closed and disposed.
        FileCopy(ZT_TempPath, FileName)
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
    ''' Writes the single td_Project row for ZT_PGuid. Button_Click ignores the return value, so an
    ''' empty mydj only clears mysuccess and skips this insert while the run continues.
    ''' </summary>
    Function OutProject() As Boolean

        Dim mycmdinsert As String
        Dim mydj, myob, mywb, myarea, myprojname, mywriter, myprojcode, myprojstate As String
        ' The variables start empty so the check below can tell that GetValueList6 supplied no
        ' mydj.
        mydj = "" : myob = "" : mywb = "" : myarea = "" : myprojname = ""
        mywriter = "" : myprojcode = "" : myprojstate = ""
        GetValueList6(mydj, myob, mywb, myarea, myprojname, mywriter, myprojstate, myprojcode)
        If mydj = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        mycmdinsert = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' The project ID goes in as a quoted literal, the area ID as a bare number, followed by
        ' the fixed type value 2.
        mycmdinsert = mycmdinsert & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        mycmdinsert = mycmdinsert & ",'" & SqlText(mywriter) & "','" & SqlText(myprojname) & "','" & SqlText(myprojcode) & "'"
        mycmdinsert = mycmdinsert & ",'" & SqlText(myarea) & "','" & SqlText(mydj) & "','" & SqlText(myprojstate) & "')"
        CNN.Execute(mycmdinsert)
        Return True
    End Function
    ''' <summary>
    ''' Adds one td_VerInfo row keyed by ZT_PGuid and ZT_AreaID, with the constant values 3 and 1.
    ''' </summary>
    Function OutVerInfo() As Boolean
        '版本描述
        Dim mycmdinsert As String
        mycmdinsert = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        mycmdinsert = mycmdinsert & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(mycmdinsert)
        Return True
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every TenderFile row in the copy gets the area ID and an
    ''' EncryptStr result built from ZT_PGuid plus a fixed suffix.
    ''' </summary>
    Function UpdateTenderFile() As Boolean '更新招标文件
        Dim mycmdinsert As String
        mycmdinsert = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"
        CNN.Execute(mycmdinsert)
        Return True
    End Function
    ''' <summary>
    ''' Writes the manage-node tree: a root row with the all-zero GUID and index 001, one unit row
    ''' under it keyed by grid row 1's GUID with index 001001, then one child of the unit for each
    ''' grid row tagged 1, 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim j As Integer
        Dim Ctrl_Guid As String
        Dim Tender_Guid As String
        Dim myurl As String
        Dim myguid As Guid
        ' Row 1's tag is generated on first export and kept afterwards; OutCostSum later uses the
        ' same tag for the unit-row total.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            myguid = System.Guid.NewGuid
            FXMQD.GridM.Cell(1, 1).Tag = myguid.ToString.ToUpper
        End If
        Ctrl_Guid = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the connection if it is closed, so the inserts below do not depend on the caller
        ' having opened it.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        myurl = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        myurl = myurl + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        myurl = myurl & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(myurl)
        myurl = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        myurl = myurl + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        myurl = myurl & "('" & ZT_PGuid & "','" & Ctrl_Guid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(myurl)
        ' j numbers the section rows in grid order, both as mano_Code and as the sibling position
        ' passed to GetTreedxIndex. Rows with other tags do not advance it, e.g. sections at grid
        ' rows 3, 9 and 15 get j = 1, 2, 3.
        j = 1
        With FXMQD.GridM
            ' The scan starts at row 2, so row 1, already written as the unit node, is not
            ' inserted again.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        myguid = System.Guid.NewGuid
                        .Cell(i, 1).Tag = myguid.ToString.ToUpper
                    End If
                    Tender_Guid = .Cell(i, 1).Tag
                    myurl = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    myurl = myurl + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    myurl = myurl & "('" & ZT_PGuid & "','" & Tender_Guid & "','" & Ctrl_Guid & "','" & GetTreedxIndex("001001", j) & "'," & j
                    ' The row's column 21 tag is written unquoted as mano_SpecType, so it must be
                    ' numeric text.
                    myurl = myurl & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(myurl)
                    j = j + 1
                End If
            Next i
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns the first matching row from row 0 upward, or -1 when no row carries the sign; later
    ''' rows with the same tag are never returned.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim j As Integer
        With FXMQD.GridM
            For j = 0 To .Rows - 1
                If .Cell(j, 21).Tag = Asign Then
                    Return j
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Exports the rows below the section row at AIndex into td_BudgetNode under the manage node
    ''' whose GUID is that row's tag. The section row becomes the root with index 001. Each
    ''' following row's level comes from its column 5 tag, and its parent is the last row seen one
    ''' level up.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, k As Integer
        Dim mycount As Double
        Dim mycost, m, j, start_l, end_l As Integer
        ' Per-level state indexed by tree level: the GUID and index code of the latest row at each
        ' level, and in Basetype the next sibling number at that level.
        Dim BudgetNode_Guid(20), BudgetNode_dxIndex(20) As String
        Dim Basetype(20) As Integer
        Dim bugetNode_jobTag As String
        Dim ManageNode_Guid As String
        Dim Bidspectag As Integer
        Dim Nodetype As Integer
        Dim myurl As String

        ' All sibling counters start at 1, so the first child under any parent is numbered 1.
        For m = 0 To 19
            Basetype(m) = 1
        Next
        With FXMQD.GridM
            bugetNode_jobTag = FXMQD.GridM.Cell(1, 1).Tag
            ManageNode_Guid = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' Column 48 holding "1" sets buno_PonitBill to 1; any other text gives 0.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                Bidspectag = 1
            Else
                Bidspectag = 0
            End If
            myurl = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            myurl = myurl + "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            myurl = myurl & "('" & ZT_PGuid & "','" & ManageNode_Guid
            myurl = myurl & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','"
            myurl = myurl & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "',0"
            myurl = myurl & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text)
            myurl = myurl & "'," & Bidspectag & ")"
            CNN.Execute(myurl)

            '---------------------------------------------------------------------------------

            start_l = Int(.Cell(AIndex, 5).Tag)
            ' Seeds the root level so rows one level below the section find the all-zero GUID and
            ' the index 001 in slot start_l - 1.
            BudgetNode_Guid(start_l) = "00000000-0000-0000-0000-000000000000"
            BudgetNode_dxIndex(start_l) = "001"
            ' Visits as many rows after AIndex as the node at AIndex+1 in m_Root reports through
            ' ChildrenCount. The level logic relies on each parent appearing before its children.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Nodetype = -1
                end_l = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving back up the tree resets the counters below the new level. Example: after
                ' a level-3 row, a level-2 row sets Basetype(3) through Basetype(19) to 1, so that
                ' row's children are numbered from 1 again.
                If start_l > end_l Then
                    For m = end_l + 1 To 19
                        Basetype(m) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    Bidspectag = 1
                Else
                    Bidspectag = 0
                End If
                start_l = Int(.Cell(i + AIndex, 5).Tag)
                ' mycost is this row's sibling number, combined with the parent's index code, e.g.
                ' the first level-2 row under the root gets GetTreedxIndex("001", 1).
                mycost = Basetype(start_l)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                ' The GUID and index are recorded for the level even when the row is not inserted
                ' below, and deeper rows then take it as their parent.
                BudgetNode_Guid(start_l) = .Cell(i + AIndex, 1).Tag
                BudgetNode_dxIndex(start_l) = GetTreedxIndex(BudgetNode_dxIndex(start_l - 1), mycost)
                ' Nodetype 1 is code and name filled with no quantity in column 12; Nodetype 2
                ' needs a quantity and DEMC of column 23 returning False. Rows matching neither
                ' stay at -1 and are not inserted.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    Nodetype = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    Nodetype = 2
                End If
                If Nodetype <> -1 Then

                    ' The counter advances only for inserted rows, so skipped rows leave no gaps
                    ' in the sibling numbers.
                    Basetype(start_l) = mycost + 1
                    ' A zero or blank quantity is exported as 1.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        mycount = 1
                    Else
                        mycount = .Cell(i + AIndex, 12).DoubleValue  '计量
                    End If
                    ' Rows marked 暂定价项目 in column 23 add price columns 15 and 16 (null when the
                    ' cell is empty) and buno_BudgetType 1; other rows omit those columns and
                    ' write 0.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        k = 1
                        myurl = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        myurl = myurl + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        ' The parent is the GUID last stored one level up, in slot start_l - 1.
                        myurl = myurl & "('" & ZT_PGuid & "','" & ManageNode_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                        myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount & "'," & Nodetype
                        If .Cell(i + AIndex, 15).Text = Nothing Then
                            myurl = myurl & ",null"
                        Else
                            myurl = myurl & "," & .Cell(i + AIndex, 15).DoubleValue
                        End If
                        If .Cell(i + AIndex, 16).Text = Nothing Then
                            myurl = myurl & ",null"
                        Else
                            myurl = myurl & "," & .Cell(i + AIndex, 16).DoubleValue
                        End If
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & k
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text)
                        myurl = myurl & "'," & Bidspectag & ")"
                    Else
                        k = 0
                        myurl = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        myurl = myurl + "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        myurl = myurl & "('" & ZT_PGuid & "','" & ManageNode_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                        myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount & "'," & Nodetype
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & k
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text)
                        myurl = myurl & "'," & Bidspectag & ")"
                    End If
                    CNN.Execute(myurl)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Same level walk as OutBudgetNode, but into td_MeasuresNode. Every row uses the all-zero GUID
    ''' as its manage node, there is no provisional-price branch, and each row also stores its
    ''' column 21 tag as meno_BudgetType.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, k As Integer
        Dim mycount As Double
        Dim mycost, m, j, start_l, end_l As Integer
        Dim BudgetNode_Guid(20), BudgetNode_dxIndex(20) As String
        Dim Basetype(20) As Integer
        Dim bugetNode_jobTag As String
        Dim Measures_Guid, Nodetype As Integer
        Dim Basetype_Guid As String
        Dim myurl As String

        For m = 0 To 19
            Basetype(m) = 1
        Next
        With FXMQD.GridM
            Basetype_Guid = "00000000-0000-0000-0000-000000000000"
            myurl = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            myurl = myurl + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid
            myurl = myurl & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            myurl = myurl & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','"
            myurl = myurl & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(myurl)
            '----------------------------
            start_l = Int(.Cell(AIndex, 5).Tag)
            ' Children of the section row link to the all-zero GUID and index 001, as in
            ' OutBudgetNode.
            BudgetNode_Guid(start_l) = "00000000-0000-0000-0000-000000000000"
            BudgetNode_dxIndex(start_l) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Nodetype = -1
                end_l = Int(.Cell(i + AIndex, 5).Tag)
                ' Counters below the new level go back to 1 when the walk moves up the tree.
                If start_l > end_l Then
                    For m = end_l + 1 To 19
                        Basetype(m) = 1
                    Next
                End If
                start_l = Int(.Cell(i + AIndex, 5).Tag)
                mycost = Basetype(start_l)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                BudgetNode_Guid(start_l) = .Cell(i + AIndex, 1).Tag
                BudgetNode_dxIndex(start_l) = GetTreedxIndex(BudgetNode_dxIndex(start_l - 1), mycost)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    Nodetype = 1

                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    Nodetype = 2

                End If
                If Nodetype <> -1 Then
                    ' Sibling numbers advance only for inserted rows, and a zero quantity is
                    ' written as 1.
                    Basetype(start_l) = mycost + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        mycount = 1
                    Else
                        mycount = .Cell(i + AIndex, 12).DoubleValue  '计量
                    End If
                    myurl = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    myurl = myurl + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                    myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount
                    myurl = myurl & "'," & Nodetype & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text)
                    ' The column 21 tag is written as a quoted string, unlike the numeric Nodetype
                    ' before it.
                    myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 21).Tag & "')"
                    CNN.Execute(myurl)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the other-items section into td_OtherNode beneath two fixed rows: a root with index
    ''' 001, then the section row itself as 001001 with type 5 and pay sign 2. The children use the
    ''' same level walk, but their first level takes the section row's GUID as parent.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, k As Integer
        Dim mycount As Double
        Dim mycost, m, j, start_l, end_l As Integer
        Dim BudgetNode_Guid(20), BudgetNode_dxIndex(20) As String
        Dim Basetype(20) As Integer
        Dim Other_Guid, Nodetype As Integer
        Dim myprice As Double
        Dim mydjtype As Integer
        Dim Basetype_Guid As String
        Dim myurl As String

        For m = 0 To 19
            Basetype(m) = 1
        Next
        With FXMQD.GridM
            Basetype_Guid = "00000000-0000-0000-0000-000000000000"
            myurl = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            myurl = myurl + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid
            myurl = myurl & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"

            myurl = myurl & ",'根','1'"
            myurl = myurl & ",'',0,0)"
            CNN.Execute(myurl)
            ' The section row needs a GUID before its children are written, because they take it
            ' as their parent.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            myurl = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            myurl = myurl + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid
            myurl = myurl & "','" & .Cell(AIndex, 1).Tag & "','','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            myurl = myurl & "','" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "'"

            myurl = myurl & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(myurl)
            '----------------------------
            start_l = Int(.Cell(AIndex, 5).Tag)
            ' Seeds the section's level with its own GUID and index 001001, so first-level
            ' children get indexes derived from 001001.
            BudgetNode_Guid(start_l) = .Cell(AIndex, 1).Tag
            BudgetNode_dxIndex(start_l) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                end_l = Int(.Cell(i + AIndex, 5).Tag)
                If start_l > end_l Then
                    For m = end_l + 1 To 19
                        Basetype(m) = 1
                    Next
                End If
                start_l = Int(.Cell(i + AIndex, 5).Tag)
                mycost = Basetype(start_l)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                BudgetNode_Guid(start_l) = .Cell(i + AIndex, 1).Tag
                BudgetNode_dxIndex(start_l) = GetTreedxIndex(BudgetNode_dxIndex(start_l - 1), mycost)
                ' There is no quantity test here: any row with code and name whose column 23 gives
                ' False from DEMC is exported.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    Basetype(start_l) = mycost + 1
                    ' Without a quantity, the row counts as 1 and its price comes from column 17;
                    ' otherwise column 15 supplies the unit price. Example: quantity 0 and column
                    ' 17 at 5000 give amount 1, price 5000.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        mycount = 1
                        myprice = .Cell(i + AIndex, 17).DoubleValue

                    Else
                        mycount = .Cell(i + AIndex, 12).DoubleValue  '计量
                        myprice = .Cell(i + AIndex, 15).DoubleValue  '单价
                    End If

                    ' The tag is converted to Integer here, so a non-numeric tag raises a
                    ' conversion error.
                    mydjtype = .Cell(i + AIndex, 21).Tag
                    ' Provisional-price rows get pay sign 1 and the price. Rows tagged 53 also get
                    ' pay sign 1, plus column 17 as otno_Total. All other rows get a null price
                    ' and pay sign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        myurl = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        myurl = myurl + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                        myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount & "'," & myprice
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & mydjtype & ",1)"
                    ElseIf .Cell(i + AIndex, 21).Tag = 53 Then
                        myurl = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        myurl = myurl + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                        myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount & "'," & myprice
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & mydjtype & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        myurl = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        myurl = myurl + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        myurl = myurl & "('" & ZT_PGuid & "','" & Basetype_Guid & "','" & .Cell(i + AIndex, 1).Tag & "','" & BudgetNode_Guid(start_l - 1) & "','" & BudgetNode_dxIndex(start_l)
                        myurl = myurl & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & mycount & "',null"
                        myurl = myurl & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & mydjtype & ",2)"
                    End If
                    CNN.Execute(myurl)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes each FCLK.GRID1 row marked 暂定价材料 in the 暂定材料 column to td_BasicList. Amount comes
    ''' from the 用量 column, price from column 8, PriceHyder from column 7, and the type from
    ''' GetBasictypeByCode on the column 1 code.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i, j, k As Integer
        Dim BaseTypeNo As Integer
        Dim myurl As String
        With FCLK.GRID1
            ' k never changes, so every row gets bali_State 2, and bali_IsBudget is always 0.
            k = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    ' The generated GUID is stored back in the grid, so a later export reuses it
                    ' for the same material.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    BaseTypeNo = GetBasictypeByCode(.Cell(i, 1).Text)
                    myurl = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    myurl = myurl + ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    myurl = myurl & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    myurl = myurl & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    myurl = myurl & "," & BaseTypeNo & "," & k & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(myurl)
                End If
            Next i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes td_CostSum rows, each with a total of columns 17 plus 18. Tags 1, 2 and 11 give cost
    ''' type 1 keyed by the row GUID. Tags 4 and 5 give types 2 and 3 keyed by the all-zero GUID. A
    ''' unit-project row and a whole-project row follow.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i, k As Integer
        Dim k_value, mysum As Double
        Dim myurl As String
        mysum = 0
        k_value = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    k_value = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    ' Only tags 1, 2 and 11 add to mysum; e.g. section totals 100 + 20 and 50 + 5
                    ' give mysum 175.
                    mysum = mysum + k_value
                    myurl = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    myurl = myurl & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & k_value & ")"
                    CNN.Execute(myurl)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    k_value = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    myurl = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    myurl = myurl & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & k_value & ")"
                    CNN.Execute(myurl)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    k_value = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    myurl = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    myurl = myurl & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & k_value & ")"
                    CNN.Execute(myurl)
                End If
            Next i
            ' The unit project row gets mysum, so sections 4 and 5 are not in that total. The
            ' whole project row gets the row 1 total.
            myurl = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            myurl = myurl & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & mysum & ")"
            CNN.Execute(myurl)

            ' The whole-project total is read from row 1's own columns 17 and 18, not summed here.
            k_value = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            myurl = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            myurl = myurl & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & k_value & ")"
            CNN.Execute(myurl)

        End With
        Return True
    End Function

    ''' <summary>
    ''' Adds one tax row to td_OtherCost under the all-zero manage node. Its formula is myPercentLX
    ''' from GetValueListEx, which stays "0" if that call leaves it unchanged.
    ''' </summary>
    Function OutOtherCost() As Boolean '其它表
        Dim myTaxcode, mypercent, myDF, myAF, myPercentLX As String
        Dim mycmdinsert As String
        myTaxcode = "" : mypercent = "" : myDF = "" : myAF = "" : myPercentLX = "0"
        Dim guid As String = "00000000-0000-0000-0000-000000000000"
        GetValueListEx(myTaxcode, mypercent, myDF, myAF, myPercentLX)
        mycmdinsert = "INSERT INTO  td_OtherCost (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula) values ("
        mycmdinsert = mycmdinsert & "'" & ZT_PGuid & "','" & guid & "','" & guid & "'"
        mycmdinsert = mycmdinsert & ",' 005', 1,'税金'"
        mycmdinsert = mycmdinsert & ",'5','" & myPercentLX & "')"
        CNN.Execute(mycmdinsert)
        Return True
    End Function

End Class

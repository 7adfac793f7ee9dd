''' <summary>
''' Exports the current tender from the FXMQD.GridM and FCLK.GRID1 grids into a copy of a template
''' database, then copies that copy to the path the user typed on Tenderfrm. Button_Click drives the
''' whole run. It opens the connection and calls the Out* writers in a fixed order, updating the
''' progress bar and status label as it goes. It closes the connection in a Finally block before the
''' file is delivered. Every writer builds INSERT text by concatenation and runs it through the
''' shared CNN, tagging each row with ZT_PGuid. The writers read and fill the grids' row-GUID tags,
''' so later writers depend on IDs assigned by earlier ones. The shared mysuccess flag collects soft
''' failures, which decide whether the form reports success and closes.
''' </summary>
Public Class ZT_HZLATender
    ''' <summary>
    ''' Starts each export as True and is set to False whenever a section is missing or the compile
    ''' date is empty; only the final message and cleanup in Button_Click read it.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer, intCurrentCol As Integer
    ''' <summary>
    ''' Doubles every single quote so grid text can sit inside a quoted SQL literal, e.g. a'b
    ''' becomes a''b; numeric values concatenated elsewhere do not pass through here.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function
    ''' <summary>
    ''' Runs the full export: validate the target path, prepare a temporary database from the
    ''' template, write every table, then copy the result to the user's path. A missing section does
    ''' not stop the run; it only flips mysuccess, so the file is still produced.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path aborts before anything is deleted or copied, leaving the
        ' focus in the path box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim ARowPosition As Integer
        '文件保存
        Dim myfile As String
        myfile = Tenderfrm.TextBox1.Text

        ' The project GUID is created once and reused on later exports, so repeated runs write the
        ' same project ID into every table.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper()
        End If
        '删除存在文件
        If My.Computer.FileSystem.FileExists(myfile) Then
            My.Computer.FileSystem.DeleteFile(myfile)
        End If
        ' Reset before each run; any writer below may clear it.
        mysuccess = True
        '打开临时数据库
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into this fresh copy of the template at ZT_TempPath, never into the
        ' template itself, so each export starts from the template's contents.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        '输出project表
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' Order matters here. OutManageNode gives row 1 and every row signed 1, 2 or 11 a GUID tag
        ' when it lacks one. OutBudgetNode then uses the section row's tag as its manage-node ID,
        ' and OutCostSum writes those same tags. OutProject's False return is not checked; it has
        ' already cleared mysuccess.
        OutProject()
        '输出verinfo
        OutVerInfo()
        '输出managenode
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sections are located by the value in column 21's tag: 1, 2 and 11 are the three
        ' permanent-works budget sections, 4 the temporary works and 5 the other items, matching
        ' the status texts.
        ARowPosition = GetPositionBySign(1)
        If Not ARowPosition = -1 Then
            '输出工程部分
            OutBudgetNode(ARowPosition)
        Else
            ' A missing section is reported and counted as a failure, but the remaining sections
            ' are still exported.
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        ARowPosition = GetPositionBySign(2)
        If Not ARowPosition = -1 Then
            '输出工程部分
            OutBudgetNode(ARowPosition)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        ARowPosition = GetPositionBySign(11)
        If Not ARowPosition = -1 Then
            '输出工程部分
            OutBudgetNode(ARowPosition)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ARowPosition = GetPositionBySign(4)
        If Not ARowPosition = -1 Then
            '输出措施部分
            OutMeasuresNode(ARowPosition)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ARowPosition = GetPositionBySign(5)
        If Not ARowPosition = -1 Then
            '输出其他项目
            OutOtherNode(ARowPosition)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        '输出招标材料库
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        '修改TenderFile
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
            ' Runs whether or not a writer throws, so the connection is never left open. An
            ' exception still propagates and skips the copy and messages below.
            Closeconnectdatebase()
        End Try
        '导出至用户指定位置
        FileCopy(ZT_TempPath, myfile)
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
    ''' Writes the single td_Project row from the values that GetValueList6 leaves in its eight
    ''' arguments. All eight start as empty strings, so an empty compile date after the call means
    ''' nothing was supplied. It returns False and clears mysuccess without inserting.
    ''' </summary>
    Function OutProject() As Boolean
        Dim AreaID As String
        Dim BDRQ, BBSM, XMLB, XMMC, XMLX, BZDW, BZR As String
        Dim mysql As String
        BDRQ = "" : BBSM = "" : XMLB = "" : XMMC = "" : XMLX = "" : BZDW = "" : BZR = "" : AreaID = ""
        '编制日期','版本标识','项目类别','项目名称','项目类型','单位工程'
        Call GetValueList6(BDRQ, BBSM, XMLB, AreaID, XMMC, XMLX, BZR, BZDW)
        If BDRQ = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Values are positional. ZT_AreaID is written unquoted as a number and the project type is
        ' fixed at 2. XMLX, XMMC and BZDW go to code, name and write unit. The AreaID variable
        ' goes to Proj_Writer, BDRQ to the date, and BZR to proj_Investor.
        mysql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        mysql = mysql & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        mysql = mysql & ",'" & SqlText(XMLX) & "','" & SqlText(XMMC) & "','" & SqlText(BZDW) & "'"
        mysql = mysql & ",'" & SqlText(AreaID) & "','" & SqlText(BDRQ) & "','" & SqlText(BZR) & "')"
        CNN.Execute(mysql)
        Return True
    End Function
    Function OutVerInfo() As Boolean
        Dim mysql As String
        ' Writes one version row for the project with fixed budget and struct values 3 and 1;
        ' ZT_AreaID is concatenated unquoted, so it must be numeric text.
        mysql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        mysql = mysql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(mysql)
        Return True
    End Function
    Function UpdateTenderFile() As Boolean
        Dim temp As String, mysql As String
        ' The stored file source value is ZT_PGuid joined with a fixed suffix and passed through
        ' EncryptStr; the statement has no WHERE clause, so it updates every TenderFile row in the
        ' template copy.
        temp = ZT_PGuid & ";prinomex2010"
        mysql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(temp) & "'"
        CNN.Execute(mysql)
        Return True
    End Function
    ''' <summary>
    ''' Builds the three-level manage-node tree. It writes a whole-project node with a constant ID
    ''' and index code 001, then the unit node from row 1's tag under it as 001001. Below that comes
    ''' one node per grid row signed 1, 2 or 11, in grid order.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim tempid As String, tempcode As Integer
        Dim mysql As String
        Dim iRow As Integer
        Dim MyID As Guid
        ' Row 1's tag is the unit node's GUID; it is created here if absent and written back to
        ' the grid so OutBudgetNode and OutCostSum see the same ID.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            '修改管理节点guid
            MyID = Guid.NewGuid()
            FXMQD.GridM.Cell(1, 1).Tag = MyID.ToString().ToUpper()
        End If
        tempid = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the shared connection if it is closed, so this writer can also be called outside
        ' Button_Click.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        Dim temp As String
        mysql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' Root node: empty parent, code 001, type 0; its measures and other flags are 1, unlike
        ' the unit node and the section nodes.
        mysql = mysql & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','" & "001" & "','" & "" & "','整体工程',0,0,0,0,1,1)"
        CNN.Execute(mysql)

        mysql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        mysql = mysql & "('" & ZT_PGuid & "','" & tempid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "001001" & "','" & "" & "','单位工程',1,1,0,0,0,0)"
        CNN.Execute(mysql)

        ' tempcode numbers the section nodes 1, 2, 3 in grid order. It feeds both the code column
        ' and GetTreedxIndex("001001", tempcode), e.g. the second matching row gets code 2 and
        ' GetTreedxIndex("001001", 2).
        tempcode = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Only the three permanent-works signs become section nodes; the sign itself is
                ' stored as mano_SpecType, and each node's parent is the unit node's GUID.
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    If .Cell(i, 1).Tag = "" Then
                        MyID = Guid.NewGuid()
                        .Cell(i, 1).Tag = MyID.ToString().ToUpper()
                    End If
                    temp = .Cell(i, 1).Tag
                    mysql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    mysql = mysql & "('" & ZT_PGuid & "','" & temp & "','" & tempid & "','" & GetTreedxIndex("001001", tempcode) & "'," & tempcode
                    mysql = mysql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(mysql)
                    tempcode = tempcode + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Scans GridM from row 0 and returns the first row whose column 21 tag equals the sign, or -1.
    ''' The callers pass integers, which are converted to their string form for the comparison.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim iRow As Integer
        With FXMQD.GridM
            For iRow = 0 To .Rows - 1
                If .Cell(iRow, 21).Tag = Asign Then
                    Return iRow
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Exports one permanent-works section as a tree. The section row at AIndex is written first,
    ''' and each following row is then placed by its level number, read from column 5's tag.
    ''' Per-level arrays remember the current parent GUID, the parent's index code and the next
    ''' sibling number. Every row carries the section row's GUID as its manage-node ID, which
    ''' OutManageNode must already have set.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k, m As Integer
        ' Arrays are indexed by level (0 to 20). Parent lookups use level k-1, so row levels must
        ' be at least 1 and no deeper than 20. TempPreIdx holds the next sibling number per level
        ' and starts at 1.
        Dim TempUpBudgetNodeID(20) As String, TempUp_Str(20) As String, TempPreIdx(20) As Integer
        Dim iDisabled As Integer, iDelimiter As Integer, ptbill As Integer
        Dim mysql As String, tempid As String
        Dim tempunitprice As Double
        Dim iIsBidPriceSync As Integer
        For j = 0 To 19
            TempPreIdx(j) = 1
        Next
        'first line
        Dim tempcode As String
        With FXMQD.GridM
            tempcode = FXMQD.GridM.Cell(1, 1).Tag '子项任务ID
            tempid = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' Column 48 holding "1" marks a row as bid-price synchronised; the flag is stored in
            ' buno_PonitBill.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                iIsBidPriceSync = 1
            Else
                iIsBidPriceSync = 0
            End If
            Dim Tempstr As String
            Tempstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            Tempstr = Tempstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','" & "001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            Tempstr = Tempstr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & iIsBidPriceSync & ")"
            CNN.Execute(Tempstr)

            ' The section row's own level is the starting k. Its children look up
            ' TempUpBudgetNodeID(k) and TempUp_Str(k) as their parent ID and parent code.
            k = Int(.Cell(AIndex, 5).Tag) '取层号
            TempUpBudgetNodeID(k) = "00000000-0000-0000-0000-000000000000"
            TempUp_Str(k) = "001"

            ' The count of rows read comes from the node m_Root.FindNode returns for AIndex + 1.
            ' Rows AIndex+1 onward are read consecutively, so a section's descendants must sit
            ' directly below it in the grid.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                iDisabled = -1
                j = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving up from level k to a shallower level j restarts the numbering of every
                ' deeper level. Example: after rows at levels 2, 3, 3 the level-3 counter is 3.
                ' The next level-2 row resets it to 1, so its first level-3 child is numbered 1
                ' again.
                If k > j Then
                    For m = j + 1 To 19
                        TempPreIdx(m) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    iIsBidPriceSync = 1
                Else
                    iIsBidPriceSync = 0
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                ' ptbill is this row's sibling number at its level. It only advances when the row
                ' is actually exported, so a skipped row's number is reused by the next sibling at
                ' that level.
                ptbill = TempPreIdx(k)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper()
                End If
                TempUpBudgetNodeID(k) = .Cell(i + AIndex, 1).Tag
                ' The index code is derived from the parent level's code and the sibling number.
                ' Example: under a section at level 1 with code 001, the first exported level-2
                ' row gets GetTreedxIndex("001", 1) and the next gets GetTreedxIndex("001", 2).
                TempUp_Str(k) = GetTreedxIndex(TempUp_Str(k - 1), ptbill) '父层号
                '添加无效工程量清单检查
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    iDisabled = 1 '无效的工程量
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    iDisabled = 2
                End If

                If iDisabled <> -1 Then
                    TempPreIdx(k) = ptbill + 1

                    ' A column 12 value of 0 is written as amount 1, so a row with no quantity
                    ' still exports with 1; otherwise the column 12 value is used. The amount is
                    ' written quoted.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tempunitprice = 1
                    Else
                        tempunitprice = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    ' Provisional-price rows get budget type 1 and two extra price fields from
                    ' columns 15 and 16, each written as SQL null when the cell text is Nothing.
                    ' Other rows get budget type 0 and omit those fields.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        iDelimiter = 1
                        Tempstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        Tempstr = Tempstr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpBudgetNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & iDisabled
                        If .Cell(i + AIndex, 15).Text = Nothing Then
                            Tempstr = Tempstr & ",null"
                        Else
                            Tempstr = Tempstr & "," & .Cell(i + AIndex, 15).DoubleValue
                        End If
                        If .Cell(i + AIndex, 16).Text = Nothing Then
                            Tempstr = Tempstr & ",null"
                        Else
                            Tempstr = Tempstr & "," & .Cell(i + AIndex, 16).DoubleValue
                        End If
                        Tempstr = Tempstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & iDelimiter & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & iIsBidPriceSync & ")"
                    Else
                        iDelimiter = 0
                        Tempstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        Tempstr = Tempstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpBudgetNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & iDisabled
                        Tempstr = Tempstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & iDelimiter & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & iIsBidPriceSync & ")"
                    End If
                    CNN.Execute(Tempstr)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the temporary-works section with the same level-driven tree walk as OutBudgetNode
    ''' into td_MeasuresNode. Every row, header included, uses the same constant GUID as its
    ''' manage-node ID instead of a section tag.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k, m, ptbill As Integer, iDelimiter As Short
        Dim TempUpBudgetNodeID(20) As String, TempUp_Str(20) As String, TempPreIdx(20) As Integer
        Dim iDisabled As Integer, iIsBidPriceSync As Integer
        Dim mysql As String
        Dim tempunitprice As Double
        For j = 0 To 19
            TempPreIdx(j) = 1
        Next
        'first line

        With FXMQD.GridM
            Dim tempcode, tempid As String
            tempcode = "00000000-0000-0000-0000-000000000000"
            tempid = tempcode
            Dim Tempstr As String
            Tempstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            Tempstr = Tempstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','" & "001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            Tempstr = Tempstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(Tempstr)

            k = Int(.Cell(AIndex, 5).Tag) '取层号
            TempUpBudgetNodeID(k) = "00000000-0000-0000-0000-000000000000"
            TempUp_Str(k) = "001"
            ' Same contiguous-rows and per-level counter rules as the budget export. Numbering
            ' restarts below a level when the walk moves up, and a sibling number is consumed only
            ' by an exported row.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                iDisabled = -1
                j = Int(.Cell(i + AIndex, 5).Tag)
                If k > j Then
                    For m = j + 1 To 19
                        TempPreIdx(m) = 1
                    Next
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                ptbill = TempPreIdx(k)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper()
                End If
                TempUpBudgetNodeID(k) = .Cell(i + AIndex, 1).Tag
                TempUp_Str(k) = GetTreedxIndex(TempUp_Str(k - 1), ptbill) '父层号
                '添加无效工程量清单检查
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    iDisabled = 1 '无效的工程量
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    iDisabled = 2
                End If
                If iDisabled <> -1 Then
                    TempPreIdx(k) = ptbill + 1

                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tempunitprice = 1
                    Else
                        tempunitprice = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    ' Provisional rows store budget type '1' and the raw text of column 15 as the
                    ' bid price. Other rows store their column 21 tag as the budget type, so
                    ' iDelimiter is not written here.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        iDelimiter = 1
                        Tempstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                        Tempstr = Tempstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType,meno_BidPriceHyder) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpBudgetNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & iDisabled & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','1','" & SqlText(.Cell(i + AIndex, 15).Text) & "')"
                    Else
                        Tempstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                        Tempstr = Tempstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempid & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpBudgetNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & iDisabled & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 21).Tag & "')"
                    End If
                    CNN.Execute(Tempstr)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the other-items section into td_OtherNode. It writes a fixed root at 001 and the
    ''' section row at 001001, both with the constant manage-node ID, then walks the section's rows
    ''' with the same per-level counters. Rows are nested under the section row's GUID and code.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k, m, ptbill As Integer
        Dim TempUpOtherNodeNodeID(20) As String, TempUp_Str(20) As String, TempPreIdx(20) As Integer
        Dim iDisabled As Integer
        Dim mysql As String
        Dim tempunitprice As Double
        Dim ItemPrice As Double
        Dim iFee As Integer
        For j = 0 To 19
            TempPreIdx(j) = 1
        Next

        Dim tempcode As String
        With FXMQD.GridM
            tempcode = "00000000-0000-0000-0000-000000000000"
            Dim Tempstr As String
            Tempstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Tempstr = Tempstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempcode & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','" & "001" & "','根','qt'"
            Tempstr = Tempstr & ",'根','1'"
            Tempstr = Tempstr & ",'',0,0)"
            CNN.Execute(Tempstr)

            ' The section row's GUID is created here if missing, because its children record it as
            ' their parent through TempUpOtherNodeNodeID(k).
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper()
            End If

            Tempstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Tempstr = Tempstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempcode & "','" & .Cell(AIndex, 1).Tag & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "001001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            Tempstr = Tempstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            Tempstr = Tempstr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(Tempstr)

            k = Int(.Cell(AIndex, 5).Tag) '取层号
            TempUpOtherNodeNodeID(k) = .Cell(AIndex, 1).Tag
            ' Children derive their codes from 001001, not 001, since the section row sits one
            ' level below the fixed root.
            TempUp_Str(k) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                j = Int(.Cell(i + AIndex, 5).Tag)
                If k > j Then
                    For m = j + 1 To 19
                        TempPreIdx(m) = 1
                    Next
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                ptbill = TempPreIdx(k)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper()
                End If
                TempUpOtherNodeNodeID(k) = .Cell(i + AIndex, 1).Tag
                TempUp_Str(k) = GetTreedxIndex(TempUp_Str(k - 1), ptbill) '父层号
                '添加无效工程量清单检查
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    TempPreIdx(k) = ptbill + 1

                    ' With a zero column 12 the amount becomes 1 and the price comes from column
                    ' 17; otherwise amount is column 12 and price column 15. Example: column 12 =
                    ' 0 and column 17 = 500 gives amount 1 and price 500.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tempunitprice = 1
                        ItemPrice = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        tempunitprice = .Cell(i + AIndex, 12).DoubleValue
                        ItemPrice = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' The column 21 tag is stored as the row type and must convert to an Integer.
                    iFee = .Cell(i + AIndex, 21).Tag
                    ' Three shapes: provisional rows get pay sign 1 with the price; rows whose
                    ' column 21 tag is 53 get pay sign 1, the price and column 17 as total; all
                    ' others get a null price and pay sign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        Tempstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Tempstr = Tempstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempcode & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpOtherNodeNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & ItemPrice
                        Tempstr = Tempstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & iFee & ",1)"
                    ElseIf (FXMQD.GridM.Cell(i + AIndex, 21).Tag) = 53 Then
                        Tempstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Tempstr = Tempstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempcode & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpOtherNodeNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "'," & ItemPrice
                        Tempstr = Tempstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & iFee & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        Tempstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Tempstr = Tempstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        Tempstr = Tempstr & "('" & ZT_PGuid & "','" & tempcode & "','" & .Cell(i + AIndex, 1).Tag & "','" & TempUpOtherNodeNodeID(k - 1) & "','" & TempUp_Str(k) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tempunitprice & "',null"
                        Tempstr = Tempstr & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & iFee & ",2)"
                    End If
                    CNN.Execute(Tempstr)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_BasicList row per material in FCLK.GRID1 whose provisional column reads 暂定价材料.
    ''' It assigns a GUID to rows without one and stores it back in the grid. The type comes from
    ''' GetBasictypeByCode on the code in column 1.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i, j, t, n As Integer, s_fzzb As String, MyID As Guid
        With FCLK.GRID1
            ' t is the fixed state value (2) written for every material; the budget flag is always
            ' 0.
            t = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    '招标材料guid
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        MyID = Guid.NewGuid()
                        .Cell(i, GRID_COL("招标材料GUID")).Text = MyID.ToString().ToUpper()
                    End If
                    n = GetBasictypeByCode(.Cell(i, 1).Text)
                    s_fzzb = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    s_fzzb = s_fzzb & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    s_fzzb = s_fzzb & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Amount is the usage column written as quoted text; price is column 8 and the
                    ' price field after the flags is column 7.
                    s_fzzb = s_fzzb & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    s_fzzb = s_fzzb & "," & n & "," & t & ",0," & .Cell(i, 7).DoubleValue
                    s_fzzb = s_fzzb & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(s_fzzb)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Fills td_CostSum. Each permanent-works row gets cost type 1 under its own manage-node tag,
    ''' temporary works type 2 and other items type 3, each under the constant ID. One unit total
    ''' and one whole-project total follow. Each line's fee is column 17 plus column 18.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer, fee As Double, totalfee As Double, tempstr As String
        fee = 0
        totalfee = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Only the permanent-works rows add to totalfee; their tags are the manage-node
                ' GUIDs assigned by OutManageNode, so that writer must run first.
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    fee = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    totalfee = totalfee + fee
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tempstr = tempstr + "(" & "'" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'"
                    tempstr = tempstr + SqlText(.Cell(i, 6).Text) + "'," & fee & ")"
                    CNN.Execute(tempstr)
                End If
                ' Temporary works and other items are written with the constant ID and are not
                ' added to totalfee.
                If (.Cell(i, 21).Tag = "4") Then
                    fee = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tempstr = tempstr + "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'"
                    tempstr = tempstr + SqlText(.Cell(i, 6).Text) + "'," & fee & ")"
                    CNN.Execute(tempstr)

                End If
                If (.Cell(i, 21).Tag = "5") Then
                    fee = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tempstr = tempstr + "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'"
                    tempstr = tempstr + SqlText(.Cell(i, 6).Text) + "'," & fee & ")"
                    CNN.Execute(tempstr)
                End If
            Next
            tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit total is the sum over permanent-works rows only. Example: rows with 100 +
            ' 20 and 50 + 0 give 170, recorded under row 1's tag.
            tempstr = tempstr + "(" & "'" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程',"
            tempstr = tempstr & totalfee & ")"
            CNN.Execute(tempstr)

            ' The whole-project total is taken from row 1's own columns 17 and 18, not summed from
            ' the rows written above.
            fee = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            tempstr = tempstr + "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程',"
            tempstr = tempstr & fee & ")"
            CNN.Execute(tempstr)
        End With
        Return True
    End Function
End Class

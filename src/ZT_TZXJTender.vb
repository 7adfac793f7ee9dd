''' <summary>
''' Exports the tender data held in the grids FXMQD.GridM and FCLK.GRID1 as SQL INSERTs through the
''' shared connection CNN, between unpacking ZT_MbPath into ZT_TempPath and packing ZT_TempPath into
''' the file chosen on Tenderfrm. Button_Click drives the run and calls the writers in a fixed
''' order: project, management tree, three budget sections, measures, other items, materials, cost
''' summary, then the TenderFile update. Rows are tied together by ZT_PGuid and by GUIDs kept in the
''' column-1 Tags of the grid, which the writers create on demand and leave in place, so later
''' writers and later exports see the same IDs. Column-21 Tags act as section signs and column-5
''' Tags as tree levels. The mysuccess field gathers non-fatal failures across all stages.
''' </summary>
Class ZT_TZXJTender
    ''' <summary>
    ''' Set True at the start of each run in Button_Click. A stage that cannot find its section or
    ''' fails validation sets it False without stopping the remaining stages, and only its final
    ''' value decides whether the run ends as success or failure.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As System.Data.DataSet

    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal; for example it's
    ''' becomes it''s. Text cells pass through it, while GUIDs, numbers and sign tags are
    ''' concatenated directly.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the whole export for the path in Tenderfrm.TextBox1; a blank path only refocuses the
    ''' box. Steps run in a fixed order because later stages read GUIDs that earlier ones write back
    ''' into the grid. Only exceptions from the database stage abort the run; missing sections and a
    ''' failed zip just clear mysuccess.
    ''' </summary>
    Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim FileName As String = Tenderfrm.TextBox1.Text
        Dim Articleid As Integer
        If ZT_PGuid = "" Then '临时保存项目ID
            ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper
        End If
        ' An existing output file is removed up front, so a run that stops early, at unzip or by
        ' an exception, leaves no file at that path rather than an older one.
        If My.Computer.FileSystem.FileExists(FileName) = True Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If
        mysuccess = True

        Call initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        '解压zip文件
        If Not UnzipZTFile(ZT_MbPath, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If

        Call connectdatebase()

        ' Any exception from the export stages closes the connection and is rethrown unchanged, so
        ' the zip step and the success handling are skipped.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' OutProject's False result is not checked here; it has already cleared mysuccess, and the
        ' export continues.
        OutProject()

        ' Must run before the section exports and OutCostSum, because it fills the empty column-1
        ' Tags of row 1 and of every row signed 1, 2 or 11, and those later methods read the Tags
        ' as node IDs.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' GetPositionBySign gives the first row with this sign, or -1. A missing section is
        ' reported and marks the run failed, and the next section is still exported.
        Articleid = GetPositionBySign(1)
        If Articleid <> -1 Then
            OutBudgetNode(Articleid)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Articleid = GetPositionBySign(2)
        If Articleid <> -1 Then
            OutBudgetNode(Articleid)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Articleid = GetPositionBySign(11)
        If Articleid <> -1 Then
            OutBudgetNode(Articleid)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' Sign 4 goes to td_MeasuresNode and sign 5 below goes to td_OtherNode, while signs 1, 2
        ' and 11 share the budget table.
        Articleid = GetPositionBySign(4)
        If Articleid <> -1 Then
            OutMeasuresNode(Articleid)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Articleid = GetPositionBySign(5)
        If Articleid <> -1 Then
            OutOtherNode(Articleid)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()


        ' Runs last inside the Try, after all rows are written.
        UpdateTenderFile()
        Catch
            Call Closeconnectdatebase()
            Throw
        End Try
        Tenderfrm.ProgressBar1.Value = 90
        ' On the normal path the connection is closed before the temporary data is packed.
        Call Closeconnectdatebase()

        '压缩文件
        If Not ZipZTFile(ZT_TempPath, FileName) Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If


        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temporary path is deleted and the form is closed and disposed; on failure
        ' both stay, so the user can correct input and run again.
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
    ''' Writes the single td_Project row. GetValueList6 fills the eight ByRef locals, and an empty
    ''' write date returns False before any SQL runs. Values map positionally onto the column list,
    ''' so the order of the concatenated values must follow it exactly.
    ''' </summary>
    Function OutProject() As Boolean
        Dim ASQL As String
        Dim proj_WriteDateV As String = "", proj_WriteUnitV As String = "", proj_writer As String, proj_name As String = ""
        Dim proj_Investor As String = "", proj_Stage As String, proj_Owner As String = ""
        Dim proj_Area As String = ""

        proj_writer = ""
        proj_Stage = ""
        Call GetValueList6(proj_WriteDateV, proj_WriteUnitV, proj_name, proj_writer, proj_Investor, proj_Area, proj_Owner, proj_Stage)

        '（如果参数里边有备案日期或者编制时间为空的，不允许导出）
        If proj_WriteDateV = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ASQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,Proj_TenderTotal,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' The tender total is columns 17 plus 18 of grid row 1, e.g. 800 + 200 gives 1000.
        ' ZT_AreaID and the total go in unquoted, and proj_Type is always written as 2.
        ASQL = ASQL & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",2"
        ASQL = ASQL & ",'" & SqlText(proj_Area) & "','" & SqlText(proj_Investor) & "','" & SqlText(proj_Stage) & "'"
        ASQL = ASQL & ",'" & SqlText(proj_writer) & "','" & SqlText(proj_WriteDateV) & "','" & SqlText(proj_Owner) & "')"
        CNN.Execute(ASQL)
        Return True
    End Function
    ''' <summary>
    ''' Has no WHERE clause, so it sets Area and FileSourceDJ on every row of TenderFile. The stored
    ''' value is EncryptStr of ZT_PGuid plus a fixed suffix, quoted through SqlText like other text.
    ''' </summary>
    Function UpdateTenderFile() As Boolean
        Dim Asql As String
        Asql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & SqlText(EncryptStr(ZT_PGuid & ";prinomex2010")) & "'"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Builds the td_ManageNode tree. It writes a root with the all-zero ID and IdxCode 001, then a
    ''' unit node whose ID is row 1's Tag and whose parent is that root, then one child of the unit
    ''' node per grid row signed 1, 2 or 11. Missing Tags are filled with new uppercase GUIDs and
    ''' left in the grid for later stages.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim ASQL As String
        Dim myIdx As Integer
        Dim mano_ManageNodeID, mano_ParentNodeID As String
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
        End If
        mano_ParentNodeID = FXMQD.GridM.Cell(1, 1).Tag
        ' ADO reports a closed connection as state 0; reopening here lets this method also work
        ' when called on its own.
        If CNN.State = 0 Then
            Call connectdatebase()
        End If
        '插入整体工程管理节点
        ASQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ' The root row carries the same total as the unit row below, taken from row 1's columns 17
        ' plus 18.
        ASQL = ASQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ASQL)
        '插入单位工程管理节点
        ASQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ASQL = ASQL & "('" & ZT_PGuid & "','" & mano_ParentNodeID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ASQL)
        ' Sequence number for section nodes, counting only qualifying rows. With sections on rows
        ' 2, 5 and 9 they get mano_Code 1, 2, 3 and IdxCodes from GetTreedxIndex("001001", 1), (…,
        ' 2) and (…, 3).
        myIdx = 1
        With FXMQD.GridM
            ' Rows 0 and 1 are skipped, since row 1 is already written as the unit node.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    mano_ManageNodeID = .Cell(i, 1).Tag
                    ASQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & mano_ManageNodeID & "','" & mano_ParentNodeID & "','" & GetTreedxIndex("001001", myIdx) & "'," & myIdx
                    ' mano_SpecType receives the row's sign Tag unquoted, so it is stored as a
                    ' number; each node's total is its own columns 17 plus 18.
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(ASQL)
                    myIdx = myIdx + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Linear scan from row 0 where the first match wins, so a duplicate sign on a later row is
    ''' never returned. The Integer given at each call site is converted to String for the
    ''' comparison, e.g. 11 matches a Tag of "11".
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            For i As Integer = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Writes one budget section and its descendants into td_BudgetNode, all under the section
    ''' row's column-1 Tag as manage-node ID, which OutManageNode filled. Child rows are read
    ''' consecutively after AIndex, and their tree level comes from the column-5 Tag. Arrays indexed
    ''' by level hold the latest node ID and IdxCode per level, so each row can name its parent at
    ''' level minus one.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        ' Arrays span indexes 0 to 20; every child level must lie between 1 and 20 so that both j
        ' and j - 1 are valid indexes.
        Dim myIdxCodeS(20), myIdxCodeV(20) As String
        Dim myIdx(20) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Adjx As Integer
        ' myIdx(level) is the next sibling number at that level, and each starts at 1.
        For i = 0 To 19
            myIdx(i) = 1
        Next
        Dim mybn_ManageNodeID As String
        Dim myAmount As String
        Dim myPonitBill As Integer
        Dim bn_pricetype As Integer
        Dim IsChange As Integer
        Dim myproj_ManageNodeID As String
        myproj_ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
        mybn_ManageNodeID = FXMQD.GridM.Cell(AIndex, 1).Tag

        ' Column-48 text "1" sets buno_PonitBill to 1; any other text, blank included, gives 0.
        If Trim(FXMQD.GridM.Cell(AIndex, 48).Text) = "1" Then
            myPonitBill = 1
        Else
            myPonitBill = 0
        End If
        ASQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        ASQL = ASQL & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
        ' The section row itself is written with the all-zero ID, an empty parent and IdxCode 001,
        ' making it the top of this section's tree.
        ASQL = ASQL & "('" & ZT_PGuid & "','" & mybn_ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(FXMQD.GridM.Cell(AIndex, 3).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 6).Text) & "','" & SqlText(FXMQD.GridM.Cell(AIndex, 10).Text) & "','1',0"
        ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(AIndex, 20).Text) & "','" & SqlText(FXMQD.GridM.Cell(AIndex, 19).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 7).Text) & "','" & SqlText(FXMQD.GridM.Cell(AIndex, 5).Text) & "'," & myPonitBill & ")"
        CNN.Execute(ASQL)
        ' The section's own level seeds the parent slot, so its children one level down find the
        ' all-zero ID and code 001 in slot j.
        j = Int(FXMQD.GridM.Cell(AIndex, 5).Tag)
        myIdxCodeS(j) = "00000000-0000-0000-0000-000000000000"
        myIdxCodeV(j) = "001"
        ' The loop count is ChildrenCount of the node m_Root.FindNode returns for AIndex + 1, and
        ' row i + AIndex is processed for i from 1. The section's descendants must therefore
        ' occupy the rows directly below it.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            Adjx = -1
            k = Int(FXMQD.GridM.Cell(i + AIndex, 5).Tag)
            ' Returning to a shallower level resets the counters below it. After a level-3 row, a
            ' level-2 row (k = 2) resets myIdx(3) through myIdx(19) to 1, so its first level-3
            ' child is numbered 1 again instead of continuing the previous branch's count.
            If j > k Then
                For m As Integer = k + 1 To 19
                    myIdx(m) = 1
                Next
            End If

            If Trim(FXMQD.GridM.Cell(i + AIndex, 48).Text) = "1" Then
                myPonitBill = 1
            Else
                myPonitBill = 0
            End If
            j = Int(FXMQD.GridM.Cell(i + AIndex, 5).Tag)
            ' IsChange is the candidate sibling number. myIdx(j) advances only when the row is
            ' written, so a skipped row's number is reused by the next row at that level.
            IsChange = myIdx(j)
            If FXMQD.GridM.Cell(i + AIndex, 1).Tag = "" Then
                FXMQD.GridM.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
            End If
            ' These slots are updated even for rows that end up not written, so rows one level
            ' deeper still name this row's ID as their parent.
            myIdxCodeS(j) = FXMQD.GridM.Cell(i + AIndex, 1).Tag
            myIdxCodeV(j) = GetTreedxIndex(myIdxCodeV(j - 1), IsChange)
            ' Adjx becomes buno_Type. It is 1 when columns 3 and 6 are filled and the quantity in
            ' column 12 is empty, and 2 when the quantity is filled and DEMC of column 23 is
            ' False. Otherwise it stays -1 and the row is not written.
            If FXMQD.GridM.Cell(i + AIndex, 3).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 6).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 12).Text = "" Then
                Adjx = 1
            ElseIf FXMQD.GridM.Cell(i + AIndex, 3).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 6).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 12).Text <> "" And DEMC(FXMQD.GridM.Cell(i + AIndex, 23).Text) = False Then
                Adjx = 2
            End If
            If Adjx <> -1 Then
                myIdx(j) = IsChange + 1
                ' A quantity whose DoubleValue is 0 is written as amount "1"; otherwise the cell
                ' text is written as typed, so "12.50" stays "12.50".
                If FXMQD.GridM.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myAmount = "1"
                Else
                    myAmount = FXMQD.GridM.Cell(i + AIndex, 12).Text
                End If
                ' Rows whose column 23 reads "暂定价项目" get buno_BudgetType 1 plus two extra price
                ' columns from cells 15 and 16. Other rows get type 0 and leave those columns out.
                If FXMQD.GridM.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    bn_pricetype = 1
                    ASQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ASQL = ASQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    ' The parent is slot j - 1, set by the nearest earlier row one level up or by
                    ' the section seed.
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & mybn_ManageNodeID & "','" & FXMQD.GridM.Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                    ASQL = ASQL & SqlText(FXMQD.GridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 6).Text)
                    ASQL = ASQL & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "'," & Adjx
                    ' In VB, comparing a String with Nothing also matches an empty string, so a
                    ' blank price cell becomes SQL null instead of 0.
                    If FXMQD.GridM.Cell(i + AIndex, 15).Text = Nothing Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & FXMQD.GridM.Cell(i + AIndex, 15).DoubleValue
                    End If
                    If FXMQD.GridM.Cell(i + AIndex, 16).Text = Nothing Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & FXMQD.GridM.Cell(i + AIndex, 16).DoubleValue
                    End If
                    ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(i + AIndex, 20).Text) & "'," & bn_pricetype
                    ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(i + AIndex, 19).Text) & "','"
                    ASQL = ASQL & SqlText(FXMQD.GridM.Cell(i + AIndex, 7).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 5).Text)
                    ASQL = ASQL & "'," & myPonitBill & ")"
                Else
                    bn_pricetype = 0

                    ASQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ASQL = ASQL & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & mybn_ManageNodeID & "','" & FXMQD.GridM.Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                    ASQL = ASQL & SqlText(FXMQD.GridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 6).Text)
                    ASQL = ASQL & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "'," & Adjx
                    ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(i + AIndex, 20).Text) & "'," & bn_pricetype
                    ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(i + AIndex, 19).Text) & "','"
                    ASQL = ASQL & SqlText(FXMQD.GridM.Cell(i + AIndex, 7).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 5).Text)
                    ASQL = ASQL & "'," & myPonitBill & ")"
                End If
                CNN.Execute(ASQL)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Follows the same level walk as OutBudgetNode but writes to td_MeasuresNode. Every row, the
    ''' section row included, carries the all-zero ID as manage-node ID, and there is neither a
    ''' price-type branch nor a column-48 flag.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        Dim myIdxCodeS(20), myIdxCodeV(20) As String
        Dim myIdx(20) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Adjx As Integer
        For i = 0 To 19
            myIdx(i) = 1
        Next
        Dim mymn_ManageNodeID As String
        Dim myAmount As String
        Dim IsChange As Integer
        mymn_ManageNodeID = "00000000-0000-0000-0000-000000000000"

        ASQL = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        ASQL = ASQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
        ASQL = ASQL & "('" & ZT_PGuid & "','" & mymn_ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(FXMQD.GridM.Cell(AIndex, 3).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 6).Text) & "'"
        ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(FXMQD.GridM.Cell(AIndex, 20).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 19).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 7).Text) & "','" & SqlText(FXMQD.GridM.Cell(AIndex, 5).Text) & "')"
        CNN.Execute(ASQL)

        j = Int(FXMQD.GridM.Cell(AIndex, 5).Tag)
        myIdxCodeS(j) = "00000000-0000-0000-0000-000000000000"
        myIdxCodeV(j) = "001"
        ' Children are read from consecutive rows below the section, and the level reset and
        ' sibling counters behave exactly as in OutBudgetNode.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            Adjx = -1
            k = Int(FXMQD.GridM.Cell(i + AIndex, 5).Tag)
            If j > k Then
                For m As Integer = k + 1 To 19
                    myIdx(m) = 1
                Next
            End If
            j = Int(FXMQD.GridM.Cell(i + AIndex, 5).Tag)
            IsChange = myIdx(j)

            If FXMQD.GridM.Cell(i + AIndex, 1).Tag = "" Then
                FXMQD.GridM.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
            End If
            myIdxCodeS(j) = FXMQD.GridM.Cell(i + AIndex, 1).Tag
            myIdxCodeV(j) = GetTreedxIndex(myIdxCodeV(j - 1), IsChange)
            ' Same Adjx rule as the budget export: type 1 without a quantity, type 2 with a
            ' quantity and DEMC False, otherwise the row is skipped.
            If FXMQD.GridM.Cell(i + AIndex, 3).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 6).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 12).Text = "" Then
                Adjx = 1
            ElseIf FXMQD.GridM.Cell(i + AIndex, 3).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 6).Text <> "" And FXMQD.GridM.Cell(i + AIndex, 12).Text <> "" And DEMC(FXMQD.GridM.Cell(i + AIndex, 23).Text) = False Then
                Adjx = 2
            End If
            If Adjx <> -1 Then
                myIdx(j) = IsChange + 1
                If FXMQD.GridM.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    myAmount = "1"
                Else
                    myAmount = FXMQD.GridM.Cell(i + AIndex, 12).Text
                End If
                ASQL = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                ASQL = ASQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
                ASQL = ASQL & "('" & ZT_PGuid & "','" & mymn_ManageNodeID & "','" & FXMQD.GridM.Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                ASQL = ASQL & SqlText(FXMQD.GridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 6).Text)
                ASQL = ASQL & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "'," & Adjx
                ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(i + AIndex, 20).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 19).Text)
                ASQL = ASQL & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 7).Text) & "','" & SqlText(FXMQD.GridM.Cell(i + AIndex, 5).Text) & "')"
                CNN.Execute(ASQL)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Writes td_OtherNode as a fixed root with IdxCode 001, then the section row as its child with
    ''' IdxCode 001001, then the section's descendants. Unlike the other section exports, the
    ''' section row is stored under its own column-1 GUID, which its direct children take as parent.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        Dim myIdxCodeS(20), myIdxCodeV(20) As String
        Dim myIdx(20) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        For i = 0 To 19
            myIdx(i) = 1
        Next
        Dim mytpvalue2 As Double
        Dim myAmount As String
        Dim myType As Integer
        Dim IsChange As Integer
        Dim oth_ManageNodeID As String
        oth_ManageNodeID = "00000000-0000-0000-0000-000000000000"
        ASQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        ASQL = ASQL & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        ' Root values are fixed literals, with no grid data involved.
        ASQL = ASQL & "('" & ZT_PGuid & "','" & oth_ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
        ASQL = ASQL & ",'根','1'"
        ASQL = ASQL & ",'',0,0)"
        CNN.Execute(ASQL)
        ' The Tag is created here when missing, because OutManageNode only fills rows signed 1, 2
        ' or 11.
        If FXMQD.GridM.Cell(AIndex, 1).Tag = "" Then
            FXMQD.GridM.Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
        End If
        ASQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        ASQL = ASQL & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        ASQL = ASQL & "('" & ZT_PGuid & "','" & oth_ManageNodeID & "','" & FXMQD.GridM.Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(FXMQD.GridM.Cell(AIndex, 3).Text) & "','"
        ASQL = ASQL & SqlText(FXMQD.GridM.Cell(AIndex, 6).Text) & "','" & SqlText(FXMQD.GridM.Cell(AIndex, 10).Text) & "','1'"
        ASQL = ASQL & ",'" & SqlText(FXMQD.GridM.Cell(AIndex, 20).Text) & "',5,2)"
        CNN.Execute(ASQL)
        ' Code 001001 seeds the section's level, so its direct children derive their IdxCodes from
        ' it.
        j = Int(FXMQD.GridM.Cell(AIndex, 5).Tag)
        myIdxCodeS(j) = FXMQD.GridM.Cell(AIndex, 1).Tag
        myIdxCodeV(j) = "001001"
        With FXMQD.GridM
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                k = Int(.Cell(i + AIndex, 5).Tag)
                If j > k Then
                    For m As Integer = k + 1 To 19
                        myIdx(m) = 1
                    Next
                End If
                j = Int(.Cell(i + AIndex, 5).Tag)
                IsChange = myIdx(j)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If
                myIdxCodeS(j) = .Cell(i + AIndex, 1).Tag
                myIdxCodeV(j) = GetTreedxIndex(myIdxCodeV(j - 1), IsChange)
                ' Only columns 3 and 6 and DEMC decide here; the quantity column plays no part, so
                ' rows without a quantity are still written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    myIdx(j) = IsChange + 1
                    ' A zero quantity writes amount "1" and takes the price from column 17;
                    ' otherwise the typed quantity and column 15 are used. Quantity 0 with 5000 in
                    ' column 17 writes amount 1 and price 5000.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        myAmount = "1"
                        mytpvalue2 = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        myAmount = .Cell(i + AIndex, 12).Text
                        mytpvalue2 = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' The sign Tag is converted to Integer for otno_Type, so every written row
                    ' needs a numeric sign.
                    myType = .Cell(i + AIndex, 21).Tag
                    ' There are three row shapes. Text "暂定价项目" gives PaySign 1 with a price; sign
                    ' 53 gives PaySign 1 with a price and otno_Total from column 17; any other row
                    ' gives a null price and PaySign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        ASQL = ASQL & "('" & ZT_PGuid & "','" & oth_ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                        ASQL = ASQL & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        ASQL = ASQL & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "'," & mytpvalue2
                        ASQL = ASQL & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & myType & ",1)"
                    ElseIf .Cell(i + AIndex, 21).Tag = 53 Then
                        ASQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        ASQL = ASQL & "('" & ZT_PGuid & "','" & oth_ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                        ASQL = ASQL & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        ASQL = ASQL & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "'," & mytpvalue2
                        ASQL = ASQL & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & myType & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        ASQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        ASQL = ASQL & "('" & ZT_PGuid & "','" & oth_ManageNodeID & "','" & .Cell(i + AIndex, 1).Tag & "','" & myIdxCodeS(j - 1) & "','" & myIdxCodeV(j) & "','"
                        ASQL = ASQL & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        ASQL = ASQL & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(myAmount) & "',null"
                        ASQL = ASQL & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & myType & ",2)"
                    End If
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Copies rows of FCLK.GRID1 into td_BasicList, but only those whose "暂定材料" column reads
    ''' "暂定价材料". Some columns are found by header through GRID_COL, while others use fixed positions
    ''' 1 to 4, 7 and 8.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim ASQL As String
        Dim othertype As Integer
        Dim Adim As Integer
        othertype = 2
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' The row ID lives in the cell text of the "招标材料GUID" column rather than in a
                    ' Tag. Once set, it is reused by later exports.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' bali_Type comes from GetBasictypeByCode applied to the code in column 1.
                    Adim = GetBasictypeByCode(.Cell(i, 1).Text)
                    ASQL = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    ASQL = ASQL & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The amount is written as a quoted string, while the price from column 8 goes
                    ' in unquoted.
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ' bali_State is always 2 and bali_IsBudget always 0, and column 7 supplies
                    ' bali_PriceHyder.
                    ASQL = ASQL & "," & Adim & "," & othertype & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes td_CostSum. Each row signed 1, 2 or 11 gets a CostType 1 line under its own node ID,
    ''' and signs 4 and 5 give CostType 2 and 3 lines under the all-zero ID; two summary lines
    ''' follow the loop. Node IDs are read without being created, so OutManageNode must have filled
    ''' them first.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer
        Dim tpCost As Double
        Dim ASQL As String
        Dim tpvalue As Double = 0
        tpCost = 0
        With FXMQD.GridM
            ' The scan starts at row 1, so row 1 is also tested against the signs.
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Rows signed 2 and 11 add into tpvalue as well as sign 1; totals of 600, 300
                    ' and 100 on such rows give 1000 for the unit line.
                    tpCost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ' Only type 1 rows accumulate, e.g. 1000 + 250 + 50 = 1300. That sum is
                    ' written for the unit row; the whole-project row takes row 1's total.
                    tpvalue = tpvalue + tpCost
                    ASQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & tpCost & ")"
                    CNN.Execute(ASQL)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    tpCost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ASQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & tpCost & ")"
                    CNN.Execute(ASQL)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    tpCost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ASQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & tpCost & ")"
                    CNN.Execute(ASQL)
                End If
            Next
            ASQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit line uses row 1's Tag, the ID OutManageNode gave the unit node, together
            ' with the loop's sum. That sum can differ from row 1's own total, which feeds the
            ' whole-project line below.
            ASQL = ASQL & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & tpvalue & ")"
            CNN.Execute(ASQL)
            tpCost = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            ASQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ASQL = ASQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & tpCost & ")"
            CNN.Execute(ASQL)
        End With
        Return True
    End Function

End Class

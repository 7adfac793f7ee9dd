' Exports the bid pricing held in the on-screen grids into a database, one INSERT or UPDATE per
' record, through the shared connection CNN. Button_Click drives the run in a fixed order: it
' copies ZT_MbPath to ZT_TempPath, connects, calls the Out* exporters, closes the connection, then
' copies ZT_TempPath to the chosen path. Every row is keyed by ZT_PGuid. While walking
' FXMQD.GridM, FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT, exporters write fresh GUIDs into empty
' column-1 Tags, and later exporters read those Tags back as foreign keys.
Imports System.Data.OleDb
Imports ADODB
Public Class ZT_HuZDQBid
    ''' <summary>
    ''' Set to True at the start of each export and cleared only by OutBidInfo, when GetValueList
    ''' returns an empty date string. Button_Click reads it after the final copy to choose between
    ''' two paths: deleting the temp file and closing the form, or showing the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer  '保存表头行的数量
    Dim intCurrentCol As Integer  '当前保存行对应的列
    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 and compares each row's column 21 Tag with Asign. The first
    ''' match wins, so if two rows carry the same sign only the upper one is ever exported. Returns
    ''' -1 when no row matches, which Button_Click treats as a section to leave out.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            For k As Integer = 0 To .Rows - 1
                If .Cell(k, 21).Tag = Asign Then
                    GetPositionBySign = k
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function
    ''' <summary>
    ''' Runs the export end to end, and the order of steps matters. OutManageNode must come before
    ''' the section exporters, because it gives the section rows the column-1 GUIDs that
    ''' OutBudgetNode and OutCostSum read. The section exporters in turn assign the item GUIDs that
    ''' OutBudgetBasicList_Bid, OutBudgetCalc_Bid and OutPriceAnalysis_Bid read. OutBasicListFX_Bid
    ''' tags the machinery and concrete rows before the two analysis exporters reuse those tags.
    ''' </summary>
    Public Sub Button_Click()
        Dim rate, rows As Integer
        Dim ln As Double
        Dim strmypathf, strkcbasicList As String

        ' TextBox1 holds the target file path. A blank path returns focus to the box and ends the
        ' run before anything is deleted, copied or connected.
        strkcbasicList = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        If Trim(strkcbasicList) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Module_tree.Jllevel()
        ' The project GUID is created only when it is empty, so repeated exports in one session
        ' reuse it. Every INSERT below writes it as the ProjectID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper
        End If

        ' Any existing file at the target path is removed first; the FileCopy after the Try block
        ' then writes a fresh file there.
        If My.Computer.FileSystem.FileExists(strkcbasicList) Then
            My.Computer.FileSystem.DeleteFile(strkcbasicList)
        End If

        mysuccess = True '通用导出标记
        initPath() '初始化路径
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' The file at ZT_MbPath is copied to ZT_TempPath. After the connection closes, that temp
        ' file is copied to the target path, and it is deleted only when mysuccess is still True.
        FileCopy(ZT_MbPath, ZT_TempPath)

        connectdatebase()
        ' An exception from any exporter skips the remaining steps. Finally still closes the
        ' connection, but the exception then leaves this Sub, so the final copy and the messages
        ' below do not run.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()

        OutVerInfo()

        CLCXJS.Jsdjhejzj()
        CompelseBasic()

        CLSJCL.qddjfxb()

        '自动 分析
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sections are located by the sign in column 21. Signs 1, 2 and 11 each go through
        ' OutBudgetNode, 4 through OutMeasuresNode and 5 through OutOtherNode. A sign that no row
        ' carries gives -1, and that section is left out without any message.
        Dim id1 As Integer = GetPositionBySign(1)
        If id1 <> -1 Then
            OutBudgetNode(id1)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        id1 = GetPositionBySign(2)
        If id1 <> -1 Then
            OutBudgetNode(id1)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        id1 = GetPositionBySign(11)
        If id1 <> -1 Then
            OutBudgetNode(id1)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        id1 = GetPositionBySign(4)
        If id1 <> -1 Then
            OutMeasuresNode(id1)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        id1 = GetPositionBySign(5)
        If id1 <> -1 Then
            OutOtherNode(id1)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        ' OutBasicList runs before OutBasicListFX_Bid. Both read FCLK.GRID1, but only the latter
        ' writes GUIDs into its empty column-1 Tags.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50

        ' When the date is empty, OutBidInfo clears mysuccess and returns without inserting. The
        ' remaining steps still run; only the final message and the temp-file deletion reflect the
        ' failure.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()

        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()

        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()

        ' UpdateBidFile is the last write inside the Try, after every INSERT has been issued.
        UpdateBidFile()

        Tenderfrm.ProgressBar1.Value = 95

        Finally
        Closeconnectdatebase()
        End Try
        ' Runs whether or not mysuccess is set, so the target path receives the temp file in both
        ' cases. Only the temp deletion, the message and the form closing depend on the flag.
        FileCopy(ZT_TempPath, strkcbasicList)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the form is closed and disposed, so nothing on Tenderfrm should be touched
        ' after this branch.
        If mysuccess = True Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！", MsgBoxStyle.OkOnly)
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！", MsgBoxStyle.OkOnly)
        End If


    End Sub
    ''' <summary>
    ''' Writes the single project row: ZT_PGuid, the value GetPValuebyCode returns for "GCMC" with
    ''' quotes doubled by SqlText, and the fixed type 2. Returns True once Execute completes; a
    ''' failing ADODB Execute raises rather than returning.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim SQL As String

        SQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        SQL = SQL & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        Dim a As Object
        CNN.Execute(SQL, a)
        OutProject = True
    End Function
    ''' <summary>
    ''' Writes the version row. ZT_AreaID is concatenated unquoted, so it must already form a
    ''' numeric literal, and the budget and struct columns are fixed at 3 and 1.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim SQL As String

        SQL = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        SQL = SQL & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"

        Dim a As Object
        CNN.Execute(SQL, a)
        OutVerInfo = True
    End Function
    ''' <summary>
    ''' Fills the four strings, which start empty, through GetValueList and updates td_BidInfo. The
    ''' UPDATE has no WHERE clause, so every row in the table receives the same project GUID, names,
    ''' date and NetDog.dogCode text.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim SQL As String
        Dim strtime, strcobidname, strcoproject, strcobidder As String
        strtime = "" : strcobidname = "" : strcoproject = "" : strcobidder = ""
        GetValueList(strtime, strcobidname, strcoproject, strcobidder)
        SQL = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(strcobidname) & "'"
        SQL = SQL & ",biin_Corporate='" & SqlText(strcoproject) & "',biin_Writer='" & SqlText(strcobidder) & "'"
        SQL = SQL & ",biin_WriteDate='" & SqlText(strtime) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString() & "'"
        Dim a As Object
        CNN.Execute(SQL, a)
        UpdateBidinfo = True
    End Function
    ''' <summary>
    ''' Stores EncryptStr of the "GCMC" project value as FileSource. The UPDATE has no WHERE clause,
    ''' so it applies to every BidFile row.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim sql As String
        Dim strmyfile As String
        strmyfile = GetPValuebyCode("GCMC")
        sql = "update BidFile set FileSource='" & EncryptStr(strmyfile) & "'"
        Dim a As Object
        CNN.Execute(sql, a)
        UpdateBidFile = True

    End Function
    ''' <summary>
    ''' Builds the management tree in td_ManageNode_Bid. It writes a top row with IdxCode 001, then
    ''' a single unit row 001001 whose ID is the column-1 Tag of grid row 1, then one child of that
    ''' unit for each row signed 1, 2 or 11. Both upper rows carry row 1's column 17 plus column 18
    ''' as their total; each child carries the same sum from its own row.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim ManageNodeID, SQL, BudgetNodeID As String
        Dim BudgetCol As Integer
        ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
        ' Reconnects when CNN reports closed through the ADODB state; under Button_Click the
        ' connection is already open at this point.
        If CNN.State = ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        SQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQL = SQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        SQL = SQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        Dim a As Object
        CNN.Execute(SQL, a)

        SQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQL = SQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        SQL = SQL & "('" & ZT_PGuid & "','" & ManageNodeID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(SQL, a)


        ' BudgetCol counts the children in grid order, starting at 1. It feeds both GetTreedxIndex
        ' under "001001" and mano_Code. With signed rows at grid rows 3, 7 and 12, they get
        ' ordinals 1, 2 and 3, whatever rows lie between them.
        BudgetCol = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A GUID is written back into the grid cell when the Tag is empty, so
                    ' OutBudgetNode and OutCostSum later use the same ID for this section.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    BudgetNodeID = .Cell(i, 1).Tag
                    SQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SQL = SQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & BudgetNodeID & "','" & ManageNodeID & "','" & GetTreedxIndex("001001", BudgetCol) & "'," & BudgetCol & ""
                    ' The section's sign is written unquoted as mano_SpecType, and its column 6
                    ' text, escaped, as the name.
                    SQL = SQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(SQL, a)
                    BudgetCol = BudgetCol + 1
                End If
            Next
        End With
        OutManageNode = True
    End Function
    ''' <summary>
    ''' Exports one section, rooted at grid row AIndex, into td_BudgetNode_Bid: first the section
    ''' row with IdxCode 001, then the ChildrenCount rows that follow it. The grid is a flattened
    ''' tree whose level is the integer in column 5's Tag. Arrays indexed by level remember the
    ''' latest GUID and IdxCode seen at each level, so a row's parent is whatever was last seen one
    ''' level up. Every row carries the section GUID as buno_ManageNodeID.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim BudgetNodeID As String
        Dim ln As Double
        Dim ln2 As Double
        Dim ln3 As Double

        OutBudgetNode = False
        Dim k As Integer
        Dim strhg As Integer
        Dim PTagTag As Integer
        ' Slots 0 to 20 exist, so levels read from column 5's Tag must lie between 1 and 20. Each
        ' row reads slot level-1 for its parent, so that slot must have been filled earlier in the
        ' walk.
        Dim Parrentbudgetnodeid(20) As String
        Dim Parrentidxcode(20) As String
        Dim rate(20) As Integer
        Dim RealIndex As Integer
        Dim MarketPrice As Integer
        Dim PARRENTTAG As Integer
        Dim valueitems As Integer

        ' rate(level) is the ordinal the next exported row at that level will receive; every level
        ' starts at 1.
        For k = 0 To 19
            rate(k) = 1
        Next

        Dim SQL, ManageNodeID As String
        With FXMQD.GridM
            ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
            ' The section row's Tag was given a GUID by OutManageNode, which is why that exporter
            ' must run first. It becomes buno_ManageNodeID of every row written here.
            BudgetNodeID = FXMQD.GridM.Cell(AIndex, 1).Tag

            If Trim(.Cell(AIndex, 48).Text) = "1" Then '导出到投标文件，打构算标记
                strhg = 1
            Else
                strhg = 0
            End If

            SQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            SQL = SQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            SQL = SQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section row itself uses the fixed GUID literal as its own buno_BudgetNodeID,
            ' with an empty parent and IdxCode 001. Its amount is the text '1', its type 0 and its
            ' source 1.
            SQL = SQL & "('" & ZT_PGuid & "','" & BudgetNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "'"
            SQL = SQL & ",'1',0,0,0"
            SQL = SQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue & ""
            SQL = SQL & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & .Cell(AIndex, 33).Tag & "')"
            Dim a As Object
            CNN.Execute(SQL, a)

            ' The section's own level is seeded with the fixed GUID literal and "001", so rows one
            ' level below take these as their parent ID and IdxCode prefix.
            PARRENTTAG = Int(.Cell(AIndex, 5).Tag)
            Parrentbudgetnodeid(PARRENTTAG) = "00000000-0000-0000-0000-000000000000"
            Parrentidxcode(PARRENTTAG) = "001"
            Dim no As Integer
            ' m_Root nodes are looked up with row+1; elsewhere a node's grid row is AbsIndex - 1.
            ' The loop visits grid rows AIndex+1 to AIndex+ChildrenCount in order.
            For no = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                MarketPrice = -1
                PTagTag = Int(.Cell(no + AIndex, 5).Tag)
                ' When the walk climbs back up, meaning the previous level was deeper than this
                ' one, every deeper ordinal is reset to 1 so the next subtree numbers its rows
                ' from 1 again. Example: after exported rows at levels 2, 3 and 3, the level-3
                ' ordinal stands at 3. The next level-2 row resets it and itself takes ordinal 2,
                ' so its first level-3 child gets 1.
                If PARRENTTAG > PTagTag Then
                    For k = PTagTag + 1 To 19
                        rate(k) = 1
                    Next
                End If
                If Trim(.Cell(no + AIndex, 48).Text) = "1" Then '导出到投标文件，打构算标记
                    strhg = 1
                Else
                    strhg = 0
                End If

                ' RealIndex is this row's ordinal among its exported siblings. The level's counter
                ' advances only inside the MarketPrice branch, so skipped rows do not use up a
                ' number. A skipped row still records its GUID and IdxCode at its level, so its
                ' own children are numbered under it.
                PARRENTTAG = Int(.Cell(no + AIndex, 5).Tag)
                RealIndex = rate(PARRENTTAG)
                ' Rows still without a GUID get one here. OutBudgetBasicList_Bid,
                ' OutBudgetCalc_Bid and OutPriceAnalysis_Bid later read it back from column 1.
                If .Cell(no + AIndex, 1).Tag = "" Then
                    .Cell(no + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                End If
                Parrentbudgetnodeid(PARRENTTAG) = .Cell(no + AIndex, 1).Tag
                Parrentidxcode(PARRENTTAG) = GetTreedxIndex(Parrentidxcode(PARRENTTAG - 1), RealIndex)
                ' MarketPrice classifies the row and is stored as buno_Type. It is 1 when columns
                ' 3 and 6 are filled and column 12 is empty, and 2 when column 12 is filled too
                ' and DEMC of column 23 is false. Otherwise it stays -1 and the row is not
                ' exported.
                If .Cell(no + AIndex, 3).Text <> "" And .Cell(no + AIndex, 6).Text <> "" And .Cell(no + AIndex, 12).Text = "" Then
                    MarketPrice = 1
                ElseIf .Cell(no + AIndex, 3).Text <> "" And .Cell(no + AIndex, 6).Text <> "" And .Cell(no + AIndex, 12).Text <> "" And Not DEMC(.Cell(no + AIndex, 23).Text) Then
                    '是子目，带图标的
                    MarketPrice = 2
                End If
                If MarketPrice <> -1 Then
                    ln2 = 0
                    ln3 = 0
                    rate(PARRENTTAG) = RealIndex + 1
                    ' A zero amount in column 12 is written as 1, and the amount is inserted as a
                    ' quoted value.
                    If .Cell(no + AIndex, 12).DoubleValue = 0 Then ln = 1 Else ln = .Cell(no + AIndex, 12).DoubleValue
                    If .Cell(no + AIndex, 23).Text = "暂定价项目" Then valueitems = 1 Else valueitems = 0
                    ' ln2 and ln3 come from the comma list in column 17's Tag. ln2 is item 0 once
                    ' there are at least 2 items; ln3 is item 2 only once there are at least 4.
                    ' Example: "12.5,3,7.25,0" gives 12.5 and 7.25, while "12.5,3,7.25" gives 12.5
                    ' and 0.
                    If .Cell(no + AIndex, 17).Tag.Split(",").Length > 1 Then ln2 = Val(.Cell(no + AIndex, 17).Tag.Split(",").GetValue(0))
                    If .Cell(no + AIndex, 17).Tag.Split(",").Length > 3 Then ln3 = Val(.Cell(no + AIndex, 17).Tag.Split(",").GetValue(2))

                    '插入预算节点
                    SQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    SQL = SQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    SQL = SQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' The parent ID is the GUID last recorded one level up, while the IdxCode is
                    ' the one just built for this row's level.
                    SQL = SQL & "('" & ZT_PGuid & "','" & BudgetNodeID & "','" & .Cell(no + AIndex, 1).Tag & "','" & Parrentbudgetnodeid(PARRENTTAG - 1) & "','" & Parrentidxcode(PARRENTTAG) & "','" & SqlText(.Cell(no + AIndex, 3).Text) & "','" & SqlText(.Cell(no + AIndex, 6).Text)
                    SQL = SQL & "','" & SqlText(.Cell(no + AIndex, 10).Text) & "','" & ln & "'," & MarketPrice
                    SQL = SQL & "," & ln2 & "," & ln3 & ""
                    ' For rows whose column 23 reads "暂定价项目", an empty column 15 is written as SQL
                    ' null instead of its DoubleValue. The same rule repeats for columns 16, 17
                    ' and 18.
                    If .Cell(no + AIndex, 15).Text = vbNullString And .Cell(no + AIndex, 23).Text = "暂定价项目" Then
                        SQL = SQL & ",null"
                    Else
                        SQL = SQL & "," & .Cell(no + AIndex, 15).DoubleValue 'bhsjj
                    End If
                    If .Cell(no + AIndex, 16).Text = vbNullString And .Cell(no + AIndex, 23).Text = "暂定价项目" Then
                        SQL = SQL & ",null"
                    Else
                        SQL = SQL & "," & .Cell(no + AIndex, 16).DoubleValue 'bhse
                    End If

                    If .Cell(no + AIndex, 17).Text = vbNullString And .Cell(no + AIndex, 23).Text = "暂定价项目" Then
                        SQL = SQL & ",null"
                    Else
                        SQL = SQL & "," & .Cell(no + AIndex, 17).DoubleValue 'bhszj
                    End If

                    If .Cell(no + AIndex, 18).Text = vbNullString And .Cell(no + AIndex, 23).Text = "暂定价项目" Then
                        SQL = SQL & ",null"
                    Else
                        SQL = SQL & "," & .Cell(no + AIndex, 18).DoubleValue 'BidMCost
                    End If

                    SQL = SQL & ",1,'" & SqlText(.Cell(no + AIndex, 20).Text) & "','" & SqlText(.Cell(no + AIndex, 19).Text) & "','" & SqlText(.Cell(no + AIndex, 7).Text)
                    SQL = SQL & "','" & SqlText(.Cell(no + AIndex, 5).Text) & "','" & .Cell(no + AIndex, 33).Tag & "')"

                    CNN.Execute(SQL, a)
                End If
            Next
            OutBudgetNode = True
        End With
    End Function
    ''' <summary>
    ''' Exports the section found by sign 4 into td_MeasuresNode_Bid, using the same level walk as
    ''' OutBudgetNode. Every row, the section row included, carries the fixed GUID literal as
    ''' meno_ManageNodeID. Rows are selected by column 20's Tag instead of by MarketPrice.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean

        Dim ln As Double
        Dim ln2 As Double

        OutMeasuresNode = False
        Dim k As Integer
        Dim PTagTag As Integer
        Dim Parrentbudgetnodeid(20) As String
        Dim Parrentidxcode(20) As String
        Dim rate(20) As Integer
        Dim RealIndex As Integer
        Dim MarketPrice As Integer
        Dim PARRENTTAG As Integer

        For k = 0 To 19
            rate(k) = 1
        Next

        Dim SQL, MeasuresNodeID As String
        With FXMQD.GridM
            MeasuresNodeID = "00000000-0000-0000-0000-000000000000"

            SQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            SQL = SQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' The section row is set up as in OutBudgetNode: the fixed GUID literal as its ID, an
            ' empty parent and IdxCode 001. It gets meno_Type 1, with the column 15 and 17 values
            ' as price and total.
            SQL = SQL & "('" & ZT_PGuid & "','" & MeasuresNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"

            SQL = SQL & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            SQL = SQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            SQL = SQL & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            Dim a As Object
            CNN.Execute(SQL, a)

            PARRENTTAG = Int(.Cell(AIndex, 5).Tag)
            Parrentbudgetnodeid(PARRENTTAG) = "00000000-0000-0000-0000-000000000000"
            Parrentidxcode(PARRENTTAG) = "001"
            Dim no As Integer
            For no = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ' MarketPrice starts at 0 here and is written as meno_Type whether or not it was
                ' reclassified. Rows outside both classes therefore get type 0 instead of being
                ' skipped.
                MarketPrice = 0
                PTagTag = Int(.Cell(no + AIndex, 5).Tag)
                If PARRENTTAG > PTagTag Then
                    For k = PTagTag + 1 To 19
                        rate(k) = 1
                    Next
                End If

                PARRENTTAG = Int(.Cell(no + AIndex, 5).Tag)
                RealIndex = rate(PARRENTTAG)
                If .Cell(no + AIndex, 1).Tag = "" Then
                    .Cell(no + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If
                Parrentbudgetnodeid(PARRENTTAG) = .Cell(no + AIndex, 1).Tag
                Parrentidxcode(PARRENTTAG) = GetTreedxIndex(Parrentidxcode(PARRENTTAG - 1), RealIndex)


                If .Cell(no + AIndex, 3).Text <> "" And .Cell(no + AIndex, 6).Text <> "" And .Cell(no + AIndex, 12).Text = "" Then
                    MarketPrice = 1
                ElseIf .Cell(no + AIndex, 3).Text <> "" And .Cell(no + AIndex, 6).Text <> "" And .Cell(no + AIndex, 12).Text <> "" And Not DEMC(.Cell(no + AIndex, 23).Text) Then
                    '是子目，带图标的
                    MarketPrice = 2
                End If
                ' Only rows whose column 20 Tag trims to "1" are written and advance the level
                ' ordinal. All other rows still update the per-level GUID and IdxCode.
                If Trim(.Cell(no + AIndex, 20).Tag) = "1" Then
                    ln2 = 0
                    rate(PARRENTTAG) = RealIndex + 1
                    If .Cell(no + AIndex, 12).DoubleValue = 0 Then ln = 1 Else ln = .Cell(no + AIndex, 12).DoubleValue

                    ' Only the first item of column 17's Tag is used here, as meno_BidPriceHyder,
                    ' and only once the Tag has at least two items.
                    If .Cell(no + AIndex, 17).Tag.Split(",").Length > 1 Then ln2 = Val(.Cell(no + AIndex, 17).Tag.Split(",").GetValue(0))

                    SQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    SQL = SQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MeasuresNodeID & "','" & .Cell(no + AIndex, 1).Tag & "','" & Parrentbudgetnodeid(PARRENTTAG - 1) & "','" & Parrentidxcode(PARRENTTAG) & "','" & SqlText(.Cell(no + AIndex, 3).Text) & "','" & SqlText(.Cell(no + AIndex, 6).Text)

                    SQL = SQL & "','" & SqlText(.Cell(no + AIndex, 10).Text) & "','" & ln & "'," & MarketPrice & ",'" & SqlText(.Cell(no + AIndex, 20).Text) & "'"
                    SQL = SQL & "," & .Cell(no + AIndex, 15).DoubleValue & "," & .Cell(no + AIndex, 17).DoubleValue & "," & ln2 & ",1,'" & SqlText(.Cell(no + AIndex, 19).Text) & "','" & SqlText(.Cell(no + AIndex, 7).Text)
                    SQL = SQL & "','" & SqlText(.Cell(no + AIndex, 5).Text) & "')"
                    CNN.Execute(SQL, a)
                End If
            Next
            OutMeasuresNode = True
        End With
    End Function
    ''' <summary>
    ''' Exports the section found by sign 5 into td_OtherNode_Bid. Unlike the other two section
    ''' exporters, the section row gets its own GUID and IdxCode 001001 under the fixed GUID parent,
    ''' and its children are numbered below 001001. After the loop, a further root row with IdxCode
    ''' 001 is written, carrying the section's column 17 total.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        Dim ln As Double
        Dim ln3 As Double
        Dim totalvalue As Double

        OutOtherNode = False
        Dim k As Integer
        Dim PTagTag As Integer
        Dim Parrentbudgetnodeid(20) As String
        Dim Parrentidxcode(20) As String
        Dim rate(20) As Integer
        Dim RealIndex As Integer
        Dim PARRENTTAG As Integer

        For k = 0 To 19
            rate(k) = 1
        Next

        Dim SQL, OtherNodeID As String
        With FXMQD.GridM
            OtherNodeID = "00000000-0000-0000-0000-000000000000"
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
            End If
            ' totalvalue is captured before the loop and reused as both the price and the total of
            ' the trailing root row.
            totalvalue = .Cell(AIndex, 17).DoubleValue
            SQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ' This column list ends otno_Source, otno_PaySign, while the child INSERT lists
            ' otno_PaySign, otno_Source. The values follow each list, so every row gets Source 1;
            ' the section row and its children get PaySign 2, and the trailing root row gets
            ' PaySign 0.
            SQL = SQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            SQL = SQL & "('" & ZT_PGuid & "','" & OtherNodeID & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            SQL = SQL & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue & ","
            SQL = SQL & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)" '1是套价行，2是清单节点
            Dim a As Object
            CNN.Execute(SQL, a)
            PARRENTTAG = Int(.Cell(AIndex, 5).Tag)
            ' Seeding the section level with the section's own GUID and 001001 makes first-level
            ' children point at the section row, not at the trailing root row.
            Parrentbudgetnodeid(PARRENTTAG) = .Cell(AIndex, 1).Tag
            Parrentidxcode(PARRENTTAG) = "001001"
            Dim no As Integer
            For no = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                PTagTag = Int(.Cell(no + AIndex, 5).Tag)
                If PARRENTTAG > PTagTag Then
                    For k = PTagTag + 1 To 19
                        rate(k) = 1
                    Next
                End If
                PARRENTTAG = Int(.Cell(no + AIndex, 5).Tag)
                RealIndex = rate(PARRENTTAG)
                If .Cell(no + AIndex, 1).Tag = "" Then
                    .Cell(no + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If
                Parrentbudgetnodeid(PARRENTTAG) = .Cell(no + AIndex, 1).Tag
                Parrentidxcode(PARRENTTAG) = GetTreedxIndex(Parrentidxcode(PARRENTTAG - 1), RealIndex)
                If Trim(.Cell(no + AIndex, 20).Tag) = "1" Then

                    rate(PARRENTTAG) = RealIndex + 1
                    ' With no amount in column 12, the row is written as amount 1 at a price equal
                    ' to its column 17 total. Otherwise column 12 and column 15 are used. Example:
                    ' amount 0 with total 500 gives 1 × 500; amount 4 with price 25 gives 4 and
                    ' 25, and the total still comes from column 17.
                    If .Cell(no + AIndex, 12).DoubleValue = 0 Then
                        ln = 1
                        ln3 = .Cell(no + AIndex, 17).DoubleValue
                    Else
                        ln = .Cell(no + AIndex, 12).DoubleValue
                        ln3 = .Cell(no + AIndex, 15).DoubleValue
                    End If
                    Dim OTHTYPE As Integer
                    ' Column 21's Tag becomes otno_Type through implicit conversion to Integer, so
                    ' on these rows it must hold a number.
                    OTHTYPE = .Cell(no + AIndex, 21).Tag

                    '插入非清单节点
                    SQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    SQL = SQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & OtherNodeID & "','" & .Cell(no + AIndex, 1).Tag & "','" & Parrentbudgetnodeid(PARRENTTAG - 1) & "','" & Parrentidxcode(PARRENTTAG) & "','" & SqlText(.Cell(no + AIndex, 3).Text) & "','" & SqlText(.Cell(no + AIndex, 6).Text)
                    SQL = SQL & "','" & SqlText(.Cell(no + AIndex, 10).Text) & "','" & ln & "'," & ln3
                    SQL = SQL & "," & .Cell(no + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(no + AIndex, 20).Text) & "'," & OTHTYPE & ",2,1)"
                    CNN.Execute(SQL, a)
                End If
            Next

            ' The trailing root row is inserted last, after its children. It has the fixed GUID
            ' literal as its own ID, an empty parent, the literal name strings shown and type 0.
            SQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SQL = SQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            SQL = SQL & "('" & ZT_PGuid & "','" & OtherNodeID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            SQL = SQL & ",'根','1'," & totalvalue & "," & totalvalue

            SQL = SQL & ",'',0,1,0)"  '1 是套价行
            CNN.Execute(SQL, a)
        End With
        OutOtherNode = True
    End Function


    ''' <summary>
    ''' Writes one td_BasicList_Bid row for each material in FCLK.GRID1 whose "暂定材料" column reads
    ''' "暂定价材料". The ID comes from the "招标材料GUID" column and the type from GetBasictypeByCode of the
    ''' code. bali_State is the constant 2 held in Guidx.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i, A1, Guidx As Integer
        Dim SQL As String
        With FCLK.GRID1
            Guidx = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    A1 = GetBasictypeByCode(.Cell(i, 1).Text)

                    SQL = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    SQL = SQL & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, GRID_COL("招标材料GUID")).Text & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The usage amount is written quoted, the column 8 value unquoted as
                    ' bali_Price, and column 7 as bali_PriceHyder, with bali_IsBudget fixed at 0.
                    SQL = SQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue & ""
                    SQL = SQL & "," & A1 & "," & Guidx & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    Dim a As Object
                    CNN.Execute(SQL, a)
                End If
            Next
        End With
        OutBasicList = True
    End Function
    ''' <summary>
    ''' Inserts the single td_BidInfo row from the four strings GetValueList fills. An empty date
    ''' string stops the method before the insert and clears mysuccess, so the function returns its
    ''' default False. The total is row 1's column 17 plus column 18, the same figure used for the
    ''' top management row.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim strtime, SQL, strBidDogCode As String
        Dim strcobidname, strcoproject, strcobidder As String
        strtime = "" : strcobidname = "" : strcoproject = "" : strcobidder = ""
        GetValueList(strtime, strcobidname, strcoproject, strcobidder)
        If strtime = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Exit Function
        End If
        Dog.f26(4, strBidDogCode) '获取投标加密号
        SQL = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        SQL = SQL & "'" & ZT_PGuid & "','" & SqlText(strcobidname) & "','" & SqlText(strcoproject) & "','" & SqlText(strcobidder) & "','"
        SQL = SQL & SqlText(strtime) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & strBidDogCode & "')"
        Dim a As Object
        CNN.Execute(SQL, a)
        OutBidInfo = True
    End Function
    ''' <summary>
    ''' Writes the cost summary to td_CostSum_Bid, scanning FXMQD.GridM from row 1. Rows signed 1, 2
    ''' or 11 use their own column-1 Tag as ManageNodeID, matching the IDs OutManageNode wrote. Rows
    ''' signed 4 and 5 use the fixed GUID literal.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim ln As Double
        Dim i As Integer
        Dim SQL As String
        Dim totalvalue As Double
        Dim a As Object
        totalvalue = 0
        ln = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Rows tagged 1, 2 or 11 are written as cost type 1 and summed, tag 4 as type 2
                ' and tag 5 as type 3. The unit row after the loop carries that sum, the overall
                ' row the total of row 1.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Example: two signed rows with 100 + 20 and 50 + 0 give type-1 rows of 120
                    ' and 50 and a unit row of 170. The overall row is row 1's own column 17 plus
                    ' column 18, read directly rather than summed.
                    ln = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    totalvalue = totalvalue + ln
                    SQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & ln & ")"
                    CNN.Execute(SQL, a)
                End If
                If .Cell(i, 21).Tag = "4" Then '措施费
                    ln = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQL = SQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & ln & ")"
                    CNN.Execute(SQL, a)

                End If
                If .Cell(i, 21).Tag = "5" Then '其它
                    ln = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQL = SQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & ln & ")"
                    CNN.Execute(SQL, a)
                End If
            Next
            ' The unit row's ID is row 1's Tag, the same ID OutManageNode gave its unit node.
            SQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & totalvalue & ")"
            CNN.Execute(SQL, a)
            ln = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            SQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SQL = SQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & ln & ")"
            CNN.Execute(SQL, a)

        End With
        OutCostSum = True
    End Function
    ''' <summary>
    ''' Writes the resource summary td_BasicListFX_Bid from three grids in turn. Materials come from
    ''' FCLK.GRID1 with types from GetBasictypeByCode, machinery from FJXK.GRID1 as type 3, and
    ''' concrete mixes from FHNTK.BG_HNT as type 2. Each exported row's empty column-1 Tag gets a
    ''' GUID. OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid write these same Tags as their
    ''' IDs, so those analyses link back here only if this method runs first.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim EarlyEamount As Double
        Dim i, A1, ISMAINBASE As Integer
        Dim SQL As String
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is exported when its usage is non-zero, when its code is one of the
                ' nine listed, or when it is flagged "暂定价材料". The listed codes therefore appear
                ' even with zero usage.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" _
                    Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    A1 = GetBasictypeByCode(.Cell(i, 1).Text)

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If

                    ' Any text in the "主材" column sets blfx_Major to 1, and any text in "基础材料标识"
                    ' sets blfx_BasePriceTag to 1; only emptiness is tested, not the text itself.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        ISMAINBASE = 1
                    Else
                        ISMAINBASE = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        EarlyEamount = 1
                    Else
                        EarlyEamount = 0
                    End If

                    SQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    SQL = SQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & .Cell(i, GRID_COL("招标材料GUID")).Text & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue
                    SQL = SQL & "," & A1 & "," & ISMAINBASE & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & EarlyEamount & ")"

                    Dim a As Object
                    CNN.Execute(SQL, a)
                End If
            Next
        End With
        With FJXK.GRID1 '机械的输出措施
            For i = 1 To .Rows - 1
                ' A machine is exported when column 15 is non-zero or when its code is J0005 or
                ' J0009.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    A1 = 3 '施工机械
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' Here EarlyEamount carries column 5 when column 6 is non-zero, and 0
                    ' otherwise; it is written as blfx_PriceHyder.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        EarlyEamount = .Cell(i, 5).DoubleValue
                    Else
                        EarlyEamount = 0
                    End If
                    SQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    SQL = SQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',''"  '机械和人工没有基础材料
                    SQL = SQL & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue
                    SQL = SQL & "," & A1 & ",0," & EarlyEamount & ",'')"

                    Dim a As Object
                    CNN.Execute(SQL, a)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 Then
                    A1 = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' Concrete follows the same rule with columns 9 and 10: column 9 becomes
                    ' blfx_PriceHyder only when column 10 is non-zero. Concrete rows take their
                    ' name from column 3, spec from 4, unit from 8 and price from 11, a different
                    ' layout from the other two grids.
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        EarlyEamount = .Cell(i, 9).DoubleValue
                    Else
                        EarlyEamount = 0
                    End If
                    SQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    SQL = SQL & ",blfx_Major,blfx_PriceHyder) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',''"  '砼没有基础材料
                    SQL = SQL & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue
                    SQL = SQL & "," & A1 & ",0," & EarlyEamount & ")"

                    Dim a As Object
                    CNN.Execute(SQL, a)
                End If
            Next
        End With
        OutBasicListFX_Bid = True
    End Function
    ''' <summary>
    ''' Searches AGridTemp from row 1 for a row whose columns 1, 2 and 4 equal the section GUID,
    ''' item GUID and material code. The loop does not stop at a match, so the last matching row is
    ''' returned, or -1 when none matches. OutBudgetBasicList_Bid adds a row only when none matches,
    ''' so at most one row ever matches there.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i As Integer
        FindBasicformGrudTemp = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then FindBasicformGrudTemp = i
            Next
        End With
    End Function
    ''' <summary>
    ''' Totals per-item material quantities into td_BudgetBasicList_Bid. It walks FXMQD.GridM once,
    ''' remembering the ID of the last row signed 1, 2, 11, 4 or 5 as MGUID. For each item row it
    ''' reads column 31 as code,amount pairs and sums the amounts into an in-memory FlexCell grid
    ''' keyed by section, item and code. It then writes one row per key.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        ' GridTemp holds the section ID in column 1, the item ID in column 2, the first '|' field
        ' of GetTenderBasicInfo for the code in column 3, the code in column 4 and the running
        ' amount in column 5. Row 0 is never searched or written.
        Dim GridTemp As New FlexCell.Grid
        With GridTemp
            .Cols = 6
            .Rows = 1
            Dim i As Integer
            Dim SQL As String
            Dim MGUID, BGUID, BASIC As String
            Dim BasicRow As Integer

            MGUID = ""
            BASIC = ""
            With FXMQD.GridM
                For i = 1 To .Rows - 1
                    If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                        MGUID = .Cell(i, 1).Tag
                    ' Item rows are those with columns 3 and 12 filled and DEMC of column 23
                    ' false. Their column-1 Tag is read as the item ID, so the section exporters
                    ' must already have assigned it.
                    ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                        BGUID = .Cell(i, 1).Tag
                        Dim Arr() As String, jz As Integer
                        Arr = Split(.Cell(i, 31).Text, ",")
                        ' Codes sit at even positions, each followed by its amount. Example:
                        ' "X,2,Y,1.5" yields X with 2 and Y with 1.5; if X appears again for the
                        ' same section and item with 3, its row ends at 5. Pairs with an empty
                        ' code are skipped.
                        For jz = 0 To Arr.Length / 2 - 1
                            If Arr(jz * 2) <> "" Then
                                BasicRow = FindBasicformGrudTemp(MGUID, BGUID, Arr(jz * 2), GridTemp)
                                If BasicRow = -1 Then
                                    GridTemp.AddItem("", True)
                                    BasicRow = GridTemp.Rows - 1
                                    ' A new row starts with the pair's amount, while an existing
                                    ' row adds it to its DoubleValue. Columns 1 to 4 are rewritten
                                    ' with the same values either way.
                                    GridTemp.Cell(BasicRow, 5).Text = Val(Arr(jz * 2 + 1))
                                Else
                                    GridTemp.Cell(BasicRow, 5).Text = GridTemp.Cell(BasicRow, 5).DoubleValue + Val(Arr(jz * 2 + 1))
                                End If
                                GridTemp.Cell(BasicRow, 1).Text = MGUID
                                GridTemp.Cell(BasicRow, 2).Text = BGUID
                                BASIC = GetTenderBasicInfo(Arr(jz * 2), 0)
                                GridTemp.Cell(BasicRow, 3).Text = BASIC.Split("|")(0)
                                GridTemp.Cell(BasicRow, 4).Text = Arr(jz * 2)
                            End If
                        Next
                    End If
                Next
            End With
            '输出到数据库td_budgetbasiclist_bid
            With GridTemp
                For i = 1 To .Rows - 1
                    SQL = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                    ' The amount is inserted quoted. The section ID may come from a row signed 4
                    ' or 5, because MGUID is not cleared for those sections here as it is in
                    ' OutBudgetCalc_Bid.
                    SQL = SQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Text & "','" & .Cell(i, 2).Text & "','" & .Cell(i, 3).Text & "','" & .Cell(i, 5).DoubleValue & "')"
                    Dim a As Object
                    CNN.Execute(SQL, a)
                Next
            End With
        End With
        OutBudgetBasicList_Bid = True
    End Function
    ''' <summary>
    ''' Writes td_BudgetCalc_Bid rows for an item that borrows another item's prices. ANode is the
    ''' referenced item, and each direct child with a name in column 6 is written under the
    ''' referencing item's IDs. The child's amount is scaled by ABillAmount over the referenced
    ''' item's own amount. Example: bill amount 50, referenced amount 100 and child amount 4 at
    ''' price 10 give a scaled amount of 2 and a total of 2 × 10, each passed through Formatprice.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        '新增一个节点，汇总
        Dim index As Integer
        Dim ocurr As Double
        Dim TempNode As Node
        Dim sql As String
        With FXMQD.GridM
            ocurr = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            Dim i As Integer
            For i = 1 To ANode.Nodes.Count()
                TempNode = ANode.Nodes(i)
                If Not TempNode Is Nothing Then
                    ' A child's grid row is its AbsIndex - 1, matching the row+1 lookup used with
                    ' m_Root.FindNode.
                    index = TempNode.AbsIndex - 1
                    If .Cell(index, 6).Text <> "" Then
                        ' The child's column-1 Tag becomes buca_QuotaID. It is created here when
                        ' empty, so the same ID is reused if this child is referenced again during
                        ' the run.
                        If .Cell(index, 1).Tag = "" Then
                            .Cell(index, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                        End If
                        sql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sql = sql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(index, 1).Tag & "'"
                        sql = sql & ",'" & .Cell(index, 43).Tag & "','" & SqlText(.Cell(index, 5).Text) & "', '" & SqlText(.Cell(index, 6).Text) & "', '" & SqlText(.Cell(index, 10).Text) & "','" & Formatprice(.Cell(index, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ' The total multiplies the already formatted amount by column 15 and
                        ' formats the result again, so it agrees with the amount as written.
                        sql = sql & "," & .Cell(index, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(index, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(index, 15).DoubleValue) & ",'" & SqlText(.Cell(index, 20).Text) & "')"
                        Dim a As Object
                        CNN.Execute(sql, a)
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes the quota lines behind each item into td_BudgetCalc_Bid, walking FXMQD.GridM from row
    ''' 2. MGUID holds the last section ID for signs 1, 2 and 11 and is cleared on signs 4 and 5, so
    ''' nothing under those sections is written. BGUID holds the last item row's ID, and quota rows
    ''' that follow an item are attached to it.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim MGUID, BGUID As String
        MGUID = "" : BGUID = ""
        Dim SQL As String
        Dim TempNode, TempNode2 As Node  '预算节点和清单节点

        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' TempNode2 is this row's tree node, found with row+1; its child count and its
                ' parent's grid row drive the branches below.
                TempNode2 = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    MGUID = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    MGUID = ""
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    BGUID = .Cell(i, 1).Tag ' GUID
                    ' Items marked "引用单价" are expanded from the node GetBillyyPostion returns for
                    ' column 15's Tag. A Nothing result writes no rows for that item.
                    If .Cell(i, 23).Text = "引用单价" And MGUID <> "" Then
                        TempNode = GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not TempNode Is Nothing Then OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, MGUID, BGUID, TempNode)
                    ElseIf TempNode2.Nodes.Count() = 0 And .Cell(i, 23).Text <> "暂定价项目" And MGUID <> "" Then
                        ' An item with no child nodes that is not "暂定价项目" is written as its own
                        ' single quota line. Its quota ID is column 29's Tag, created when empty,
                        ' because column 1's Tag already serves as the item ID.
                        If .Cell(i, 29).Tag = "" Then
                            .Cell(i, 29).Tag = System.Guid.NewGuid.ToString().ToUpper
                        End If
                        SQL = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        SQL = SQL & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 29).Tag & "'"
                        SQL = SQL & ",'" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        SQL = SQL & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"

                        Dim a As Object
                        CNN.Execute(SQL, a)
                    End If
                ' Any other row is written as a quota under BGUID when its parent row passes the
                ' item test and it has an amount in column 12. Its own column-1 Tag, created when
                ' empty, becomes the quota ID.
                ElseIf .Cell(TempNode2.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(TempNode2.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(TempNode2.Parent.AbsIndex - 1, 23).Text) And .Cell(i, 12).Text <> "" AndAlso MGUID <> "" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    SQL = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                    SQL = SQL & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                    SQL = SQL & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"

                    Dim a As Object
                    CNN.Execute(SQL, a)
                End If
            Next

        End With
        OutBudgetCalc_Bid = True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column 3 texts by climbing from Anode through its parents while
    ''' the level in column 5's Tag exceeds 1, prepending each step. Example: a level-3 row "2"
    ''' under a level-2 row "1" under a level-1 row gives "1-2", and the level-1 row is not
    ''' included. A node at level 1 gives an empty string.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim TempNode As Node
        TempNode = Anode
        GetIdx = ""
        With FXMQD.GridM
            Do While Not TempNode Is Nothing And Val(.Cell(TempNode.AbsIndex - 1, 5).Tag) > 1
                If GetIdx = "" Then
                    GetIdx = .Cell(TempNode.AbsIndex - 1, 3).Text    '生成一个字符串
                Else
                    GetIdx = .Cell(TempNode.AbsIndex - 1, 3).Text & "-" & GetIdx
                End If
                TempNode = TempNode.Parent
            Loop

        End With
    End Function
    ''' <summary>
    ''' Shows one message box for each direct child of ANode, with the child's grid row, its column
    ''' 6 text and its parent's column 6 text; it writes nothing to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim TempNode As Node
        Dim tempindex As Integer
        With ANode
            For InParid As Integer = 1 To .Nodes.Count()
                TempNode = .Nodes(InParid)
                If Not TempNode Is Nothing Then
                    tempindex = TempNode.AbsIndex - 1
                    MsgBox(tempindex & "|" & FXMQD.GridM.Cell(tempindex, 6).Text & "|" & FXMQD.GridM.Cell(TempNode.Parent.AbsIndex - 1, 6).Text)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes the unit price breakdown td_PriceAnalysis_Bid for each quota row, that is each row
    ''' where DEMC of column 23 is true, inside a section signed 1, 2 or 11. Each quota gets one row
    ''' per resource listed in column 41, followed by nine fixed summary rows built from the comma
    ''' fields of columns 25 and 27. All rows are numbered through GetTreedxIndex with j, which
    ''' restarts at 1 for each quota.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim MGUID, BGUID As String
        Dim cb As Double
        MGUID = "" : BGUID = ""
        Dim SQL As String
        Dim strjzcl As String
        Dim Pricearr() As String
        Dim Dpricestring As String
        Dim JDXS As Double
        Dim TempNode2 As Node  '清单节点
        Dim bsarr As String
        Dim SQL1 As String
        Dim dtprice As Double
        Dim fbarr() As String
        Dim a As Object

        JDXS = GetPValuebyCode("JDXS")

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                Pricearr = Split(.Cell(i, 26).Text, ",")
                TempNode2 = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    MGUID = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    MGUID = ""
                ElseIf DEMC(.Cell(i, 23).Text) And MGUID <> "" Then
                    j = 1
                    ' Both the budget node ID and the quota ID written below are this row's own
                    ' column-1 Tag.
                    BGUID = .Cell(i, 1).Tag
                    strjzcl = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then Dpricestring = 1 Else Dpricestring = .Cell(i, 12).DoubleValue
                    ' Column 25 supplies the percentage texts at positions 0 to 3, and column 27
                    ' the amounts for the summary rows. Column 25 therefore needs at least 4
                    ' fields and column 27 at least 33.
                    Pricearr = Split(.Cell(i, 25).Text, ",")
                    If strjzcl <> "" Then
                        Dim Jzcl As String, jz As Integer
                        ' Column 41 holds code, quantity, factor triples. A triple is used only
                        ' when its code is non-empty and its quantity is non-zero.
                        For jz = 0 To strjzcl.Split(",").Length / 3 - 1
                            If strjzcl.Split(",").GetValue(jz * 3) <> "" And Val(strjzcl.Split(",").GetValue(jz * 3 + 1)) <> 0 Then
                                Jzcl = strjzcl.Split(",").GetValue(jz * 3)
                                bsarr = GetTenderBasicInfo(Jzcl, 1)
                                ' cb is the price in field 4 of GetTenderBasicInfo times quantity
                                ' times factor. For codes whose DM.gljfl value is one of the eight
                                ' listed, cb is divided by 100 and the row shows the factor as
                                ' price and the quantity as amount. Otherwise it shows the
                                ' looked-up price and quantity × factor. Example: quantity 2,
                                ' factor 1.5 and price 40 give cb 120; in the listed group this
                                ' becomes 1.2 with price 1.5 and amount 2, otherwise 120 with
                                ' price 40 and amount 3.
                                cb = Val(bsarr.Split("|")(4)) * Val(strjzcl.Split(",").GetValue(jz * 3 + 1)) * Val(strjzcl.Split(",").GetValue(jz * 3 + 2))
                                Dim mid As Integer
                                mid = DM.gljfl(strjzcl.Split(",").GetValue(jz * 3))
                                If mid = 11 OrElse mid = 21 OrElse mid = 22 OrElse mid = 23 OrElse mid = 31 OrElse mid = 32 OrElse mid = 33 OrElse mid = 35 Then
                                    cb = cb / 100
                                    dtprice = Val(strjzcl.Split(",").GetValue(jz * 3 + 2))    'bszj
                                    Dpricestring = Val(strjzcl.Split(",").GetValue(jz * 3 + 1)) ' bssl
                                Else
                                    dtprice = bsarr.Split("|")(4)    'bszj
                                    Dpricestring = Val(strjzcl.Split(",").GetValue(jz * 3 + 1)) * Val(strjzcl.Split(",").GetValue(jz * 3 + 2)) ' bssl * bszz
                                End If
                                SQL1 = CStr(cb)
                                SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                                ' The resource row's BasicListFXID is field 0 of
                                ' GetTenderBasicInfo and its name and unit are fields 2 and 3; its
                                ' cost type comes from GetBasictypeByCode of the code.
                                SQL = SQL & ",'" & bsarr.Split("|")(0) & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(bsarr.Split("|")(2)) & "','" & SqlText(bsarr.Split("|")(3)) & "','" & Dpricestring & "'"
                                SQL = SQL & ",'" & dtprice & "'," & SQL1 & ""
                                SQL = SQL & ",2," & GetBasictypeByCode(CStr(strjzcl.Split(",").GetValue(jz * 3))) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"   '类型 供应商这里没有
                                CNN.Execute(SQL, a)
                                j = j + 1
                            End If
                        Next
                    End If
                    fbarr = Split(.Cell(i, 27).Text, ",")

                    ' Each summary row gets a fresh GUID as BasicListFXID, and all share pran_Type
                    ' 2; pran_CostType tells which figure the row holds.
                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' The subtotal row takes its total from field 3 of column 27 and has no
                    ' percentage or base.
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    SQL = SQL & ",''," & Val(fbarr(3))
                    SQL = SQL & ",2,4 ,'')"   '类型 供应商这里没有
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Rate rows show a percentage from column 25 as pran_MacAmount, a base as
                    ' pran_MacPrice and a result as pran_MacTotal. From column 27, 措施费 uses fields
                    ' 3 and 5, 间接费 fields 6 and 7, 利润 fields 8 and 9, and 税金 fields 11 and 12.
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(Pricearr(0)) & "%'"
                    SQL = SQL & ",'" & Val(fbarr(3)) & "'," & Val(fbarr(5))
                    SQL = SQL & ",2,5 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(Pricearr(1)) & "%'"
                    SQL = SQL & ",'" & Val(fbarr(6)) & "'," & Val(fbarr(7))
                    SQL = SQL & ",2,7 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(Pricearr(2)) & "%'"
                    SQL = SQL & ",'" & Val(fbarr(8)) & "'," & Val(fbarr(9))
                    SQL = SQL & ",2,8 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"
                    ' Field 29 here, and field 10 for 材料补差 below, go into the SQL as raw text
                    ' rather than through Val, so they must already be numeric literals.
                    SQL = SQL & ",''," & fbarr(29)
                    SQL = SQL & ",2,12 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"
                    SQL = SQL & ",''," & fbarr(10)
                    SQL = SQL & ",2,9 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(Pricearr(3)) & "%'"
                    SQL = SQL & ",'" & Val(fbarr(11)) & "'," & Val(fbarr(12))
                    SQL = SQL & ",2,10 ,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    ' 合计 takes field 19 and 单价 takes field 32. Cost types 999 and 13 set them
                    ' apart from the rate rows.
                    SQL = SQL & ",''," & Val(fbarr(19))
                    SQL = SQL & ",2,999,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1

                    SQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    SQL = SQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    SQL = SQL & "('" & ZT_PGuid & "','" & MGUID & "','" & BGUID & "','" & .Cell(i, 1).Tag & "'"
                    SQL = SQL & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", j) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    SQL = SQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"
                    SQL = SQL & ",''," & Val(fbarr(32))
                    SQL = SQL & ",2,13,'')"
                    CNN.Execute(SQL, a)
                    j = j + 1
                End If
            Next
        End With
        OutPriceAnalysis_Bid = True
    End Function
    ''' <summary>
    ''' Finds the first FCLK.GRID1 row whose column 1 code equals Acode and returns column 5, the
    ''' "材料分类" column and column 6, joined by '|'. A miss returns "|", which splits into two empty
    ''' fields, so callers get Val 0 for the price and an empty category.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    GetBasicPrice = .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                    Exit Function
                End If
            Next
        End With
        GetBasicPrice = "|"
    End Function
    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per concrete mix in FHNTK.BG_HNT with a non-zero
    ''' column 15 and a non-empty column 12. Column 12 lists code, quantity, factor triples. Each
    ''' code's category from GetBasicPrice picks one of six four-slot groups in ConcreteAnalysis:
    ''' amount, price, total, and the material's column 6 value.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i As Integer
        Dim ln As Integer
        Dim j As Integer
        Dim bserve As String
        Dim ConcreteAnalysis(24) As String
        Dim bBasicArr(), ConcreteArr() As String
        Dim sql As String

        With FHNTK.BG_HNT
            j = 1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then

                    ' All 24 slots are reset to "0" for each mix, so a missing category is written
                    ' as 0 and the unquoted slots never leave an empty value in the SQL.
                    For ln = 0 To 23
                        ConcreteAnalysis(ln) = "0"
                    Next

                    bBasicArr = Split(.Cell(i, 12).Text, ",")
                    For ln = 0 To bBasicArr.Length / 3 - 1
                        If bBasicArr(ln * 3) <> "" Then
                            bserve = GetBasicPrice(bBasicArr(ln * 3))
                            ConcreteArr = Split(bserve, "|")

                            Select Case ConcreteArr(1)
                                Case "水泥"
                                    ' The amount is quantity × factor passed through FormatAmount,
                                    ' and the total is price × that amount passed through
                                    ' Formatprice. Example: quantity 0.3, factor 1.05 and price
                                    ' 400 give 0.315 before formatting, then 400 times the
                                    ' formatted amount. A second code of the same category
                                    ' overwrites the first, and categories outside the six cases
                                    ' are ignored.
                                    ConcreteAnalysis(0) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(1) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(2) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(0)))
                                    ConcreteAnalysis(3) = Val(ConcreteArr(2))

                                Case "砂"
                                    ConcreteAnalysis(4) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(5) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(6) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(4)))
                                    ConcreteAnalysis(7) = Val(ConcreteArr(2))

                                ' Three category strings share one group, slots 8 to 11.
                                Case "碎石", "卵石", "石子"
                                    ConcreteAnalysis(8) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(9) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(10) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(8)))
                                    ConcreteAnalysis(11) = Val(ConcreteArr(2))

                                Case "水"
                                    ConcreteAnalysis(12) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(13) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(14) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(12)))
                                    ConcreteAnalysis(15) = Val(ConcreteArr(2))

                                Case "粉煤灰"
                                    ConcreteAnalysis(16) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(17) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(18) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(16)))
                                    ConcreteAnalysis(19) = Val(ConcreteArr(2))

                                Case "外加剂"
                                    ConcreteAnalysis(20) = FormatAmount(bBasicArr(ln * 3 + 1) * Val(bBasicArr(ln * 3 + 2)))
                                    ConcreteAnalysis(21) = Val(ConcreteArr(0))
                                    ConcreteAnalysis(22) = Formatprice(Val(ConcreteArr(0)) * Val(ConcreteAnalysis(20)))
                                    ConcreteAnalysis(23) = Val(ConcreteArr(2))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    sql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    sql = sql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    sql = sql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    sql = sql & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' coan_ConcreteID is the column-1 Tag OutBasicListFX_Bid wrote for this mix,
                    ' and coan_Idx counts only exported mixes, starting at 1. Column 9 is
                    ' concatenated unquoted as coan_Price, so it must hold a number.
                    sql = sql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & j & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    sql = sql & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    sql = sql & ",'" & ConcreteAnalysis(0) & "'," & ConcreteAnalysis(1) & "," & ConcreteAnalysis(2) & "," & ConcreteAnalysis(3)
                    sql = sql & ",'" & ConcreteAnalysis(4) & "'," & ConcreteAnalysis(5) & "," & ConcreteAnalysis(6) & "," & ConcreteAnalysis(7)
                    sql = sql & ",'" & ConcreteAnalysis(8) & "'," & ConcreteAnalysis(9) & "," & ConcreteAnalysis(10) & "," & ConcreteAnalysis(11)
                    sql = sql & ",'" & ConcreteAnalysis(12) & "'," & ConcreteAnalysis(13) & "," & ConcreteAnalysis(14) & "," & ConcreteAnalysis(15)
                    sql = sql & ",'" & ConcreteAnalysis(16) & "'," & ConcreteAnalysis(17) & "," & ConcreteAnalysis(18) & "," & ConcreteAnalysis(19)
                    sql = sql & ",'" & ConcreteAnalysis(20) & "'," & ConcreteAnalysis(21) & "," & ConcreteAnalysis(22) & "," & ConcreteAnalysis(23)
                    sql = sql & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    Dim a As Object
                    CNN.Execute(sql, a)
                    j = j + 1
                End If
            Next
        End With
        OutConcreteAnalysis_Bid = True
    End Function
    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per machine in FJXK.GRID1 with a non-zero column 15
    ''' and a non-empty column 12. Column 12 lists code, quantity pairs. Eight fixed material codes
    ''' each fill a three-slot group: the quantity, the price from GetBasicPrice, and price ×
    ''' quantity left unrounded. Any other code is ignored.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i As Integer
        Dim ln As Integer
        Dim j As Integer
        Dim bserve As String
        Dim MachineryAnalysis(24) As String
        Dim bBasicArr(), MachineryArr() As String
        Dim sql As String
        With FJXK.GRID1 '机械台班
            j = 1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For ln = 0 To 23
                        MachineryAnalysis(ln) = "0"
                    Next
                    bBasicArr = Split(.Cell(i, 12).Text, ",")
                    For ln = 0 To bBasicArr.Length / 2 - 1
                        If bBasicArr(ln * 2) <> "" Then
                            bserve = GetBasicPrice(bBasicArr(ln * 2))
                            MachineryArr = Split(bserve, "|")

                            ' Slot groups follow the column list in order: 0–2 the RG columns, 3–5
                            ' QY, 6–8 CY, 9–11 Dian, 12–14 Feng, 15–17 Shui, 18–20 MC and 21–23
                            ' Mei. C0106 lands in 18–20 and C0105 in 21–23. Example: quantity 2 at
                            ' price 3.5 fills a group with 2, 3.5 and 7.
                            Select Case bBasicArr(ln * 2)
                                Case "C0002"
                                    MachineryAnalysis(0) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(1) = Val(MachineryArr(0))
                                    MachineryAnalysis(2) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0100"
                                    MachineryAnalysis(3) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(4) = Val(MachineryArr(0))
                                    MachineryAnalysis(5) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0101"
                                    MachineryAnalysis(6) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(7) = Val(MachineryArr(0))
                                    MachineryAnalysis(8) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0102"
                                    MachineryAnalysis(9) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(10) = Val(MachineryArr(0))
                                    MachineryAnalysis(11) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0103"
                                    MachineryAnalysis(12) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(13) = Val(MachineryArr(0))
                                    MachineryAnalysis(14) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0104"
                                    MachineryAnalysis(15) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(16) = Val(MachineryArr(0))
                                    MachineryAnalysis(17) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0106"
                                    MachineryAnalysis(18) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(19) = Val(MachineryArr(0))
                                    MachineryAnalysis(20) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                                Case "C0105"
                                    MachineryAnalysis(21) = Val(bBasicArr(ln * 2 + 1))
                                    MachineryAnalysis(22) = Val(MachineryArr(0))
                                    MachineryAnalysis(23) = Val(MachineryArr(0)) * Val(bBasicArr(ln * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    sql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    sql = sql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    sql = sql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    sql = sql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' maan_MachineryID reuses the Tag from OutBasicListFX_Bid. Column 5 is
                    ' concatenated unquoted as maan_Price, columns 9 and 10 become maan_FirPrice
                    ' and maan_SecPrice, and column 6 becomes maan_JXJC.
                    sql = sql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & j & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    sql = sql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    sql = sql & ",'" & MachineryAnalysis(0) & "'," & MachineryAnalysis(1) & "," & MachineryAnalysis(2)
                    sql = sql & ",'" & MachineryAnalysis(3) & "'," & MachineryAnalysis(4) & "," & MachineryAnalysis(5)
                    sql = sql & ",'" & MachineryAnalysis(6) & "'," & MachineryAnalysis(7) & "," & MachineryAnalysis(8)
                    sql = sql & ",'" & MachineryAnalysis(9) & "'," & MachineryAnalysis(10) & "," & MachineryAnalysis(11)
                    sql = sql & ",'" & MachineryAnalysis(12) & "'," & MachineryAnalysis(13) & "," & MachineryAnalysis(14)
                    sql = sql & ",'" & MachineryAnalysis(15) & "'," & MachineryAnalysis(16) & "," & MachineryAnalysis(17)
                    sql = sql & ",'" & MachineryAnalysis(18) & "'," & MachineryAnalysis(19) & "," & MachineryAnalysis(20)
                    sql = sql & ",'" & MachineryAnalysis(21) & "'," & MachineryAnalysis(22) & "," & MachineryAnalysis(23)
                    sql = sql & "," & .Cell(i, 6).DoubleValue & ")"
                    Dim a As Object
                    CNN.Execute(sql, a)
                    j = j + 1
                End If
            Next
        End With
        OutMachineryAnalysis_Bid = True
    End Function
    ''' <summary>
    ''' Doubles each single quote so the text stays inside the single-quoted SQL literal it is
    ''' concatenated into; for example a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal AText As String) As String
        Return Replace(AText, "'", "''")
    End Function
End Class

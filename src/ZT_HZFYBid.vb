''' <summary>
''' Writes the current estimate into a bid database. Button_Click copies a template file to a
''' temporary path, opens CNN and runs a fixed chain of Out* routines. Each routine turns grid rows
''' of FXMQD.GridM, FCLK.GRID1, FJXK.GRID1 or FHNTK.BG_HNT into INSERT statements keyed by ZT_PGuid.
''' The temporary file is then copied to the chosen name. Rows are linked by GUIDs kept in cell
''' Tags; a routine that finds an empty Tag stores a new GUID there, so later routines and later
''' exports reuse it. OutManageNode therefore runs before the bill, cost and analysis exports that
''' read the section GUIDs it assigns.
''' </summary>
Public Class ZT_HZFYBid
    ''' <summary>
    ''' Set to True at the start of each export and cleared only by OutBidInfo when the submission
    ''' date is empty. Button_Click reads it after the final copy to pick the success or failure
    ''' message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter '定义一个OLE DB数据适配器。
    Dim myDataSet As DataSet '定义一个数据集。
    Dim intTopRow As Integer '第一行行号
    Dim intCurrentCol As Integer '当前列号
    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so it's
    ''' becomes it''s. Grid text cells pass through it before being concatenated into the INSERT and
    ''' UPDATE strings below.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function
    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 and returns the first row whose column 21 Tag equals the given
    ''' sign, or -1 when no row has it. Button_Click passes 1, 2 and 11 for the permanent-work
    ''' sections, 4 for temporary works and 5 for other items, matching the status texts it shows.
    ''' When two rows share a sign, only the first one is found and exported.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    GetPositionBySign = i
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function
    ''' <summary>
    ''' Runs one complete export in a fixed order. connectdatebase is called only after the template
    ''' has been copied to ZT_TempPath. Project and manage-node rows are written before the section
    ''' exports that reference their GUIDs, and UpdateBidFile runs last. A blank file name returns
    ''' before any file or database is touched.
    ''' </summary>
    Public Sub Button_Click()
        Dim ASaveFilename, ASavePath, ASaveDir As String
        Dim iFactor As Long
        Dim findex As Integer
        ASaveFilename = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(ASaveFilename) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' ZT_PGuid is created only when it is empty, so repeated exports in one session reuse the
        ' same project ID; every row written below carries it.
        If ZT_PGuid = "" Then ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        ' The old target file is deleted before exporting, so after a run that throws, no file
        ' remains at that path. It is recreated only by the copy after the Try block.
        If My.Computer.FileSystem.FileExists(ASaveFilename) = True Then
            My.Computer.FileSystem.DeleteFile(ASaveFilename)
        End If
        mysuccess = True
        initPath() '文件有关的操作，先一定要执行
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into the temporary copy of the template; the chosen file is written only
        ' once every export step has returned.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase() '连接数据库
        ' On any exception the connection is closed and the temporary database deleted before the
        ' error is rethrown. The caller sees the original exception, and no output file is
        ' produced.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()
        OutVerInfo()
        ' These three calculations run after the project and version rows and before
        ' OutManageNode; the grid-driven exports below read the cells as they stand once these
        ' calls return.
        CLCXJS.Jsdjhejzj()
        CompelseBasic() '计算措施和其他的基础类型，一定要放到计算所有的基础类型之后，调用
        CLSJCL.qddjfxb()
        ' Must precede the OutBudgetNode calls. It gives each section row of sign 1, 2 or 11 a
        ' GUID in its column 1 Tag, which OutBudgetNode then writes as the ManageNodeID of every
        ' bill row in that section.
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is looked up by its sign and skipped when absent. Signs 1, 2 and 11 share
        ' OutBudgetNode, 4 goes to OutMeasuresNode and 5 to OutOtherNode, each writing to its own
        ' table.
        findex = GetPositionBySign(1)
        If findex <> -1 Then OutBudgetNode(findex)
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        findex = GetPositionBySign(2)
        If findex <> -1 Then OutBudgetNode(findex)
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        findex = GetPositionBySign(11)
        If findex <> -1 Then OutBudgetNode(findex)
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        findex = GetPositionBySign(4)
        If findex <> -1 Then OutMeasuresNode(findex)
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        findex = GetPositionBySign(5)
        If findex <> -1 Then OutOtherNode(findex)
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' The result is ignored. An empty date only clears mysuccess, so the remaining steps still
        ' run and the file is still copied.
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
        ' UpdateBidFile updates rows already present in the template's BidFile table rather than
        ' inserting new ones.
        UpdateBidFile() '导入工程名称和单位工程标志
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Throw
        End Try
        ' The connection is closed before the temporary database is copied to the chosen file
        ' name.
        Closeconnectdatebase()
        FileCopy(ZT_TempPath, ASaveFilename)
        Tenderfrm.ProgressBar1.Value = 100
        ' When OutBidInfo cleared mysuccess, the output file has already been copied. The
        ' temporary file is kept, and the form stays open showing the failure text.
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
    ''' Inserts the single td_Project row: the project GUID, the name returned by
    ''' GetPValuebyCode("GCMC") with quotes escaped, and the fixed type 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim Asql As String
        Asql = "INSERT INTO  td_Project " & _
        " (proj_ProjectID,proj_Name,proj_Type)" & _
        " values (" & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(Asql)
        Return True
    End Function
    ''''************保存工程版本信息表
    Public Function OutVerInfo() As Boolean
        Dim Asql As String
        Asql = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct)" & _
        " values (" & "'" & ZT_PGuid & "'," _
        & ZT_AreaID & "," _
        & 3 & "," _
        & 1 & _
        ")"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Fills four strings through GetValueList, which receives them by reference, and rewrites
    ''' td_BidInfo with them and NetDog.dogCode. The statement has no WHERE clause, so every row of
    ''' the table receives the same values.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim Asql As String
        Dim Adate As String = "" '提交日期
        Dim Atender As String = "" '单位名称
        Dim AWritePerson As String = "" ' 联系人
        Dim APerson As String = "" '编制人员
        Call GetValueList(Adate, Atender, AWritePerson, APerson)
        '----更新 td_BidInfo
        Asql = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(Atender) & "'"
        Asql = Asql & ",biin_Corporate='" & SqlText(AWritePerson) & "',biin_Writer='" & SqlText(APerson) & "'"
        Asql = Asql & ",biin_WriteDate='" & SqlText(Adate) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString() & "'"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Stores EncryptStr of the project name in FileSource. With no WHERE clause, each BidFile row
    ''' in the template copy is updated.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim Asql, AGCMC As String
        AGCMC = GetPValuebyCode("GCMC")
        Asql = "update BidFile set FileSource='" & EncryptStr(AGCMC) & "'"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Writes the manage-node tree in three parts: a whole-project root with the nil GUID, one
    ''' unit-project node under it whose ID is row 1's column 1 Tag, and one child per section row
    ''' of sign 1, 2 or 11. Each total is column 17 plus column 18 of its row, so 800 and 200 give
    ''' 1000.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim Asql, Aidxcode As String
        Dim Aguid, OldAguid As String
        Dim AMSign As Integer
        ' Row 1 is taken as the unit-project row. Its Tag is both the unit node's ID and the
        ' parent of every section node written below.
        OldAguid = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the connection if it is closed, so this routine also works when called without
        ' Button_Click having connected first.
        If CNN.State = ConnectionState.Closed Then
            connectdatebase()
        End If
        Asql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        Asql = Asql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        Asql = Asql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(Asql)
        '''单位工程
        Asql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        Asql = Asql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        Asql = Asql & "('" & ZT_PGuid & "','" & OldAguid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0" & "," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(Asql)
        AMSign = 1
        With FXMQD.GridM
            ' Starts at row 2 because row 1 is the unit project written above. AMSign counts only
            ' the sections actually written, so the first section found gets code 1 and the index
            ' built from "001001" with 1, and the next gets 2, whatever rows lie between them.
            For i = 1 + 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' The GUID is written back to the cell Tag, so OutBudgetNode, OutCostSum and
                    ' the calculation exports use the same ManageNodeID for this section.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    Aguid = .Cell(i, 1).Tag
                    Asql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    Asql = Asql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Aguid & "','" & OldAguid & "','" & GetTreedxIndex("001001", AMSign) & "'," & AMSign
                    ' mano_SpecType receives the row's column 21 Tag unquoted, so it holds the
                    ' number 1, 2 or 11.
                    Asql = Asql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(Asql)
                    AMSign = AMSign + 1
                End If
            Next
        End With
        Return True
    End Function
    '工程量清单
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim Asql, Aidxcode As String
        Dim Aguid, OldAguid, Amguid As String '上级的guid
        Dim AMSign As Double
        Dim i, l, llevel As Integer
        Dim ACount, ANowJaeAcount As Double
        Dim ASign, AMGJASign, ANextSign As Integer
        Dim Areaid As Integer
        Dim IASign(20) As String
        Dim IPaixu(20) As String
        Dim ILevel(20) As Integer

        ASign = 1
        ' Sibling counters for depths 0 to 19 start at 1; index 20 is left at its default 0.
        For i = 0 To 19
            ILevel(i) = 1
        Next
        With FXMQD.GridM
            Amguid = FXMQD.GridM.Cell(1, 1).Tag
            ' The section's own column 1 Tag, set by OutManageNode, becomes the ManageNodeID of
            ' every row this call writes.
            OldAguid = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                Areaid = 1
            Else
                Areaid = 0
            End If
            Asql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            Asql = Asql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            Asql = Asql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section itself is the root of its bill tree, with the nil GUID as node ID, an
            ' empty parent, index "001", amount '1' and type 0, as every region's export writes it.
            Asql = Asql & "('" & ZT_PGuid & "','" & OldAguid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            Asql = Asql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'" & ",0,0,0"
            Asql = Asql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            Asql = Asql & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) _
            & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "'"
            Asql = Asql & ",'" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(Asql)
            ' The section row's depth seeds the arrays. Its direct children, one level deeper,
            ' find the nil GUID as parent and "001" as the prefix for their index codes.
            AMGJASign = Int(.Cell(AIndex, 5).Tag) 'Amguid
            IASign(AMGJASign) = "00000000-0000-0000-0000-000000000000"
            IPaixu(AMGJASign) = "001"
            ' m_Root.FindNode takes the grid row plus 1. The loop treats the ChildrenCount rows
            ' directly below the section as its subtree, in grid order.
            For l = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                llevel = -1
                ANextSign = Int(.Cell(AIndex + l, 5).Tag)
                ' When the walk climbs back to a shallower depth, the counters of every deeper
                ' level are reset, so a new branch numbers its children from 1 again. For example,
                ' after rows at depths 2, 3 and 3, a row at depth 2 resets depth 3 and higher,
                ' while its own number continues from ILevel(2).
                If AMGJASign > ANextSign Then
                    For i = ANextSign + 1 To 19
                        ILevel(i) = 1
                    Next
                End If
                If Trim(.Cell(AIndex + l, 48).Text) = "1" Then
                    Areaid = 1
                Else
                    Areaid = 0
                End If
                AMGJASign = Int(.Cell(AIndex + l, 5).Tag) 'Amguid
                ASign = ILevel(AMGJASign)

                ' A new GUID is stored in the row's Tag when it has none, so the row keeps the
                ' same BudgetNodeID in the calculation and analysis tables and on later exports.
                If .Cell(AIndex + l, 1).Tag = "" Then
                    .Cell(AIndex + l, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                ' IASign and IPaixu are updated even for rows that end up not written. ILevel
                ' advances only for written rows, so a skipped row does not use up a sibling
                ' number.
                IASign(AMGJASign) = .Cell(AIndex + l, 1).Tag
                IPaixu(AMGJASign) = GetTreedxIndex(IPaixu(AMGJASign - 1), ASign)
                ' Row type is 1 when code (column 3) and name (column 6) are set but quantity
                ' column 12 is empty. It is 2 when column 12 is also set and DEMC of column 23 is
                ' False. Any other row keeps -1 and is not written.
                If (.Cell(AIndex + l, 3).Text <> "") And (.Cell(AIndex + l, 6).Text <> "") And (.Cell(AIndex + l, 12).Text = "") Then
                    llevel = 1
                ElseIf (.Cell(AIndex + l, 3).Text <> "") And (.Cell(AIndex + l, 6).Text <> "") And (.Cell(AIndex + l, 12).Text <> "") And DEMC(.Cell(AIndex + l, 23).Text) = False Then
                    '定额分部节
                    llevel = 2
                End If
                If llevel = -1 Then
                Else

                    ACount = 0
                    ANowJaeAcount = 0
                    ILevel(AMGJASign) = ASign + 1
                    ' A zero or empty quantity is written as 1, so buno_Amount is never 0; the
                    ' value is concatenated inside quotes.
                    If .Cell(AIndex + l, 12).DoubleValue = 0 Then
                        AMSign = 1
                    Else
                        AMSign = .Cell(AIndex + l, 12).DoubleValue
                    End If

                    If .Cell(AIndex + l, 23).Text = "暂定价项目" Then
                        Areaid = 1
                    Else
                        Areaid = 0
                    End If


                    ' Column 17 Tag is a comma list. Its first element goes to buno_BidPriceHyder
                    ' when the list has at least two elements, and its third to buno_EquPriceHyder
                    ' when it has at least four. For "12.5,a,3.4,b" both are set, to 12.5 and 3.4;
                    ' for "12.5,a,3.4" only the first is.
                    If .Cell(AIndex + l, 17).Tag.Split(",").Length > 1 Then
                        ACount = Val(.Cell(AIndex + l, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(AIndex + l, 17).Tag.Split(",").Length > 3 Then
                        ANowJaeAcount = Val(.Cell(AIndex + l, 17).Tag.Split(",").GetValue(2))
                    End If
                    Asql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    Asql = Asql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    Asql = Asql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' ParentID is IASign(depth - 1): the GUID of the most recent row one level up,
                    ' or the nil GUID for the section's direct children.
                    Asql = Asql & "('" & ZT_PGuid & "','" & OldAguid & "','" & SqlText(.Cell(AIndex + l, 1).Tag) & "','" & IASign(AMGJASign - 1) & "','" & IPaixu(AMGJASign) & "','" & SqlText(.Cell(AIndex + l, 3).Text) & "','" & SqlText(.Cell(AIndex + l, 6).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(AIndex + l, 10).Text) & "','" & AMSign & "'," & llevel & "," & ACount & "," & ANowJaeAcount


                    ' For rows marked "暂定价项目", an empty price or total cell is written as SQL null
                    ' instead of 0. VB treats an empty string as equal to Nothing here, so blank
                    ' text counts as empty. Other rows always write the cell's DoubleValue.
                    If .Cell(AIndex + l, 15).Text = Nothing And .Cell(AIndex + l, 23).Text = "暂定价项目" Then
                        Asql = Asql & ",null"
                    Else
                        Asql = Asql & "," & .Cell(AIndex + l, 15).DoubleValue
                    End If
                    If .Cell(AIndex + l, 16).Text = Nothing And .Cell(AIndex + l, 23).Text = "暂定价项目" Then
                        Asql = Asql & ",null"
                    Else
                        Asql = Asql & "," & .Cell(AIndex + l, 16).DoubleValue
                    End If
                    If .Cell(AIndex + l, 17).Text = Nothing And .Cell(AIndex + l, 23).Text = "暂定价项目" Then
                        Asql = Asql & ",null"
                    Else
                        Asql = Asql & "," & .Cell(AIndex + l, 17).DoubleValue
                    End If
                    If .Cell(AIndex + l, 18).Text = Nothing And .Cell(AIndex + l, 23).Text = "暂定价项目" Then
                        Asql = Asql & ",null"
                    Else
                        Asql = Asql & "," & .Cell(AIndex + l, 18).DoubleValue
                    End If
                    Asql = Asql & ",1,'" & SqlText(.Cell(AIndex + l, 20).Text) _
                    & "','" & SqlText(.Cell(AIndex + l, 19).Text) & "','" & SqlText(.Cell(AIndex + l, 7).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(AIndex + l, 5).Text) & "','" & SqlText(.Cell(AIndex + l, 33).Tag) & "')"
                    CNN.Execute(Asql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the temporary-works section to td_MeasuresNode_Bid with the same depth walk as
    ''' OutBudgetNode. Here every row uses the nil GUID as ManageNodeID, and only rows whose column
    ''' 20 Tag trims to "1" are written.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim Asql, Aidxcode As String
        Dim Aguid, OldAguid, Amguid As String '上级的guid
        Dim AMSign As Double
        Dim i, l, llevel As Integer
        Dim ACount, ANowJaeAcount As Double
        Dim ASign, AMGJASign, ANextSign As Integer
        Dim Areaid As Integer
        Dim IASign(20) As String
        Dim IPaixu(20) As String
        Dim ILevel(20) As Integer
        ASign = 1
        For i = 0 To 19
            ILevel(i) = 1
        Next
        With FXMQD.GridM
            OldAguid = "00000000-0000-0000-0000-000000000000"
            Asql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            Asql = Asql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            Asql = Asql & "('" & ZT_PGuid & "','" & OldAguid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ' The section row is written as the root, with nil node ID, empty parent, index "001",
            ' amount '1' and type 1. Its memo, price and total follow, then a fixed 0 for
            ' meno_BidPriceHyder.
            Asql = Asql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            Asql = Asql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) _
            & "','" & SqlText(.Cell(AIndex, 7).Text) & "'" & ",'" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(Asql)
            AMGJASign = Int(.Cell(AIndex, 5).Tag) 'Amguid
            IASign(AMGJASign) = "00000000-0000-0000-0000-000000000000"
            IPaixu(AMGJASign) = "001"
            For l = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ANextSign = Int(.Cell(AIndex + l, 5).Tag)
                If AMGJASign > ANextSign Then
                    For i = ANextSign + 1 To 19
                        ILevel(i) = 1
                    Next
                End If
                AMGJASign = Int(.Cell(AIndex + l, 5).Tag) 'Amguid
                ASign = ILevel(AMGJASign)

                If .Cell(AIndex + l, 1).Tag = "" Then
                    .Cell(AIndex + l, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                IASign(AMGJASign) = .Cell(AIndex + l, 1).Tag
                IPaixu(AMGJASign) = GetTreedxIndex(IPaixu(AMGJASign - 1), ASign)
                ' Unlike OutBudgetNode, llevel is not reset for each row. A written row that
                ' matches neither test keeps the type of the last row that did, or 0 before any.
                If (.Cell(AIndex + l, 3).Text <> "") And (.Cell(AIndex + l, 6).Text <> "") And (.Cell(AIndex + l, 12).Text = "") Then
                    llevel = 1
                ElseIf (.Cell(AIndex + l, 3).Text <> "") And (.Cell(AIndex + l, 6).Text <> "") And (.Cell(AIndex + l, 12).Text <> "") And DEMC(.Cell(AIndex + l, 23).Text) = False Then
                    '定额分部节
                    llevel = 2
                End If
                ' Only this flag decides whether the row is written. ILevel advances only here, so
                ' unwritten rows do not consume a sibling number.
                If Trim(.Cell(AIndex + l, 20).Tag) = "1" Then
                    ACount = 0
                    ILevel(AMGJASign) = ASign + 1
                    If .Cell(AIndex + l, 12).DoubleValue = 0 Then
                        AMSign = 1
                    Else
                        AMSign = .Cell(AIndex + l, 12).DoubleValue
                    End If
                    ' Only the first element of the column 17 Tag list is used, as
                    ' meno_BidPriceHyder, and only when the list has at least two elements.
                    If .Cell(AIndex + l, 17).Tag.Split(",").Length > 1 Then
                        ACount = Val(.Cell(AIndex + l, 17).Tag.Split(",").GetValue(0))
                    End If
                    Asql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    Asql = Asql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & OldAguid & "','" & SqlText(.Cell(AIndex + l, 1).Tag) & "','" & IASign(AMGJASign - 1) & "','" & IPaixu(AMGJASign) & "','" & SqlText(.Cell(AIndex + l, 3).Text) & "','" & SqlText(.Cell(AIndex + l, 6).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(AIndex + l, 10).Text) & "','" & AMSign & "'," & llevel & ",'" & SqlText(.Cell(AIndex + l, 20).Text) & "'"
                    Asql = Asql & "," & .Cell(AIndex + l, 15).DoubleValue & "," & .Cell(AIndex + l, 17).DoubleValue & "," & ACount & ",1,'" & SqlText(.Cell(AIndex + l, 19).Text) _
                    & "','" & SqlText(.Cell(AIndex + l, 7).Text) & "'" & ",'" & SqlText(.Cell(AIndex + l, 5).Text) & "')"
                    CNN.Execute(Asql)
                End If
            Next
        End With
        Return True
    End Function
    '//其他项目清单表
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim Asql, Aidxcode As String
        Dim Aguid, OldAguid, Amguid As String '上级的guid
        Dim CLGuid As Integer
        Dim AMSign As Double '排序
        Dim i, l As Integer
        Dim Anowprice As Double
        Dim ASign, AMGJASign, ANextSign As Integer
        Dim IASign(20) As String
        Dim IPaixu(20) As String
        Dim ILevel(20) As Integer
        ASign = 1
        For i = 0 To 19
            ILevel(i) = 1
        Next
        With FXMQD.GridM
            Amguid = "00000000-0000-0000-0000-000000000000"
            ' Unlike the bill and measures roots, the section row gets a GUID of its own here,
            ' because its children point to it as their parent.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            Anowprice = .Cell(AIndex, 17).DoubleValue
            Asql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Asql = Asql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            Asql = Asql & "('" & ZT_PGuid & "','" & Amguid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ' The section row is written with type 5, source 1 and pay sign 2, in the column order
            ' of this statement.
            Asql = Asql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue() & "," & .Cell(AIndex, 17).DoubleValue() & ",'" & SqlText(.Cell(AIndex, 20).Text) _
             & "',5,1,2)"
            CNN.Execute(Asql)
            ' The section's own GUID is stored at its depth, so direct children name the section
            ' row as their parent and build their index codes on "001001".
            AMGJASign = Int(.Cell(AIndex, 5).Tag) '当前编码层位置
            IASign(AMGJASign) = .Cell(AIndex, 1).Tag
            IPaixu(AMGJASign) = "001001"


            For l = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ANextSign = Int(.Cell(AIndex + l, 5).Tag)
                If AMGJASign > ANextSign Then
                    For i = ANextSign + 1 To 19
                        ILevel(i) = 1
                    Next
                End If
                AMGJASign = Int(.Cell(AIndex + l, 5).Tag) 'Amguid
                ASign = ILevel(AMGJASign)

                If .Cell(AIndex + l, 1).Tag = "" Then
                    .Cell(AIndex + l, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                IASign(AMGJASign) = .Cell(AIndex + l, 1).Tag
                IPaixu(AMGJASign) = GetTreedxIndex(IPaixu(AMGJASign - 1), ASign)
                If Trim(.Cell(AIndex + l, 20).Tag) = "1" Then
                    ILevel(AMGJASign) = ASign + 1
                    ' Amount and price depend on the quantity. With column 12 empty or zero, the
                    ' item is a lump sum: amount 1 and price equal to the total in column 17, so
                    ' 5000 gives 1 × 5000. Otherwise the amount is column 12 and the price column
                    ' 15.
                    If .Cell(AIndex + l, 12).DoubleValue = 0 Then
                        AMSign = 1
                        Anowprice = .Cell(AIndex + l, 17).DoubleValue
                    Else
                        AMSign = .Cell(AIndex + l, 12).DoubleValue
                        Anowprice = .Cell(AIndex + l, 15).DoubleValue
                    End If

                    ' Column 21 Tag is converted to Integer and written as otno_Type; a Tag that
                    ' does not convert raises an exception and aborts the export.
                    CLGuid = .Cell(AIndex + l, 21).Tag '对应的措施费cldi
                    Asql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    Asql = Asql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Amguid & "','" & SqlText(.Cell(AIndex + l, 1).Tag) & "','" & IASign(AMGJASign - 1) & "','" & IPaixu(AMGJASign) & "','" & SqlText(.Cell(AIndex + l, 3).Text) & "','" & SqlText(.Cell(AIndex + l, 6).Text) & "'"
                    ' This column list puts otno_PaySign before otno_Source, so the trailing 2 and
                    ' 1 give the same pay sign 2 and source 1 as the section row.
                    Asql = Asql & ",'" & SqlText(.Cell(AIndex + l, 10).Text) & "','" & AMSign & "'," & Anowprice & "," & .Cell(AIndex + l, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex + l, 20).Text) & "'," & CLGuid & ",2,1)"

                    CNN.Execute(Asql)
                End If
            Next
        End With
        ' Anowprice still holds the last value assigned: the section's column 17 total when no
        ' child was written, otherwise the price of the last written child. It becomes both price
        ' and total of the root row.
        Asql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        Asql = Asql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        Asql = Asql & "('" & ZT_PGuid & "','" & Amguid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
        Asql = Asql & ",'根','1'," & Anowprice & "," & Anowprice
        Asql = Asql & ",'',0,1,0)"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Exports provisional materials. Each FCLK.GRID1 row whose "暂定材料" column reads "暂定价材料" becomes
    ''' a td_BasicList_Bid row with state 2. Its ID is taken from the "招标材料GUID" column, the same
    ''' value OutBasicListFX_Bid writes as blfx_BasicListID.
    ''' </summary>
    Public Function OutBasicList() As Boolean '招标材料
        Dim Asql, Aidxcode, Guid, AGLMLX As String
        Dim AMGuid, OldAguid As String '上级的guid
        Dim bgTempGuid As String
        Dim AMSign As Integer
        Dim i, Atype, l, llevel As Integer
        Dim ACount As Integer
        With FCLK.GRID1
            AMSign = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    Atype = GetBasictypeByCode(.Cell(i, 1).Text)
                    Asql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Asql = Asql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Usage is written as a quoted string, the price comes from column 8, and
                    ' column 7 goes to bali_PriceHyder.
                    Asql = Asql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue _
                    & "'," & .Cell(i, 8).DoubleValue
                    Asql = Asql & "," & Atype & "," & AMSign & ",0," & .Cell(i, 7).DoubleValue
                    Asql = Asql & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(Asql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the single td_BidInfo row. An empty date stops the routine before any insert, shows a
    ''' message and clears mysuccess. The total is row 1 column 17 plus column 18, and the string
    ''' filled by Dog.f26 is stored as biin_bugdtdogid.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim Adate As String = "" '提交日期
        Dim Atender As String = "" '单位名称
        Dim AWritePerson As String = "" ' 联系人
        Dim APerson As String = "" '编制人员
        Dim Asql, strdogstr As String
        Call GetValueList(Adate, Atender, AWritePerson, APerson)
        If Adate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Call Dog.f26(4, strdogstr)
        Asql = "INSERT INTO  td_BidInfo" & _
        " (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid)" & _
        " values (" & "'" & ZT_PGuid & "','" & SqlText(Atender) & "','" & SqlText(AWritePerson) & "','" & SqlText(APerson) & "','" & SqlText(Adate) & "'," & _
                    FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & _
                    ",'" & strdogstr & "')"
        CNN.Execute(Asql)
        Return True
    End Function
    ''' <summary>
    ''' Writes td_CostSum_Bid: one row per section, then the unit-project and whole-project totals.
    ''' Sections of sign 1, 2 or 11 are cost type 1 under their own GUID and are summed into
    ''' CostTypectv. Sign 4 is type 2 and sign 5 is type 3, both under the nil GUID.
    ''' </summary>
    Public Function OutCostSum() As Boolean '//总价费用表
        Dim Asql, Acostsum As String
        Dim i, Atype As Integer
        Dim CostTypectv, AAmount, AEquAmount, AMatAmount, AManAmount As Double
        CostTypectv = 0
        AAmount = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    CostTypectv = CostTypectv + AAmount
                    Acostsum = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Acostsum = Acostsum & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & AAmount & ")"
                    CNN.Execute(Acostsum)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    AAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Acostsum = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Acostsum = Acostsum & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & AAmount & ")"
                    CNN.Execute(Acostsum)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    AAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Acostsum = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Acostsum = Acostsum & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & AAmount & ")"
                    CNN.Execute(Acostsum)
                End If
            Next
            ' The unit-project row is the sum of the permanent-work sections only, so sections of
            ' 100, 50 and 30 give 180 whatever the measures and other items cost. The
            ' whole-project row instead takes row 1 column 17 plus column 18.
            Acostsum = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Acostsum = Acostsum & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & CostTypectv & ")"
            CNN.Execute(Acostsum)

            AAmount = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            Acostsum = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Acostsum = Acostsum & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & AAmount & ")"
            CNN.Execute(Acostsum)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the resource summary td_BasicListFX_Bid from three grids: materials (type from
    ''' GetBasictypeByCode), machinery (type 3) and concrete mixes (type 2). Each exported row gets
    ''' a GUID in its column 1 Tag if it had none. Only materials carry a BasicListID, taken from
    ''' the "招标材料GUID" column.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim Asql, Aidxcode, Aguid As String
        Dim AMGuid, OldAguid As String '上级的guid
        Dim bgTempGuid As String
        Dim AMSign As Integer
        Dim i, Atype, l, llevel, AMajor, ABaseTag As Integer
        Dim ACount As Double
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is exported when its usage is non-zero, when it is provisional, or
                ' when its code is one of the listed codes; listed codes are exported even at zero
                ' usage.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" _
                   Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    Atype = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' The major and base-tag flags are 1 when their column holds any text, else 0.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        AMajor = 1
                    Else
                        AMajor = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        ABaseTag = 1
                    Else
                        ABaseTag = 0
                    End If
                    Asql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Asql = Asql & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue _
                    & "," & .Cell(i, 5).DoubleValue
                    Asql = Asql & "," & Atype & "," & AMajor & "," & .Cell(i, 6).DoubleValue
                    Asql = Asql & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & ABaseTag & ")"
                    CNN.Execute(Asql)
                End If
            Next
        End With

        Dim APrice As Double
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Machinery is exported when column 15 is non-zero or for the two listed codes.
                ' blfx_PriceHyder takes column 5 only when column 6 is non-zero, otherwise 0, and
                ' the price comes from column 8.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    Atype = 3
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        APrice = .Cell(i, 5).DoubleValue
                    Else
                        APrice = 0
                    End If
                    Asql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Asql = Asql & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue _
                    & "," & .Cell(i, 8).DoubleValue
                    Asql = Asql & "," & Atype & ",0," & APrice & ",'')"
                    CNN.Execute(Asql)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Concrete mixes need a non-zero column 15. blfx_PriceHyder takes column 9 only
                ' when column 10 is non-zero, the price comes from column 11, the spec from column
                ' 4 and the unit from column 8.
                If .Cell(i, 15).DoubleValue <> 0 Then
                    Atype = 2
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        APrice = .Cell(i, 9).DoubleValue
                    Else
                        APrice = 0
                    End If
                    Asql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Asql = Asql & ",blfx_Major,blfx_PriceHyder) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue _
                    & "," & .Cell(i, 11).DoubleValue
                    Asql = Asql & "," & Atype & ",0," & APrice & ")"
                    CNN.Execute(Asql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Scans AGridTemp from row 1 and returns the last row whose columns 1, 2 and 4 equal the
    ''' manage GUID, bill GUID and resource code, or -1 when none match. The scan does not stop at
    ''' the first hit.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i As Integer
        FindBasicformGrudTemp = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    FindBasicformGrudTemp = i
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' Aggregates resource quantities per bill into td_BudgetBasicList_Bid. A scratch grid collects
    ''' one row per distinct manage GUID, bill GUID and code, with the basic-list ID in column 3 and
    ''' the summed amount in column 5. Inserts start only after the whole grid has been walked.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        'bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount
        Dim ABasicGrid As New FlexCell.Grid
        Dim AP() As String
        Dim i, l, lvs As Integer
        Dim Asql, Amguid, Abguid, ABasicGuid As String
        Dim ABasicRow As Integer
        Dim amgjasign As String = "" '上级扣除
        Dim abgjasign As String = "" '上级扣除
        Dim Abasicjasign As String = "" ' 

        Dim acode() As String
        Dim ATenderBasicInfo As String
        ABasicGrid.Cols = 6
        ABasicGrid.Rows = 1
        With FXMQD.GridM
            Dim AGridArray() As String
            For i = 1 To .Rows - 1
                ' Any section row, including signs 4 and 5, sets the current manage GUID. The rows
                ' that follow belong to that section until the next section row.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    amgjasign = .Cell(i, 1).Tag
                ' A bill row sets the current bill GUID and carries its resources in column 31 as
                ' code,amount pairs. "A,2,B,1" adds 2 to A and 1 to B, while "A,2,A,3" yields a
                ' single row for A with 5. Pairs with an empty code are skipped.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    abgjasign = .Cell(i, 1).Tag
                    AGridArray = Split(.Cell(i, 31).Text, ",")
                    For lvs = 0 To AGridArray.Length / 2 - 1
                        If AGridArray(lvs * 2) <> "" Then
                            ABasicRow = FindBasicformGrudTemp(amgjasign, abgjasign, AGridArray(lvs * 2), ABasicGrid)
                            If ABasicRow = -1 Then
                                ABasicGrid.AddItem("", True)
                                ABasicRow = ABasicGrid.Rows - 1
                                ABasicGrid.Cell(ABasicRow, 5).Text = Val(AGridArray(lvs * 2 + 1))
                            Else
                                ABasicGrid.Cell(ABasicRow, 5).Text = ABasicGrid.Cell(ABasicRow, 5).DoubleValue + Val(AGridArray(lvs * 2 + 1))
                            End If
                            ABasicGrid.Cell(ABasicRow, 1).Text = amgjasign
                            ABasicGrid.Cell(ABasicRow, 2).Text = abgjasign

                            ' The basic-list ID is the first '|'-separated field that
                            ' GetTenderBasicInfo returns for the code with argument 0.
                            ATenderBasicInfo = GetTenderBasicInfo(AGridArray(lvs * 2), 0)
                            ABasicGrid.Cell(ABasicRow, 3).Text = ATenderBasicInfo.Split("|").GetValue(0)
                            ABasicGrid.Cell(ABasicRow, 4).Text = AGridArray(lvs * 2)
                        End If
                    Next
                End If
            Next
        End With
        With ABasicGrid
            For i = 1 To .Rows - 1
                Asql = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' bubl_Amount is written as a quoted string of the summed DoubleValue.
                Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(Asql)
            Next
        End With
        Return True
    End Function
    ''当估价编制方式是定额的时候，调用这个函数
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim i, l As Integer
        Dim Aamgjasign As String = "" '上级扣除
        Dim Astr As String
        Dim BillAmount As Double
        Dim Anode1 As Node
        With FXMQD.GridM
            BillAmount = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue '工程量/基本单位*消耗量
            For l = 1 To ANode.Nodes.Count()
                Anode1 = ANode.Nodes.Item(l)
                If Not Anode1 Is Nothing Then
                    ' AbsIndex is one more than the grid row, so 1 is subtracted.
                    i = Anode1.AbsIndex - 1 '得到绝对下标
                    If .Cell(i, 6).Text <> "" Then
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        End If
                        Astr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astr = Astr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        ' The QuotaID is the referenced child's own GUID, so the same quota ID is
                        ' written under the original bill and under every bill that reuses it.
                        Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        Astr = Astr & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) _
                        & "','" & Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        Astr = Astr & "," & .Cell(i, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(i, 15).DoubleValue) & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astr)
                    End If
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid by walking FXMQD.GridM from row 2 with two running GUIDs: the
    ''' current permanent-work section and the last bill row. Sections 4 and 5 clear the section
    ''' GUID, so nothing below them is written.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i, l, lvs As Integer
        Dim Asql, Amguid, Abguid, ABasicGuid As String
        Dim ABasicRow As Integer
        Dim amgjasign As String = "" '上级扣除
        Dim abgjasign As String = "" '上级扣除
        Dim Abasicjasign As String = "" ' 
        Dim Astr As String
        Dim ChildNode As Node
        Dim ChildNode1 As Node
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' FindNode takes the grid row plus 1; the node's child count decides below whether
                ' a bill is written as its own calculation row.
                ChildNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    amgjasign = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    amgjasign = ""
                ' A reused-price bill ("引用单价") hands over to OutBudgetCalc_Bidyyqd with the node
                ' GetBillyyPostion returns for its column 15 Tag. A bill with no child nodes that
                ' is not provisional is written as its own single calculation row. A bill with
                ' children writes nothing itself; its quota rows are written by the next branch.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    abgjasign = .Cell(i, 1).Tag
                    '可从清单对应的估价复制
                    If .Cell(i, 23).Text = "引用单价" And amgjasign <> "" Then
                        ChildNode1 = GetBillyyPostion(.Cell(i, 15).Tag)
                        If ChildNode1 IsNot Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, amgjasign, abgjasign, ChildNode1)
                        End If
                    ElseIf ChildNode.Nodes.Count() = 0 And .Cell(i, 23).Text <> "暂定价项目" And amgjasign <> "" Then
                        ' A childless bill uses a second GUID in column 29 as its QuotaID, keeping
                        ' it distinct from the bill's own ID in column 1.
                        If .Cell(i, 29).Tag = "" Then
                            .Cell(i, 29).Tag = Guid.NewGuid.ToString.ToUpper
                        End If
                        Astr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astr = Astr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(amgjasign) & "','" & SqlText(abgjasign) & "','" & SqlText(.Cell(i, 29).Tag) & "'"
                        Astr = Astr & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) _
                        & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        Astr = Astr & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astr)
                    End If
                ' A quota row is one whose parent row is a bill and whose own quantity is set. It
                ' is written under the last bill GUID, which is its parent because children follow
                ' their parent in the grid.
                ElseIf .Cell(ChildNode.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(ChildNode.Parent.AbsIndex - 1, 12).Text <> "" And DEMC(.Cell(ChildNode.Parent.AbsIndex - 1, 23).Text) = False And .Cell(i, 12).Text <> "" Then
                    If amgjasign <> "" Then
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        End If
                        Astr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astr = Astr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(amgjasign) & "','" & SqlText(abgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        Astr = Astr & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) _
                        & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        Astr = Astr & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astr)
                    End If
                End If
            Next
        End With
        Return True
    End Function
    '获得祖先的索引
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim ANode1 As Node
        ANode1 = Anode
        GetIdx = ""
        Do While Not ANode1 Is Nothing And Val(FXMQD.GridM.Cell(ANode1.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(ANode1.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(ANode1.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            ANode1 = ANode1.Parent
        Loop

    End Function
    '单价分析表
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim l, i As Integer
        Dim ANode1 As Node
        For l = 1 To ANode.Nodes.Count()
            ANode1 = ANode.Nodes.Item(l)
            If Not ANode1 Is Nothing Then
                i = ANode1.AbsIndex - 1 '得到绝对下标
                MsgBox(i & "|" & FXMQD.GridM.Cell(i, 6).Text & "|" & FXMQD.GridM.Cell(ANode1.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes td_PriceAnalysis_Bid for every quota row (DEMC of column 23 True) inside a
    ''' permanent-work section. First comes one line per resource listed in column 41, then nine
    ''' summary lines taken from column 27 and the rates in column 25. ASign restarts at 1 for each
    ''' quota and numbers all its lines through GetTreedxIndex.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim l, lvs, ASign, i As Integer
        Dim Aamgjasign As String = "" '大项目GUID
        Dim abbgjasign As String = "" 'GUID
        Dim Adinegbasic As String = "" 'GUID
        Dim Astr As String
        Dim AMS() As String
        Dim n() As String
        Dim acostype As Integer
        Dim ADone As Boolean
        Dim Aindex As Integer
        Dim DelsHT As Double = GetPValuebyCode("JDXS")
        Dim Achildnode As Node
        Dim Abasicinfo As String
        Dim Dxindex As Double
        Dim Afxamount, ArgAmount As Double
        Dim Adwmunits As String
        Dim AMacTotal As String

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                AMS = Split(.Cell(i, 26).Text, ",")
                Achildnode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    Aamgjasign = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    Aamgjasign = ""
                ElseIf DEMC(.Cell(i, 23).Text) = True And Aamgjasign <> "" Then
                    ASign = 1
                    abbgjasign = .Cell(i, 1).Tag
                    Adinegbasic = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then
                        Adwmunits = 1
                    Else
                        Adwmunits = .Cell(i, 12).DoubleValue
                    End If
                    AMS = Split(.Cell(i, 25).Text, ",")
                    ' Column 41 holds code,amount,factor triples; a triple is written only when
                    ' its code is set and its amount is non-zero.
                    If Adinegbasic <> "" Then
                        '人材机输出
                        For lvs = 0 To Adinegbasic.Split(",").Length / 3 - 1
                            If Adinegbasic.Split(",").GetValue(lvs * 3) <> "" And Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 1)) <> 0 Then
                                ' GetTenderBasicInfo returns a '|'-separated record: field 0
                                ' becomes BasicListFXID, 2 the name, 3 the unit and 4 the price.
                                Abasicinfo = GetTenderBasicInfo(Adinegbasic.Split(",").GetValue(lvs * 3), 1)
                                ArgAmount = Val(Abasicinfo.Split("|").GetValue(4)) * Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 1)) * Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 2))
                                acostype = DM.gljfl(Adinegbasic.Split(",").GetValue(lvs * 3))
                                ' The line total is price × amount × factor. For the class values
                                ' listed in the first Case, the total is divided by 100, MacPrice
                                ' shows the factor and MacAmount the amount. Otherwise MacPrice is
                                ' the price and MacAmount is amount × factor. With price 50,
                                ' amount 2 and factor 1.5, listed classes give total 1.5, price
                                ' 1.5 and amount 2, while others give total 150, price 50 and
                                ' amount 3.
                                Select Case acostype
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        ArgAmount = ArgAmount / 100
                                        Dxindex = Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 2))
                                        Afxamount = Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 1))
                                    Case Else
                                        Dxindex = Abasicinfo.Split("|").GetValue(4)
                                        Afxamount = Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 1)) * Val(Adinegbasic.Split(",").GetValue(lvs * 3 + 2))
                                End Select

                                AMacTotal = ArgAmount
                                Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                                ' pran_Content takes column 30 text, and pran_FixAmount the
                                ' concatenation of columns 28 and 10.
                                Astr = Astr & ",'" & SqlText(Abasicinfo.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(Abasicinfo.Split("|").GetValue(2)) & "','" & SqlText(Abasicinfo.Split("|").GetValue(3)) & "','" & Afxamount & "'"
                                Astr = Astr & ",'" & Dxindex & "'," & AMacTotal & ""
                                Astr = Astr & ",2," & GetBasictypeByCode(Adinegbasic.Split(",").GetValue(lvs * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(Astr)
                                ASign = ASign + 1
                            End If
                        Next
                    End If

                    ' The summary lines need column 27 to hold at least 33 comma-separated values
                    ' and column 25 at least four rates; fewer raises an index error that aborts
                    ' the whole export. Each summary line gets a fresh GUID as BasicListFXID.
                    n = Split(.Cell(i, 27).Text, ",")
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Direct cost subtotal line: element 3 of column 27 as the total, no rate or
                    ' price, cost type 4.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    Astr = Astr & ",''," & Val(n(3))
                    Astr = Astr & ",2,4 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Measures line: rate AMS(0) with a percent sign as MacAmount, element 3 as
                    ' MacPrice and element 5 as total, cost type 5.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(AMS(0)) & "%'"
                    Astr = Astr & ",'" & Val(n(3)) & "'," & Val(n(5))
                    Astr = Astr & ",2,5 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Indirect cost line: rate AMS(1), element 6 as MacPrice and element 7 as
                    ' total, cost type 7.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(AMS(1)) & "%'"
                    Astr = Astr & ",'" & Val(n(6)) & "'," & Val(n(7))
                    Astr = Astr & ",2,7 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Profit line: rate AMS(2), element 8 as MacPrice and element 9 as total, cost
                    ' type 8.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(AMS(2)) & "%'"
                    Astr = Astr & ",'" & Val(n(8)) & "'," & Val(n(9))
                    Astr = Astr & ",2,8 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1

                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Labour price adjustment line: element 29 as the total, cost type 12.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"
                    Astr = Astr & ",''," & Val(n(29))
                    Astr = Astr & ",2,12 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Material price adjustment line: element 10 as the total, cost type 9.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"
                    Astr = Astr & ",''," & Val(n(10))
                    Astr = Astr & ",2,9 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Tax line: rate AMS(3), element 11 as MacPrice and element 12 as total, cost
                    ' type 10.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(AMS(3)) & "%'"
                    Astr = Astr & ",'" & Val(n(11)) & "'," & Val(n(12))
                    Astr = Astr & ",2,10 ,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Sum line: element 19 as the total, cost type 999.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    Astr = Astr & ",''," & Val(n(19))
                    Astr = Astr & ",2,999,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                    Astr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Astr = Astr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & SqlText(Aamgjasign) & "','" & SqlText(abbgjasign) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    Astr = Astr & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", ASign) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Unit price line: element 32 as the total, cost type 13; it is always the
                    ' last line of a quota.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"
                    Astr = Astr & ",''," & Val(n(32))
                    Astr = Astr & ",2,13,'')"
                    CNN.Execute(Astr)
                    ASign = ASign + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns "price|class|column 6" for the first FCLK.GRID1 row with the code, taking the price
    ''' from column 5 and the class from the "材料分类" column. An unknown code gives "|", which splits
    ''' into two empty parts.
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
    ''' Writes td_ConcreteAnalysis_Bid for each concrete mix with a non-zero column 15 and a recipe
    ''' in column 12, made of code,amount,factor triples. Each ingredient is put into one of six
    ''' slots by its material class. A slot holds amount, price, total and the material's column 6
    ''' value, and stays "0" when no ingredient falls into it.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim acode() As String
        Dim n() As String
        Dim i, l As Integer
        Dim ASign As Integer = 1
        Dim Asql As String
        Dim avalue(24) As String
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For l = 0 To 23
                        avalue(l) = "0"
                    Next
                    acode = Split(.Cell(i, 12).Text, ",")
                    ' If two ingredients share a class, the later one overwrites the slot. An
                    ' unknown code has an empty class and matches no case.
                    For l = 0 To acode.Length / 3 - 1
                        If acode(l * 3) <> "" Then
                            n = Split(GetBasicPrice(acode(l * 3)), "|")
                            Select Case n(1)
                                Case "水泥"
                                    ' The amount is FormatAmount(amount × factor) and the total is
                                    ' Formatprice(price × amount); 0.3 × 1 at price 400 gives 0.3
                                    ' and 120 before formatting.
                                    avalue(0) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(1) = Val(n(0))
                                    avalue(2) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(0)))
                                    avalue(3) = Val(n(2))
                                Case "砂"
                                    avalue(4) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(5) = Val(n(0))
                                    avalue(6) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(4)))
                                    avalue(7) = Val(n(2))
                                Case "碎石", "卵石", "石子"
                                    avalue(8) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(9) = Val(n(0))
                                    avalue(10) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(8)))
                                    avalue(11) = Val(n(2))
                                Case "水"
                                    avalue(12) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(13) = Val(n(0))
                                    avalue(14) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(12)))
                                    avalue(15) = Val(n(2))
                                Case "粉煤灰"
                                    avalue(16) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(17) = Val(n(0))
                                    avalue(18) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(16)))
                                    avalue(19) = Val(n(2))
                                Case "外加剂"
                                    avalue(20) = ModuleZTcontrol.FormatAmount(acode(l * 3 + 1) * Val(acode(l * 3 + 2)))
                                    avalue(21) = Val(n(0))
                                    avalue(22) = ModuleZTcontrol.Formatprice(Val(n(0)) * Val(avalue(20)))
                                    avalue(23) = Val(n(2))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString().ToUpper()
                    End If
                    Asql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    Asql = Asql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    Asql = Asql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    Asql = Asql & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' coan_Idx numbers only the exported mixes, 1, 2, 3 in grid order. The slot
                    ' amounts are written quoted, the other slot values unquoted.
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & ASign & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).DoubleValue
                    Asql = Asql & ",'" & avalue(0) & "'," & avalue(1) & "," & avalue(2) & "," & avalue(3)
                    Asql = Asql & ",'" & avalue(4) & "'," & avalue(5) & "," & avalue(6) & "," & avalue(7)
                    Asql = Asql & ",'" & avalue(8) & "'," & avalue(9) & "," & avalue(10) & "," & avalue(11)
                    Asql = Asql & ",'" & avalue(12) & "'," & avalue(13) & "," & avalue(14) & "," & avalue(15)
                    Asql = Asql & ",'" & avalue(16) & "'," & avalue(17) & "," & avalue(18) & "," & avalue(19)
                    Asql = Asql & ",'" & avalue(20) & "'," & avalue(21) & "," & avalue(22) & "," & avalue(23)
                    Asql = Asql & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(Asql)
                    ASign = ASign + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes td_MachineryAnalysis_Bid for machines with a non-zero column 15 and a composition in
    ''' column 12, given as code,amount pairs. Each recognised code fills its own amount, price and
    ''' total triple. C0106 fills the seventh triple and C0105 the eighth, following the order of
    ''' the column list, and other codes are ignored.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim acode() As String
        Dim n() As String
        Dim i, l As Integer
        Dim ASign As Integer = 1
        Dim Asql As String
        Dim avalue(24) As String
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For l = 0 To 23
                        avalue(l) = "0"
                    Next
                    acode = Split(.Cell(i, 12).Text, ",")
                    For l = 0 To acode.Length / 2 - 1
                        If acode(l * 2) <> "" Then
                            n = Split(GetBasicPrice(acode(l * 2)), "|")
                            Select Case acode(l * 2)
                                Case "C0002" '人工
                                    avalue(0) = Val(acode(l * 2 + 1))
                                    avalue(1) = Val(n(0))
                                    ' Totals are price × amount without formatting, so amount 2 at
                                    ' price 3.5 gives 7. A code missing from the materials grid
                                    ' gives price 0.
                                    avalue(2) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0100"
                                    avalue(3) = Val(acode(l * 2 + 1))
                                    avalue(4) = Val(n(0))
                                    avalue(5) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0101"
                                    avalue(6) = Val(acode(l * 2 + 1))
                                    avalue(7) = Val(n(0))
                                    avalue(8) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0102"
                                    avalue(9) = Val(acode(l * 2 + 1))
                                    avalue(10) = Val(n(0))
                                    avalue(11) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0103"
                                    avalue(12) = Val(acode(l * 2 + 1))
                                    avalue(13) = Val(n(0))
                                    avalue(14) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0104"
                                    avalue(15) = Val(acode(l * 2 + 1))
                                    avalue(16) = Val(n(0))
                                    avalue(17) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0106"
                                    avalue(18) = Val(acode(l * 2 + 1))
                                    avalue(19) = Val(n(0))
                                    avalue(20) = Val(n(0)) * Val(acode(l * 2 + 1))
                                Case "C0105"
                                    avalue(21) = Val(acode(l * 2 + 1))
                                    avalue(22) = Val(n(0))
                                    avalue(23) = Val(n(0)) * Val(acode(l * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString().ToUpper()
                    End If
                    Asql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    Asql = Asql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    Asql = Asql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    Asql = Asql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' maan_Idx counts exported machines only. The three price columns take grid
                    ' columns 5, 9 and 10, and column 6 ends the statement as maan_JXJC.
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & ASign & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).DoubleValue & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    Asql = Asql & ",'" & avalue(0) & "'," & avalue(1) & "," & avalue(2)
                    Asql = Asql & ",'" & avalue(3) & "'," & avalue(4) & "," & avalue(5)
                    Asql = Asql & ",'" & avalue(6) & "'," & avalue(7) & "," & avalue(8)
                    Asql = Asql & ",'" & avalue(9) & "'," & avalue(10) & "," & avalue(11)
                    Asql = Asql & ",'" & avalue(12) & "'," & avalue(13) & "," & avalue(14)
                    Asql = Asql & ",'" & avalue(15) & "'," & avalue(16) & "," & avalue(17)
                    Asql = Asql & ",'" & avalue(18) & "'," & avalue(19) & "," & avalue(20)
                    Asql = Asql & ",'" & avalue(21) & "'," & avalue(22) & "," & avalue(23)
                    Asql = Asql & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(Asql)
                    ASign = ASign + 1
                End If
            Next
        End With
        Return True
    End Function
End Class

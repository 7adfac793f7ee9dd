' Exports the open estimate as a bid database. A template database is copied to a temporary path,
' and the connection CNN opened on it receives INSERT statements built from the grids FXMQD.GridM,
' FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT. The finished copy is then written to the file the user
' chose. Button_Click runs every exporter in a fixed order and updates Tenderfrm's progress bar
' and label between steps. The exporters share the project ID ZT_PGuid and the row GUIDs kept in
' column 1 tags. When a method creates a missing GUID it writes it back into the grid, so later
' exporters that read the same tag link their rows to it.
Imports System.Data.OleDb
Imports FlexCell
Public Class ZT_TZSMBid


    ''' <summary>
    ''' Result flag for one export run. Button_Click sets it True before exporting, and only
    ''' OutBidInfo clears it. Its value decides which message is shown and whether the temporary
    ''' copy is deleted.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 downward and returns the first row whose column 21 tag equals
    ''' Asign, or -1 when no row matches. Callers pass Integer signs, which are converted to the
    ''' String parameter, so 11 is matched as the text "11".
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

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal; for example,
    ''' it's becomes it''s. Convert.ToString turns Nothing into an empty string, so a missing value
    ''' is written as ''. Numbers appended directly to the SQL elsewhere do not pass through here.
    ''' </summary>
    Private Function SqlText(ByVal AValue As Object) As String
        Return Convert.ToString(AValue).Replace("'", "''")
    End Function

    '导出投标文件
    Public Sub Button_Click()
        ' Runs the whole export. The target path comes from Tenderfrm.TextBox1, and a blank path
        ' only moves focus back to the box. The steps must keep this order. OutManageNode gives
        ' section rows their GUIDs before the section exporters and OutCostSum read them. The
        ' section exporters give item rows the GUIDs that the analysis exporters later read.
        ' OutBasicListFX_Bid tags concrete and machinery rows before OutConcreteAnalysis_Bid and
        ' OutMachineryAnalysis_Bid reuse those tags.
        Dim AFileName As String
        AFileName = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(AFileName) = "" Then
            Tenderfrm.TextBox1.Focus()
            Return
        End If

        Module_tree.Jllevel()
        ' ZT_PGuid is kept when it is already set, so a repeated export reuses the same project
        ' ID. A new upper-case GUID is created only when it is empty.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If
        ' Any existing file at the target is removed before the export starts. The final FileCopy
        ' then writes a fresh copy of the filled temporary database there.
        If My.Computer.FileSystem.FileExists(AFileName) Then
            My.Computer.FileSystem.DeleteFile(AFileName)
        End If

        ' Reset before each run, so a failure recorded by an earlier run does not carry over into
        ' this one.
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template at ZT_MbPath is copied to ZT_TempPath, which initPath sets up, and every
        ' INSERT below goes into that copy through CNN. The user's file is written only at the
        ' end.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' If any step throws, Finally still closes the connection. The exception then leaves the
        ' method, so the copy to AFileName and the result message are skipped.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' The project and version rows come first. Both carry ZT_PGuid, which every other table
        ' row also uses as its project ID.
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' Must run before the section exporters. It stores a GUID in column 1 of each sign 1, 2
        ' and 11 row, and OutBudgetNode uses that tag as buno_ManageNodeID for the whole section.
        OutManageNode()

        Dim AIndex As Integer
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is found by the sign in its column 21 tag, and a missing section (-1) is
        ' skipped without an error. The three budget sections share OutBudgetNode, while signs 4,
        ' 5 and 6 each have their own exporter.
        AIndex = GetPositionBySign(1)
        If AIndex <> -1 Then
            OutBudgetNode(AIndex)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        AIndex = GetPositionBySign(2)
        If AIndex <> -1 Then
            OutBudgetNode(AIndex)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        AIndex = GetPositionBySign(11)
        If AIndex <> -1 Then
            OutBudgetNode(AIndex)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        AIndex = GetPositionBySign(4)
        If AIndex <> -1 Then
            OutMeasuresNode(AIndex)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        AIndex = GetPositionBySign(5)
        If AIndex <> -1 Then
            OutOtherNode(AIndex)
        End If
        '专业表
        Tenderfrm.Label2.Text = "正在导出其他专业表..."
        AIndex = GetPositionBySign(6)
        If AIndex <> -1 Then
            OutOtherSpec(AIndex)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        ' From here on the exporters scan whole grids instead of a single section, relying on the
        ' GUIDs the section exporters have just stored.
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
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
        ' Writes into the BidFile table of the temporary copy. It is still inside the Try, so the
        ' connection is open.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Finally
        Closeconnectdatebase()
        End Try
        ' Runs whether or not mysuccess was cleared. The outcome only changes the message and
        ' whether ZT_TempPath is removed.
        FileCopy(ZT_TempPath, AFileName)
        Tenderfrm.ProgressBar1.Value = 100

        ' On success the temporary copy is deleted and the form is closed and disposed. On failure
        ' both the form and the temporary file remain.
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

    '输出项目信息
    Function OutProject() As Boolean
        ' Writes the single project row: ID ZT_PGuid, the name from GetPValuebyCode("GCMC") and
        ' proj_Type fixed at 2. The function always returns True, because a failing Execute raises
        ' an error instead of returning False.
        Dim ASQL As String
        '导出项目信息
        ASQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        ASQL &= "'" & SqlText(ZT_PGuid) & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(ASQL)
        Return True
    End Function


    '输出项目版本信息
    Function OutVerInfo() As Boolean
        ' Writes the version row with ZT_AreaID and the fixed values 3 and 1. ZT_AreaID is
        ' appended unquoted, so it must hold a numeric value for the statement to parse.
        Dim ASQL As String
        '导出项目版本信息
        ASQL = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        ASQL &= "'" & SqlText(ZT_PGuid) & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(ASQL)
        Return True
    End Function

    '更新投标人信息
    Public Function UpdateBidinfo() As Boolean
        ' Rewrites the bidder details into td_BidInfo. The four strings start empty, are passed to
        ' GetValueList, and are written as they stand afterwards. The UPDATE has no WHERE clause,
        ' so it changes every row in the table, including biin_ProjectID, which is set to the
        ' current ZT_PGuid.
        Dim WriteDate As String, Watermark As String
        Dim MYGSName As String, MYCPerson As String
        Dim ASql As String


        WriteDate = ""
        MYGSName = ""
        MYCPerson = ""
        Watermark = ""
        GetValueList(WriteDate, MYGSName, MYCPerson, Watermark)

        ASql = "update  td_BidInfo  set "
        ASql &= "biin_ProjectID='" & SqlText(ZT_PGuid) & "',"
        ASql &= "biin_Name='" & SqlText(MYGSName) & "'"
        ASql &= ",biin_Corporate='" & SqlText(MYCPerson) & "'"
        ASql &= ",biin_Writer='" & SqlText(Watermark) & "'"
        ASql &= ",biin_WriteDate='" & SqlText(WriteDate) & "',"
        ASql &= "biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"
        CNN.Execute(ASql)

        Return True
    End Function

    '更新文件信息
    Public Function UpdateBidFile() As Boolean
        ' Stores the project name, passed through EncryptStr, in FileSource. Like UpdateBidinfo it
        ' has no WHERE clause, so every BidFile row receives the value.
        Dim MYTitle As String, MYTitle1 As String
        Dim ASql As String
        MYTitle = GetPValuebyCode("GCMC")
        MYTitle1 = EncryptStr(MYTitle)
        ASql = "update BidFile set FileSource='" & SqlText(MYTitle1) & "'"
        CNN.Execute(ASql)

        Return True
    End Function

    '输出管理节点
    Public Function OutManageNode() As Boolean
        ' Builds a three-level management tree. The top is a fixed whole-project root with the
        ' all-zero GUID and index code 001. Below it is one unit node keyed by row 1's column 1
        ' tag, with index code 001001. Under the unit node is one node per section row of sign 1,
        ' 2 or 11. Each total is column 17 plus column 18 of the matching row.
        Dim ASql As String
        Dim MNGuid As String, MNTGuid As String
        Dim ADXIndex As Integer
        Dim GridTR As Grid
        ' Row 1's GUID is read here, and this method never creates one for row 1. The unit node
        ' therefore uses whatever the tag already holds.
        MNTGuid = FXMQD.GridM.Cell(1, 1).Tag

        ' Reopens CNN if it is closed. Within Button_Click it is already open at this point.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If

        ASql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASql &= "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The flag columns differ by level. The root has mano_Measures and mano_Other set to 1,
        ' the unit node has all flags 0, and each section has mano_Budget 1 with its sign as
        ' mano_SpecType.
        ASql &= "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & _
                FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ASql)

        ASql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASql &= "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNTGuid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & _
                FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(ASql)

        ' ADXIndex counts the exported sections from 1 and feeds both mano_Code and
        ' GetTreedxIndex. The first qualifying row in grid order gets 1, the second gets 2, and so
        ' on.
        ADXIndex = 1
        GridTR = FXMQD.GridM
        ' The loop starts at row 2, so row 1, already written as the unit node, is not exported
        ' again. A row's sign goes into mano_SpecType unquoted.
        For i = 2 To GridTR.Rows - 1
            If GridTR.Cell(i, 21).Tag = "1" Or GridTR.Cell(i, 21).Tag = "2" Or GridTR.Cell(i, 21).Tag = "11" Then
                If GridTR.Cell(i, 1).Tag = "" Then
                    ' The new GUID is written back to the grid so that OutBudgetNode and
                    ' OutCostSum reference the same ID. OutBudgetBasicList_Bid, OutBudgetCalc_Bid
                    ' and OutPriceAnalysis_Bid also use it as their current manage node.
                    GridTR.Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                MNGuid = GridTR.Cell(i, 1).Tag

                ASql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                ASql &= "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(MNTGuid) & "','" & SqlText(GetTreedxIndex("001001", ADXIndex)) & "'," & ADXIndex
                ASql &= ",'" & SqlText(GridTR.Cell(i, 6).Text) & "',2,0,"
                ASql &= GridTR.Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                CNN.Execute(ASql)
                ADXIndex += 1
            End If
        Next
        GridTR = Nothing
        Return True
    End Function

    '输出永久工程量清单表-建设工程
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        ' Exports one budget section that starts at row AIndex. The section row is written first
        ' as the root node, with the zero GUID and index code 001, and its manage node is the
        ' section's own GUID. The rows below it follow. Arrays indexed by each row's level (its
        ' column 5 tag) track, per depth, the last GUID, the last index code and the next sibling
        ' number, so each row's parent is the latest row one level up.
        Dim ASql As String
        Dim i, j As Integer
        Dim BNGuid(20), BNDXIndex(20) As String
        Dim BNIdx(20) As Integer
        Dim TempGrid As Grid
        Dim ALastIndex As Integer, AIdxNew As Integer, ZDRate As Integer
        Dim VRate, VTotal, FLastIndex As Double
        Dim MNGuid, stBNGuid As String
        Dim mbPriceTag As Integer
        Dim BNGuid1 As String
        Dim BNType As Integer
        Dim tempstr As String, ZDFlag As Integer

        ' Every depth starts with sibling number 1.
        For i = 0 To 19
            BNIdx(i) = 1
        Next i
        TempGrid = FXMQD.GridM
        MNGuid = FXMQD.GridM.Cell(1, 1).Tag
        ' The section's own GUID, set by OutManageNode, becomes buno_ManageNodeID for every row of
        ' this section, the root included.
        stBNGuid = FXMQD.GridM.Cell(AIndex, 1).Tag


        If Trim(TempGrid.Cell(AIndex, 48).Text) = "1" Then
            mbPriceTag = 1
        Else
            mbPriceTag = 0
        End If

        tempstr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        tempstr &= "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
        tempstr &= "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
        ' The root row carries amount '1', type 0 and zero price holders. Its price, equipment
        ' price, total and equipment total come from columns 15 to 18, and Buno_PriceTag comes
        ' from the column 33 tag.
        tempstr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(stBNGuid) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(TempGrid.Cell(AIndex, 3).Text) & _
                "','" & SqlText(TempGrid.Cell(AIndex, 6).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 10).Text) & "','1',0,0,0"
        tempstr &= "," & TempGrid.Cell(AIndex, 15).DoubleValue & "," & TempGrid.Cell(AIndex, 16).DoubleValue
        tempstr &= "," & TempGrid.Cell(AIndex, 17).DoubleValue & "," & TempGrid.Cell(AIndex, 18).DoubleValue
        tempstr &= ",1,'" & SqlText(TempGrid.Cell(AIndex, 20).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 19).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 7).Text)
        tempstr &= "','" & SqlText(TempGrid.Cell(AIndex, 5).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 33).Tag) & "')"

        CNN.Execute(tempstr)

        ' The section row's level seeds the arrays. Its children, one level deeper, see the zero
        ' GUID as their parent and "001" as the parent index code. For example, with the section
        ' at level 1 and a child at level 2, the child's parent is BNGuid(1), the zero GUID.
        i = Int(TempGrid.Cell(AIndex, 5).Tag)
        BNGuid(i) = "00000000-0000-0000-0000-000000000000"
        BNDXIndex(i) = "001"

        ' Reads the ChildrenCount rows directly after the section row. The node for row r is
        ' FindNode(r + 1), since AbsIndex - 1 is the row everywhere in this class. All of a
        ' section's rows must lie contiguously below it to be reached.
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            ZDFlag = -1
            ALastIndex = Int(TempGrid.Cell(j + AIndex, 5).Tag)

            ' When the new row is shallower than the previous one, the counters of all deeper
            ' levels restart at 1, so a new branch numbers its children from 1. For example, with
            ' rows at levels 2, 3, 3, 2, 3 all exported, the last level-3 row gets sibling number
            ' 1 again rather than 3.
            If i > ALastIndex Then
                For op = ALastIndex + 1 To 19
                    BNIdx(op) = 1
                Next
            End If


            If Trim(TempGrid.Cell(j + AIndex, 48).Text) = "1" Then
                mbPriceTag = 1
            Else
                mbPriceTag = 0
            End If


            i = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            AIdxNew = BNIdx(i)
            If TempGrid.Cell(j + AIndex, 1).Tag = "" Then
                TempGrid.Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            ' The GUID and index code are recorded for this level even when the row is not
            ' exported below, so a deeper row always finds a parent entry. The sibling counter
            ' advances only for exported rows.
            BNGuid(i) = TempGrid.Cell(j + AIndex, 1).Tag
            BNDXIndex(i) = GetTreedxIndex(BNDXIndex(i - 1), AIdxNew)

            ' ZDFlag chooses the node type. It is 1 when code (column 3) and name (column 6) are
            ' filled and column 12 is blank. It is 2 when column 12 is filled and DEMC of column
            ' 23 is False. Otherwise it stays -1 and the row is not written; a blank code or name
            ' always gives -1.
            If TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text = "" Then
                ZDFlag = 1
            ElseIf TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text <> "" And _
                    DEMC(TempGrid.Cell(j + AIndex, 23).Text) = False Then
                ZDFlag = 2
            End If


            If ZDFlag <> -1 Then
                ' FLastIndex and VTotal are cleared for each row, so a short column 17 tag writes
                ' zeros rather than the previous row's values.
                FLastIndex = 0 : VTotal = 0 : BNIdx(i) = AIdxNew + 1
                ' A zero column 12 is written as amount 1, and any other value is written as it
                ' stands.
                If TempGrid.Cell(j + AIndex, 12).DoubleValue = 0 Then VRate = 1 Else VRate = TempGrid.Cell(j + AIndex, 12).DoubleValue

                If TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then ZDRate = 1 Else ZDRate = 0

                ' Column 17's tag is comma-separated. Its first field becomes buno_BidPriceHyder
                ' when there are at least two fields, and its third becomes buno_EquPriceHyder
                ' when there are at least four. For example, "12.5,a,30,b" gives 12.5 and 30,
                ' while "12.5,a,30" gives 12.5 and 0.
                If TempGrid.Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then
                    FLastIndex = Val(TempGrid.Cell(j + AIndex, 17).Tag.Split(",")(0))
                End If

                If TempGrid.Cell(j + AIndex, 17).Tag.Split(",").Length > 3 Then
                    VTotal = Val(TempGrid.Cell(j + AIndex, 17).Tag.Split(",")(2))
                End If

                tempstr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                tempstr &= "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                tempstr &= "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                ' The parent is the latest GUID one level up, BNGuid(i - 1). The node's own index
                ' code comes from GetTreedxIndex applied to the parent's code and this row's
                ' sibling number.
                tempstr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(stBNGuid) & "','" & SqlText(TempGrid.Cell(j + AIndex, 1).Tag) & "','" & SqlText(BNGuid(i - 1)) & "','" & _
                SqlText(BNDXIndex(i)) & "','" & SqlText(TempGrid.Cell(j + AIndex, 3).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 6).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 10).Text) & _
                        "','" & VRate & "'," & ZDFlag
                tempstr &= "," & FLastIndex & "," & VTotal

                ' For rows whose column 23 reads 暂定价项目, an empty price, equipment price, total or
                ' equipment total is written as NULL. In every other case the cell's DoubleValue
                ' is written.
                If TempGrid.Cell(j + AIndex, 15).Text = vbNullString And TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    tempstr &= ",null"
                Else
                    tempstr &= "," & TempGrid.Cell(j + AIndex, 15).DoubleValue
                End If

                If TempGrid.Cell(j + AIndex, 16).Text = vbNullString And TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    tempstr &= ",null"
                Else
                    tempstr &= "," & TempGrid.Cell(j + AIndex, 16).DoubleValue
                End If

                If TempGrid.Cell(j + AIndex, 17).Text = vbNullString And TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    tempstr &= ",null"
                Else
                    tempstr &= "," & TempGrid.Cell(j + AIndex, 17).DoubleValue
                End If

                If TempGrid.Cell(j + AIndex, 18).Text = vbNullString And TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    tempstr &= ",null"
                Else
                    tempstr &= "," & TempGrid.Cell(j + AIndex, 18).DoubleValue
                End If

                tempstr &= ",1,'" & SqlText(TempGrid.Cell(j + AIndex, 20).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 19).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 7).Text)
                tempstr &= "','" & SqlText(TempGrid.Cell(j + AIndex, 5).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 33).Tag) & "')"

                CNN.Execute(tempstr)
            End If
        Next
        TempGrid = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Exports the sign 4 section into td_MeasuresNode_Bid with the same level-array walk as
    ''' OutBudgetNode, with two differences. Every row uses the zero GUID as its manage node. A
    ''' child is written when its trimmed column 20 tag is "1", not by the code, name and column 12
    ''' test. That test still runs, and its result (0, 1 or 2) becomes meno_Type.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim ASql As String, MNDXIndex(20), Code As String
        Dim i, j As Integer
        Dim MNNGuid(20), MNGuid As String
        Dim MNIdx(20) As Integer
        Dim TempGrid As Grid
        Dim ALastIndex As Integer, AIdxNew As Integer, FLastIndex As Integer
        Dim VRate, VTotal, ZDRate As Double
        Dim MCheckFlag As Integer
        For i = 0 To 19
            MNIdx(i) = 1
        Next i

        TempGrid = FXMQD.GridM

        MNGuid = "00000000-0000-0000-0000-000000000000"
        ASql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        ASql &= "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(TempGrid.Cell(AIndex, 3).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 6).Text) _
              & "'"
        ' The root row has amount '1', type 1 and bid price holder 0, with the column 15 price and
        ' the column 17 total.
        ASql &= ",'" & SqlText(TempGrid.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(TempGrid.Cell(AIndex, 20).Text) & "'"
        ASql &= "," & TempGrid.Cell(AIndex, 15).DoubleValue & "," & TempGrid.Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(TempGrid.Cell(AIndex, 19).Text) _
              & "','" & SqlText(TempGrid.Cell(AIndex, 7).Text)
        ASql &= "','" & SqlText(TempGrid.Cell(AIndex, 5).Text) & "')"
        CNN.Execute(ASql)

        i = Int(TempGrid.Cell(AIndex, 5).Tag)
        MNNGuid(i) = "00000000-0000-0000-0000-000000000000"
        MNDXIndex(i) = "001"
        ' As in OutBudgetNode, GUIDs and index codes are stored for every row, and only written
        ' rows advance their level's sibling counter.
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            ALastIndex = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            If i > ALastIndex Then
                For op = ALastIndex + 1 To 19
                    MNIdx(op) = 1
                Next
            End If
            i = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            AIdxNew = MNIdx(i)
            If TempGrid.Cell(j + AIndex, 1).Tag = "" Then
                TempGrid.Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            MNNGuid(i) = TempGrid.Cell(j + AIndex, 1).Tag
            MNDXIndex(i) = GetTreedxIndex(MNDXIndex(i - 1), AIdxNew)
            MCheckFlag = 0

            If TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text = "" Then
                MCheckFlag = 1
            ElseIf TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text <> "" And _
                    DEMC(TempGrid.Cell(j + AIndex, 23).Text) = False Then
                MCheckFlag = 2
            End If

            If Trim(TempGrid.Cell(j + AIndex, 20).Tag) = "1" Then
                ' VTotal takes the first field of the column 17 tag when the tag has at least two
                ' fields, and is 0 otherwise; for example, "8,x" gives 8. It is written as
                ' meno_BidPriceHyder.
                VTotal = 0 : MNIdx(i) = AIdxNew + 1
                If TempGrid.Cell(j + AIndex, 12).DoubleValue = 0 Then VRate = 1 Else VRate = TempGrid.Cell(j + AIndex, 12).DoubleValue

                If TempGrid.Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then
                    VTotal = Val(TempGrid.Cell(j + AIndex, 17).Tag.Split(",")(0))
                End If

                ASql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                ASql &= "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(TempGrid.Cell(j + AIndex, 1).Tag) & "','" & SqlText(MNNGuid(i - 1)) & "','" & _
                SqlText(MNDXIndex(i)) & "','" & SqlText(TempGrid.Cell(j + AIndex, 3).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 6).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 10).Text) _
                     & "','" & VRate & "'," & MCheckFlag & ",'" & SqlText(TempGrid.Cell(j + AIndex, 20).Text) & "'"
                ASql &= "," & TempGrid.Cell(j + AIndex, 15).DoubleValue & "," & TempGrid.Cell(j + AIndex, 17).DoubleValue & "," & VTotal & ",1,'" & SqlText(TempGrid.Cell(j + AIndex, 19).Text) _
                      & "','" & SqlText(TempGrid.Cell(j + AIndex, 7).Text)
                ASql &= "','" & SqlText(TempGrid.Cell(j + AIndex, 5).Text) & "')"

                CNN.Execute(ASql)
            End If
        Next
        TempGrid = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Exports the sign 5 section into td_OtherNode_Bid. Unlike the budget and measures exporters,
    ''' the section row itself becomes a node with index code 001001 under the zero-GUID root. A
    ''' root row named 根 is written after the loop. Children hang from the section's GUID, and a
    ''' child is written when its trimmed column 20 tag is "1".
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim ASql As String
        Dim i, j As Integer
        Dim OTNDXIndex(20) As String
        Dim OTGuid As String
        Dim OTIdx(20) As Integer
        Dim TempGrid As Grid
        Dim ALastIndex As Integer, FLastIndex As Integer
        Dim VRate, VTotal As Double
        Dim OTType As Integer
        Dim OTNGuid(20) As String, VAmount As Double
        For i = 0 To 19
            OTIdx(i) = 1
        Next i

        TempGrid = FXMQD.GridM
        OTGuid = "00000000-0000-0000-0000-000000000000"

        ' The section row gets a GUID if it has none, because its children use that GUID as their
        ' parent ID.
        If TempGrid.Cell(AIndex, 1).Tag = "" Then
            TempGrid.Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
        End If
        ' The section's column 17 total is kept for the root row written at the end.
        VTotal = TempGrid.Cell(AIndex, 17).DoubleValue

        ASql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        ASql &= "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        ' The section row has type 5, source 1, pay sign 2, amount '1', the column 15 price and
        ' the column 17 total.
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(OTGuid) & "','" & SqlText(TempGrid.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(TempGrid.Cell(AIndex, 3).Text) & _
        "','" & SqlText(TempGrid.Cell(AIndex, 6).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 10).Text) & "','1'," & TempGrid.Cell(AIndex, 15).DoubleValue & "," & TempGrid.Cell(AIndex, 17).DoubleValue & _
        ",'" & SqlText(TempGrid.Cell(AIndex, 20).Text) & "',5,1,2)"

        CNN.Execute(ASql)

        ' The first child level sees the section's GUID and code 001001 as its parent, so children
        ' sit under the section row rather than under the root.
        i = Int(TempGrid.Cell(AIndex, 5).Tag)
        OTNGuid(i) = TempGrid.Cell(AIndex, 1).Tag
        OTNDXIndex(i) = "001001"
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            ALastIndex = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            If i > ALastIndex Then
                For op = ALastIndex + 1 To 19
                    OTIdx(op) = 1
                Next
            End If
            i = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            FLastIndex = OTIdx(i)
            If TempGrid.Cell(j + AIndex, 1).Tag = "" Then
                TempGrid.Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            OTNGuid(i) = TempGrid.Cell(j + AIndex, 1).Tag
            OTNDXIndex(i) = GetTreedxIndex(OTNDXIndex(i - 1), FLastIndex)

            If Trim(TempGrid.Cell(j + AIndex, 20).Tag) = "1" Then
                OTIdx(i) = FLastIndex + 1
                ' When column 12 is zero, the amount is 1 and the price is the row's total, so
                ' amount times price still equals the total; for example, a total of 5000 gives 1
                ' × 5000. Otherwise column 12 is the amount and column 15 the price.
                If TempGrid.Cell(j + AIndex, 12).DoubleValue = 0 Then
                    VRate = 1 : VAmount = TempGrid.Cell(j + AIndex, 17).DoubleValue
                Else
                    VRate = TempGrid.Cell(j + AIndex, 12).DoubleValue
                    VAmount = TempGrid.Cell(j + AIndex, 15).DoubleValue
                End If

                ' The row's own column 21 tag becomes otno_Type. Assigning it to an Integer throws
                ' if the tag is empty or not numeric.
                OTType = TempGrid.Cell(j + AIndex, 21).Tag
                ASql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                ' This list orders the columns otno_Type, otno_PaySign, otno_Source, which
                ' reverses the last two of the section INSERT. The values follow each list, so
                ' both kinds of row get pay sign 2 and source 1.
                ASql &= "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(OTGuid) & "','" & SqlText(TempGrid.Cell(j + AIndex, 1).Tag) & "','" & SqlText(OTNGuid(i - 1)) & "','" & _
                SqlText(OTNDXIndex(i)) & "','" & SqlText(TempGrid.Cell(j + AIndex, 3).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 6).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 10).Text) _
                     & "','" & VRate & "'," & VAmount & ""
                ASql &= "," & TempGrid.Cell(j + AIndex, 17).DoubleValue & ",'" & SqlText(TempGrid.Cell(j + AIndex, 20).Text) & "'," & OTType & ",2,1)"


                CNN.Execute(ASql)
            End If

        Next

        ' Root row: zero GUID, empty parent, index code 001, amount '1', and both price and total
        ' set to the section total. It is inserted after the children, but the section row already
        ' points at its fixed zero GUID.
        ASql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        ASql &= "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(OTGuid) & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
        ASql &= ",'根','1'," & VTotal & "," & VTotal
        ASql &= ",'',0,1,0)"

        CNN.Execute(ASql)

        TempGrid = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Exports the sign 6 section into td_AWHLNode_Bid using the level-array walk. The section row
    ''' becomes the root, with the zero GUID, index code 001, its column 5 text as code and its
    ''' column 20 tag as source. Children are chosen by the same ZDFlag test as in OutBudgetNode and
    ''' carry that flag as ahno_Type.
    ''' </summary>
    Public Function OutOtherSpec(ByVal AIndex As Integer) As Boolean
        Dim ASql As String
        Dim i, j As Integer
        Dim OTNDXIndex(20), OTGuid As String
        Dim OTIdx(20) As Integer
        Dim TempGrid As Grid
        Dim ALastIndex As Integer, FLastIndex As Integer
        Dim VRate, VTotal As Double
        Dim OTType As Integer
        Dim OTNGuid(20) As String, VAmount As Double
        For i = 0 To 19
            OTIdx(i) = 1
        Next i

        TempGrid = FXMQD.GridM
        OTGuid = "00000000-0000-0000-0000-000000000000"

        ASql = "INSERT INTO td_AWHLNode_Bid (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
        ASql &= "ahno_Unit,ahno_Amount,ahno_Price,ahno_Total,ahno_Type,ahno_Memo, ahno_Source) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(OTGuid) & "','00000000-0000-0000-0000-000000000000','','001','" & "" & "','" & SqlText(TempGrid.Cell(AIndex, 5).Text) _
            & "','" & SqlText(TempGrid.Cell(AIndex, 6).Text) & "'"
        ' Here the price and total are written as quoted strings, unlike the unquoted numbers in
        ' the other node tables.
        ASql &= ",'" & SqlText(TempGrid.Cell(AIndex, 10).Text) & "','1','" & TempGrid.Cell(AIndex, 15).DoubleValue & "','" & TempGrid.Cell(AIndex, 17).DoubleValue & "',0,"
        ASql &= "'" & SqlText(TempGrid.Cell(AIndex, 20).Text) & "','" & SqlText(TempGrid.Cell(AIndex, 20).Tag) & "')"

        CNN.Execute(ASql)

        ' Children one level below the section see the zero GUID as their parent and build their
        ' index codes from 001.
        i = Int(TempGrid.Cell(AIndex, 5).Tag)
        OTNGuid(i) = "00000000-0000-0000-0000-000000000000"
        OTNDXIndex(i) = "001"
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            ALastIndex = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            If i > ALastIndex Then
                For op = ALastIndex + 1 To 19
                    OTIdx(op) = 1
                Next
            End If
            i = Int(TempGrid.Cell(j + AIndex, 5).Tag)
            FLastIndex = OTIdx(i)
            If TempGrid.Cell(j + AIndex, 1).Tag = "" Then
                TempGrid.Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            OTNGuid(i) = TempGrid.Cell(j + AIndex, 1).Tag
            OTNDXIndex(i) = GetTreedxIndex(OTNDXIndex(i - 1), FLastIndex)

            Dim ZDFlag As Integer
            ZDFlag = -1
            If TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text = "" Then
                ZDFlag = 1
            ElseIf TempGrid.Cell(j + AIndex, 3).Text <> "" And TempGrid.Cell(j + AIndex, 6).Text <> "" And TempGrid.Cell(j + AIndex, 12).Text <> "" And _
                    DEMC(TempGrid.Cell(j + AIndex, 23).Text) = False Then
                ZDFlag = 2
            End If

            If ZDFlag <> -1 Then
                OTIdx(i) = FLastIndex + 1
                If TempGrid.Cell(j + AIndex, 12).DoubleValue = 0 Then VRate = 1 Else VRate = TempGrid.Cell(j + AIndex, 12).DoubleValue
                ASql = "INSERT INTO td_AWHLNode_Bid (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
                ASql &= "ahno_Unit,ahno_Amount,ahno_Price,ahno_Total,ahno_BidPriceHyder,ahno_Type,ahno_Memo,ahno_Source) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(OTGuid) & "','" & SqlText(TempGrid.Cell(j + AIndex, 1).Tag) & "','" & SqlText(OTNGuid(i - 1)) & "','" & _
                SqlText(OTNDXIndex(i)) & "','" & SqlText(TempGrid.Cell(j + AIndex, 3).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 5).Text) & "','" & SqlText(TempGrid.Cell(j + AIndex, 6).Text) _
                     & "'"
                ' Only 暂定价项目 rows fill ahno_BidPriceHyder, using their column 15 price; all other
                ' rows write NULL.
                If TempGrid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    ASql &= ",'" & SqlText(TempGrid.Cell(j + AIndex, 10).Text) & "','" & VRate & "','" & TempGrid.Cell(j + AIndex, 15).DoubleValue & "','" & _
                    TempGrid.Cell(j + AIndex, 17).DoubleValue & "','" & TempGrid.Cell(j + AIndex, 15).DoubleValue & "'"
                Else
                    ASql &= ",'" & SqlText(TempGrid.Cell(j + AIndex, 10).Text) & "','" & VRate & "','" & TempGrid.Cell(j + AIndex, 15).DoubleValue & "','" & _
                    TempGrid.Cell(j + AIndex, 17).DoubleValue & "',null"
                End If
                ASql &= "," & ZDFlag & ",'" & SqlText(TempGrid.Cell(j + AIndex, 20).Text) & "','" & SqlText(TempGrid.Cell(AIndex + j, 20).Tag) & "')"

                CNN.Execute(ASql)
            End If
        Next
        TempGrid = Nothing
        Return True
    End Function

    '输出招标材料要求表
    Public Function OutBasicList() As Boolean
        ' Writes one td_BasicList_Bid row for each FCLK.GRID1 row whose "暂定材料" column reads 暂定价材料,
        ' with GRID_COL supplying the column index for each named column. bali_State is always 2
        ' and bali_IsBudget is always 0. The ID is the row's "招标材料GUID" cell, which
        ' OutBasicListFX_Bid also writes as blfx_BasicListID, linking the two tables.
        Dim aI, bI As Integer, ALType As Integer
        Dim SQLString As String
        Dim TempGrid As Grid

        TempGrid = FCLK.GRID1
        bI = 2
        For aI = 1 To TempGrid.Rows - 1
            If TempGrid.Cell(aI, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                ALType = GetBasictypeByCode(TempGrid.Cell(aI, 1).Text)
                SQLString = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                SQLString &= ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                SQLString &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(TempGrid.Cell(aI, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(TempGrid.Cell(aI, 1).Text) & "','" _
                            & SqlText(TempGrid.Cell(aI, 2).Text) & "'"
                SQLString &= ",'" & SqlText(TempGrid.Cell(aI, 3).Text) & "','" & SqlText(TempGrid.Cell(aI, 4).Text) & "', '" & TempGrid.Cell(aI, GRID_COL("用量")).DoubleValue _
                            & "'," & TempGrid.Cell(aI, 8).DoubleValue
                SQLString &= "," & ALType & "," & bI & ",0," & TempGrid.Cell(aI, 7).DoubleValue & ",'" & SqlText(TempGrid.Cell(aI, GRID_COL("备注")).Text) & "')"

                CNN.Execute(SQLString)
            End If
        Next aI
        TempGrid = Nothing
        Return True
    End Function

    '输出投标人信息
    Function OutBidInfo() As Boolean
        ' Writes the bidder row, and is the only step that can mark the export as failed. An empty
        ' write date after GetValueList clears mysuccess, shows a message and returns False
        ' without inserting, yet Button_Click continues with the remaining steps. biin_Total is
        ' row 1's column 17 plus column 18, the same sum used for the management root.
        Dim ASql As String, WriteDate As String, Watermark As String
        Dim MYGSName As String, MYCPerson As String

        Dim bugdtdog As String


        WriteDate = ""
        MYGSName = ""
        MYCPerson = ""
        Watermark = ""
        GetValueList(WriteDate, MYGSName, MYCPerson, Watermark)


        If WriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If


        ' bugdtdog starts as Nothing. Whatever it holds after the Dog.f26 call is written to
        ' biin_bugdtdogid, and SqlText turns Nothing into an empty string.
        Dog.f26(4, bugdtdog)


        ASql = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        ASql &= "'" & SqlText(ZT_PGuid) & "','" & SqlText(MYGSName) & "','" & SqlText(MYCPerson) & "','" & SqlText(Watermark) & "','" & SqlText(WriteDate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(bugdtdog) & "')"

        CNN.Execute(ASql)

        Return True
    End Function

    '输出造价汇总表
    Public Function OutCostSum() As Boolean
        ' Writes the cost summary. Each sign 1, 2 or 11 section gets a row with cost type 1 and
        ' its own manage node ID. Each sign 4 section gets type 2 and each sign 5 section type 3,
        ' both under the zero GUID. The unit and whole-project rows follow. For example, sections
        ' totalling 100, 200 and 50 give a unit row of 350.
        Dim i As Integer, rv_all As Grid, ASql As String
        Dim VTotal, VRate As Double

        VTotal = 0 : VRate = 0
        rv_all = FXMQD.GridM
        ' Starts at row 1. Each row's total is column 17 plus column 18; for example, 80 + 20
        ' gives 100.
        For i = 1 To rv_all.Rows - 1
            If rv_all.Cell(i, 21).Tag = "1" Or rv_all.Cell(i, 21).Tag = "2" Or rv_all.Cell(i, 21).Tag = "11" Then
                VRate = rv_all.Cell(i, 17).DoubleValue + rv_all.Cell(i, 18).DoubleValue
                VTotal += VRate
                ASql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(rv_all.Cell(i, 1).Tag) & "',1,'" & SqlText(rv_all.Cell(i, 6).Text) & "'," & VRate & ")"

                CNN.Execute(ASql)
            End If
            If rv_all.Cell(i, 21).Tag = "4" Then
                VRate = rv_all.Cell(i, 17).DoubleValue + rv_all.Cell(i, 18).DoubleValue
                ASql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(rv_all.Cell(i, 6).Text) & "'," & VRate & ")"

                CNN.Execute(ASql)
            End If
            If rv_all.Cell(i, 21).Tag = "5" Then
                VRate = rv_all.Cell(i, 17).DoubleValue + rv_all.Cell(i, 18).DoubleValue
                ASql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                ASql &= "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(rv_all.Cell(i, 6).Text) & "'," & VRate & ")"
                CNN.Execute(ASql)
            End If
        Next

        ' The unit row carries VTotal, which adds up only the sign 1, 2 and 11 sections. The
        ' whole-project row carries VRate, row 1's total.
        ASql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(rv_all.Cell(1, 1).Tag) & "',1,'单位工程'," & VTotal & ")"
        CNN.Execute(ASql)

        VRate = rv_all.Cell(1, 17).DoubleValue + rv_all.Cell(1, 18).DoubleValue
        ASql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        ASql &= "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & VRate & ")"
        CNN.Execute(ASql)

        rv_all = Nothing
        Return True
    End Function

    '输出基础材料需求分析
    Public Function OutBasicListFX_Bid() As Boolean
        ' Writes the resource summary into td_BasicListFX_Bid from three grids: materials from
        ' FCLK.GRID1, machinery from FJXK.GRID1 with type 3, and concrete mixes from FHNTK.BG_HNT
        ' with type 2. Each written row gets a GUID in its column 1 tag if it lacks one, and that
        ' GUID becomes blfx_BasicListFXID.
        Dim bI, aI, TypeFlag, majorFlag As Integer
        Dim SQLString, BasicListFXGuid As String
        Dim TrueCount As Double
        Dim TempGrid, TempGridShigong, TempGridHun As Grid
        TempGrid = FCLK.GRID1

        For aI = 1 To TempGrid.Rows - 1
            ' A material is written when its 用量 amount is non-zero, when its code is one of the
            ' listed C codes, or when it is a 暂定价材料. The listed codes are written even when their
            ' amount is zero.
            If TempGrid.Cell(aI, GRID_COL("用量")).DoubleValue <> 0 Or TempGrid.Cell(aI, 1).Text = "C0030" Or TempGrid.Cell(aI, 1).Text = "C0031" Or _
              TempGrid.Cell(aI, 1).Text = "C0100" Or TempGrid.Cell(aI, 1).Text = "C0101" Or TempGrid.Cell(aI, 1).Text = "C0102" Or _
              TempGrid.Cell(aI, 1).Text = "C0103" Or TempGrid.Cell(aI, 1).Text = "C0104" Or TempGrid.Cell(aI, 1).Text = "C0105" Or _
              TempGrid.Cell(aI, 1).Text = "C0106" Or TempGrid.Cell(aI, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                ' The type comes from GetBasictypeByCode on the code. blfx_Major is 1 when the 主材
                ' column is non-empty, and blfx_BasePriceTag is 1 when the 基础材料标识 column is
                ' non-empty.
                TypeFlag = GetBasictypeByCode(TempGrid.Cell(aI, 1).Text)
                If TempGrid.Cell(aI, 1).Tag = "" Then
                    TempGrid.Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                If TempGrid.Cell(aI, GRID_COL("主材")).Text <> "" Then
                    majorFlag = 1
                Else
                    majorFlag = 0
                End If

                If TempGrid.Cell(aI, GRID_COL("基础材料标识")).Text <> "" Then
                    TrueCount = 1
                Else
                    TrueCount = 0
                End If

                SQLString = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                SQLString &= ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                SQLString &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(TempGrid.Cell(aI, 1).Tag) & "','" & SqlText(TempGrid.Cell(aI, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(TempGrid.Cell(aI, 1).Text) & "','" & _
                            SqlText(TempGrid.Cell(aI, 2).Text) & "'"
                SQLString &= ",'" & SqlText(TempGrid.Cell(aI, 3).Text) & "','" & SqlText(TempGrid.Cell(aI, 4).Text) & "', " & TempGrid.Cell(aI, GRID_COL("用量")).DoubleValue & "," & _
                             TempGrid.Cell(aI, 5).DoubleValue
                SQLString &= "," & TypeFlag & "," & majorFlag & "," & TempGrid.Cell(aI, 6).DoubleValue & ",'" & SqlText(TempGrid.Cell(aI, GRID_COL("备注")).Text) & "'," & TrueCount & ")"
                CNN.Execute(SQLString)
            End If
        Next aI
        TempGrid = Nothing

        TempGridShigong = FJXK.GRID1
        For aI = 1 To TempGridShigong.Rows - 1
            ' Machinery rows are written when column 15 is non-zero or the code is J0005 or J0009.
            ' blfx_PriceHyder is column 5 only when column 6 is non-zero, and 0 otherwise. The
            ' amount is column 15, the price is column 8, and blfx_BasicListID is empty.
            If TempGridShigong.Cell(aI, 15).DoubleValue <> 0 Or TempGridShigong.Cell(aI, 1).Text = "J0005" Or _
              TempGridShigong.Cell(aI, 1).Text = "J0009" Then
                TypeFlag = 3
                If TempGridShigong.Cell(aI, 1).Tag = "" Then
                    TempGridShigong.Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                If TempGridShigong.Cell(aI, 6).DoubleValue <> 0 Then
                    TrueCount = TempGridShigong.Cell(aI, 5).DoubleValue
                Else
                    TrueCount = 0
                End If
                SQLString = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                SQLString &= ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                SQLString &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(TempGridShigong.Cell(aI, 1).Tag) & "','','" & SqlText(TempGridShigong.Cell(aI, 1).Text) & "','" & _
                            SqlText(TempGridShigong.Cell(aI, 2).Text) & "'"
                SQLString &= ",'" & SqlText(TempGridShigong.Cell(aI, 3).Text) & "','" & SqlText(TempGridShigong.Cell(aI, 4).Text) & "', " & _
                            TempGridShigong.Cell(aI, 15).DoubleValue _
                            & "," & TempGridShigong.Cell(aI, 8).DoubleValue
                SQLString &= "," & TypeFlag & ",0," & TrueCount & ",'')"
                CNN.Execute(SQLString)
            End If
        Next aI
        TempGridShigong = Nothing

        TempGridHun = FHNTK.BG_HNT
        For aI = 1 To TempGridHun.Rows - 1
            ' Concrete rows need a non-zero column 15. blfx_PriceHyder is column 9 when column 10
            ' is non-zero, and 0 otherwise. Name, spec, unit and price come from columns 3, 4, 8
            ' and 11.
            If TempGridHun.Cell(aI, 15).DoubleValue <> 0 Then
                TypeFlag = 2
                If TempGridHun.Cell(aI, 1).Tag = "" Then
                    TempGridHun.Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                If TempGridHun.Cell(aI, 10).DoubleValue <> 0 Then
                    TrueCount = TempGridHun.Cell(aI, 9).DoubleValue
                Else
                    TrueCount = 0
                End If
                SQLString = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                SQLString &= ",blfx_Major,blfx_PriceHyder) values "
                SQLString &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(TempGridHun.Cell(aI, 1).Tag) & "','','" & SqlText(TempGridHun.Cell(aI, 1).Text) _
                              & "','" & SqlText(TempGridHun.Cell(aI, 3).Text) & "'"
                SQLString &= ",'" & SqlText(TempGridHun.Cell(aI, 4).Text) & "','" & SqlText(TempGridHun.Cell(aI, 8).Text) & "', " & _
                            TempGridHun.Cell(aI, 15).DoubleValue & "," _
                            & TempGridHun.Cell(aI, 11).DoubleValue
                SQLString &= "," & TypeFlag & ",0," & TrueCount & ")"
                CNN.Execute(SQLString)
            End If
        Next aI
        TempGridHun = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Looks up the scratch-grid row holding the given manage node GUID (column 1), budget node
    ''' GUID (column 2) and resource code (column 4). The scan skips row 0 and does not stop at a
    ''' match, so it returns the last matching row, or -1. OutBudgetBasicList_Bid adds a row only
    ''' when -1 comes back, so each key appears once.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
        Dim i As Integer
        FindBasicformGrudTemp = -1


        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    FindBasicformGrudTemp = i
                End If
            Next i
        End With
    End Function

    '输出清单工料机分析表
    Public Function OutBudgetBasicList_Bid() As Boolean
        ' Totals resource amounts per bill item and writes them to td_BudgetBasicList_Bid. Amounts
        ' are first collected in a scratch Grid keyed by manage node, budget node and resource
        ' code, and summed when a key repeats. One row is then written per scratch row. The
        ' scratch grid starts with one row (row 0), and AddItem appends after it, so data rows run
        ' from 1.
        Dim i, BI As Integer, TrueFlag As Integer
        Dim BasicListGuid, MNGuid, BNGuid, BasicSignGuid() As String
        Dim TempGrid As Grid, SrcGrid As Grid, OutSQLString As String
        Dim NRowed As Integer

        TempGrid = New Grid
        TempGrid.Cols = 6 : TempGrid.Rows = 1

        MNGuid = "" : BNGuid = ""


        SrcGrid = FXMQD.GridM
        For BI = 1 To SrcGrid.Rows - 1

            ' A section row of sign 1, 2, 11, 4 or 5 sets the current manage node. Unlike in
            ' OutBudgetCalc_Bid, items under sign 4 and 5 sections keep their section's GUID here.
            If SrcGrid.Cell(BI, 21).Tag = "1" Or SrcGrid.Cell(BI, 21).Tag = "2" Or SrcGrid.Cell(BI, 21).Tag = "11" Or SrcGrid.Cell(BI, 21).Tag = "4" _
                Or SrcGrid.Cell(BI, 21).Tag = "5" Then
                MNGuid = SrcGrid.Cell(BI, 1).Tag
            ElseIf SrcGrid.Cell(BI, 3).Text <> "" And SrcGrid.Cell(BI, 12).Text <> "" And DEMC(SrcGrid.Cell(BI, 23).Text) = False Then
                BNGuid = SrcGrid.Cell(BI, 1).Tag
                ' Column 31 holds code,amount pairs. For example, "A,3,B,4" gives codes A and B
                ' with amounts 3 and 4, and a blank code slot is skipped. A repeated code for the
                ' same item adds to the stored amount, so 3 then 2 gives 5.
                BasicSignGuid = Split(SrcGrid.Cell(BI, 31).Text, ",")
                For i = 0 To (BasicSignGuid.Length / 2 - 1)
                    If BasicSignGuid(i * 2) <> "" Then
                        NRowed = FindBasicformGrudTemp(MNGuid, BNGuid, BasicSignGuid(i * 2), TempGrid)
                        If NRowed = -1 Then
                            TempGrid.AddItem("", True) : NRowed = TempGrid.Rows - 1
                            TempGrid.Cell(NRowed, 5).Text = Val(BasicSignGuid(i * 2 + 1))
                        Else
                            TempGrid.Cell(NRowed, 5).Text = TempGrid.Cell(NRowed, 5).DoubleValue + Val(BasicSignGuid(i * 2 + 1))
                        End If

                        TempGrid.Cell(NRowed, 1).Text = MNGuid
                        TempGrid.Cell(NRowed, 2).Text = BNGuid
                        ' The BasicListID is the first |-separated field returned by
                        ' GetTenderBasicInfo when called with argument 0.
                        BasicListGuid = GetTenderBasicInfo(BasicSignGuid(i * 2), 0)
                        TempGrid.Cell(NRowed, 3).Text = BasicListGuid.Split("|").GetValue(0)
                        TempGrid.Cell(NRowed, 4).Text = BasicSignGuid(i * 2)
                    End If
                Next
            End If
        Next
        SrcGrid = Nothing

        With TempGrid
            For BI = 1 To .Rows - 1
                OutSQLString = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                OutSQLString &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(BI, 1).Text) & "','" & SqlText(.Cell(BI, 2).Text) & "','" & SqlText(.Cell(BI, 3).Text) & "','" & .Cell(BI, 5).DoubleValue & "')"
                CNN.Execute(OutSQLString)
            Next
        End With
        TempGrid = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Writes the quota rows of a referenced bill (ANode) under the current bill. Each quota amount
    ''' is scaled by the ratio of this bill's amount to the referenced bill's column 12 amount. For
    ''' example, a bill of 200, a referenced bill of 100 and a quota amount of 5 give 5 × 200 / 100
    ''' = 10. With a unit price of 3, the total is Formatprice(10) × 3, passed through Formatprice
    ''' again.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim RQRow, i As Integer, ATotal As Double, ACheckFlag As Integer
        Dim TempNode As Node, TempStr As String

        With FXMQD.GridM
            ACheckFlag = 1
            ATotal = ABillAmount / (.Cell(ANode.AbsIndex - 1, 12).DoubleValue)

            For i = 1 To ANode.Nodes.Count
                TempNode = ANode.Nodes(i)

                If Not TempNode Is Nothing Then
                    RQRow = TempNode.AbsIndex - 1

                    ' Only children with a non-empty name (column 6) are written. Each gets a GUID
                    ' in its column 1 tag if needed, and the same quota ID is reused whenever
                    ' another bill references this one.
                    If .Cell(RQRow, 6).Text <> "" Then
                        If .Cell(RQRow, 1).Tag = "" Then
                            .Cell(RQRow, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        End If

                        TempStr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        TempStr &= "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        TempStr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(RQRow, 1).Tag) & "'"
                        TempStr &= ",'" & SqlText(.Cell(RQRow, 43).Tag) & "','" & SqlText(.Cell(RQRow, 5).Text) & "', '" & SqlText(.Cell(RQRow, 6).Text) & "', '" & SqlText(.Cell(RQRow, 10).Text) _
                         & "','" & Formatprice(.Cell(RQRow, 12).DoubleValue * ABillAmount / (.Cell(ANode.AbsIndex - 1, 12).DoubleValue)) & "'"
                        TempStr &= "," & .Cell(RQRow, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(RQRow, 12).DoubleValue * ABillAmount / (.Cell(ANode.AbsIndex - 1, 12).DoubleValue)) * .Cell(RQRow, 15).DoubleValue) _
                          & ",'" & SqlText(.Cell(RQRow, 20).Text) & "')"

                        CNN.Execute(TempStr)

                    End If
                End If
            Next
        End With

    End Sub

    '输出清单套价分析表
    Public Function OutBudgetCalc_Bid() As Boolean
        ' Writes td_BudgetCalc_Bid quota rows by scanning FXMQD.GridM from row 2. Section rows of
        ' sign 1, 2 or 11 set the current manage node, while sign 4 or 5 rows clear it, so nothing
        ' under them is written. A bill row (code and column 12 filled, DEMC False) becomes the
        ' current budget node. Any other row is written as a quota of that bill when its parent
        ' row passes the same bill test.
        Dim aI, ACheckFlag As Integer
        Dim MNGuid, BNGuid, TempStr As String
        Dim TempNode, TempNode1 As Node

        MNGuid = "" : BNGuid = "" : TempStr = ""

        With FXMQD.GridM
            For aI = 2 To .Rows - 1
                ' The tree node for row aI is FindNode(aI + 1). Its child count and its parent
                ' decide the last two branches below.
                TempNode1 = m_Root.FindNode(aI + 1)
                If .Cell(aI, 21).Tag = "1" Or .Cell(aI, 21).Tag = "2" Or .Cell(aI, 21).Tag = "11" Then
                    MNGuid = .Cell(aI, 1).Tag
                ElseIf .Cell(aI, 21).Tag = "4" Or .Cell(aI, 21).Tag = "5" Then
                    MNGuid = ""
                ElseIf .Cell(aI, 3).Text <> "" And .Cell(aI, 12).Text <> "" And DEMC(.Cell(aI, 23).Text) = False Then
                    BNGuid = .Cell(aI, 1).Tag

                    ' A bill marked 引用单价 copies the quotas of the bill found by GetBillyyPostion
                    ' from its column 15 tag. If no bill is found, nothing is written for it.
                    If .Cell(aI, 23).Text = "引用单价" And MNGuid <> "" Then
                        TempNode = GetBillyyPostion(.Cell(aI, 15).Tag)
                        If Not TempNode Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(aI, 12).DoubleValue, MNGuid, BNGuid, TempNode)
                        End If

                    ElseIf TempNode1.Nodes.Count = 0 And .Cell(aI, 23).Text <> "暂定价项目" And MNGuid <> "" Then
                        If .Cell(aI, 29).Tag = "" Then .Cell(aI, 29).Tag = Guid.NewGuid.ToString.ToUpper
                        TempStr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        TempStr &= "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        TempStr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 29).Tag) _
                              & "'," & "'" & SqlText(.Cell(aI, 43).Tag) & "','" & SqlText(.Cell(aI, 5).Text) & "', '" & SqlText(.Cell(aI, 6).Text) _
                             & "', '" & SqlText(.Cell(aI, 10).Text) & "','" & SqlText(.Cell(aI, 12).Text) & "'"
                        TempStr &= "," & .Cell(aI, 15).DoubleValue & "," & .Cell(aI, 17).DoubleValue & ",'" & SqlText(.Cell(aI, 20).Text) & "')"

                        CNN.Execute(TempStr)
                    End If
                ' For quota rows, the parent, read through TempNode1.Parent at row AbsIndex - 1,
                ' must itself pass the bill test. The row's column 12 text is written as the
                ' amount without scaling.
                ElseIf .Cell(TempNode1.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(TempNode1.Parent.AbsIndex - 1, 12).Text <> "" And _
                    DEMC(.Cell(TempNode1.Parent.AbsIndex - 1, 23).Text) = False Then
                    If MNGuid <> "" Then
                        If .Cell(aI, 1).Tag = "" Then .Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        TempStr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        TempStr &= "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        TempStr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                        TempStr &= ",'" & SqlText(.Cell(aI, 43).Tag) & "','" & SqlText(.Cell(aI, 5).Text) & "', '" & SqlText(.Cell(aI, 6).Text) _
                        & "', '" & SqlText(.Cell(aI, 10).Text) & "','" & SqlText(.Cell(aI, 12).Text) & "'"
                        TempStr &= "," & .Cell(aI, 15).DoubleValue & "," & .Cell(aI, 17).DoubleValue & ",'" & SqlText(.Cell(aI, 20).Text) & "')"

                        CNN.Execute(TempStr)
                    End If

                End If
            Next

        End With

        Return True
    End Function

    ''' <summary>
    ''' Builds a hyphen-joined path of column 3 texts from Anode upward, prepending each ancestor.
    ''' The walk stops once a node's level (column 5 tag) is 1 or less, and that level is not
    ''' included. For example, a level 3 row "2" under a level 2 row "1" gives "1-2".
    ''' </summary>
    Function GetIdx(ByVal Anode As Node) As String
        Dim bnode As Node
        bnode = Anode
        GetIdx = ""
        Do While Not bnode Is Nothing And Val(FXMQD.GridM.Cell(bnode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(bnode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(bnode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            bnode = bnode.Parent
        Loop
    End Function

    ''' <summary>
    ''' Shows one message box per child of ANode, giving its row index, its name and its parent's
    ''' name separated by |. Nothing is written to the database.
    ''' </summary>
    Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim arow, i As Integer
        Dim ATmp As Node

        For i = 1 To ANode.Nodes.Count
            ATmp = ANode.Nodes(i)
            If Not ATmp Is Nothing Then
                arow = ATmp.AbsIndex - 1
                MsgBox(arow & "|" & FXMQD.GridM.Cell(arow, 6).Text & "|" & FXMQD.GridM.Cell(ATmp.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub

    '输出单价分析表
    Public Function OutPriceAnalysis_Bid() As Boolean
        ' Writes the unit-price analysis of every quota row (DEMC of column 23 True) under a sign
        ' 1, 2 or 11 section. For each quota it writes one row per resource listed in column 41,
        ' then nine fixed summary rows. The summary amounts come from the comma list in column 27,
        ' and the rates from column 25 are shown as percentages. ASignFlag numbers the rows of one
        ' quota from 1 and feeds GetTreedxIndex for pran_Idx.
        Dim ASQL As String
        Dim aI, ASignFlag, ACheckFlag, ADXIndex As Integer
        Dim MNGuid, BNGuid, BCode, Bname, Bgg As String
        Dim BNGuid_2, MB As String, Temp1 As String, S() As String, S1() As String
        Dim AZJF_F, JGDJ, JDXS As Double, ABX As String
        Dim B As Integer
        Dim Bx, Ax As Double, Code As String
        Dim TempN, MTempN As Node
        MNGuid = "" : BNGuid = "" : Bname = "" : Bgg = ""
        JDXS = GetPValuebyCode("JDXS")

        With FXMQD.GridM
            For aI = 1 To .Rows - 1
                ' For quota rows, S is split again from column 25 before use, so this column 26
                ' value never reaches the inserts.
                S = Split(.Cell(aI, 26).Text, ",")
                TempN = m_Root.FindNode(aI + 1)
                If .Cell(aI, 21).Tag = "1" Or .Cell(aI, 21).Tag = "2" Or .Cell(aI, 21).Tag = "11" Then
                    MNGuid = .Cell(aI, 1).Tag
                ElseIf .Cell(aI, 21).Tag = "4" Or .Cell(aI, 21).Tag = "5" Then
                    MNGuid = ""
                ElseIf DEMC(.Cell(aI, 23).Text) = True And MNGuid <> "" Then
                    ASignFlag = 1
                    BNGuid = .Cell(aI, 1).Tag
                    Temp1 = .Cell(aI, 41).Text    '基础单价标识
                    If .Cell(aI, 12).DoubleValue = 0 Then ABX = 1 Else ABX = .Cell(aI, 12).DoubleValue
                    S = Split(.Cell(aI, 25).Text, ",")


                    If Temp1 <> "" Then
                        ' Column 41 holds code,amount,factor triples. A triple with a blank code
                        ' or a zero amount is skipped and does not take a row number.
                        For B = 0 To Temp1.Split(",").Length() / 3 - 1

                            If Not ((Temp1.Split(",").GetValue(B * 3)) = "") Then
                                If Not Val(Temp1.Split(",").GetValue(B * 3 + 1)) = 0 Then
                                    ' GetTenderBasicInfo(code, 1) returns a |-separated record.
                                    ' Field 0 goes to pran_BasicListFXID, fields 2 and 3 to
                                    ' pran_MacName and pran_MacUnit, and field 4 is the unit price
                                    ' used below.
                                    MB = GetTenderBasicInfo(Temp1.Split(",").GetValue(B * 3), 1)
                                    JGDJ = Val(MB.Split("|").GetValue(4)) * Val(Temp1.Split(",").GetValue(B * 3 + 1))
                                    AZJF_F = JGDJ * Val(Temp1.Split(",").GetValue(B * 3 + 2))

                                    Dim KSF_Flag As Integer
                                    KSF_Flag = DM.gljfl(Temp1.Split(",").GetValue(B * 3))

                                    ' When the DM.gljfl value for the code is one of the listed
                                    ' numbers, MacTotal is price × amount × factor / 100, MacPrice
                                    ' is the factor and MacAmount is the amount. Otherwise
                                    ' MacPrice is the unit price and MacAmount is amount × factor.
                                    ' For example, price 5, amount 2 and factor 3 give 0.3, 3 and
                                    ' 2 in the first case, and 30, 5 and 6 in the second.
                                    If KSF_Flag = "11" Or KSF_Flag = "21" Or KSF_Flag = "22" Or _
                                   KSF_Flag = "23" Or KSF_Flag = "31" Or KSF_Flag = "32" Or KSF_Flag = "33" Or _
                                   KSF_Flag = "35" Then
                                        AZJF_F = AZJF_F / 100
                                        Bx = Val(Temp1.Split(",").GetValue(B * 3 + 2))
                                        Ax = Val(Temp1.Split(",").GetValue(B * 3 + 1))

                                    Else
                                        Bx = MB.Split("|").GetValue(4)
                                        Ax = Val(Temp1.Split(",").GetValue(B * 3 + 1)) * Val(Temp1.Split(",").GetValue(B * 3 + 2))
                                    End If

                                    Code = AZJF_F

                                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                                    ASQL &= ",'" & SqlText(MB.Split("|").GetValue(0)) & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) _
                                           & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','" & SqlText(MB.Split("|").GetValue(2)) & "','" & SqlText(MB.Split("|").GetValue(3)) & "','" & Ax & "'"
                                    ASQL &= ",'" & Bx & "'," & Code & ""
                                    ASQL &= ",2," & GetBasictypeByCode(Temp1.Split(",").GetValue(B * 3)) & " ,'" & SqlText(.Cell(aI, 20).Text) & "')"

                                    CNN.Execute(ASQL)


                                    ASignFlag += 1

                                End If
                            End If
                        Next
                    End If

                    ' Column 27 must hold at least 33 comma-separated fields, since fields up to
                    ' S1(32) are read. Column 25 needs at least four, for S(0) to S(3). Fewer
                    ' fields make the indexing throw.
                    S1 = Split(.Cell(aI, 27).Text, ",")

                    ' The subtotal row carries only MacTotal S1(3), with cost type 4 and no rate.
                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','直接工程费小计','元',''"
                    ASQL &= ",''," & Val(S1(3))
                    ASQL &= ",2,4 ,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ' Each rate row shows the column 25 percentage as MacAmount, its base as
                    ' MacPrice and the result as MacTotal. Measures use S1(3) and S1(5), indirect
                    ' cost S1(6) and S1(7), profit S1(8) and S1(9), and tax S1(11) and S1(12).
                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','措施费','元','" & SqlText(S(0)) & "%'"
                    ASQL &= ",'" & Val(S1(3)) & "'," & Val(S1(5))
                    ASQL &= ",2,5 ,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','间接费','元','" & SqlText(S(1)) & "%'"
                    ASQL &= ",'" & Val(S1(6)) & "'," & Val(S1(7))
                    ASQL &= ",2,7 ,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','利润','元','" & SqlText(S(2)) & "%'"
                    ASQL &= ",'" & Val(S1(8)) & "'," & Val(S1(9))
                    ASQL &= ",2,8 ,'')"

                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ' The labour and material difference rows carry only a total: S1(29) with cost
                    ' type 12, and S1(10) with cost type 9.
                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','人工补差','元',''"
                    ASQL &= ",''," & Val(S1(29))
                    ASQL &= ",2,12 ,'')"

                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','材料补差','元',''"
                    ASQL &= ",''," & Val(S1(10))
                    ASQL &= ",2,9 ,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','税金','元','" & SqlText(S(3)) & "%'"
                    ASQL &= ",'" & Val(S1(11)) & "'," & Val(S1(12))
                    ASQL &= ",2,10 ,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ' The total row uses S1(19) with cost type 999, and the closing unit-price row
                    ' uses S1(32) with cost type 13. pran_Type is 2 for every row this method
                    ' writes.
                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','合计','元',''"
                    ASQL &= ",''," & Val(S1(19))
                    ASQL &= ",2,999,'')"
                    CNN.Execute(ASQL)
                    ASignFlag += 1

                    ASQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASQL &= ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASQL &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(MNGuid) & "','" & SqlText(BNGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'"
                    ASQL &= ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", ASignFlag)) & "', '" & SqlText(.Cell(aI, 43).Tag) & "', '" & SqlText(.Cell(aI, 5).Text) & "','" & SqlText(.Cell(aI, 30).Text) & "'"
                    ASQL &= ",'" & SqlText(.Cell(aI, 28).Text & .Cell(aI, 10).Text) & "','单价','元',''"
                    ASQL &= ",''," & Val(S1(32))
                    ASQL &= ",2,13,'')"

                    CNN.Execute(ASQL)
                    ASignFlag += 1

                End If

            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the fields of the first FCLK.GRID1 row with the code. When no row matches it returns
    ''' "|", which splits into two empty parts. A caller comparing field 1 against category names
    ''' then finds no match and never reads field 2.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String
        '预算价，材料分类，长途
        Dim arow As Integer
        With FCLK.GRID1
            For arow = 1 To .Rows - 1
                If .Cell(arow, 1).Text = Acode Then
                    GetBasicPrice = .Cell(arow, 5).Text & "|" & .Cell(arow, GRID_COL("材料分类")).Text & "|" & .Cell(arow, 6).Text
                    Exit Function
                End If
            Next
        End With
        GetBasicPrice = "|"
    End Function


    '输出混凝土配合比分析表
    Public Function OutConcreteAnalysis_Bid() As Boolean
        ' Writes one td_ConcreteAnalysis_Bid row for each mix in FHNTK.BG_HNT that has a non-zero
        ' column 15 and a non-empty column 12 recipe, numbered from 1 in coan_Idx. The recipe
        ' holds code,a,b triples. Each code's category from GetBasicPrice picks a four-slot group
        ' of Price: amount a × b, unit price, amount × price, and the third GetBasicPrice field.
        ' Slots reset to "0" for each mix, so a category the recipe lacks writes zeros, and a
        ' second code of the same category overwrites the first.
        Dim MNGuid As String
        Dim aI, i As Integer
        Dim BasicPrice() As String
        Dim Price(24) As String
        Dim TempCode() As String
        Dim NowCount As Integer
        Dim TempStr As String
        With FHNTK.BG_HNT
            NowCount = 1
            For aI = 1 To .Rows - 1
                If .Cell(aI, 15).DoubleValue <> 0 And .Cell(aI, 12).Text <> "" Then
                    For i = 0 To 23
                        Price(i) = "0"
                    Next
                    TempCode = Split(.Cell(aI, 12).Text, ",")

                    For i = 0 To (TempCode.Length / 3 - 1)
                        If TempCode(i * 3) <> "" Then
                            BasicPrice = Split(GetBasicPrice(TempCode(i * 3)), "|")
                            Select Case BasicPrice(1)
                                Case "水泥"
                                    ' For example, a triple with a = 0.3 and b = 1 and a unit
                                    ' price of 400 gives amount 0.3 and total 120, after
                                    ' FormatAmount and Formatprice.
                                    Price(0) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(1) = Val(BasicPrice(0))
                                    Price(2) = Formatprice(Val(BasicPrice(0)) * Val(Price(0)))
                                    Price(3) = Val(BasicPrice(2))
                                Case "砂"
                                    Price(4) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(5) = Val(BasicPrice(0))
                                    Price(6) = Formatprice(Val(BasicPrice(0)) * Val(Price(4)))
                                    Price(7) = Val(BasicPrice(2))
                                Case "碎石", "卵石", "石子"
                                    Price(8) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(9) = Val(BasicPrice(0))
                                    Price(10) = Formatprice(Val(BasicPrice(0)) * Val(Price(8)))
                                    Price(11) = Val(BasicPrice(2))
                                Case "水"
                                    Price(12) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(13) = Val(BasicPrice(0))
                                    Price(14) = Formatprice(Val(BasicPrice(0)) * Val(Price(12)))
                                    Price(15) = Val(BasicPrice(2))
                                Case "粉煤灰"
                                    Price(16) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(17) = Val(BasicPrice(0))
                                    Price(18) = Formatprice(Val(BasicPrice(0)) * Val(Price(16)))
                                    Price(19) = Val(BasicPrice(2))
                                Case "外加剂"
                                    Price(20) = FormatAmount(TempCode(i * 3 + 1) * Val(TempCode(i * 3 + 2)))
                                    Price(21) = Val(BasicPrice(0))
                                    Price(22) = Formatprice(Val(BasicPrice(0)) * Val(Price(20)))
                                    Price(23) = Val(BasicPrice(2))
                            End Select
                        End If
                    Next

                    ' A mix already tagged by OutBasicListFX_Bid keeps that GUID, so its
                    ' coan_ConcreteID equals its blfx_BasicListFXID.
                    If .Cell(aI, 1).Tag = "" Then .Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper

                    TempStr = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    TempStr &= ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    TempStr &= ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    TempStr &= ",coan_WJJTotal,coan_CLJC) values "
                    TempStr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "','" & NowCount & "','" & SqlText(.Cell(aI, 1).Text) & "'"
                    TempStr &= ",'" & SqlText(.Cell(aI, 3).Text & .Cell(aI, 4).Text) & "','" & SqlText(.Cell(aI, 5).Text) & "', '" & SqlText(.Cell(aI, 8).Text) _
                              & "','" & SqlText(.Cell(aI, 6).Text) & "'," & .Cell(aI, 9).DoubleValue

                    TempStr &= ",'" & Price(0) & "'," & Price(1) & "," & Price(2) & "," & Price(3)
                    TempStr &= ",'" & Price(4) & "'," & Price(5) & "," & Price(6) & "," & Price(7)
                    TempStr &= ",'" & Price(8) & "'," & Price(9) & "," & Price(10) & "," & Price(11)
                    TempStr &= ",'" & Price(12) & "'," & Price(13) & "," & Price(14) & "," & Price(15)
                    TempStr &= ",'" & Price(16) & "'," & Price(17) & "," & Price(18) & "," & Price(19)
                    ' Price(23) comes before Price(22) to match the column list, where
                    ' Coan_WJJBCPrice precedes coan_WJJTotal.
                    TempStr &= ",'" & Price(20) & "'," & Price(21) & "," & Price(23) & "," & Price(22)

                    TempStr &= "," & .Cell(aI, 10).DoubleValue & ")"
                    CNN.Execute(TempStr)
                    NowCount += 1
                End If
            Next
        End With
        Return True
    End Function


    '输出台班分析表
    Public Function OutMachineryAnalysis_Bid() As Boolean
        ' Writes one td_MachineryAnalysis_Bid row for each machine in FJXK.GRID1 that has a
        ' non-zero column 15 and a non-empty column 12 list, numbered from 1. Column 12 holds
        ' code,amount pairs. Each listed code fills its own three-slot group of Price with the
        ' amount, the unit price from GetBasicPrice and their product, and unlisted codes are
        ' ignored. Slots reset to "0" for each machine.
        Dim MNGuid As String
        Dim aI, i As Integer
        Dim BasicPrice() As String
        Dim Price(24) As String
        Dim TempCode() As String
        Dim NowCount As Integer
        Dim TempStr As String
        With FJXK.GRID1
            NowCount = 1
            For aI = 1 To .Rows - 1
                If .Cell(aI, 15).DoubleValue <> 0 And .Cell(aI, 12).Text <> "" Then
                    For i = 0 To 23
                        Price(i) = "0"
                    Next
                    TempCode = Split(.Cell(aI, 12).Text, ",")

                    For i = 0 To (TempCode.Length / 2 - 1)
                        If TempCode(i * 2) <> "" Then
                            BasicPrice = Split(GetBasicPrice(TempCode(i * 2)), "|")
                            ' C0106 fills slots 18 to 20 and C0105 fills slots 21 to 23, so the
                            ' groups follow the column order of the INSERT rather than the code
                            ' order. For example, amount 2.5 at unit price 4 gives a total of 10.
                            Select Case TempCode(i * 2)
                                Case "C0002"
                                    Price(0) = Val(TempCode(i * 2 + 1))
                                    Price(1) = Val(BasicPrice(0))
                                    Price(2) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0100"
                                    Price(3) = Val(TempCode(i * 2 + 1))
                                    Price(4) = Val(BasicPrice(0))
                                    Price(5) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0101"
                                    Price(6) = Val(TempCode(i * 2 + 1))
                                    Price(7) = Val(BasicPrice(0))
                                    Price(8) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0102"
                                    Price(9) = Val(TempCode(i * 2 + 1))
                                    Price(10) = Val(BasicPrice(0))
                                    Price(11) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0103"
                                    Price(12) = Val(TempCode(i * 2 + 1))
                                    Price(13) = Val(BasicPrice(0))
                                    Price(14) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0104"
                                    Price(15) = Val(TempCode(i * 2 + 1))
                                    Price(16) = Val(BasicPrice(0))
                                    Price(17) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0106"
                                    Price(18) = Val(TempCode(i * 2 + 1))
                                    Price(19) = Val(BasicPrice(0))
                                    Price(20) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                                Case "C0105"
                                    Price(21) = Val(TempCode(i * 2 + 1))
                                    Price(22) = Val(BasicPrice(0))
                                    Price(23) = Val(BasicPrice(0)) * Val(TempCode(i * 2 + 1))
                            End Select
                        End If
                    Next
                    ' A machine already tagged by OutBasicListFX_Bid keeps that GUID, so its
                    ' maan_MachineryID equals its blfx_BasicListFXID.
                    If .Cell(aI, 1).Tag = "" Then .Cell(aI, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    TempStr = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    TempStr &= ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    TempStr &= ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    TempStr &= ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    TempStr &= "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(aI, 1).Tag) & "'," & NowCount & ",'" & SqlText(.Cell(aI, 1).Text) & "','" & SqlText(.Cell(aI, 2).Text) & "'"
                    TempStr &= ",'" & SqlText(.Cell(aI, 3).Text) & "','" & SqlText(.Cell(aI, 4).Text) & "'," & .Cell(aI, 5).DoubleValue & "," & .Cell(aI, 9).DoubleValue & "," & .Cell(aI, 10).DoubleValue
                    TempStr &= ",'" & Price(0) & "'," & Price(1) & "," & Price(2)
                    TempStr &= ",'" & Price(3) & "'," & Price(4) & "," & Price(5)
                    TempStr &= ",'" & Price(6) & "'," & Price(7) & "," & Price(8)
                    TempStr &= ",'" & Price(9) & "'," & Price(10) & "," & Price(11)
                    TempStr &= ",'" & Price(12) & "'," & Price(13) & "," & Price(14)
                    TempStr &= ",'" & Price(15) & "'," & Price(16) & "," & Price(17)
                    TempStr &= ",'" & Price(18) & "'," & Price(19) & "," & Price(20)
                    TempStr &= ",'" & Price(21) & "'," & Price(22) & "," & Price(23)
                    ' Columns 5, 9 and 10 fill maan_Price, maan_FirPrice and maan_SecPrice, and
                    ' this last value, column 6, goes to maan_JXJC.
                    TempStr &= "," & .Cell(aI, 6).DoubleValue & ")"
                    CNN.Execute(TempStr)
                    NowCount += 1
                End If
            Next
        End With
        Return True
    End Function

End Class

' Exports the priced bid held in the on-screen grids into a database inside an unpacked template,
' then packs that folder into the chosen output file. Button_Click drives every step: it unpacks
' the template, opens CNN, and calls the Out* methods in a fixed order. Each method turns grid
' rows into INSERT statements keyed by ZT_PGuid; then CNN is closed in Finally and the folder is
' zipped. Grid row r is tree node r + 1, and a node maps back to row AbsIndex - 1. Row GUIDs live
' in cell Tags and are created on first use, so later methods read the same IDs earlier ones
' wrote.
Imports ADODB
Imports FlexCell
Public Class ZT_TZYHBid
    ''' <summary>
    ''' Overall result of one export. Button_Click sets it True before unpacking; OutBidInfo clears
    ''' it on an empty writing date, and a failed zip clears it too. Its final value picks the
    ''' success or failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Public lj As String

    '导出
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
    ''' <summary>
    ''' Returns the first grid row, scanning from row 0, whose column-21 Tag equals the sign, or -1
    ''' when none does. Button_Click passes Integer signs, which VB converts to text, so 11 matches
    ''' a Tag of "11". Signs 1, 2 and 11 go to OutBudgetNode, 4 to OutMeasuresNode and 5 to
    ''' OutOtherNode.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            Dim i As Integer
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then Return i
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal: a'b becomes
    ''' a''b. It is applied to grid text and names; numeric values and Tag GUIDs are concatenated
    ''' without it.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function

    ''' <summary>
    ''' Order matters here: the template is unpacked before connecting, and the project row goes
    ''' first. OutManageNode assigns the section GUIDs that OutBudgetNode, OutCostSum and the
    ''' analysis exports later read. UpdateBidFile is the last write before the connection closes
    ''' and the folder is zipped.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty output path stops here, before the output file, template or database is
        ' touched, and focus goes back to the path box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        
        Dim strFileName As String
        Dim Idx As Integer
        strFileName = Tenderfrm.TextBox1.Text
        ' Runs once per export, before ZT_PGuid is fixed and before any Out* method reads the grid
        ' or Module_tree.m_Root.
        Module_tree.Jllevel()
        ' An existing ZT_PGuid is kept, so exporting again in the same session writes the same
        ' project ID; only an empty one gets a new upper-case GUID. Every row inserted below
        ' carries this value.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If
        
        ' A previous file at the target path is removed first; ZipZTFile later writes a fresh file
        ' there.
        If My.Computer.FileSystem.FileExists(strFileName) Then
            My.Computer.FileSystem.DeleteFile(strFileName)
        End If
        ' Reset before any step can clear it; from here on only OutBidInfo and a failed zip set it
        ' False.
        mysuccess = True

        ' initPath runs before the unpack, which reads ZT_MbPath and writes into ZT_TempPath.
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' If unpacking fails the export stops with a message, before the connection is opened, so
        ' there is nothing to close.
        If Not UnzipZTFile(ZT_MbPath, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        ' The connection is opened outside the Try, so the Finally block below only runs once
        ' connectdatebase has returned.
        connectdatebase()
        Try
        
        ' The steps inside the Try write to CNN in sequence. An exception from any of them skips
        ' the remaining steps and runs Finally. It then leaves the sub without zipping or showing
        ' a result message.
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()
        ' These three calls sit between the project row and the node tables, so they run before
        ' any Out* method below reads grid values.
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' A section whose sign is absent gives -1 and its table is skipped; the status text and
        ' progress value are shown either way.
        Idx = GetPositionBySign(1)
        If Idx <> -1 Then OutBudgetNode(Idx)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        Idx = GetPositionBySign(2)
        If Idx <> -1 Then OutBudgetNode(Idx)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        Idx = GetPositionBySign(11)
        If Idx <> -1 Then OutBudgetNode(Idx)

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        Idx = GetPositionBySign(4)
        If Idx <> -1 Then OutMeasuresNode(Idx)

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        Idx = GetPositionBySign(5)
        If Idx <> -1 Then OutOtherNode(Idx)

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo returns False on an empty writing date, but its return value is not tested
        ' here. The later steps still run, and the failure only shows through mysuccess after
        ' zipping.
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

        ' UpdateBidFile is the last statement written before the connection closes.
        UpdateBidFile()

        Tenderfrm.ProgressBar1.Value = 95
        Finally
            ' Runs whether or not a step threw, so the connection is closed before the folder is
            ' zipped or before an exception leaves the sub.
            Closeconnectdatebase()
        End Try
        ' Zipping happens after the connection is closed; a failed zip clears mysuccess even when
        ' every table was written.
        If Not ZipZTFile(ZT_TempPath, strFileName) Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the unpacked copy at ZT_TempPath is deleted and the form is closed and
        ' disposed. On failure the copy stays and the form stays open.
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

#Region "输出节点"
    '取得工程信息
    
    '建立单位、单项等的节点信息
    Public Function OutProject() As Boolean
        ' Writes the single td_Project row: ZT_PGuid as ID, the name from GetPValuebyCode("GCMC"),
        ' and proj_Type fixed at 2. It always returns True; a failing Execute surfaces as an
        ' exception, not as False.
        Dim aSQL As String
        aSQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        aSQL = aSQL & "'" & SqlText(ZT_PGuid) & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(aSQL)
        Return True
    End Function

    ''' <summary>
    ''' Whatever the four locals hold after GetValueList is written; they start as empty strings.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim Time1 As String = ""
        Dim Name As String = ""
        Dim ADesigner As String = ""
        Dim JLer As String = ""
        GetValueList(Time1, Name, ADesigner, JLer)
        
        Dim aSQL As String
        ' The UPDATE has no WHERE clause, so every td_BidInfo row receives these values, including
        ' ZT_PGuid as project ID and DogCode as text.
        aSQL = "update  td_BidInfo  set biin_ProjectID='" & SqlText(ZT_PGuid) & "',biin_Name='"
        aSQL = aSQL & SqlText(Name) & "'"
        aSQL = aSQL & ",biin_Corporate='" & SqlText(ADesigner) & "',biin_Writer='" & SqlText(JLer) & "'"
        aSQL = aSQL & ",biin_WriteDate='" & SqlText(Time1) & "',biin_bugdtdogid='" & SqlText(DogCode.ToString) & "'"
        CNN.Execute(aSQL)
        Return True
    End Function

    ''' <summary>
    ''' Stores the project name, passed through EncryptStr, in FileSource of every BidFile row,
    ''' since the UPDATE has no WHERE clause.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim ASource As String
        ASource = GetPValuebyCode("GCMC")
        Dim aSQL As String
        aSQL = "update BidFile set FileSource='" & SqlText(EncryptStr(ASource)) & "'"
        CNN.Execute(aSQL)
        Return True
    End Function

    ''' <summary>
    ''' Builds the three-level management tree in td_ManageNode_Bid. The root is an all-zero-ID node
    ''' named 整体工程 with IdxCode 001. Under it sits the unit node 单位工程, which uses row 1's GUID and
    ''' IdxCode 001001. Below that comes one child per section row whose column-21 sign is 1, 2 or
    ''' 11. Each total is column 17 plus column 18 of its row; the root and unit both use row 1's.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        '输出节点
        
        '添加单位工程
        Dim aNodeCount As Integer
        Dim GUIDParent As String
        Dim GUIDSelf As String
        Dim aSQL As String
        Dim intEndRow As Integer
        Dim NodeParent As Node
        Dim ZDRow As Integer
        Dim GUIDDW As String
        ' Row 1's column-1 Tag is read, not created, so it must already hold a GUID. Otherwise the
        ' unit node gets an empty ID and every section points to that empty parent.
        GUIDParent = FXMQD.GridM.Cell(1, 1).Tag
        ' Reconnects when the ADODB connection is closed (State 0), so the method does not depend
        ' on Button_Click having opened it.
        If CNN.State = 0 Then connectdatebase()
        aSQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        aSQL = aSQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        aSQL = aSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" &
            "','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(aSQL)
        
        aSQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        aSQL = aSQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        aSQL = aSQL & "('" & ZT_PGuid & "','" & GUIDParent & "','" & "00000000-0000-0000-0000-000000000000" &
            "','" & "001001" & "','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(aSQL)
        
        ' Section ordinal: it starts at 1 and grows only for exported sections, so sections get 1,
        ' 2, 3 in grid order whatever rows lie between them. The number is written as mano_Code
        ' and feeds GetTreedxIndex("001001", n).
        aNodeCount = 1
        With FXMQD.GridM
            ' Scanning starts at row 2 because row 1 has already been written as the unit node.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    
                    ' A section without a GUID gets one here. It is stored back in the Tag, which
                    ' is how OutBudgetNode, OutCostSum and the analysis exports later find the
                    ' same ID for this section.
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    GUIDSelf = .Cell(i, 1).Tag
                    aSQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    aSQL = aSQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & GUIDSelf & "','" & GUIDParent & "','" & GetTreedxIndex("001001", aNodeCount) & "'," & aNodeCount
                    ' Section rows are Type 2 with Count 0 and Budget flag 1; mano_SpecType
                    ' carries the section sign (1, 2 or 11) unquoted, so the Tag must be numeric
                    ' text.
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(aSQL)
                    
                    aNodeCount = aNodeCount + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one permanent-works section and the rows below it to td_BudgetNode_Bid. AIndex is the
    ''' section row, written first with the all-zero node ID and IdxCode 001. The loop then reads
    ''' the ChildrenCount rows that follow it and writes those that qualify. Parent IDs and
    ''' hierarchical IdxCodes are built per level.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim idx As Integer
        Dim level As Integer
        Dim BillPrice As Double
        Dim BillEquPrice As Double
        Dim aSQL As String
        ' Per-level state indexed by the row's level (column-5 Tag). arrRootKey holds the ID of
        ' the latest row seen at that level, arrRootIdx its IdxCode, and arrRootLevel the next
        ' sibling ordinal at that level. A row reads its parent from slot level - 1, so levels
        ' must lie between 1 and 20.
        Dim arrRootKey(20) As String
        Dim arrRootIdx(20) As String
        Dim arrRootLevel(20) As Integer

        Dim Lparent As Integer
        Dim hymark As Integer
        ' Every level's sibling ordinal starts at 1.
        For i As Integer = 0 To 19
            arrRootLevel(i) = 1
        Next
        
        
        With FXMQD.GridM
            Dim BudgetNodeGuid As String
            Dim ManageNodeGuid As String
            Dim SNGUID As Integer
            Dim BudgetCalc As String
            '插入永久节点表 
            ManageNodeGuid = FXMQD.GridM.Cell(1, 1).Tag
            ' The section row's own GUID is written as buno_ManageNodeID on every row of this
            ' section, linking them to the node OutManageNode wrote. The section's own budget row
            ' uses the all-zero ID instead.
            BudgetNodeGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            aSQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            aSQL = aSQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            aSQL = aSQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code) values "
            ' Section row values: amount "1", Type 0, both price adjustments 0, prices and totals
            ' from columns 15 to 18, Source 1, IsPriceAnalysis 0, memo from column 20, job content
            ' from 19, job identity from 7 and code from 5.
            aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & "00000000-0000-0000-0000-000000000000" &
                "','" & "" & "','" & "001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "',0,0,0"
            aSQL = aSQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            aSQL = aSQL & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue
            aSQL = aSQL & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "',0,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(aSQL)


            ' The section's level seeds the stacks with the all-zero ID and 001. A direct child
            ' one level deeper therefore gets the all-zero parent and an IdxCode built from 001.
            Lparent = Int(.Cell(AIndex, 5).Tag)
            arrRootKey(Lparent) = "00000000-0000-0000-0000-000000000000"
            arrRootIdx(Lparent) = "001"
            ' Reads the rows directly below the section, as many as the section node's
            ' ChildrenCount; grid row AIndex + i is tree node AIndex + i + 1.
            For i As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                hymark = -1
                level = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving up the tree restarts the ordinals of every deeper level at 1. Trace with
                ' every row written: levels 2, 3, 3, 2 get ordinals 1, 1, 2, 2. When the second
                ' level-2 row arrives, level 3 is reset, so its children start at 1 again.
                If Lparent > level Then
                    For K As Integer = level + 1 To 19
                        arrRootLevel(K) = 1
                    Next
                End If
                Lparent = level
                idx = arrRootLevel(Lparent)
                ' Key and IdxCode are recorded before the row is tested, so a row that is not
                ' written still becomes the parent of the rows below it. Its ordinal is only
                ' consumed when it is written.
                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                arrRootKey(Lparent) = .Cell(i + AIndex, 1).Tag
                arrRootIdx(Lparent) = GetTreedxIndex(arrRootIdx(Lparent - 1), idx)
                ' hymark 1 needs columns 3 and 6 filled and column 12 empty. hymark 2 needs column
                ' 12 filled as well and DEMC(column 23) False. Any other row keeps -1 and is
                ' skipped; hymark is stored as buno_Type.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And CStr(.Cell(i + AIndex, 12).Text) = "" Then
                    hymark = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And CStr(.Cell(i + AIndex, 12).Text) <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    hymark = 2
                End If

                If hymark <> -1 Then
                    BillPrice = 0
                    BillEquPrice = 0
                    ' The ordinal advances only for written rows, so skipped rows leave no gap in
                    ' sibling numbering.
                    arrRootLevel(Lparent) = idx + 1
                    ' A column-12 value of 0 is written as amount "1"; otherwise the column's text
                    ' is written as it stands.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        BudgetCalc = "1"
                    Else
                        BudgetCalc = .Cell(i + AIndex, 12).Text
                    End If
                    ' Rows whose column 23 reads 暂定价项目 get 1 in buno_IsPriceAnalysis; all other
                    ' rows get 0.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        SNGUID = 1
                    Else
                        SNGUID = 0
                    End If
                    '求暂定材料差价
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        ' Column 17's Tag holds comma-separated values. The first becomes the bid
                        ' price adjustment once there are at least two parts, and the third
                        ' becomes the equipment adjustment once there are at least four. Example:
                        ' "12.5,a,3,b" gives 12.5 and 3, while "12.5" gives 0 and 0.
                        BillPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 3 Then
                        BillEquPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If
                    

                    aSQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    aSQL = aSQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    aSQL = aSQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arrRootKey(Lparent - 1) _
                    & "','" & arrRootIdx(Lparent) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(BudgetCalc) & "'," & hymark
                    aSQL = aSQL & "," & BillPrice & "," & BillEquPrice

                    ' For 暂定价项目 rows an empty price or total cell is written as SQL null instead
                    ' of 0; in VB a String compared with Nothing is also True for "". Each of
                    ' columns 15 to 18 is decided on its own.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        aSQL = aSQL & ",null"
                    Else
                        aSQL = aSQL & "," & .Cell(i + AIndex, 15).DoubleValue
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        aSQL = aSQL & ",null"
                    Else
                        aSQL = aSQL & "," & .Cell(i + AIndex, 16).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        aSQL = aSQL & ",null"
                    Else
                        aSQL = aSQL & "," & .Cell(i + AIndex, 17).DoubleValue
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        aSQL = aSQL & ",null"
                    Else
                        aSQL = aSQL & "," & .Cell(i + AIndex, 18).DoubleValue
                    End If

                    aSQL = aSQL & ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & SNGUID & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"
                    CNN.Execute(aSQL)

                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the sign-4 section and the rows below it to td_MeasuresNode_Bid with the same level
    ''' stacks as OutBudgetNode. Every row uses the all-zero manage node ID, and rows are chosen by
    ''' column-20 Tag "1" rather than by hymark. hymark starts at 0, so written rows carry Type 0, 1
    ''' or 2. There are no equipment columns and no null handling.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim idx As Integer
        Dim level As Integer
        Dim BillPrice As Double
        Dim aSQL As String
        Dim arrRootKey(20) As String
        Dim arrRootIdx(20) As String
        Dim arrRootLevel(20) As Integer

        Dim Lparent As Integer
        Dim hymark As Integer
        For i As Integer = 0 To 19
            arrRootLevel(i) = 1
        Next
        
        
        With FXMQD.GridM
            Dim BudgetNodeGuid As String
            Dim SNGUID As Integer
            Dim BudgetCalc As String
            '插入临时节点表 
            BudgetNodeGuid = "00000000-0000-0000-0000-000000000000"
            ' The all-zero ID is the manage node ID of the section row and every child, and the
            ' section row also uses it as its own node ID.
            aSQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            aSQL = aSQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & "00000000-0000-0000-0000-000000000000" &
                "','" & "" & "','" & "001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            aSQL = aSQL & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            ' Section row: amount "1", Type 1, memo from column 20, price from column 15, total
            ' from column 17, price adjustment 0, Source 1.
            aSQL = aSQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(aSQL)

            Lparent = Int(.Cell(AIndex, 5).Tag)
            arrRootKey(Lparent) = "00000000-0000-0000-0000-000000000000"
            arrRootIdx(Lparent) = "001"
            For i As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                ' Starts at 0, not -1, because hymark here only labels the row; whether it is
                ' written rests on column 20's Tag below.
                hymark = 0
                level = Int(.Cell(i + AIndex, 5).Tag)
                If Lparent > level Then
                    For K As Integer = level + 1 To 19
                        arrRootLevel(K) = 1
                    Next
                End If
                Lparent = level
                idx = arrRootLevel(Lparent)
                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                arrRootKey(Lparent) = .Cell(i + AIndex, 1).Tag
                arrRootIdx(Lparent) = GetTreedxIndex(arrRootIdx(Lparent - 1), idx)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And CStr(.Cell(i + AIndex, 12).Text) = "" Then
                    hymark = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And CStr(.Cell(i + AIndex, 12).Text) <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    hymark = 2
                End If

                ' Only rows whose column-20 Tag trims to "1" are written, and only they advance
                ' the sibling ordinal; the hymark tests above play no part in this choice.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    BillPrice = 0
                    arrRootLevel(Lparent) = idx + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        BudgetCalc = "1"
                    Else
                        BudgetCalc = .Cell(i + AIndex, 12).Text
                    End If
                    '求暂定材料差价
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        ' Only the first comma-separated part of column 17's Tag is used, once the
                        ' Tag has at least two parts; it is written as meno_BidPriceHyder.
                        BillPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    aSQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    aSQL = aSQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arrRootKey(Lparent - 1) _
                    & "','" & arrRootIdx(Lparent) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) _
                    & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(BudgetCalc) & "'," & hymark & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"
                    aSQL = aSQL & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & BillPrice & ",1,'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"
                    CNN.Execute(aSQL)

                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' The section row gets IdxCode 001001, its own GUID and the all-zero parent. The "根" root row
    ''' with the all-zero ID and IdxCode 001 is written last, carrying the section's column-17 total.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim idx As Integer
        Dim level As Integer
        Dim BillPrice As Double
        Dim aSQL As String
        Dim arrRootKey(20) As String
        Dim arrRootIdx(20) As String
        Dim arrRootLevel(20) As Integer

        Dim Lparent As Integer
        Dim hymark As Integer
        For i As Integer = 0 To 19
            arrRootLevel(i) = 1
        Next
        
        
        With FXMQD.GridM
            Dim BudgetNodeGuid As String
            Dim BudgetCalc As String
            Dim NodeCount As Double
            Dim PaySign As Integer
            Dim OtherTotal As Double

            '插入其他节点表 
            BudgetNodeGuid = "00000000-0000-0000-0000-000000000000"

            ' The section's GUID is created here if missing, because it is both the section row's
            ' node ID and the parent key of its direct children.
            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            ' Kept for the root row written after the loop, which reuses the section's column-17
            ' total as both price and total.
            OtherTotal = .Cell(AIndex, 17).DoubleValue


            aSQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            aSQL = aSQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Section row: Type 5, Source 1, PaySign 2. This INSERT lists otno_Source before
            ' otno_PaySign, while the child INSERT lists them the other way round; each VALUES
            ' list follows its own column list.
            aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','" & "001001" & "','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) _
                & "','" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "'," & .Cell(AIndex, 15).DoubleValue _
            & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(aSQL)

            ' Unlike OutBudgetNode, the stacks are seeded with the section's own GUID and 001001,
            ' so direct children name the section row as parent and nest their IdxCodes under
            ' 001001.
            Lparent = Int(.Cell(AIndex, 5).Tag)
            arrRootKey(Lparent) = .Cell(AIndex, 1).Tag
            arrRootIdx(Lparent) = "001001"


            For i As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                level = Int(.Cell(i + AIndex, 5).Tag)
                If Lparent > level Then
                    For K As Integer = level + 1 To 19
                        arrRootLevel(K) = 1
                    Next
                End If
                Lparent = level
                idx = arrRootLevel(Lparent)
                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                arrRootKey(Lparent) = .Cell(i + AIndex, 1).Tag
                arrRootIdx(Lparent) = GetTreedxIndex(arrRootIdx(Lparent - 1), idx)

                ' Children are written only when column 20's Tag trims to "1", and only those
                ' consume a sibling ordinal.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    arrRootLevel(Lparent) = idx + 1
                    ' With 0 in column 12 the amount is "1" and the price field takes the
                    ' column-17 total, so amount times price still equals the total (1 × 500 for a
                    ' total of 500). Otherwise the amount is column 12's text and the price is
                    ' column 15.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        BudgetCalc = "1"
                        NodeCount = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        BudgetCalc = .Cell(i + AIndex, 12).Text
                        NodeCount = .Cell(i + AIndex, 15).DoubleValue

                    End If
                    ' PaySign is converted to Integer from the row's column-21 Tag on assignment,
                    ' so that Tag must hold numeric text.
                    PaySign = .Cell(i + AIndex, 21).Tag
                    aSQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    aSQL = aSQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arrRootKey(Lparent - 1) _
                    & "','" & arrRootIdx(Lparent) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) _
                    & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(BudgetCalc) & "'," & NodeCount
                    ' Children are Type 2 with Source 1 and the row's PaySign.
                    aSQL = aSQL & "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & PaySign & ",2,1)"
                    CNN.Execute(aSQL)

                End If
            Next
            ' The root's Idx and unit are both "根" and its name is "qt"; Type 0 and PaySign 0 set
            ' it apart from the section (Type 5) and child (Type 2) rows.
            aSQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            aSQL = aSQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            aSQL = aSQL & "('" & ZT_PGuid & "','" & BudgetNodeGuid & "','" & "00000000-0000-0000-0000-000000000000" _
                & "','" & "" & "','" & "001" & "','" & "根" & "','qt'"
            aSQL = aSQL & ",'" & "根" & "','" & "1" & "'," & OtherTotal
            aSQL = aSQL & "," & OtherTotal & ",'',0,1,0)"
            CNN.Execute(aSQL)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes to td_BasicList_Bid each FCLK.GRID1 row whose 暂定材料 column reads 暂定价材料. Its ID comes
    ''' from the 招标材料GUID column, which OutBasicListFX_Bid also writes as blfx_BasicListID, tying
    ''' the two tables together.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i As Integer
        Dim aSQL As String
        Dim Imarkid As Integer
        Dim Itype As Integer
        With FCLK.GRID1
            ' bali_State is always 2 and bali_IsBudget always 0 for rows from this method.
            Imarkid = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    Itype = GetBasictypeByCode(.Cell(i, 1).Text)
                    aSQL = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    aSQL = aSQL & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The 用量 quantity is written as quoted text. The price comes from column 8 and
                    ' the price adjustment from column 7. The type is GetBasictypeByCode of the
                    ' code in column 1.
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    aSQL = aSQL & "," & Itype & "," & Imarkid & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(aSQL)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the single td_BidInfo row. The four strings start empty and BodFlag starts as "0";
    ''' whatever GetValueListEx leaves in them is written, with BodFlag going to biin_Cost.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim Time1 As String = ""
        Dim Name As String = ""
        Dim ADesigner As String = ""
        Dim JLer As String = ""
        Dim BodFlag As String = "0"
        GetValueListEx(Time1, Name, ADesigner, JLer, BodFlag)
        Dim achar As String
        Dim aSQL As String
        ' An empty writing date is the only check here. No row is written, mysuccess goes False
        ' and a message is shown, but the caller carries on with the later steps.
        If Time1 = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Whatever achar holds after GetDogAddress(4, achar) is stored as biin_bugdtdogid.
        Call GetDogAddress(4, achar)

        aSQL = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid, biin_Cost) values ("
        aSQL = aSQL & "'" & SqlText(ZT_PGuid) & "','" & SqlText(Name) & "','" & SqlText(ADesigner)
        ' biin_Total is row 1's column 17 plus column 18, the same figure OutManageNode writes for
        ' the root and unit nodes.
        aSQL = aSQL & "','" & SqlText(JLer) & "','" & SqlText(Time1) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(achar) & "','" & SqlText(BodFlag) & "')"

        CNN.Execute(aSQL)
        Return True
    End Function
    
    ''' <summary>
    ''' Writes td_CostSum_Bid in one pass from row 1. Each section with sign 1, 2 or 11 gets a
    ''' CostType 1 row with its own GUID. Each sign-4 row gets CostType 2 and each sign-5 row
    ''' CostType 3, both with the all-zero ID. Finally come a 单位工程 row for row 1's GUID and a 整体工程
    ''' row with the all-zero ID, both CostType 1.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim Total As Double
        Dim Total0 As Double
        Dim aSQL As String
        Total = 0
        Total0 = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Only sign 1, 2 and 11 rows add to Total; each row's figure is column 17 plus
                    ' column 18. Example: sections of 100 + 20 and 50 + 0 give rows of 120 and 50
                    ' and a Total of 170.
                    Total0 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Total = Total + Total0
                    aSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Total0 & ")"
                    CNN.Execute(aSQL)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    Total0 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    aSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Total0 & ")"
                    CNN.Execute(aSQL)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    Total0 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    aSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Total0 & ")"
                    CNN.Execute(aSQL)
                End If
            Next
            aSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & Total & ")"
            CNN.Execute(aSQL)

            ' The 整体工程 figure is read from row 1 rather than summed, so it equals the 单位工程 row
            ' only when row 1's columns 17 and 18 add up to the section sum.
            Total0 = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            aSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            aSQL = aSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'整体工程'," & Total0 & ")"
            CNN.Execute(aSQL)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes td_BasicListFX_Bid from three grids in turn: materials from FCLK.GRID1 with the type
    ''' from GetBasictypeByCode, machinery from FJXK.GRID1 as type 3, and concrete from FHNTK.BG_HNT
    ''' as type 2. Each written row gets a GUID in its column-1 Tag if it has none, used as
    ''' blfx_BasicListFXID. OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid reuse those Tags as
    ''' their row IDs.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i As Integer
        Dim aSQL As String
        Dim Imarkid As Integer
        Dim Imajor As Integer
        Dim Fixprice As Double
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is listed when its 用量 quantity is non-zero, when it is 暂定价材料, or when
                ' its code is C0030, C0031 or C0100 to C0106. Those codes are kept even at zero
                ' quantity; C0100 to C0106 are among the codes OutMachineryAnalysis_Bid matches.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    Imarkid = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' blfx_Major is 1 when the 主材 column holds any text, otherwise 0.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        Imajor = 1
                    Else
                        Imajor = 0
                    End If
                    aSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    aSQL = aSQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Materials: the 用量 quantity goes in as quoted text, the price from column 5,
                    ' the price adjustment from column 6 and the memo from 备注.
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & SqlText(.Cell(i, GRID_COL("用量")).Text) & "'," & .Cell(i, 5).DoubleValue
                    aSQL = aSQL & "," & Imarkid & "," & Imajor & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(aSQL)
                End If
            Next
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Machinery is listed when column 15 is non-zero or the code is J0005 or J0009,
                ' and it carries an empty blfx_BasicListID.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    Imarkid = 3
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' Column 5 is written as the price adjustment only when column 6 is non-zero,
                    ' otherwise 0; the price itself comes from column 8.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        Fixprice = .Cell(i, 5).DoubleValue
                    Else
                        Fixprice = 0
                    End If
                    aSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    aSQL = aSQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & SqlText(.Cell(i, 15).Text) & "'," & .Cell(i, 8).DoubleValue
                    aSQL = aSQL & "," & Imarkid & ",0," & Fixprice & ",'')"
                    CNN.Execute(aSQL)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Concrete is listed only for a non-zero column 15. Name, spec and unit come from
                ' columns 3, 4 and 8, and the price from column 11. Column 9 is the adjustment
                ' when column 10 is non-zero, and no memo is written.
                If .Cell(i, 15).DoubleValue <> 0 Then
                    Imarkid = 2
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        Fixprice = .Cell(i, 9).DoubleValue
                    Else
                        Fixprice = 0
                    End If
                    
                    aSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    aSQL = aSQL & ",blfx_Major,blfx_PriceHyder) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', '" & SqlText(.Cell(i, 15).Text) & "'," & .Cell(i, 11).DoubleValue
                    aSQL = aSQL & "," & Imarkid & ",0," & Fixprice & ")"
                    CNN.Execute(aSQL)
                End If
            Next
        End With

        Return True
    End Function

    '获取某材料的临时表中的位置信息
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        ' Linear scan of the scratch grid from row 1 for a row whose columns 1, 2 and 4 equal the
        ' section GUID, bill GUID and code. It keeps scanning after a hit and returns the last
        ' match, or -1. Rows are only added after a miss, so there is at most one match.
        Dim i As Integer
        Dim result As Integer
        result = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    result = i
                End If
            Next
        End With
        Return result
    End Function
    
     
    ''' <summary>
    ''' Sums, per section and bill, the material quantities listed in column 31 of each bill row,
    ''' then writes one td_BudgetBasicList_Bid row per distinct section, bill and code. A scratch
    ''' FlexCell.Grid collects them: column 1 section GUID, 2 bill GUID, 3 material ID, 4 code, 5
    ''' summed quantity.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim GridTemp As New FlexCell.Grid
        Dim bs() As String

        Dim aSQL As String

        ' Six columns and one row: row 0 is the header, so data rows start at 1, matching the
        ' loops in FindBasicformGrudTemp and the writer below.
        With GridTemp '准备临时表
            .Cols = 6
            .Rows = 1
        End With

        Dim num As Integer
        Dim idx As Integer
        Dim MNGuid As String
        Dim BNGuid As String
        Dim SNCode As String

        MNGuid = ""
        BNGuid = ""
        With FXMQD.GridM
            For num = 1 To .Rows - 1
                ' Any section row, including signs 4 and 5, replaces the current section GUID; the
                ' bill rows that follow use it until the next section.
                If .Cell(num, 21).Tag = "1" Or .Cell(num, 21).Tag = "2" Or .Cell(num, 21).Tag = "11" Or .Cell(num, 21).Tag = "4" Or .Cell(num, 21).Tag = "5" Then
                    MNGuid = .Cell(num, 1).Tag
                ' A bill row has columns 3 and 12 filled and DEMC(column 23) False, the same bill
                ' test the other exports use.
                ElseIf .Cell(num, 3).Text <> "" And .Cell(num, 12).Text <> "" And Not DEMC(.Cell(num, 23).Text) Then
                    BNGuid = .Cell(num, 1).Tag
                    ' Column 31 holds code,quantity pairs; "C1,2,C2,1.5,C1,0.5" yields C1 = 2.5
                    ' and C2 = 1.5. A trailing comma makes the length odd: "C1,2," splits into 3
                    ' parts and CInt(0.5) rounds to 0, so only the first pair is read. Longer odd
                    ' lists reach the empty last part, which the empty-code test skips.
                    bs = Split(.Cell(num, 31).Text, ",")
                    For ii As Integer = 0 To CInt(bs.Length / 2 - 1)
                        If bs(ii * 2) <> "" Then
                            idx = FindBasicformGrudTemp(MNGuid, BNGuid, bs(ii * 2), GridTemp)
                            ' A new key appends a row seeded with this quantity. An existing key
                            ' adds to the stored sum; Val turns non-numeric text into 0.
                            If idx = -1 Then
                                GridTemp.AddItem("", True)
                                idx = GridTemp.Rows - 1
                                GridTemp.Cell(idx, 5).Text = Val(bs(ii * 2 + 1))
                            Else
                                GridTemp.Cell(idx, 5).Text = GridTemp.Cell(idx, 5).DoubleValue + Val(bs(ii * 2 + 1))
                            End If
                            GridTemp.Cell(idx, 1).Text = MNGuid
                            GridTemp.Cell(idx, 2).Text = BNGuid

                            ' The first "|"-separated part of GetTenderBasicInfo(code, 0) becomes
                            ' the material ID written as bubl_BasicListID.
                            SNCode = GetTenderBasicInfo((bs(ii * 2)), 0)
                            GridTemp.Cell(idx, 3).Text = SNCode.Split("|").GetValue(0)
                            GridTemp.Cell(idx, 4).Text = bs(ii * 2)
                        End If
                    Next
                End If
            Next
        End With
        With GridTemp
            For num = 1 To .Rows - 1
                aSQL = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The summed quantity is written as quoted text.
                aSQL = aSQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(num, 1).Text) & "','" & SqlText(.Cell(num, 2).Text) & "','" & SqlText(.Cell(num, 3).Text) & "','" & .Cell(num, 5).DoubleValue & "')"
                CNN.Execute(aSQL)
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes the quota lines of a referenced bill (ANode) under the bill that references it. Each
    ''' quota's quantity is scaled by this bill's quantity over the referenced bill's column-12
    ''' quantity, which must be non-zero. Example: referenced bill 200, this bill 50, quota 400 at
    ''' price 3 gives amount 100 and total 300.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        '*******************明细节点起算
        Dim rootindex As Integer
        Dim C_bdcalc As Double
        With FXMQD.GridM
            C_bdcalc = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            Dim aSQL As String
            Dim DNode As Node
            ' Only direct children of ANode are visited, and only those with text in column 6 are
            ' written.
            For i As Integer = 1 To ANode.Nodes.Count()
                DNode = ANode.Nodes(i)
                If Not DNode Is Nothing Then
                    rootindex = DNode.AbsIndex - 1
                    If CStr(.Cell(rootindex, 6).Text) <> "" Then
                        ' The quota ID is the child row's own column-1 Tag. The same quota written
                        ' under the referenced bill and under each referencing bill therefore
                        ' shares one ID.
                        If .Cell(rootindex, 1).Tag = "" Then .Cell(rootindex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        aSQL = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        aSQL = aSQL & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(rootindex, 1).Tag _
                        & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(rootindex, 3).Text) & "','" & SqlText(.Cell(rootindex, 5).Text) & "', '" & SqlText(.Cell(rootindex, 6).Text) & "', '" & SqlText(.Cell(rootindex, 10).Text)
                        aSQL = aSQL & "','" & Formatprice(.Cell(rootindex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ' The total multiplies the already formatted amount by the column-15 price
                        ' and formats again, so it follows the rounded amount rather than the raw
                        ' ratio.
                        aSQL = aSQL & "," & .Cell(rootindex, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(rootindex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(rootindex, 15).DoubleValue) & ",'" & SqlText(.Cell(rootindex, 20).Text) & "')"
                        CNN.Execute(aSQL)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, the quota lines under each bill of the permanent sections. AMGuid
    ''' follows the section: signs 1, 2 and 11 set it, and 4 and 5 clear it, so nothing under those
    ''' two is written. A 引用单价 bill expands the referenced bill's quotas through
    ''' OutBudgetCalc_Bidyyqd. A bill with no child nodes, other than 暂定价项目, becomes its own single
    ''' quota, and child rows of a bill become its quotas.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim aSQL As String
        Dim AMGuid As String
        Dim ABGuid As String
        Dim TheNode As Node
        Dim TheChildNode As Node
        AMGuid = ""
        ABGuid = ""
        With FXMQD.GridM
            ' Starts at row 2; row i is tree node i + 1.
            For i = 2 To .Rows - 1
                TheChildNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABGuid = .Cell(i, 1).Tag
                    If .Cell(i, 23).Text = "引用单价" And AMGuid <> "" Then
                        ' GetBillyyPostion resolves the referenced bill from column 15's Tag; when
                        ' it returns Nothing this bill gets no quota lines.
                        TheNode = GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not TheNode Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, TheNode)
                        End If
                    ElseIf TheChildNode.Nodes.Count() = 0 And .Cell(i, 23).Text <> "暂定价项目" And AMGuid <> "" Then
                        ' A bill written as its own quota uses a separate GUID in column 29's Tag
                        ' as quota ID, since column 1's Tag already identifies the bill.
                        If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = Guid.NewGuid.ToString.ToUpper
                        aSQL = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        aSQL = aSQL & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 29).Tag _
                        & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        aSQL = aSQL & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(aSQL)
                    End If
                Else
                    ' A row that is neither a section nor a bill is written only when its parent
                    ' row passes the bill test. ABGuid holds the most recent bill row's GUID,
                    ' which is that parent when its children follow it directly.
                    If .Cell(TheChildNode.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(TheChildNode.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(TheChildNode.Parent.AbsIndex - 1, 23).Text) Then
                        If AMGuid <> "" Then
                            If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                            aSQL = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            aSQL = aSQL & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 1).Tag _
                            & "'"
                            aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            aSQL = aSQL & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(aSQL)
                        End If
                    End If
                End If
            Next
        End With
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Joins the column-3 texts of the node and its ancestors with "-", outermost first. It stops
    ''' at the first ancestor whose column-5 level is 1 or less, which is left out. Example: levels
    ''' 3, 2, 1 with texts "2", "1", "A" give "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim result As String
        Dim tmpNode As Node
        tmpNode = Anode
        result = ""
        Do While Not tmpNode Is Nothing And Val(FXMQD.GridM.Cell(tmpNode.AbsIndex - 1, 5).Tag) > 1
            If result = "" Then
                result = FXMQD.GridM.Cell(tmpNode.AbsIndex - 1, 3).Text
            Else
                result = FXMQD.GridM.Cell(tmpNode.AbsIndex - 1, 3).Text & "-" & result
            End If
            tmpNode = tmpNode.Parent
        Loop
        Return result
    End Function

    ''' <summary>
    ''' Shows one message box per direct child of ANode with its row index, its column-6 text and
    ''' the parent row's column-6 text, separated by "|"; nothing is written.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim rootindex As Integer
        Dim DNode As Node

        For i As Integer = 1 To ANode.Nodes.Count()
            DNode = ANode.Nodes(i)
            If Not DNode Is Nothing Then
                rootindex = DNode.AbsIndex - 1
                MsgBox(rootindex & "|" & FXMQD.GridM.Cell(rootindex, 6).Text & "|" & FXMQD.GridM.Cell(DNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes td_PriceAnalysis_Bid, the unit price breakdown of each bill in a permanent section.
    ''' For each bill it writes one line per resource pair in column 37. When column 27 holds data
    ''' it adds a fixed series of cost lines, from 直接工程费小计 to 合计. xuhao numbers the lines, restarts
    ''' at 1 per bill, and becomes each line's IdxCode through GetTreedxIndex("", xuhao).
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        '用量系数
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim YLXS As Double
        Dim aSQL As String
        Dim AMGuid As String
        Dim ABGuid As String
        Dim tmpBasiccolumn() As String
        Dim xuhao As Integer
        Dim tmpIdx As String
        Dim tmpSN As String
        Dim YJFBGuid As String
        Dim YJFBIdx As Integer
        Dim TheNode As Node
        Dim PAGuid As String
        AMGuid = ""
        ABGuid = ""
        tmpSN = ""
        Dim tmpCode() As String
        Dim tmpData() As String
        ' The coefficient from GetPValuebyCode("JDXS") only scales the final 合计 line.
        YLXS = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            ' Row i is tree node i + 1; GetIdx on that node gives each bill's pran_Idx path.
            For i = 1 To .Rows - 1
                tmpCode = Strings.Split(.Cell(i, 26).Text, ",")
                '把下面用到的节点先取出
                TheNode = m_Root.FindNode(i + 1)
                If TheNode.Parent.ChildrenCount > 1 Then
                    tmpIdx = Replace(TheNode.Key, "N", "@")
                Else
                    tmpIdx = ""
                End If
                

                ' Section tracking works as in OutBudgetCalc_Bid: signs 1, 2 and 11 set AMGuid, 4
                ' and 5 clear it, and a bill is analysed only while AMGuid is set.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf AMGuid <> "" And .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABGuid = .Cell(i, 1).Tag
                    xuhao = 1
                    ' A 引用单价 bill takes its resources and cost figures from the referenced bill's
                    ' row when that row is found, and from its own row otherwise. Name, code, unit
                    ' and memo still come from its own row i.
                    If Trim(.Cell(i, 23).Text) = "引用单价" AndAlso Not GetBillyyPostion(.Cell(i, 15).Tag) Is Nothing Then
                        YJFBIdx = GetBillyyPostion(.Cell(i, 15).Tag).AbsIndex - 1
                    Else
                        YJFBIdx = i
                    End If
                    ' Column 37 holds code,amount pairs, and column 27 holds comma-separated cost
                    ' figures read by position. Resource lines read tmpData(19), so column 27
                    ' needs at least 20 parts; the cost lines read up to tmpData(29), so it needs
                    ' at least 30.
                    YJFBGuid = .Cell(YJFBIdx, 37).Text
                    tmpData = Strings.Split(.Cell(YJFBIdx, 27).Text, ",")
                    PAGuid = GetIdx(TheNode)
                    If Trim(.Cell(YJFBIdx, 37).Text) <> "" Then
                        ' Same CInt(Length / 2 - 1) pair bound and empty-code skip as
                        ' OutBudgetBasicList_Bid.
                        For j = 0 To CInt(YJFBGuid.Split(",").Length / 2 - 1)
                            If YJFBGuid.Split(",").GetValue(j * 2) <> "" Then
                                '费用
                                tmpSN = GetTenderBasicInfo(YJFBGuid.Split(",").GetValue(j * 2), 1)
                                ' GetTenderBasicInfo(code, 1) returns "|"-separated parts. Part 0
                                ' is written as the resource ID, part 2 as the name, part 3 as the
                                ' unit and part 4 as the price.
                                Dim tmpSNParts() As String = tmpSN.Split("|")
                                ' A resource whose unit part is "%" and whose code part starts
                                ' with C or J is written with unit "元".
                                If tmpSNParts(3) = "%" And Left(tmpSNParts(1), 1) = "C" Then
                                    tmpSNParts(1) = "C0030"
                                    tmpSNParts(3) = "元"

                                ElseIf tmpSNParts(3) = "%" And Left(tmpSNParts(1), 1) = "J" Then
                                    tmpSNParts(1) = "J0005"
                                    tmpSNParts(3) = "元"
                                End If
                                tmpSN = String.Join("|", tmpSNParts)
                                aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                                aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                                aSQL = aSQL & ",'" & SqlText(tmpSN.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                ' pran_FixAmount is tmpData(19) divided by the bill's column-15
                                ' value, rounded to a whole number and followed by the bill's unit
                                ' text. Example: 1000 / 10 with unit m3 gives "100m3".
                                aSQL = aSQL & ",'" & Math.Round(Val(tmpData(19)) / .Cell(i, 15).DoubleValue, 0) _
                                & SqlText(.Cell(i, 10).Text) & "','" & SqlText(tmpSN.Split("|").GetValue(2)) & "','" & SqlText(tmpSN.Split("|").GetValue(3)) & "','" & SqlText(YJFBGuid.Split(",").GetValue(j * 2 + 1))
                                ' The line total is the resource price times its amount from
                                ' column 37, and pran_CostType is GetBasictypeByCode of the
                                ' resource code.
                                aSQL = aSQL & "','" & Val(tmpSN.Split("|").GetValue(4)) & "'," & Val(tmpSN.Split("|").GetValue(4)) * Val(YJFBGuid.Split(",").GetValue(j * 2 + 1))
                                aSQL = aSQL & ",1," & GetBasictypeByCode(YJFBGuid.Split(",").GetValue(j * 2)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(aSQL)
                                xuhao = xuhao + 1
                            End If
                        Next
                    End If

                    '进行分列
                    tmpCode = Strings.Split(.Cell(YJFBIdx, 26).Text, ",")
                    If .Cell(YJFBIdx, 27).Text <> "" Then
                        '不含其他费用的，把其他费用要加进去
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        ' Each cost line gets a fresh random GUID as BasicListFXID because it
                        ' matches no resource row; its CostType (4, 5, 6, 7, 12, 9, 10, 999)
                        ' identifies the line.
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "直接工程费小计" & "','" & "元" & "',''"
                        aSQL = aSQL & ",''," & tmpData(3) & ",1,4 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        ' Percentage lines carry rate, base and amount: 措施费 uses tmpData(4) and
                        ' (5), 间接费 (6) and (7), 利润 (8) and (9), and 税金 (11) and (12). These
                        ' figures are concatenated unquoted, so they must be numeric text.
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "措施费" & "','" & "元" & "','" & SqlText(tmpCode(0)) & "%'"
                        aSQL = aSQL & ",'" & SqlText(tmpData(4)) & "'," & tmpData(5)
                        aSQL = aSQL & ",1,5 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "直接费" & "','" & "元" & "',''"
                        aSQL = aSQL & ",''," & tmpData(6)
                        aSQL = aSQL & ",1,6 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "间接费" & "','" & "元" & "','" & SqlText(tmpCode(1)) & "%'"
                        aSQL = aSQL & ",'" & SqlText(tmpData(6)) & "'," & tmpData(7)
                        aSQL = aSQL & ",1,7 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "利润" & "','" & "元" & "','" & SqlText(tmpCode(2)) & "%'"
                        aSQL = aSQL & ",'" & SqlText(tmpData(8)) & "'," & tmpData(9)
                        aSQL = aSQL & ",1,8 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "人工补差" & "','" & "元" & "',''"
                        aSQL = aSQL & ",''," & tmpData(29)
                        aSQL = aSQL & ",1,12 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "材料补差" & "','" & "元" & "',''"
                        aSQL = aSQL & ",''," & tmpData(10)
                        aSQL = aSQL & ",1,9 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "税金" & "','" & "元" & "','" & SqlText(tmpCode(3)) & "%'"
                        aSQL = aSQL & ",'" & SqlText(tmpData(11)) & "'," & tmpData(12)
                        aSQL = aSQL & ",1,10 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1
                        aSQL = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        aSQL = aSQL & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        aSQL = aSQL & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & "00000000-0000-0000-0000-000000000000'"
                        aSQL = aSQL & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", xuhao) & "', '" & SqlText(PAGuid) & "', '" & SqlText(.Cell(i, 32).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                        aSQL = aSQL & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "合计" & "','" & "元" & "',''"
                        ' 合计 is tmpData(28) times the JDXS coefficient; 250 with a coefficient of
                        ' 1.1 gives 275.
                        aSQL = aSQL & ",''," & Val(tmpData(28)) * YLXS
                        aSQL = aSQL & ",1,999 ,'')"
                        CNN.Execute(aSQL)
                        xuhao = xuhao + 1


                    End If
                Else
                    ' Rows whose parent passes the bill test only advance xuhao; nothing is
                    ' written for them.
                    If .Cell(TheNode.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(TheNode.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(TheNode.Parent.AbsIndex - 1, 23).Text) Then
                        xuhao = xuhao + 1
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns "price|category" for the first FCLK.GRID1 row whose column-1 code matches: the price
    ''' from column 5, the category from 材料分类. An unknown code returns "|", so splitting still
    ''' yields two parts and Val of the empty price is 0.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        '返回 单价|类型
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    Return .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text
                End If
            Next
        End With
        Return "|"
    End Function

    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per FHNTK.BG_HNT mix with a non-zero column 15 and a
    ''' composition in column 12. Column 12 lists code,quantity,factor triples. Each material's
    ''' GetBasicPrice category picks one of six amount/price/total slot groups; 碎石, 卵石 and 石子 share
    ''' one group, and unmatched categories are ignored.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim SNCount As String
        Dim tmpBasiccolumn() As String
        Dim tmpBasic() As String
        Dim SNArray(18) As String
        Dim aSQL As String
        Dim ABGuid As Integer
        Dim SNGUID As String
        ' Running sequence number written as coan_Idx; it counts only written mixes, starting at
        ' 1.
        ABGuid = 1
        Dim ASourceCode As String
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then

                    ' All 18 slots are reset to "0" for each mix, so a missing ingredient is
                    ' written as zeros.
                    For k = 0 To 17
                        SNArray(k) = "0"
                    Next

                    tmpBasiccolumn = Strings.Split(.Cell(i, 12).Text, ",")
                    ' Triple bound CInt(Length / 3 - 1): six parts give k = 0 and 1, and a
                    ' trailing comma (seven parts) gives CInt(1.33) = 1, the same.
                    For k = 0 To CInt(tmpBasiccolumn.Length / 3 - 1)
                        If tmpBasiccolumn(k * 3) <> "" Then
                            ASourceCode = GetBasicPrice(tmpBasiccolumn(k * 3))

                            tmpBasic = Strings.Split(ASourceCode, "|")
                            SNGUID = tmpBasic(1)
                            ' Amount is quantity × factor through FormatAmount, and total is price
                            ' × that amount through Formatprice. Example: 300 × 1.05 = 315 at
                            ' price 0.4 gives 126 before formatting. A later material of the same
                            ' category overwrites the earlier one.
                            If SNGUID = "水泥" Then
                                SNArray(0) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(1) = Val(tmpBasic(0))
                                SNArray(2) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(0)))
                            ElseIf (SNGUID = "砂") Then
                                SNArray(3) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(4) = Val(tmpBasic(0))
                                SNArray(5) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(3)))

                            ElseIf (SNGUID = "碎石" Or SNGUID = "卵石" Or SNGUID = "石子") Then
                                SNArray(6) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(7) = Val(tmpBasic(0))
                                SNArray(8) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(6)))

                            ElseIf (SNGUID = "水") Then
                                SNArray(9) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(10) = Val(tmpBasic(0))
                                SNArray(11) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(9)))

                            ElseIf (SNGUID = "粉煤灰") Then
                                SNArray(12) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(13) = Val(tmpBasic(0))
                                SNArray(14) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(12)))

                            ElseIf (SNGUID = "外加剂") Then
                                SNArray(15) = FormatAmount(tmpBasiccolumn(k * 3 + 1) * Val(tmpBasiccolumn(k * 3 + 2)))
                                SNArray(16) = Val(tmpBasic(0))
                                SNArray(17) = Formatprice(Val(tmpBasic(0)) * Val(SNArray(15)))
                            End If
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper

                    aSQL = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    aSQL = aSQL & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal"
                    aSQL = aSQL & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,coan_WJJAmount,coan_WJJPrice"
                    aSQL = aSQL & ",coan_WJJTotal,coan_CLJC) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & ABGuid & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    ' Column 9's text goes in unquoted as the price, so it must be numeric.
                    ' Amounts are quoted while unit prices and totals are not, and column 10 feeds
                    ' coan_CLJC.
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    aSQL = aSQL & ",'" & SNArray(0) & "'," & SNArray(1) & "," & SNArray(2)
                    aSQL = aSQL & ",'" & SNArray(3) & "'," & SNArray(4) & "," & SNArray(5)
                    aSQL = aSQL & ",'" & SNArray(6) & "'," & SNArray(7) & "," & SNArray(8)
                    aSQL = aSQL & ",'" & SNArray(9) & "'," & SNArray(10) & "," & SNArray(11)
                    aSQL = aSQL & ",'" & SNArray(12) & "'," & SNArray(13) & "," & SNArray(14)
                    aSQL = aSQL & ",'" & SNArray(15) & "'," & SNArray(16) & "," & SNArray(17)
                    aSQL = aSQL & "," & .Cell(i, 10).DoubleValue & ")"
                    CNN.Execute(aSQL)
                    ABGuid = ABGuid + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per FJXK.GRID1 machine with a non-zero column 15 and
    ''' a resource list in column 12. The list holds code,quantity pairs. Eight fixed codes each
    ''' fill a quantity/price/total group, priced by GetBasicPrice; other codes are ignored.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim SNCount As String
        Dim tmpBasiccolumn() As String
        Dim tmpBasic() As String
        Dim SNArray(24) As String
        Dim aSQL As String
        Dim ABGuid As Integer
        Dim SNGUID As String
        ABGuid = 1
        Dim ASourceCode As String
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    ' All 24 slots are reset to "0" for each machine.
                    For k = 0 To 23
                        SNArray(k) = "0"
                    Next

                    tmpBasiccolumn = Strings.Split(.Cell(i, 12).Text, ",")
                    For k = 0 To CInt(tmpBasiccolumn.Length / 2 - 1)
                        If tmpBasiccolumn(k * 2) <> "" Then
                            ASourceCode = GetBasicPrice(tmpBasiccolumn(k * 2))
                            tmpBasic = Strings.Split(ASourceCode, "|")
                            SNGUID = tmpBasiccolumn(k * 2)
                            ' Slots follow the column order: C0002 first, then C0100 to C0104,
                            ' then C0106, then C0105 last. Unlike the concrete export, nothing is
                            ' formatted: C0002 quantity 1.5 at price 50 gives 1.5, 50 and 75.
                            If SNGUID = "C0002" Then
                                SNArray(0) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(1) = Val(tmpBasic(0))
                                SNArray(2) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0100" Then
                                SNArray(3) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(4) = Val(tmpBasic(0))
                                SNArray(5) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0101" Then
                                SNArray(6) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(7) = Val(tmpBasic(0))
                                SNArray(8) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0102" Then
                                SNArray(9) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(10) = Val(tmpBasic(0))
                                SNArray(11) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0103" Then
                                SNArray(12) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(13) = Val(tmpBasic(0))
                                SNArray(14) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0104" Then
                                SNArray(15) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(16) = Val(tmpBasic(0))
                                SNArray(17) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf SNGUID = "C0106" Then
                                SNArray(18) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(19) = Val(tmpBasic(0))
                                SNArray(20) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))

                            ElseIf (SNGUID = "C0105") Then
                                SNArray(21) = Val(tmpBasiccolumn(k * 2 + 1))
                                SNArray(22) = Val(tmpBasic(0))
                                SNArray(23) = Val(tmpBasic(0)) * Val(tmpBasiccolumn(k * 2 + 1))
                            End If
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper

                    aSQL = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    aSQL = aSQL & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    aSQL = aSQL & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    aSQL = aSQL & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    aSQL = aSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & ABGuid & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Column 5's text goes in unquoted as maan_Price. Columns 9 and 10 go to
                    ' maan_FirPrice and maan_SecPrice, and column 6 feeds maan_JXJC.
                    aSQL = aSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    aSQL = aSQL & ",'" & SNArray(0) & "'," & SNArray(1) & "," & SNArray(2)
                    aSQL = aSQL & ",'" & SNArray(3) & "'," & SNArray(4) & "," & SNArray(5)
                    aSQL = aSQL & ",'" & SNArray(6) & "'," & SNArray(7) & "," & SNArray(8)
                    aSQL = aSQL & ",'" & SNArray(9) & "'," & SNArray(10) & "," & SNArray(11)
                    aSQL = aSQL & ",'" & SNArray(12) & "'," & SNArray(13) & "," & SNArray(14)
                    aSQL = aSQL & ",'" & SNArray(15) & "'," & SNArray(16) & "," & SNArray(17)
                    aSQL = aSQL & ",'" & SNArray(18) & "'," & SNArray(19) & "," & SNArray(20)
                    aSQL = aSQL & ",'" & SNArray(21) & "'," & SNArray(22) & "," & SNArray(23)
                    aSQL = aSQL & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(aSQL)
                    ABGuid = ABGuid + 1
                End If
            Next
        End With
        Return True
    End Function
End Class

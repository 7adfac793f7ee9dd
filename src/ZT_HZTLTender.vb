' Exports the bill-of-quantities data held in the FXMQD.GridM and FCLK.GRID1 grids into a tender
' file. A file is copied from ZT_MbPath to ZT_TempPath, rows are inserted through CNN table by
' table, and the result is copied to the path typed in Tenderfrm.TextBox1. Button_Click drives the
' run in a fixed order and moves the form's progress bar and label between steps. OutManageNode
' stamps GUIDs into the column 1 tags of the grid, and the later budget and cost-sum writers reuse
' those tags as keys. Column 21 tags mark sections, column 5 tags give each row's tree level, and
' every writer shares ZT_PGuid and the mysuccess flag.
Imports FlexCell

Public Class ZT_HZTLTender
    ''' <summary>
    ''' Run-wide result flag: set True at the start of Button_Click and cleared by any step that
    ''' cannot find its section or data; only its final value decides between the success and
    ''' failure paths.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    '   当前列
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Entry point of the export; every other writer in this class is called from here in a fixed
    ''' order, and that order matters because later steps read grid tags filled by earlier ones.
    ''' </summary>
    Public Sub Button_Click()

        Dim ExcelFileName As String

        '	设置进度条状态
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        '   判断是否为空
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        '   取出文件名
        ExcelFileName = Tenderfrm.TextBox1.Text
        '   如果GUID为空,创建GUID
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid().ToString().ToUpper()
        End If
        '   删除文件

        '   保存文件名称
        If My.Computer.FileSystem.FileExists(ExcelFileName) Then
            My.Computer.FileSystem.DeleteFile(ExcelFileName)
        End If

        ' Each missing section below clears this flag but does not stop the run; the remaining
        ' sections are still written.
        mysuccess = True
        '	导入成功标志
        '	初始化控制台数据
        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        '   拷贝模具
        FileCopy(ZT_MbPath, ZT_TempPath)
        '	连接数据库文件
        Call connectdatebase()
        ' Try with Finally and no Catch: the connection is closed even when a writer throws, but
        ' the exception still propagates, so the final copy and the success or failure messages
        ' are then skipped.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        '	项目划分表
        OutProject()	 '项目表
        '	输出项目版本信息表
        OutVerInfo()	 '项目版本表
        '   项目管理单元
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        Dim Rowindex As Integer

        ' Signs 1, 2 and 11 are the three permanent-works sections written by OutBudgetNode; 4
        ' goes to OutMeasuresNode and 5 to OutOtherNode. GetPositionBySign returns -1 when no row
        ' carries the sign.
        Rowindex = GetPositionBySign(1)
        If Rowindex <> -1 Then
            OutBudgetNode(Rowindex)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Rowindex = GetPositionBySign(2)
        If Rowindex <> -1 Then
            OutBudgetNode(Rowindex)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Rowindex = GetPositionBySign(11)
        If Rowindex <> -1 Then
            OutBudgetNode(Rowindex)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        Rowindex = GetPositionBySign(4)
        If Rowindex <> -1 Then

            OutMeasuresNode(Rowindex)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Rowindex = GetPositionBySign(5)
        If Rowindex <> -1 Then

            OutOtherNode(Rowindex)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Reads a different grid, FCLK.GRID1, so its position in the sequence does not depend on
        ' the GridM tags set above.
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()

        '	写入数据库文件
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
            '   关闭数据库
            Call Closeconnectdatebase()
        End Try
        '   拷贝文件，下一行不能插入
        FileCopy(ZT_TempPath, ExcelFileName)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temp file is deleted and the form is closed and disposed; on failure the
        ' form stays open and the copied file remains at the target path.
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
    ''' Writes the single td_Project row: the eight strings passed to GetValueList6 supply the text
    ''' columns, proj_Type is fixed at 2, and ZT_AreaID is placed unquoted as a number. Returns
    ''' False and clears mysuccess when PName is empty, in which case nothing is inserted.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim PName As String = ""
        Dim UnitCode As String = ""
        Dim WriteUnit As String = ""
        Dim WriteManager As String = ""
        Dim Writer As String = ""
        Dim Extension As String = ""
        Dim Classs As String = ""
        Dim WriteDate As String = ""
        Dim proj_Type As String
        Dim sql As String

        '	第1步：准备数据
        '   取得变量 (控制制台数据)
        Call GetValueList6(PName, UnitCode, WriteUnit, WriteManager, Writer, WriteDate, Extension, Classs)

        '	第2步：检查数据
        If PName = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        '	第3步：插入项目记录
        '	写项目表
        sql = "INSERT INTO  td_Project  " & _
              "(proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_WriteManager,Proj_Writer,proj_WriteDate) " & _
              "values ("
        ' Values are appended positionally, so their order here must match the column list above
        ' one for one; each free-text value goes through SqlText so an embedded quote cannot end
        ' the literal early.
        sql = sql & "'" & ZT_PGuid & "'," + ZT_AreaID + ",2"
        sql = sql & ",'" & SqlText(WriteDate) & "','" & SqlText(Writer) & "','" & SqlText(UnitCode) & "'"
        sql = sql & ",'" & SqlText(WriteUnit) & "','" & SqlText(WriteManager) & "','" & SqlText(PName) & "')"
        CNN.Execute(sql)
        Return True

    End Function

    ''' <summary>
    ''' Inserts one td_VerInfo row for the project with vein_Budget fixed at 3 and vein_Struct at 1;
    ''' it needs CNN to be open already.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim sql As String
        sql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) " & _
                  "values ("
        '   插入版本表
        sql = sql & "'" & ZT_PGuid & "'," + ZT_AreaID + "," & 3 & "," & 1 & ")"

        CNN.Execute(sql)

        Return True
    End Function

    ''' <summary>
    ''' Has no WHERE clause, so it updates every row of TenderFile: it sets Area and stores in
    ''' FileSourceDJ the EncryptStr result of the project GUID joined to a fixed suffix.
    ''' </summary>
    Public Function UpdateTenderFile() As Boolean
        Dim Tender_Data As String
        Dim Sql As String

        Sql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid + ";FILE_SIGNATURE_SALT") & "'"

        CNN.Execute(Sql)
        Return True

    End Function

    ''' <summary>
    ''' Builds the management-node tree: a root "整体工程" row with the all-zero ID and index code 001,
    ''' one unit row under it at 001001 keyed by grid row 1, and one child per section row whose
    ''' sign is 1, 2 or 11.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim mName As String
        Dim mCode As String
        Dim mGuid As String
        Dim mUnitGuid As String


        Dim isStruct As Boolean ''工程项目分解结构： false为划分表  true 为清单分解结构

        '   判断是否有GUID,
        With FXMQD.GridM
            ' Row 1's tag becomes the unit node ID; it is created only when empty, so a second
            ' export reuses the same ID. OutCostSum later writes the unit total under this tag.
            If .Cell(1, 1).Tag = "" Then
                .Cell(1, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
            End If
            '   第1行为工程项目表
            mUnitGuid = .Cell(1, 1).Tag
        End With

        ' Opens the connection again when CNN.State is 0, so this method can also be called
        ' without the connection set up by Button_Click.
        If CNN.State = 0 Then connectdatebase()

        '   若是清单分解结构，要插入工程项目
        '   插入0号项目记录
        Dim Sql As String
        Sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type," _
                            + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' The root has an empty parent and type 0; the last two flags, 1 and 1, are given to the
        ' root only and not to the unit or section rows.
        Sql = Sql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(Sql)
        '   插入1号项目记录
        '   只插入单位工程 ，不插入分部工程 函数GetPrefixIdxCode(Code)

        Sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type," _
                + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        Sql = Sql + "('" + ZT_PGuid + "','" + mUnitGuid + "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"

        CNN.Execute(Sql)

        Dim mexclude As Boolean
        Dim mParentCode As String
        Dim AIdx As Integer
        ' AIdx counts only the rows that are written, so child codes and mano_Code run 1, 2, 3
        ' with no gaps even when other sections sit between them in the grid.
        AIdx = 1
        With FXMQD.GridM
            ' Starts at row 2 because row 1 is the unit row written above; the section's sign is
            ' copied into mano_SpecType, so each child keeps its 1, 2 or 11.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then   '   是否是建筑工程

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' The GUID is written back into the grid tag; OutBudgetNode reads it as
                    ' buno_ManageNodeID and OutCostSum as cosu_ManageNodeID, which links their
                    ' rows to this node.
                    mGuid = .Cell(i, 1).Tag
                    Sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type," _
                        + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    Sql = Sql + "('" + ZT_PGuid + "','" + mGuid + "','" + mUnitGuid + "','" + GetTreedxIndex("001001", AIdx) + "'," & AIdx & ""
                    Sql = Sql + ",'" + SqlText(.Cell(i, 6).Text) + "',2,0," + .Cell(i, 21).Tag + ",1,0,0)"
                    CNN.Execute(Sql)
                    AIdx = AIdx + 1
                End If
            Next i
        End With
        Return True

    End Function

    ''' <summary>
    ''' Linear scan from row 0 that returns the first row whose column 21 tag equals Asign, or -1.
    ''' Integer arguments such as 11 arrive converted to the string "11", so a match needs the tag
    ''' text to be exactly that.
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
    ''' Writes one permanent-works section and its descendant rows to td_BudgetNode. AIndex is the
    ''' section row. The loop count comes from m_Root.FindNode(AIndex + 1).ChildrenCount, and rows
    ''' AIndex+1 onward are read in order.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean


        Dim mIdxCode(20) As String
        Dim mCIdx As Integer
        Dim mNextIdx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim mParentCode As String
        Dim mDai As Integer
        Dim mcount As String
        Dim MemoNum As Integer
        Dim mPreviousCell1ID(20) As String
        Dim mPreviousCell1Code(20) As String

        Dim ItemType As Integer
        ' MeNumCurrent(level) holds the next sibling number at that level. mPreviousCell1ID and
        ' mPreviousCell1Code hold the ID and index code of the latest row seen at each level,
        ' which become the parent for the next deeper row.
        Dim MeNumCurrent(20) As Integer
        Dim mCode As String

        For i = 0 To 19
            MeNumCurrent(i) = 1
        Next

        Dim myDai As String
        Dim Fabao As String
        With FXMQD.GridM
            Fabao = FXMQD.GridM.Cell(1, 1).Tag

            ' This tag is read and not created, so it must already have been set by OutManageNode;
            ' every row of this section is stored under that management node.
            myDai = FXMQD.GridM.Cell(AIndex, 1).Tag   '   取出项目组织表的GUID
            '   将数据放入td_budgetnode 节点表
            Dim Sql As String
            Sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name," _
                            + "buno_Unit,buno_Amount,buno_Type,buno_Memo) values "
            ' The section row itself becomes the local root: all-zero node ID, empty parent, index
            ' code 001, amount "1" and type 0.
            Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + ""
            Sql = Sql + "','" + SqlText(.Cell(AIndex, 10).Text) + "','1',0"
            Sql = Sql + ",'" + SqlText(.Cell(AIndex, 20).Text) + "')"
            CNN.Execute(Sql)

            mCIdx = Int(.Cell(AIndex, 5).Tag)

            mPreviousCell1ID(mCIdx) = "00000000-0000-0000-0000-000000000000"
            mPreviousCell1Code(mCIdx) = "001"
            ' Worked example with the section at level 0 and child levels 1, 2, 2, 1. The rows get
            ' ordinals 1, 1, 2 and 2, and the codes are built from 001 → (1) → (1,1), (1,2) → (2).
            ' On the last row, counters from level 2 upward go back to 1.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                MemoNum = -1   ' -1 不插入     1  插入分部工程   2 插入分项工程

                '   先取出下标，在处理当前节点
                mNextIdx = Int(.Cell(j + AIndex, 5).Tag)

                ' When the level goes up, for example from 3 to 1, counters for every deeper level
                ' are reset to 1, so the next subtree starts numbering again from 1.
                If mCIdx > mNextIdx Then
                    For k = mNextIdx + 1 To 19
                        MeNumCurrent(k) = 1
                    Next
                End If
                mCIdx = Int(.Cell(j + AIndex, 5).Tag) '' 当前节点的缩进
                ' Children need a level of 1 or deeper, because the parent lookups below read
                ' index mCIdx - 1; the counters are reset only up to level 19.
                mDai = MeNumCurrent(mCIdx)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                mPreviousCell1ID(mCIdx) = .Cell(j + AIndex, 1).Tag
                ' The ID and code for this level are updated even when the row is later skipped,
                ' so a skipped row still serves as parent and code prefix for the deeper rows
                ' after it.
                mPreviousCell1Code(mCIdx) = GetTreedxIndex(mPreviousCell1Code(mCIdx - 1), mDai)
                '   检查是分部，分项
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    MemoNum = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And (Not DEMC(.Cell(j + AIndex, 23).Text)) Then
                    MemoNum = 2
                End If
                If MemoNum <> -1 Then

                    ' The sibling counter advances only for rows that are written, so skipped rows
                    ' use up no ordinal.
                    MeNumCurrent(mCIdx) = mDai + 1

                    ' A zero or blank quantity is written as "1"; otherwise the column 12 text is
                    ' stored unchanged.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        mcount = "1"

                    Else
                        mcount = .Cell(j + AIndex, 12).Text
                    End If
                    ' Provisional-price rows get buno_BudgetType 1 and carry columns 15 and 16 as
                    ' the two price fields. Alternative rows get type 2 and all other rows type 0,
                    ' with no price fields.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        ItemType = 1
                        Sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name," _
                          + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType) values "
                        Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(j + AIndex, 1).Tag + "','" + mPreviousCell1ID(mCIdx - 1) + "','" + mPreviousCell1Code(mCIdx) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text) + ""
                        Sql = Sql + "','" + SqlText(.Cell(j + AIndex, 10).Text) & "','" + SqlText(mcount) + "'," & MemoNum
                        ' In VB a String compared with Nothing is also equal to "", so an empty
                        ' cell writes SQL null instead of 0.
                        If .Cell(j + AIndex, 15).Text = Nothing Then
                            Sql = Sql + ",null"
                        Else
                            Sql = Sql + "," + CStr(.Cell(j + AIndex, 15).DoubleValue)

                        End If
                        If .Cell(j + AIndex, 16).Text = Nothing Then
                            Sql = Sql + ",null"
                        Else
                            Sql = Sql + "," + CStr(.Cell(j + AIndex, 16).DoubleValue)

                        End If
                        Sql = Sql + ",'" + SqlText(.Cell(j + AIndex, 20).Text) + "'," & ItemType & ")"
                        CNN.Execute(Sql)
                    Else
                        If .Cell(j + AIndex, 23).Text = "备选项目" Then
                            ItemType = 2
                        Else
                            ItemType = 0
                        End If
                        Sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name," _
                            + "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType) values "
                        Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(j + AIndex, 1).Tag + "','" + mPreviousCell1ID(mCIdx - 1) + "','" + mPreviousCell1Code(mCIdx) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text) + ""
                        Sql = Sql + "','" + SqlText(.Cell(j + AIndex, 10).Text) & "','" + SqlText(mcount) + "'," & MemoNum
                        Sql = Sql + ",'" + SqlText(.Cell(j + AIndex, 20).Text) + "'," & ItemType & ")"
                        CNN.Execute(Sql)
                    End If
                End If
            Next j
        End With
        Return True
    End Function
    ''' <summary>
    ''' Same tree walk as OutBudgetNode, writing the section and its children to td_MeasuresNode. It
    ''' differs in three ways: every row uses the all-zero management node ID, no budget type is
    ''' written and no price columns are written.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim mIdxCode(20) As String
        Dim mCIdx As Integer
        Dim mNextIdx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim mParentCode As String
        Dim mDai As Integer
        Dim mcount As String
        Dim MemoNum As Integer
        Dim mPreviousCell1ID(20) As String
        Dim mPreviousCell1Code(20) As String
        Dim MeNumCurrent(20) As Integer
        Dim mCode As String

        For i = 0 To 19
            MeNumCurrent(i) = 1
        Next


        Dim myDai As String
        Dim Fabao As String
        With FXMQD.GridM
            myDai = "00000000-0000-0000-0000-000000000000"
            Dim Sql As String
            Sql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name," _
                            + "meno_Unit,meno_Amount,meno_Type,meno_Memo) values "
            Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"
            Sql = Sql + ",'" + SqlText(.Cell(AIndex, 10).Text) + "','1',0,'" + SqlText(.Cell(AIndex, 20).Text) + "')"
            CNN.Execute(Sql)

            ' The section row's level is the base for the walk; its children must sit at least one
            ' level deeper so that mCIdx - 1 stays in range.
            mCIdx = Int(.Cell(AIndex, 5).Tag)
            mPreviousCell1ID(mCIdx) = "00000000-0000-0000-0000-000000000000"
            mPreviousCell1Code(mCIdx) = "001"

            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                MemoNum = -1   ' -1 不插入     1  插入分部工程   2 插入分项工程

                '   先取出下标，在处理当前节点
                mNextIdx = Int(.Cell(j + AIndex, 5).Tag)

                If mCIdx > mNextIdx Then
                    For k = mNextIdx + 1 To 19
                        MeNumCurrent(k) = 1
                    Next
                End If
                mCIdx = Int(.Cell(j + AIndex, 5).Tag) '' 当前节点的缩进
                mDai = MeNumCurrent(mCIdx)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                mPreviousCell1ID(mCIdx) = .Cell(j + AIndex, 1).Tag
                mPreviousCell1Code(mCIdx) = GetTreedxIndex(mPreviousCell1Code(mCIdx - 1), mDai)
                '   检查是分部，分项
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    MemoNum = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And (Not DEMC(.Cell(j + AIndex, 23).Text)) Then
                    MemoNum = 2
                End If
                If MemoNum <> -1 Then

                    MeNumCurrent(mCIdx) = mDai + 1

                    ' As in the budget export, a zero quantity writes an amount of "1" and any
                    ' other quantity keeps the cell text.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        mcount = "1"
                    Else
                        mcount = .Cell(j + AIndex, 12).Text
                    End If
                    Sql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name," _
                      + "meno_Unit,meno_Amount,meno_Type,meno_Memo) values "
                    Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(j + AIndex, 1).Tag + "','" + mPreviousCell1ID(mCIdx - 1) + "','" + mPreviousCell1Code(mCIdx) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text) + "'"
                    Sql = Sql + ",'" + SqlText(.Cell(j + AIndex, 10).Text) & "','" + SqlText(mcount) + "'," & MemoNum & ",'" + SqlText(.Cell(j + AIndex, 20).Text) + "')"
                    CNN.Execute(Sql)

                End If
            Next j
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section to td_OtherNode under a synthetic root at 001. The section
    ''' row goes at 001001 and its children are numbered beneath it. A row with sign 6, if one
    ''' exists, is added at 001002 as a sibling of the section.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        Dim mIdxCode(20) As String
        Dim mCIdx As Integer
        Dim mNextIdx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim mParentCode As String
        Dim mDai As Integer
        Dim mcount As String
        Dim MemoNum As Integer
        Dim mPreviousCell1ID(20) As String
        Dim mPreviousCell1Code(20) As String

        Dim MeNumCurrent(20) As Integer
        Dim mCode As String

        For i = 0 To 19
            MeNumCurrent(i) = 1
        Next


        Dim myDai As String
        Dim myQty As Double
        Dim Fabao As String
        Dim mOtherType As Integer

        With FXMQD.GridM

            myDai = "00000000-0000-0000-0000-000000000000"
            Dim Sql As String
            Sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name," _
                            + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' Synthetic root row: all-zero ID, empty parent, code 001, amount "1", an empty memo,
            ' and type and pay sign 0.
            Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            Sql = Sql + ",'根','1'"
            Sql = Sql + ",'',0,0)"
            CNN.Execute(Sql)

            '   插入父节点,父节点ID
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
            End If

            '   插入子节点
            Sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name," _
                              + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' The section row is written at 001001 with the all-zero parent ID, type 5 and pay
            ' sign 2. Its children are numbered under 001001.
            Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(AIndex, 1).Tag + "','00000000-0000-0000-0000-000000000000','001001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"
            Sql = Sql + ",'" + SqlText(.Cell(AIndex, 10).Text) & "','1'"
            Sql = Sql + ",'" + SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(Sql)

            mCIdx = Int(.Cell(AIndex, 5).Tag)

            mPreviousCell1ID(mCIdx) = .Cell(AIndex, 1).Tag
            ' Children of the section are coded from 001001, one level under the section's own
            ' level.
            mPreviousCell1Code(mCIdx) = "001001"
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                '   先取出下标，在处理当前节点
                mNextIdx = Int(.Cell(j + AIndex, 5).Tag)

                If mCIdx > mNextIdx Then
                    For k = mNextIdx + 1 To 19
                        MeNumCurrent(k) = 1
                    Next
                End If
                mCIdx = Int(.Cell(j + AIndex, 5).Tag) '' 当前节点的缩进
                mDai = MeNumCurrent(mCIdx)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                mPreviousCell1ID(mCIdx) = .Cell(j + AIndex, 1).Tag
                mPreviousCell1Code(mCIdx) = GetTreedxIndex(mPreviousCell1Code(mCIdx - 1), mDai)
                '   检查是分部，分项
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    MeNumCurrent(mCIdx) = mDai + 1
                    ' With no quantity the amount is "1" and the price comes from column 17;
                    ' otherwise the column 12 text is the amount and column 15 is the price. The
                    ' price is written only for provisional-price rows.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        mcount = "1"
                        myQty = .Cell(j + AIndex, 17).DoubleValue
                    Else
                        mcount = .Cell(j + AIndex, 12).Text

                        myQty = .Cell(j + AIndex, 15).DoubleValue
                    End If

                    ' Column 21's tag is converted implicitly to Integer for otno_Type, so these
                    ' rows need a numeric tag there or the conversion throws.
                    mOtherType = .Cell(j + AIndex, 21).Tag
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        Sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name," _
                            + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(j + AIndex, 1).Tag + "','" + mPreviousCell1ID(mCIdx - 1) + "','" + mPreviousCell1Code(mCIdx) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text) + ""
                        Sql = Sql + "','" + SqlText(.Cell(j + AIndex, 10).Text) & "','" + SqlText(mcount) & "'," & myQty
                        Sql = Sql + ",'" + SqlText(.Cell(j + AIndex, 20).Text) + "'," & mOtherType & ",2)"
                        CNN.Execute(Sql)

                    Else
                        Sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name," _
                            + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
                        Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(j + AIndex, 1).Tag + "','" + mPreviousCell1ID(mCIdx - 1) + "','" + mPreviousCell1Code(mCIdx) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text) + ""
                        Sql = Sql + "','" + SqlText(.Cell(j + AIndex, 10).Text) & "','" + SqlText(mcount) & "'"
                        Sql = Sql + ",'" + SqlText(.Cell(j + AIndex, 20).Text) + "'," & mOtherType & ",2)"
                        CNN.Execute(Sql)
                    End If
                End If
            Next j
            '   暂列金额   暂定价格
            '   插入暂列
            Dim kk As Integer
            ' The sign 6 row is looked up across the whole grid, not only inside this section.
            kk = GetPositionBySign(6)
            If kk <> -1 Then
                If .Cell(kk, 1).Tag = "" Then
                    .Cell(kk, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                mCIdx = Int(.Cell(AIndex, 5).Tag) + 1

                mDai = MeNumCurrent(mCIdx)
                ' The row is still written with the fixed code 001002, an empty parent and the
                ' all-zero management node, so it sits beside the section instead of under it.
                mPreviousCell1Code(mCIdx) = GetTreedxIndex(mPreviousCell1Code(mCIdx - 1), mDai)


                Sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name," _
                                 + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign) values "
                Sql = Sql + "('" + ZT_PGuid + "','" + myDai + "','" + .Cell(kk, 1).Tag + "',''"
                ' Amount is "1", and column 17 is written as both price and total, with type 6 and
                ' pay sign 1.
                Sql = Sql + ",'001002','" + SqlText(.Cell(kk, 3).Text) + "','" + SqlText(.Cell(kk, 6).Text) & "','" & SqlText(.Cell(kk, 10).Text) & "','1'," & CStr(.Cell(kk, 17).DoubleValue)
                Sql = Sql + "," & CStr(.Cell(kk, 17).DoubleValue) & ",'" & SqlText(.Cell(kk, 20).Text) & "',6,1)"
                CNN.Execute(Sql)
            End If

        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes provisional-price materials from FCLK.GRID1 to td_BasicList. It looks at every row
    ''' from 1 onward, and only rows whose 暂定材料 column reads "暂定价材料" are written.
    ''' </summary>
    Public Function OutBasicList() As Boolean  '往td_BasicList表中写入数据
        Dim i As Integer
        Dim datatype As Integer
        Dim mState As Integer
        Dim Sql As String

        With FCLK.GRID1
            mState = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing material GUID is created and kept in the grid text, so a later
                    ' export writes the same bali_BasicListID for that row.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    '   分相定额
                    datatype = GetBasictypeByCode(.Cell(i, 1).Text)

                    Sql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Sql = Sql + ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    Sql = Sql + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    ' The 用量 value is formatted as a number and then quoted as text, while price
                    ' (column 8) and bali_PriceHyder (column 7) are written unquoted.
                    Sql = Sql + ",'" + SqlText(.Cell(i, 3).Text) & "','" + SqlText(.Cell(i, 4).Text) & "', " & "'" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    Sql = Sql + "," & datatype & "," & mState & ",0," & .Cell(i, 7).DoubleValue
                    Sql = Sql + ",'" + SqlText(.Cell(i, GRID_COL("备注")).Text) + "')"
                    CNN.Execute(Sql)
                End If
            Next

        End With
        Return True

    End Function

    ''' <summary>
    ''' Writes cost totals to td_CostSum, where each total is column 17 plus column 18 of its row.
    ''' There is one type-1 row per section with sign 1, 2 or 11, type 2 for sign 4 and type 3 for
    ''' sign 5. A unit row and a whole-project row are then added.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim mCol As Integer
        Dim allCoun As Double
        Dim allMoney As Double
        Dim Sql As String
        allCoun = 0
        allMoney = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then   '   是否是建筑工程
                    ' Only the type-1 sections add to allCoun. For example, sections with 100 + 20
                    ' and 50 + 0 give 120 and 50 here and a unit total of 170.
                    allMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    allCoun = allCoun + allMoney
                    Sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ' Uses the GUID that OutManageNode stored in column 1, so each cost row points
                    ' at its management node.
                    Sql = Sql + "('" + ZT_PGuid + "','" + .Cell(i, 1).Tag + "',1,'" + SqlText(.Cell(i, 6).Text) + "'," + CStr(allMoney) + ")"
                    CNN.Execute(Sql)

                End If
                If .Cell(i, 21).Tag = "4" Then
                    allMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ' Measures and other sections are not management nodes, so their totals go
                    ' under the all-zero ID and do not add to the unit total.
                    Sql = Sql + "('" + ZT_PGuid + "','" + "00000000-0000-0000-0000-000000000000" + "',2,'" + SqlText(.Cell(i, 6).Text) + "'," + CStr(allMoney) + ")"
                    CNN.Execute(Sql)

                End If
                If .Cell(i, 21).Tag = "5" Then
                    allMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Sql = Sql + "('" + ZT_PGuid + "','" + "00000000-0000-0000-0000-000000000000" + "',3,'" + SqlText(.Cell(i, 6).Text) + "'," + CStr(allMoney) + ")"
                    CNN.Execute(Sql)
                End If
            Next
            '单位工程
            Sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit total is the running sum of the type-1 sections, stored under row 1's tag,
            ' the same ID OutManageNode gave the unit node.
            Sql = Sql + "('" + ZT_PGuid + "','" + .Cell(1, 1).Tag + "',1,'单位工程'," + CStr(allCoun) + ")"
            CNN.Execute(Sql)
            '整体工程
            allMoney = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            Sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Sql = Sql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000',1,'整体工程'," + CStr(allMoney) + ")"
            CNN.Execute(Sql)

        End With
        Return True

    End Function

    '   SQL 文本转义
    Private Function SqlText(ByVal value As String) As String
        ' Doubles each single quote so the value can sit inside a single-quoted SQL literal; for
        ' example a'b becomes a''b. A value without quotes comes back unchanged.
        Return Replace(value, "'", "''")
    End Function

End Class

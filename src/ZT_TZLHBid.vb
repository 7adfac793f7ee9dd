' Exports the open project into a bid database file. Button_Click copies a template to a temporary
' file, opens the shared connection CNN, and calls the Out* and Update* methods in a fixed order.
' Each method walks one grid (the bill tree FXMQD.GridM, the material grid FCLK.GRID1, the machine
' grid FJXK.GRID1 or the mix grid FHNTK.BG_HNT) and runs one concatenated INSERT or UPDATE per
' qualifying row. Every row carries the project key ZT_PGuid. Row GUIDs are written back into grid
' cell tags when empty, so later steps reuse the ids that earlier steps wrote, and that is why the
' call order matters.
Imports System.Data.OleDb
Imports FlexCell

Public Class ZT_TZLHBid
    '导出是否成功的标志
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter ' 适配器
    Dim myDataSet As DataSet  'DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：GetPositionBySign
    '   入口参数：Asign:标志
    '   出口参数：整型
    '   函数功能：获取整体工程，建筑工程，安装工程的位置
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        ' Scans every GridM row from row 0 and returns the first row whose column 21 tag equals
        ' Asign, so if two rows share a tag only the upper one is found. Button_Click passes
        ' integers such as 1, 2 and 11, which VB turns into the strings "1", "2" and "11" before
        ' the comparison.
        Dim i As Integer

        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        ' -1 means no row carries the sign, and Button_Click then skips that section's export.
        Return -1
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：Button_Click
    '   过程参数：无
    '   过程功能：输出招标预算文件
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub Button_Click()
        Dim Path As String
        Dim i As Integer

        ' The export target comes from Tenderfrm's first text box. The progress bar and status
        ' label are reset before validation, so an aborted click still clears the previous run's
        ' display.
        Path = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' A blank or all-space path returns focus to the text box and stops here, before any GUID
        ' is made, any file is deleted or any connection is opened.
        If Trim(Path) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Call Jllevel()

        ' ZT_PGuid is the project key stamped into every exported row. A new upper-case GUID is
        ' made only when none exists, so repeated exports reuse the same key.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid().ToString().ToUpper()
        End If

        ' An existing file at the target path is deleted before any work is done. If a later step
        ' throws, the target is left absent rather than holding an older export, because the final
        ' copy is never reached.
        If My.Computer.FileSystem.FileExists(Path) Then
            My.Computer.FileSystem.DeleteFile(Path)
        End If

        ' The flag is reset here, so a failure from an earlier click does not carry over.
        mysuccess = True

        Call initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All writes go into ZT_TempPath, a fresh copy of the template file at ZT_MbPath. The
        ' user's path receives a copy only after the connection is closed.
        FileCopy(ZT_MbPath, ZT_TempPath)

        ' The connection is opened before the Try. If opening it throws, the Finally block below
        ' is never entered.
        Call connectdatebase()
        ' Any exception from a step leaves through the Finally block, which closes the connection,
        ' and then propagates. The copy to Path, the 100% progress and both messages are then
        ' skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' The project and version rows are written first, and both use ZT_PGuid as their key.
        Call OutProject()

        Call OutVerInfo()

        Call CLCXJS.Jsdjhejzj()

        Call CompelseBasic()

        Call CLSJCL.qddjfxb()

        ' OutManageNode must run before the section exports. It gives every section row whose
        ' column 21 tag is 1, 2 or 11 a GUID in its column 1 tag, and OutBudgetNode reads that tag
        ' as the manage-node id of the section's bill rows.
        Call OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each of the signs 1, 2 and 11 is exported through OutBudgetNode from its section row. A
        ' sign that has no row is skipped silently.
        i = GetPositionBySign(1)
        If i <> -1 Then
            Call OutBudgetNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        i = GetPositionBySign(2)
        If i <> -1 Then
            Call OutBudgetNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        i = GetPositionBySign(11)
        If i <> -1 Then
            Call OutBudgetNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' Sign 4 is exported through OutMeasuresNode and sign 5 through OutOtherNode. Both write
        ' only the children whose column 20 tag is "1".
        i = GetPositionBySign(4)
        If i <> -1 Then
            Call OutMeasuresNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        i = GetPositionBySign(5)
        If i <> -1 Then
            Call OutOtherNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        Call OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        Call OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo is the step here that can set mysuccess to False. The later steps still run
        ' after it does.
        Call OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' Besides writing the price list, this step gives GUIDs to the machine and mix rows it
        ' exports. OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid later reuse those GUIDs as
        ' their row ids.
        Call OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        ' The next three exports read the column 1 GUIDs that the node exports above wrote into
        ' GridM. Moving them earlier would export empty node ids for any row that had no GUID yet.
        Call OutBudgetBasicList_Bid()

        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        Call OutBudgetCalc_Bid()

        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        Call OutPriceAnalysis_Bid()


        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        Call OutConcreteAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        Call OutMachineryAnalysis_Bid()

        '调用更新投标文件属性函数
        Call UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95

        Finally
            Call Closeconnectdatebase()
        End Try

        ' The temporary file is copied to the user's path whether or not mysuccess is still True,
        ' so a failed export still leaves a file at Path.
        FileCopy(ZT_TempPath, Path)
        Tenderfrm.ProgressBar1.Value = 100

        If mysuccess Then   '导出成功
            Tenderfrm.Label2.Text = "导出成功！"
            ' The temporary file is deleted only on success. After a failure it stays next to the
            ' copied target.
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else   '导出失败
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：OutProject
    '   过程参数：无
    '   过程功能：导出td_Project表
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutProject() As Boolean
        Dim szSQL As String
        '组织td_Project表SQL语句
        szSQL = "INSERT INTO  td_Project " & _
        " (proj_ProjectID,proj_Name,proj_Type) values ("
        ' Writes the single project row. proj_Type is the literal 2, and the name is the project
        ' value under code GCMC, with quotes doubled by SqlText. The method returns True whenever
        ' Execute does not throw.
        szSQL = szSQL + "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(szSQL)
        '输出td_Project表
        Return True   '输出成功
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：OutVerInfo
    '   过程参数: 无
    '   过程功能: 输出Version表
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutVerInfo() As Boolean
        Dim szSQL As String
        '组织td_VerInfo表SQL语句
        szSQL = "INSERT INTO  td_VerInfo " & _
            "(vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        ' ZT_AreaID is appended without quotes, so it goes in as a numeric literal. vein_Budget
        ' and vein_Struct are the fixed values 3 and 1.
        szSQL = szSQL + "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(szSQL)
        '输出td_VerInfo表
        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：UpdateBidinfo
    '   入口参数：无
    '   出口参数：无
    '   函数功能：更新BidFile表文件属性
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function UpdateBidinfo() As Boolean
        Dim SzSql, bidDate, bidtype, bidcorporate, BidAuditor As String
        bidDate = ""
        bidtype = ""
        bidcorporate = ""
        BidAuditor = ""

        ' The four strings start empty, so any value that GetValueList leaves unset goes into the
        ' UPDATE as ''.
        GetValueList(bidDate, bidtype, bidcorporate, BidAuditor)

        ' The UPDATE has no WHERE clause, so it overwrites these columns in every row of
        ' td_BidInfo with the current project key, bid values and NetDog.dogCode.
        SzSql = "update  td_BidInfo " & _
        " set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(bidtype) & "'"
        SzSql = SzSql & ",biin_Corporate='" & SqlText(bidcorporate) & "',biin_Writer='" & SqlText(BidAuditor) & "'"
        SzSql = SzSql & ",biin_WriteDate='" & SqlText(bidDate) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString()) & "'"
        CNN.Execute(SzSql)

        Return True
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：UpdateBidFile
    '   过程参数：无
    '   过程功能：更新表 BidFile
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function UpdateBidFile() As Boolean
        Dim szSQL As String
        Dim ProjName As String
        ProjName = GetPValuebyCode("GCMC")
        ' The project name under code GCMC passes through EncryptStr and then SqlText before it is
        ' stored. With no WHERE clause, every row of BidFile receives the value.
        szSQL = "update BidFile set FileSource='" & SqlText(EncryptStr(ProjName)) & "'"
        CNN.Execute(szSQL)
        Return True   '输出成功
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：OutManageNode
    '   过程参数：无
    '   过程功能：输出项目结构图(td_ManageNode表)
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutManageNode() As Boolean
        Dim GridPos As Integer                    '结构树中的行数（从 1 开始）
        Dim CodeStr As String
        Dim ParentIDstr As String
        Dim ParentCodestr As String
        Dim szSQL As String
        Dim ParentID As String

        ' Row 1 of GridM is the unit-project row. Its column 1 tag becomes the parent id of each
        ' section node written below and the node id of the unit-project record.
        ParentID = FXMQD.GridM.Cell(1, 1).Tag
        ' The connection is reopened if a caller reaches this method with CNN closed.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then     '连接已关闭
            Call connectdatebase()
        End If

        '向 td_ManageNode 表中插入一条整体工程名称记录。
        ParentCodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ParentCodestr = ParentCodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Root record: the all-zero GUID as its id, no parent, IdxCode 001 and type 0. Its total
        ' is row 1's column 17 plus column 18, the same sum the unit-project record gets.
        ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & _
        FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ParentCodestr)
        '向 td_ManageNode 表中插入一条单项工程名称记录。
        ParentCodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ParentCodestr = ParentCodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Unit-project record: row 1's GUID as its id, the all-zero root as its parent, IdxCode
        ' 001001 and type 1.
        ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(ParentID) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & _
        FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ParentCodestr)
        ' GridPos numbers the exported sections 1, 2, 3… in grid order. It feeds both mano_Code
        ' and the child IdxCode built from 001001, so a section's number depends only on how many
        ' qualifying rows come above it.
        GridPos = 1
        '将项目结构树的内容逐项转存在 td_ManageNode 表中
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Only rows whose column 21 tag is 1, 2 or 11 become section nodes. Other rows,
                ' including the tag 4 and tag 5 sections, are not written here.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A missing GUID is created and written back into the grid, so OutBudgetNode,
                    ' OutCostSum and the analysis exports use the same id for the section.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    CodeStr = .Cell(i, 1).Tag
                    ParentCodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    ParentCodestr = ParentCodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(CodeStr) & "','" & SqlText(ParentID) & "','" & GetTreedxIndex("001001", GridPos) & "'," & GridPos
                    ' The column 21 tag goes into mano_SpecType as an unquoted number, and the
                    ' section total is column 17 plus column 18. For example, two sections with
                    ' totals 100 and 250 get codes 1 and 2 and those totals.
                    szSQL = ParentCodestr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & _
                    FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(szSQL)
                    GridPos = GridPos + 1
                End If
            Next i
        End With
        Return True   '输出成功
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   过程名称：OutBudgetNode
    '   过程参数：AIndex :节点所在的Index
    '   过程功能：导出永久工程量清单表
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim jjj As Integer
        Dim ParentIDstr As String
        Dim ParentCodestr As String
        Dim szSQL As String
        Dim jb As String      '工程量清单表所在总预算节点的GUID
        Dim ABillAmount As Double
        Dim AMaxNumber As Double
        Dim ID As Integer
        Dim TempLevel As Integer
        ' CodeList and IdxList are indexed by tree level, which is read from the column 5 tag. At
        ' each level they keep the GUID and IdxCode of the most recent row seen there, which is
        ' how each child finds its parent. Number holds the next sibling counter for each level.
        Dim CodeList(0 To 20) As String
        Dim IdxList(0 To 20) As String
        Dim Number(0 To 20) As Integer
        Dim ALevel As Integer
        Dim AMcl As Integer
        Dim a2, a3 As Double
        Dim RefNodeGUID As String
        Dim BasicInfo As String
        Dim ABasicType As Integer
        Dim ASource As Integer
        Dim BudgetNode As String
        Dim ParentID As String

        ' Every level's sibling counter starts at 1 for each call, so the numbering restarts in
        ' each section.
        For i = 0 To 19
            Number(i) = 1
        Next
        With FXMQD.GridM

            ' ParentIDstr is the section row's GUID. Every bill row of the section stores it as
            ' buno_ManageNodeID, which ties the bill rows to the node OutManageNode wrote.
            ParentID = FXMQD.GridM.Cell(1, 1).Tag
            ParentIDstr = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                ABasicType = 1
            Else
                ABasicType = 0
            End If
            ' 向 td_BudgetNode 表中插入一条节点信息
            ParentCodestr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            ParentCodestr = ParentCodestr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            ParentCodestr = ParentCodestr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' Header record for the section: the all-zero GUID as its BudgetNodeID, an empty
            ' parent, IdxCode 001 and amount 1. Columns 15–18 map in order to buno_Price,
            ' buno_EquPrice, buno_Total and buno_EquTotal.
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(ParentIDstr) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            ParentCodestr = ParentCodestr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            ParentCodestr = ParentCodestr & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1," & "'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "'"
            szSQL = ParentCodestr & ",'" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(szSQL)

            ' The section row's level seeds the level tables. Its direct children look up
            ' CodeList(level) as their parent and so hang under the all-zero header id written
            ' just above.
            ID = Int(.Cell(AIndex, 5).Tag)
            CodeList(ID) = "00000000-0000-0000-0000-000000000000"     '记录该节点对应的Code
            IdxList(ID) = "001"                                       '记录该节点对应的段号
            ' The loop walks grid rows AIndex+1 to AIndex+ChildrenCount as consecutive rows. This
            ' relies on tree node index = grid row + 1, which matches the AbsIndex - 1 conversions
            ' used elsewhere in this class.
            For jjj = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                AMaxNumber = -1
                ALevel = Int(.Cell(jjj + AIndex, 5).Tag)
                ' ID still holds the previous row's level here. On a move up the tree, the
                ' counters of all deeper levels are reset to 1. Example: after rows at levels 2
                ' and 3, a new level 2 row resets Number(3..19), so its own children count from 1
                ' again.
                If ID > ALevel Then
                    For i = ALevel + 1 To 19
                        Number(i) = 1
                    Next
                End If
                If Trim(.Cell(jjj + AIndex, 48).Text) = "1" Then
                    ABasicType = 1
                Else
                    ABasicType = 0

                End If
                ID = Int(.Cell(jjj + AIndex, 5).Tag) 'ID
                ' TempLevel is this row's position among exported siblings at its level. The
                ' counter is advanced only when the row is actually written, so a skipped row does
                ' not use up a number.
                TempLevel = Number(ID)
                If .Cell(jjj + AIndex, 1).Tag = "" Then
                    .Cell(jjj + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                CodeList(ID) = .Cell(jjj + AIndex, 1).Tag
                ' The child's IdxCode is derived from the IdxCode of the latest row one level up
                ' plus TempLevel. CodeList and IdxList are updated even for rows that are not
                ' exported, so such a row can still act as the parent of rows below it.
                IdxList(ID) = GetTreedxIndex(IdxList(ID - 1), TempLevel)

                ' Type 1 is a row with a code (column 3) and a name (column 6) but an empty
                ' quantity (column 12). Type 2 is a row with a quantity whose column 23 text fails
                ' DEMC. Any other row keeps -1 and is not written.
                If .Cell(jjj + AIndex, 3).Text <> "" And .Cell(jjj + AIndex, 6).Text <> "" And .Cell(jjj + AIndex, 12).Text = "" Then
                    AMaxNumber = 1
                ElseIf .Cell(jjj + AIndex, 3).Text <> "" And .Cell(jjj + AIndex, 6).Text <> "" And .Cell(jjj + AIndex, 12).Text <> "" And DEMC(.Cell(jjj + AIndex, 23).Text) = False Then
                    AMaxNumber = 2
                End If

                If AMaxNumber <> -1 Then
                    a2 = 0
                    a3 = 0
                    Number(ID) = TempLevel + 1
                    ' A zero or empty quantity is exported as 1 rather than 0.
                    If .Cell(jjj + AIndex, 12).DoubleValue = 0 Then
                        ABillAmount = 1.0
                    Else
                        ABillAmount = .Cell(jjj + AIndex, 12).DoubleValue
                    End If
                    If .Cell(jjj + AIndex, 23).Text = "暂定价项目" Then
                        ASource = 1
                    Else
                        ASource = 0
                    End If
                    ' The column 17 tag is a comma list. The first field becomes
                    ' buno_BidPriceHyder when the list has at least 2 fields, and the third
                    ' becomes buno_EquPriceHyder when it has at least 4. Example: "12.5,x,3.2,y"
                    ' gives 12.5 and 3.2, while "12.5,x,3.2" leaves the second value at 0.
                    If .Cell(jjj + AIndex, 17).Tag.Split(",").Length > 1 Then
                        a2 = Val(.Cell(jjj + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(jjj + AIndex, 17).Tag.Split(",").Length > 3 Then
                        a3 = Val(.Cell(jjj + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If

                    ParentCodestr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ParentCodestr = ParentCodestr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    ParentCodestr = ParentCodestr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(ParentIDstr) & "','" & SqlText(.Cell(jjj + AIndex, 1).Tag) & "','" & SqlText(CodeList(ID - 1)) & "','" & IdxList(ID) & "','" & SqlText(.Cell(jjj + AIndex, 3).Text) & "'," & _
                    "'" & SqlText(.Cell(jjj + AIndex, 6).Text) & "','" & SqlText(.Cell(jjj + AIndex, 10).Text) & "','" & ABillAmount & "'," & AMaxNumber
                    ParentCodestr = ParentCodestr & "," & a2 & "," & a3
                    ' For a provisional-price row, an empty price or total cell is exported as SQL
                    ' null rather than 0. For any other row, DoubleValue is written even when the
                    ' cell is empty.
                    If .Cell(jjj + AIndex, 15).Text = Nothing And .Cell(jjj + AIndex, 23).Text = "暂定价项目" Then
                        ParentCodestr = ParentCodestr & ",null"
                    Else
                        ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 15).DoubleValue
                    End If
                    If .Cell(jjj + AIndex, 16).Text = Nothing And .Cell(jjj + AIndex, 23).Text = "暂定价项目" Then
                        ParentCodestr = ParentCodestr & ",null"
                    Else
                        ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 16).DoubleValue
                    End If
                    If .Cell(jjj + AIndex, 17).Text = Nothing And .Cell(jjj + AIndex, 23).Text = "暂定价项目" Then
                        ParentCodestr = ParentCodestr & ",null"
                    Else
                        ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 17).DoubleValue
                    End If
                    If .Cell(jjj + AIndex, 18).Text = Nothing And .Cell(jjj + AIndex, 23).Text = "暂定价项目" Then
                        ParentCodestr = ParentCodestr & ",null"
                    Else
                        ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 18).DoubleValue
                    End If
                    ParentCodestr = ParentCodestr & ",1," & "'" & SqlText(.Cell(jjj + AIndex, 20).Text) & "','" & SqlText(.Cell(jjj + AIndex, 19).Text) & "','" & SqlText(.Cell(jjj + AIndex, 7).Text) & "'"
                    ' buno_Code is the column 5 text, while the level comes from the column 5 tag.
                    ' Buno_PriceTag is the column 33 tag.
                    szSQL = ParentCodestr & ",'" & SqlText(.Cell(jjj + AIndex, 5).Text) & "','" & SqlText(.Cell(jjj + AIndex, 33).Tag) & "')"
                    CNN.Execute(szSQL)
                End If
            Next jjj
        End With
        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutMeasuresNode
    '   入口参数：AIndex :节点所在的Index
    '   出口参数：Boolean
    '   函数功能：导出措施项目清单表（Td_MeasuresNode）
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim jjj As Integer
        Dim ParentCodestr As String
        Dim szSQL As String
        Dim jb As String      '工程量清单表所在总预算节点的GUID
        Dim ABillAmount As Double
        Dim AMaxNumber As Double
        Dim ID As Integer
        Dim TempLevel As Integer
        Dim CodeList(0 To 20) As String
        Dim IdxList(0 To 20) As String
        Dim Number(0 To 20) As Integer
        Dim ALevel As Integer

        Dim a2, a3 As Double
        Dim MeasuresNode As String
        Dim mzGUID As String
        Dim ABasicType As Integer

        For i = 0 To 19
            Number(i) = 1
        Next
        With FXMQD.GridM

            ' Unlike budget nodes, measures records use the all-zero GUID as their manage-node id,
            ' so these records are not linked to the tag 4 section row's GUID.
            mzGUID = "00000000-0000-0000-0000-000000000000"
            ' 向 td_MeasuresNode 表中插入一条节点信息
            ParentCodestr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            ParentCodestr = ParentCodestr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' Root record for the measures section: the all-zero id, IdxCode 001, amount '1', type
            ' 1 and source 1. Price and total come from columns 15 and 17.
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & mzGUID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1," & "'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            ParentCodestr = ParentCodestr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "'"
            szSQL = ParentCodestr & ",'" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(szSQL)

            ID = Int(.Cell(AIndex, 5).Tag)
            CodeList(ID) = mzGUID     '记录该节点对应的Code
            IdxList(ID) = "001"                                       '记录该节点对应的段号
            ' The level tracking is the same as in OutBudgetNode. Only the export rule and the
            ' written columns differ.
            For jjj = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                AMaxNumber = 0
                ALevel = Int(.Cell(jjj + AIndex, 5).Tag)
                If ID > ALevel Then
                    For i = ALevel + 1 To 19
                        Number(i) = 1
                    Next
                End If
                ID = Int(.Cell(jjj + AIndex, 5).Tag) 'ID
                TempLevel = Number(ID)

                If .Cell(jjj + AIndex, 1).Tag = "" Then
                    .Cell(jjj + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                CodeList(ID) = .Cell(jjj + AIndex, 1).Tag
                IdxList(ID) = GetTreedxIndex(IdxList(ID - 1), TempLevel)
                ' AMaxNumber starts at 0 here rather than -1 and is written as meno_Type. A row
                ' that matches neither pattern is still written when its column 20 tag allows it,
                ' with type 0.
                If .Cell(jjj + AIndex, 3).Text <> "" And .Cell(jjj + AIndex, 6).Text <> "" And .Cell(jjj + AIndex, 12).Text = "" Then
                    AMaxNumber = 1
                ElseIf .Cell(jjj + AIndex, 3).Text <> "" And .Cell(jjj + AIndex, 6).Text <> "" And .Cell(jjj + AIndex, 12).Text <> "" And DEMC(.Cell(jjj + AIndex, 23).Text) = False Then
                    AMaxNumber = 2
                End If
                ' Rows are exported only when the column 20 tag, trimmed, is exactly "1". The
                ' sibling counter advances only for those rows.
                If Trim(.Cell(jjj + AIndex, 20).Tag) = "1" Then
                    a2 = 0
                    Number(ID) = TempLevel + 1
                    If .Cell(jjj + AIndex, 12).DoubleValue = 0 Then
                        ABillAmount = 1.0
                    Else
                        ABillAmount = .Cell(jjj + AIndex, 12).DoubleValue
                    End If
                    ' Only the first field of the column 17 tag list is used, and only when the
                    ' list has at least 2 fields. It goes into meno_BidPriceHyder.
                    If .Cell(jjj + AIndex, 17).Tag.Split(",").Length > 1 Then
                        a2 = Val(.Cell(jjj + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    ParentCodestr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    ParentCodestr = ParentCodestr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & mzGUID & "','" & SqlText(.Cell(jjj + AIndex, 1).Tag) & "','" & SqlText(CodeList(ID - 1)) & "','" & IdxList(ID) & "','" & SqlText(.Cell(jjj + AIndex, 3).Text) & "'," & _
                    "'" & SqlText(.Cell(jjj + AIndex, 6).Text) & "','" & SqlText(.Cell(jjj + AIndex, 10).Text) & "','" & ABillAmount & "'," & AMaxNumber
                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(jjj + AIndex, 20).Text) & "'"
                    ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 15).DoubleValue & "," & .Cell(jjj + AIndex, 17).DoubleValue & "," & a2 & ",1,'" & SqlText(.Cell(jjj + AIndex, 19).Text) & "','" & SqlText(.Cell(jjj + AIndex, 7).Text) & "'"
                    szSQL = ParentCodestr & ",'" & SqlText(.Cell(jjj + AIndex, 5).Text) & "')"
                    CNN.Execute(szSQL)
                End If
            Next jjj
        End With
        Return True
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutOtherNode
    '   入口参数：AIndex :节点所在的Index
    '   出口参数：Boolean
    '   函数功能：导出其他工程项目
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim jjj As Integer
        Dim ParentCodestr As String
        Dim szSQL As String
        Dim jb As String      '工程量清单表所在总预算节点的GUID
        Dim ABillAmount As Double
        Dim AMaxNumber As Double
        Dim ID As Integer
        Dim TempLevel As Integer
        Dim CodeList(0 To 20) As String
        Dim IdxList(0 To 20) As String
        Dim Number(0 To 20) As Integer
        Dim ALevel As Integer
        Dim a1 As Double
        Dim mzGUID As String
        Dim TempTotal As Double
        Dim PaySign As Integer
        Dim ABasicType As Integer

        For i = 0 To 19
            Number(i) = 1
        Next
        With FXMQD.GridM
            mzGUID = "00000000-0000-0000-0000-000000000000"
            ' Unlike the other bill tables, the section row here keeps its own GUID, generated if
            ' empty, and is written with IdxCode 001001 and the all-zero parent. Its children hang
            ' under that GUID through CodeList.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
            End If
            ' The section total from column 17 is kept so the root record written after the loop
            ' can use it as both price and total.
            TempTotal = .Cell(AIndex, 17).DoubleValue
            ' 向 td_OtherNode 表中插入一条节点信息
            ParentCodestr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ParentCodestr = ParentCodestr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The section record is written with the all-zero parent, IdxCode 001001, type 5,
            ' source 1 and pay sign 2.
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & mzGUID & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',"
            ParentCodestr = ParentCodestr & .Cell(AIndex, 15).DoubleValue
            ParentCodestr = ParentCodestr & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(ParentCodestr)

            ' CodeList starts from the section's own GUID and IdxList from 001001, so the direct
            ' children get the section as parent and build their IdxCodes under it.
            ID = Int(.Cell(AIndex, 5).Tag)
            CodeList(ID) = .Cell(AIndex, 1).Tag     '记录该节点对应的Code
            IdxList(ID) = "001001"                                       '记录该节点对应的段号
            For jjj = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ALevel = Int(.Cell(jjj + AIndex, 5).Tag)
                If ID > ALevel Then
                    For i = ALevel + 1 To 19
                        Number(i) = 1
                    Next
                End If
                ID = Int(.Cell(jjj + AIndex, 5).Tag) 'ID
                TempLevel = Number(ID)

                If .Cell(jjj + AIndex, 1).Tag = "" Then
                    .Cell(jjj + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                CodeList(ID) = .Cell(jjj + AIndex, 1).Tag
                IdxList(ID) = GetTreedxIndex(IdxList(ID - 1), TempLevel)

                ' As in OutMeasuresNode, only rows whose column 20 tag is "1" are exported, and
                ' only those rows advance the sibling counter.
                If Trim(.Cell(jjj + AIndex, 20).Tag) = "1" Then
                    Number(ID) = TempLevel + 1
                    ' With no quantity the row is written as amount 1, with the column 17 total as
                    ' its price, so amount × price still equals the total. Example: an empty
                    ' quantity and a total of 500 give amount 1, price 500 and total 500.
                    ' Otherwise the quantity and the column 15 price are used.
                    If .Cell(jjj + AIndex, 12).DoubleValue = 0 Then
                        ABillAmount = 1.0
                        a1 = .Cell(jjj + AIndex, 17).DoubleValue
                    Else
                        ABillAmount = .Cell(jjj + AIndex, 12).DoubleValue
                        a1 = .Cell(jjj + AIndex, 15).DoubleValue
                    End If
                    ' The column 21 tag is converted to an integer by assignment. A non-numeric
                    ' tag makes VB's implicit string-to-integer conversion throw.
                    PaySign = .Cell(jjj + AIndex, 21).Tag
                    ParentCodestr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ParentCodestr = ParentCodestr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & mzGUID & "','" & SqlText(.Cell(jjj + AIndex, 1).Tag) & "','" & SqlText(CodeList(ID - 1)) & "','" & IdxList(ID) & "','" & SqlText(.Cell(jjj + AIndex, 3).Text) & "'," & _
                    "'" & SqlText(.Cell(jjj + AIndex, 6).Text) & "','" & SqlText(.Cell(jjj + AIndex, 10).Text) & "','" & ABillAmount & "'," & a1

                    ParentCodestr = ParentCodestr & "," & .Cell(jjj + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(jjj + AIndex, 20).Text) & "'," & PaySign & ",2,1)"
                    CNN.Execute(ParentCodestr)
                End If
            Next jjj
            ' Root record for the section, written after its children: the all-zero id, an empty
            ' parent, IdxCode 001, amount '1', and the section total as both price and total.
            ParentCodestr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ParentCodestr = ParentCodestr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & mzGUID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            ParentCodestr = ParentCodestr & ",'根','1'," & TempTotal & "," & TempTotal
            ParentCodestr = ParentCodestr & ",'',0,1,0)"
            CNN.Execute(ParentCodestr)
        End With

        Return True
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBasicList
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出Td_BasicList
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBasicList() As Boolean
        Dim javascript As String
        Dim ZT_BasicListID As String
        Dim i, CodeType As Integer
        Dim KeyCode As String
        Dim ABasicType As Integer

        ' bali_IsBudget is the fixed value 2 for every row this method writes.
        ABasicType = 2

        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' Only material rows whose provisional-material column holds the exact marker text
                ' are exported. Column indexes here come from GRID_COL by header name.
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    CodeType = ModuleZTcontrol.GetBasictypeByCode(.Cell(i, 1).Text)
                    ' The id column is filled from the grid's bid-material GUID column.
                    ' OutBasicListFX_Bid writes the same value as blfx_BasicListID, which links
                    ' the two tables.
                    javascript = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    javascript = javascript & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ' 向 td_BasicList 表中插入第 i 行的所有信息。
                    javascript = javascript & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The quantity is quoted as a string literal, while price (column 8) and price
                    ' hyder (column 7) are appended as bare numbers. bali_Type comes from the
                    ' code's type lookup.
                    javascript = javascript & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    javascript = javascript & "," & CodeType & "," & ABasicType & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(javascript)
                End If
            Next i
        End With

        Return True
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBidInfo
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出Td_BidInfo
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBidInfo() As Boolean
        Dim javascript As String
        Dim Adogdid As String
        Dim bidDate, bidtype, bidcorporate, BidAuditor As String
        bidDate = ""
        bidtype = ""
        bidcorporate = ""
        BidAuditor = ""

        ' The four strings start empty, so an unset value from GetValueList reads as "".
        GetValueList(bidDate, bidtype, bidcorporate, BidAuditor)

        ' An empty writing date marks the whole export as failed and shows a message. It skips
        ' only this record, and Button_Click still runs every later step.
        If bidDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Adogdid is passed to Dog.f26 and then written into biin_bugdtdogid.
        Call Dog.f26(4, Adogdid)
        ' 向 td_BidInfo 表中插入投标信息。
        javascript = "INSERT INTO  td_BidInfo " & _
            "(biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid" & _
            ") values ("
        ' biin_Total is row 1's column 17 plus column 18, the same total OutManageNode gives the
        ' root and unit-project nodes.
        javascript = javascript & "'" & ZT_PGuid & "','" & SqlText(bidtype) & "','" & SqlText(bidcorporate) & "','" & SqlText(BidAuditor) & "','" & _
        SqlText(bidDate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(Adogdid) & "')"
        CNN.Execute(javascript)

        Return True
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutCostSum
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出td_CostSum表
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutCostSum() As Boolean
        Dim i, j As Integer
        Dim a3, a4 As Double
        Dim ParentCodestr As String
        Dim ParentIDstr As String
        Dim szSQL As String
        Dim jb As String      '工程量清单表所在总预算节点的GUID
        Dim ABillAmount As Double
        Dim AMaxNumber As Double
        Dim ID As Integer
        Dim TempLevel As Integer
        Dim CodeList(0 To 20) As String
        Dim IdxList(0 To 20) As String
        Dim Number(0 To 20) As Integer
        Dim ALevel As Integer
        Dim AMcl As Integer
        Dim a1, a2, a5 As Double
        Dim RefNodeGUID As String
        Dim BasicInfo As String
        Dim ABasicType As Integer
        Dim ASource As Integer
        Dim BudgetNode As String
        Dim TotalSum As Double

        ' a5 sums the totals of the 1, 2 and 11 sections, and a4 is reused as each row's column 17
        ' plus column 18.
        a5 = 0
        a4 = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Sections tagged 1, 2 or 11 get cost type 1 and their own GUID. Only these add to
                ' the unit-project sum a5.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    a4 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    a5 = a5 + a4
                    ParentCodestr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & a4 & ")"
                    CNN.Execute(ParentCodestr)
                End If
                ' The tag 4 section gets cost type 2 and the tag 5 section cost type 3. Both use
                ' the all-zero id and neither counts toward a5.
                If .Cell(i, 21).Tag = "4" Then
                    a4 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ParentCodestr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & a4 & ")"
                    CNN.Execute(ParentCodestr)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    a4 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ParentCodestr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & a4 & ")"
                    CNN.Execute(ParentCodestr)
                End If
            Next

            '向td_CostSum表格中插入一条单位工程的信息
            ParentCodestr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit-project record holds the sum over sections rather than a grid value.
            ' Example: sections totalling 100 and 250 give 350, even when the measures and other
            ' sections also hold amounts.
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & a5 & ")"
            CNN.Execute(ParentCodestr)
            ' The whole-project record, by contrast, takes row 1's column 17 plus column 18
            ' directly.
            a4 = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            ParentCodestr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & a4 & ")"
            CNN.Execute(ParentCodestr)
        End With

        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBasicListFX_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出Td_BasicListFx
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBasicListFX_Bid() As Boolean
        Dim javascript As String
        Dim ZT_BasicListFXID As System.Guid
        Dim ZT_BasicListID As String
        Dim a1 As Double
        Dim i As Integer
        Dim CodeType, Marjor, IsbasicMarjor As Integer
        Dim KeyCode As String

        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material row is exported when its quantity is non-zero, when its code is in
                ' the fixed list, or when it is a provisional material. So the listed codes appear
                ' in the price list even at zero quantity.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or _
                .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or _
                .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    CodeType = ModuleZTcontrol.GetBasictypeByCode(.Cell(i, 1).Text)
                    ' A new GUID becomes blfx_BasicListFXID and is kept in the grid tag for any
                    ' later reader of this row.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' blfx_Major and blfx_BasePriceTag are 1 when their flag columns hold any text
                    ' and 0 when empty.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        Marjor = 1
                    Else
                        Marjor = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        IsbasicMarjor = 1
                    Else
                        IsbasicMarjor = 0
                    End If

                    ' Columns 5 and 6 of the material grid map to blfx_Price and blfx_PriceHyder.
                    ' The quantity comes from the column named by GRID_COL("用量").
                    javascript = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    javascript = javascript & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ' 向 td_BasicListFX 表中插入第 i 行的所有信息。
                    javascript = javascript & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & _
                    "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    javascript = javascript & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & _
                    .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue
                    javascript = javascript & "," & CodeType & "," & Marjor & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & IsbasicMarjor & ")"
                    CNN.Execute(javascript)
                End If
            Next i
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Machine rows are exported when the column 15 quantity is non-zero or the code is
                ' J0005 or J0009. They have no linked basic-list id and are written with type 3.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    CodeType = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' The price hyder is column 5 when column 6 is non-zero and 0 otherwise. The
                    ' price written is column 8.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        a1 = .Cell(i, 5).DoubleValue
                    Else
                        a1 = 0
                    End If
                    javascript = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    javascript = javascript & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    ' 向 td_BasicListFX 表中插入第 i 行的所有信息。
                    javascript = javascript & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    javascript = javascript & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue
                    javascript = javascript & "," & CodeType & ",0," & a1 & ",'')"
                    CNN.Execute(javascript)
                End If
            Next i
        End With

        ' Mix rows with a non-zero column 15 quantity are written with type 2. Their GUID in the
        ' column 1 tag is later reused as coan_ConcreteID by OutConcreteAnalysis_Bid.
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 Then
                    CodeType = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' Here the price hyder is column 9 when column 10 is non-zero, and the price
                    ' is column 11.
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        a1 = .Cell(i, 9).DoubleValue
                    Else
                        a1 = 0
                    End If
                    javascript = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    javascript = javascript & ",blfx_Major,blfx_PriceHyder) values "
                    ' 向 td_BasicListFX 表中插入第 i 行的所有信息。
                    javascript = javascript & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    javascript = javascript & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue
                    javascript = javascript & "," & CodeType & ",0," & a1 & ")"
                    CNN.Execute(javascript)
                End If
            Next i
        End With
        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：FindBasicformGrudTemp
    '   入口参数：AMGuid:主节点的GUID,ABGuid：清单子节点的guid，ABCode：劳务，材料，机械的代码
    '   出口参数：无
    '   函数功能：清单定额的
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
        Dim i As Integer
        Dim a1 As Integer

        ' The scan has no early exit, so with several matches the last matching row is returned.
        ' OutBudgetBasicList_Bid adds a row only when no match exists, so its keys stay unique.
        a1 = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    a1 = i
                End If
            Next
        End With
        Return a1
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBudgetBasicList_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出Td_BudgetBaicList
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim i, gcount As Integer
        Dim GTemp As New Grid
        Dim Codes() As String
        Dim AMcode, AMguid, ABcode, ABguid As String
        Dim RowIndex As Integer

        ' GTemp is an in-memory FlexCell grid used as a grouping table. Row 0 is a header. The
        ' columns hold section GUID (1), bill GUID (2), basic-list id (3), resource code (4) and
        ' the summed amount (5).
        GTemp.Cols = 6
        GTemp.Rows = 1
        AMguid = ""
        ABcode = ""
        With FXMQD.GridM
            ' AMguid changes at each section row. Because tags 4 and 5 are included, bill rows
            ' under the measures and other sections are grouped under their own section GUID.
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" _
                 Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMguid = .Cell(i, 1).Tag
                ' This bill-row test is the same as type 2 in OutBudgetNode: a code, a quantity,
                ' and column 23 text that fails DEMC.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    ABguid = .Cell(i, 1).Tag
                    ' Column 31 is read as code,amount pairs, and a pair with an empty code is
                    ' skipped.
                    Codes = Split(.Cell(i, 31).Text, ",")
                    For gcount = 0 To Codes.Length / 2 - 1
                        If Codes(gcount * 2) <> "" Then
                            ' Amounts for the same section, bill and code are added together.
                            ' Example: "A,2,B,3,A,1.5" gives A = 3.5 and B = 3.
                            RowIndex = FindBasicformGrudTemp(AMguid, ABguid, Codes(gcount * 2), GTemp)
                            If RowIndex = -1 Then
                                GTemp.AddItem("", True)
                                RowIndex = GTemp.Rows - 1
                                GTemp.Cell(RowIndex, 5).Text = Val(Codes(gcount * 2 + 1))
                            Else
                                GTemp.Cell(RowIndex, 5).Text = GTemp.Cell(RowIndex, 5).DoubleValue + Val(Codes(gcount * 2 + 1))
                            End If
                            GTemp.Cell(RowIndex, 1).Text = AMguid
                            GTemp.Cell(RowIndex, 2).Text = ABguid
                            ' Column 3 is set to the first "|" field of GetTenderBasicInfo for the
                            ' code. It is rewritten on every hit, with the same value each time.
                            ABcode = GetTenderBasicInfo(Codes(gcount * 2), 0)
                            GTemp.Cell(RowIndex, 3).Text = ABcode.Split("|").GetValue(0)
                            GTemp.Cell(RowIndex, 4).Text = Codes(gcount * 2)
                        End If
                    Next
                End If
            Next
        End With
        Dim Astrcode As String

        With GTemp
            For i = 1 To .Rows - 1
                ' One record is written per grouped row. The summed amount is quoted as a string
                ' literal.
                Astrcode = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                Astrcode = Astrcode + "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & _
                "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(Astrcode)
            Next
        End With
        Return True   '输出成功

    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBudgetCalc_Bidyyqd
    '   入口参数：ABillAmount :工程量 ,AMguid 主节点guid，Abguid 子节点guid，ANode为引用节点
    '   出口参数：无
    '   函数功能：导出引用子目定额
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim i As Integer
        Dim RowIndex As Integer
        Dim a1 As Double
        Dim m_Child As Node
        Dim Astrcode As String

        ' This handles a bill that prices itself from another bill. The referenced bill's rows are
        ' exported under the current section and bill GUIDs, with every quantity scaled by the
        ' ratio of the two bill quantities.
        With FXMQD.GridM
            a1 = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            ' Only the direct children of the referenced node are visited, and children with an
            ' empty name (column 6) are skipped.
            For i = 1 To ANode.Nodes.Count
                m_Child = ANode.Nodes.Item(i)
                If Not m_Child Is Nothing Then
                    RowIndex = m_Child.AbsIndex - 1
                    If .Cell(RowIndex, 6).Text <> "" Then
                        If .Cell(RowIndex, 1).Tag = "" Then
                            .Cell(RowIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                        End If
                        ' 向 Td_BudgetCalc 表中写入该子目的信息
                        Astrcode = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astrcode = Astrcode + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astrcode = Astrcode & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(RowIndex, 1).Tag) & "','"
                        ' Amount = child quantity × this bill's quantity ÷ the referenced bill's
                        ' quantity. Example: a referenced bill of 100, this bill of 250 and a
                        ' child quantity of 40 give 100.
                        Astrcode = Astrcode & SqlText(.Cell(RowIndex, 43).Tag) & "','" & SqlText(.Cell(RowIndex, 5).Text) & "', '" & SqlText(.Cell(RowIndex, 6).Text) & "', '" & SqlText(.Cell(RowIndex, 10).Text) & "','" & Formatprice(.Cell(RowIndex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ' The total is the formatted scaled amount times the child's column 15
                        ' price, formatted again. The total therefore matches the rounded amount
                        ' written beside it.
                        Astrcode = Astrcode & "," & .Cell(RowIndex, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(RowIndex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(RowIndex, 15).DoubleValue) & ",'" & SqlText(.Cell(RowIndex, 20).Text) & "')"
                        CNN.Execute(Astrcode)
                    End If
                End If
            Next
        End With
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutBudgetCalc_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出Td_BudgetCalc表
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim AMGuid, ABGuid, Astrcode, AbudgetCalcGUid As String
        Dim ANodeTemp As Node
        Dim m_Child As Node
        Dim AType As Integer

        AMGuid = ""
        ABGuid = ""
        With FXMQD.GridM

            ' Row 1, the unit-project row, is skipped. ANodeTemp is the tree node of row i, found
            ' through the row + 1 index.
            For i = 2 To .Rows - 1

                ANodeTemp = m_Root.FindNode(i + 1)

                ' AMGuid is the GUID of the current 1, 2 or 11 section. Tags 4 and 5 clear it, so
                ' rows under measures and other sections are not written to td_BudgetCalc.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ' ABGuid is the current bill's GUID. The third branch below uses it for the quota
                ' rows that follow the bill.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    '单位工程下的所有子目
                    ABGuid = .Cell(i, 1).Tag
                    If .Cell(i, 23).Text = "引用单价" And AMGuid <> "" Then
                        ANodeTemp = GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not ANodeTemp Is Nothing Then
                            ' A referenced-price bill exports the referenced bill's children
                            ' instead of its own rows, and only when the lookup returns a node.
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, ANodeTemp)
                        End If
                    ElseIf ANodeTemp.Nodes.Count = 0 And .Cell(i, 23).Text <> "暂定价项目" And AMGuid <> "" Then
                        '定额下的分量
                        If .Cell(i, 29).Tag = "" Then
                            ' A bill with no child rows and not provisional is exported as its own
                            ' single quota row. It gets a separate GUID in the column 29 tag, so
                            ' the quota id differs from the bill's column 1 id.
                            .Cell(i, 29).Tag = System.Guid.NewGuid().ToString().ToUpper()
                        End If
                        '向 Td_BudgetCalc 表中插入第 i 行的所有信息。
                        Astrcode = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astrcode = Astrcode + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astrcode = Astrcode & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 29).Tag) & "'"
                        Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "'"
                        Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 12).Text) & "'"
                        Astrcode = Astrcode & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astrcode)
                    End If
                ' A row whose tree parent passes the bill-row test is a quota row under that bill.
                ' It is written with the bill's GUID as its budget node and its own column 1 GUID
                ' as its quota id.
                ElseIf .Cell(ANodeTemp.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(ANodeTemp.Parent.AbsIndex - 1, 12).Text <> "" And _
                DEMC(.Cell(ANodeTemp.Parent.AbsIndex - 1, 23).Text) = False Then
                    If AMGuid <> "" Then
                        '定额下附增虚拟分量
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                        End If
                        '向 Td_BudgetCalc 表中插入第 i 行的所有信息。
                        Astrcode = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astrcode = Astrcode + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        ' The quantity (column 12) and the price and total (columns 15 and 17) are
                        ' taken unchanged, with no scaling.
                        Astrcode = Astrcode & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "'"
                        Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 12).Text) & "'"
                        Astrcode = Astrcode & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astrcode)
                    End If
                End If
            Next
        End With
        Return True   '输出成功

    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：GetIdx
    '   入口参数：Anode :Gridm中的节点
    '   出口参数：string
    '   函数功能：获取工程量清单的编码
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim aNodeIndex As Node
        Dim a1 As String
        aNodeIndex = Anode
        a1 = ""
        ' Walks upward from the node while its level (column 5 tag) is above 1, joining the column
        ' 3 texts with "-" from the upper rows down. Example: a level 3 row "2" under a level 2
        ' row "1" gives "1-2". A row at level 1 or below gives "".
        Do Until aNodeIndex Is Nothing Or Val(FXMQD.GridM.Cell(aNodeIndex.AbsIndex - 1, 5).Tag) <= 1
            If a1 = "" Then
                a1 = FXMQD.GridM.Cell(aNodeIndex.AbsIndex - 1, 3).Text
            Else
                a1 = FXMQD.GridM.Cell(aNodeIndex.AbsIndex - 1, 3).Text + "-" + a1
            End If
            aNodeIndex = aNodeIndex.Parent
        Loop
        Return a1
    End Function
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i, j As Integer
        Dim m_Child As Node
        For i = 1 To ANode.Nodes.Count
            m_Child = ANode.Nodes.Item(i)
            If Not m_Child Is Nothing Then
                j = m_Child.AbsIndex - 1
                MsgBox(j & "|" & FXMQD.GridM.Cell(j, 6).Text & "|" & FXMQD.GridM.Cell(m_Child.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutPriceAnalysis_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出单价分析表Td_PriceAnalysis
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim i, j, k As Integer
        Dim a1, a2 As Double
        Dim mAMGuid, mAMGuid1, mInut, ParentCodestr, ParentBasicFXID, MacName, MacUnit As String
        Dim TempList() As String
        Dim Tempnumber As Integer
        Dim AMGuid, ABGuid, Astrcode, AbudgetCalcGUid As String
        Dim ANodeTemp As Node
        Dim m_Child As Node
        Dim AType As Integer
        Dim mTempList() As String
        Dim RuleIDStr As String
        Dim mRefNode As Node
        Dim BasicInfo As String
        Dim a3, a4 As Double
        Dim a5, a6, a7, a8, a9, a10, JDXS As Double
        Dim RefNodeGUID As String
        Dim ABasicType As Integer

        JDXS = GetPValuebyCode("JDXS")  '获取系数
        AMGuid = ""
        ABGuid = ""
        BasicInfo = ""
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' mTempList first holds the column 26 list, and the column 25 list replaces it for
                ' the rows exported below.
                mTempList = Split(.Cell(i, 26).Text, ",")
                ANodeTemp = m_Root.FindNode(i + 1)
                ' Section tracking works as in OutBudgetCalc_Bid: 1, 2 and 11 set AMGuid, and 4
                ' and 5 clear it. Only rows that pass DEMC inside those sections get
                ' price-analysis records.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf DEMC(.Cell(i, 23).Text) = True And AMGuid <> "" Then

                    ' For each such row, Tempnumber numbers its records 1, 2, 3… and feeds
                    ' pran_Idx, so the resource records come first and the fixed summary records
                    ' follow them in sequence.
                    Tempnumber = 1
                    ABGuid = .Cell(i, 1).Tag
                    mInut = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then
                        a6 = 1
                    Else
                        a6 = .Cell(i, 12).DoubleValue
                    End If

                    ' Column 25 holds the rates shown with "%" in the summary records. The code
                    ' reads fields 0 to 3 and expects at least four of them.
                    mTempList = Split(.Cell(i, 25).Text, ",")

                    ' Column 41 is read as code,quantity,factor triplets. A triplet with an empty
                    ' code or a zero quantity is skipped and does not use up a Tempnumber.
                    If mInut <> "" Then
                        For j = 0 To mInut.Split(",").Length / 3 - 1
                            If mInut.Split(",").GetValue(j * 3) <> "" And Val(mInut.Split(",").GetValue(j * 3 + 1)) <> 0 Then
                                BasicInfo = GetTenderBasicInfo(mInut.Split(",").GetValue(j * 3), 1)
                                ' Field 4 of the resource info is multiplied by the quantity (a3)
                                ' and then by the factor (a4). Example: a field of 5, quantity 2
                                ' and factor 3 give a3 = 10 and a4 = 30.
                                a3 = Val(BasicInfo.Split("|").GetValue(4)) * Val(mInut.Split(",").GetValue(j * 3 + 1))
                                a4 = a3 * Val(mInut.Split(",").GetValue(j * 3 + 2))
                                ABasicType = DM.gljfl(mInut.Split(",").GetValue(j * 3))
                                ' For the listed type codes, the total is divided by 100, the
                                ' factor is written as the price and the raw quantity as the
                                ' amount. In the example, the total becomes 0.3, the price 3 and
                                ' the amount 2. For other codes the price is 5 and the amount 6,
                                ' so amount × price still equals the total of 30.
                                If ABasicType = "11" Or ABasicType = "21" Or ABasicType = "22" Or ABasicType = "23" _
                                Or ABasicType = "31" Or ABasicType = "32" Or ABasicType = "33" Or ABasicType = "35" Then
                                    a4 = a4 / 100
                                    a9 = Val(mInut.Split(",").GetValue(j * 3 + 2))
                                    a10 = Val(mInut.Split(",").GetValue(j * 3 + 1))
                                Else
                                    a9 = CDbl(BasicInfo.Split("|").GetValue(4))
                                    a10 = Val(mInut.Split(",").GetValue(j * 3 + 1)) * Val(mInut.Split(",").GetValue(j * 3 + 2))
                                End If
                                ' The total is carried as a string and appended unquoted into
                                ' pran_MacTotal.
                                mAMGuid1 = a4

                                ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                                ' pran_BasicListFXID is field 0 of the resource info, pran_IdxCode
                                ' is the column 43 tag, and pran_FixAmount joins columns 28 and
                                ' 10.
                                ParentCodestr = ParentCodestr + ",'" & SqlText(BasicInfo.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(BasicInfo.Split("|").GetValue(2)) & "','" & SqlText(BasicInfo.Split("|").GetValue(3)) & "','" & a10 & "'"
                                ParentCodestr = ParentCodestr & ",'" & a9 & "'," & mAMGuid1 & ""
                                ParentCodestr = ParentCodestr & ",2," & ModuleZTcontrol.GetBasictypeByCode(mInut.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(ParentCodestr)
                                Tempnumber = Tempnumber + 1
                            End If
                        Next
                    End If

                    '可以直接插入一条其他直接费的信息
                    TempList = Split(.Cell(i, 27).Text, ",")
                    ' Nine summary records follow, each with a fresh GUID and the cost types 4, 5,
                    ' 7, 8, 12, 9, 10, 999 and 13 in that order. Their amounts come from fixed
                    ' positions in the column 27 list, up to index 32, so a shorter list makes the
                    ' indexing throw.
                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    ' The subtotal record has no amount or price, only the total from field 3.
                    ParentCodestr = ParentCodestr & ",''," & Val(TempList(3))
                    ParentCodestr = ParentCodestr & ",2,4 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1


                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(mTempList(0)) & "%'"

                    ' Rate-based records put a column 27 field in the price slot and another in
                    ' the total. Here field 3 is the base and field 5 the total, with the rate
                    ' from column 25 field 0.
                    ParentCodestr = ParentCodestr & ",'" & Val(TempList(3)) & "'," & Val(TempList(5))
                    ParentCodestr = ParentCodestr & ",2,5 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(mTempList(1)) & "%'"

                    ParentCodestr = ParentCodestr & ",'" & Val(TempList(6)) & "'," & Val(TempList(7))
                    ParentCodestr = ParentCodestr & ",2,7 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1


                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(mTempList(2)) & "%'"

                    ParentCodestr = ParentCodestr & ",'" & Val(TempList(8)) & "'," & Val(TempList(9))
                    ParentCodestr = ParentCodestr & ",2,8 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"

                    ' The adjustment records for cost types 12 and 9 carry only a total, from
                    ' fields 29 and 10.
                    ParentCodestr = ParentCodestr & ",''," & Val(TempList(29))
                    ParentCodestr = ParentCodestr & ",2,12 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"

                    ParentCodestr = ParentCodestr & ",''," & Val(TempList(10))
                    ParentCodestr = ParentCodestr & ",2,9 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(mTempList(3)) & "%'"

                    ParentCodestr = ParentCodestr & ",'" & Val(TempList(11)) & "'," & Val(TempList(12))
                    ParentCodestr = ParentCodestr & ",2,10 ,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    ' The record with cost type 999 takes field 19 as its total.
                    ParentCodestr = ParentCodestr & ",''," & Val(TempList(19))
                    ParentCodestr = ParentCodestr & ",2,999,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                    ParentCodestr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ParentCodestr = ParentCodestr & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ParentCodestr = ParentCodestr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    ParentCodestr = ParentCodestr & ",'" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", Tempnumber) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"

                    ParentCodestr = ParentCodestr & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"

                    ' The last record (cost type 13) takes field 32, the highest column 27 index
                    ' this method reads.
                    ParentCodestr = ParentCodestr & ",''," & Val(TempList(32))
                    ParentCodestr = ParentCodestr & ",2,13,'')"
                    CNN.Execute(ParentCodestr)
                    Tempnumber = Tempnumber + 1

                End If
            Next
        End With
        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：getBasicPrice
    '   入口参数：Acode 材料代码
    '   出口参数：String
    '   函数功能：获得基础材料信息
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        With FCLK.GRID1
            ' Returns the first material row whose column 1 code matches, as "column
            ' 5|category|column 6".
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    Return .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                End If
            Next
        End With
        ' An unknown code gives "|", which splits into two empty fields. The category then matches
        ' no Case in OutConcreteAnalysis_Bid, so index 2 is never read there.
        Return "|"
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutConcreteAnalysis_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出混凝土配合比分析表Td_ConcreteAnalysis
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim Listctr(0 To 24) As String
        Dim mTempList() As String
        Dim Idx As Integer
        Dim TempList() As String
        Dim Anewguid As System.Guid
        Dim Astrcode As String

        ' Idx numbers the exported mix rows 1, 2, 3… in grid order, counting only the rows that
        ' pass the filter.
        Idx = 1
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Only mixes with a non-zero column 15 quantity and a non-empty component list in
                ' column 12 are written, which is the same quantity filter used by
                ' OutBasicListFX_Bid.
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    ' Slots 0–23 form six groups of four (amount, price, total, last field), and
                    ' each starts as "0" for every row. A component category that is absent is
                    ' written as zeros.
                    For j = 0 To 23
                        Listctr(j) = "0"
                    Next
                    ' Column 12 is read as code,quantity,factor triplets. Each component is placed
                    ' by the category field of its material row, not by its code.
                    mTempList = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To mTempList.Length / 3 - 1
                        If mTempList(j * 3) <> "" Then
                            TempList = Split(GetBasicPrice(mTempList(j * 3)), "|")
                            Select Case TempList(1)
                                Case "水泥"
                                    ' Amount = quantity × factor, formatted, and total = price ×
                                    ' that formatted amount. Example: 300 × 1.05 = 315 at a price
                                    ' of 0.4 gives a total of 126. When two components share a
                                    ' category, the later one overwrites the group.
                                    Listctr(0) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(1) = Val(TempList(0))
                                    Listctr(2) = Formatprice(Val(TempList(0)) * Val(Listctr(0)))
                                    Listctr(3) = Val(TempList(2))
                                Case "砂"
                                    Listctr(4) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(5) = Val(TempList(0))
                                    Listctr(6) = Formatprice(Val(TempList(0)) * Val(Listctr(4)))
                                    Listctr(7) = Val(TempList(2))
                                Case "碎石", "卵石", "石子"
                                    Listctr(8) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(9) = Val(TempList(0))
                                    Listctr(10) = Formatprice(Val(TempList(0)) * Val(Listctr(8)))
                                    Listctr(11) = Val(TempList(2))
                                Case "水"
                                    Listctr(12) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(13) = Val(TempList(0))
                                    Listctr(14) = Formatprice(Val(TempList(0)) * Val(Listctr(12)))
                                    Listctr(15) = Val(TempList(2))
                                Case "粉煤灰"
                                    Listctr(16) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(17) = Val(TempList(0))
                                    Listctr(18) = Formatprice(Val(TempList(0)) * Val(Listctr(16)))
                                    Listctr(19) = Val(TempList(2))
                                Case "外加剂"
                                    Listctr(20) = FormatAmount(mTempList(j * 3 + 1) * Val(mTempList(j * 3 + 2)))
                                    Listctr(21) = Val(TempList(0))
                                    Listctr(22) = Formatprice(Val(TempList(0)) * Val(Listctr(20)))
                                    Listctr(23) = Val(TempList(2))
                            End Select
                        End If
                    Next

                    ' If OutBasicListFX_Bid has already given this row a GUID, the same id is
                    ' reused here, so both tables refer to the same mix.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' 向 Td_ConcreteAnalysis 表中插入第 i 行的所有信息。
                    Astrcode = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    Astrcode = Astrcode + ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    Astrcode = Astrcode + ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    Astrcode = Astrcode + ",coan_WJJTotal,coan_CLJC,coan_SHB) values "
                    Astrcode = Astrcode + "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & Idx & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).DoubleValue
                    Astrcode = Astrcode & ",'" & Listctr(0) & "'," & Listctr(1) & "," & Listctr(2) & "," & Listctr(3)
                    Astrcode = Astrcode & ",'" & Listctr(4) & "'," & Listctr(5) & "," & Listctr(6) & "," & Listctr(7)
                    Astrcode = Astrcode & ",'" & Listctr(8) & "'," & Listctr(9) & "," & Listctr(10) & "," & Listctr(11)
                    Astrcode = Astrcode & ",'" & Listctr(12) & "'," & Listctr(13) & "," & Listctr(14) & "," & Listctr(15)
                    Astrcode = Astrcode & ",'" & Listctr(16) & "'," & Listctr(17) & "," & Listctr(18) & "," & Listctr(19)
                    ' Slots 23 and 22 are appended in that order to match the column list, which
                    ' puts Coan_WJJBCPrice before coan_WJJTotal.
                    Astrcode = Astrcode & ",'" & Listctr(20) & "'," & Listctr(21) & "," & Listctr(23) & "," & Listctr(22)
                    Astrcode = Astrcode & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(Astrcode)
                    Idx = Idx + 1
                End If
            Next
        End With
        Return True   '输出成功
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：OutMachineryAnalysis_Bid
    '   入口参数：无
    '   出口参数：无
    '   函数功能：导出施工机械台班单价表Td_MachineryAnalysis
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim Listctr(0 To 24) As String
        Dim mTempList() As String
        Dim Idx As Integer
        Dim TempList() As String
        Dim Anewguid As System.Guid
        Dim Astrcode As String

        Idx = 1
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' The filter is the same as in the mix export but applied to machine rows: a
                ' non-zero column 15 quantity and a component list in column 12.
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For j = 0 To 23
                        Listctr(j) = "0"
                    Next
                    mTempList = Split(.Cell(i, 12).Text, ",")
                    ' Column 12 here is read as code,quantity pairs, not triplets. Each recognised
                    ' code fills its own three slots: quantity, unit price and their product, left
                    ' unformatted.
                    For j = 0 To mTempList.Length / 2 - 1
                        If mTempList(j * 2) <> "" Then
                            TempList = Split(GetBasicPrice(mTempList(j * 2)), "|")
                            ' Placement is by code. The order C0002, C0100, C0101, C0102, C0103,
                            ' C0104, C0106 and C0105 matches the RG, QY, CY, Dian, Feng, Shui, MC
                            ' and Mei column groups of the INSERT. Any other code is ignored.
                            Select Case mTempList(j * 2)
                                Case "C0002"
                                    '人工费
                                    Listctr(0) = Val(mTempList(j * 2 + 1))
                                    Listctr(1) = Val(TempList(0))
                                    ' Total = unit price × quantity. For example, a quantity of 2
                                    ' at a price of 50 gives 100. For an unknown material code,
                                    ' Val of the empty price field gives 0.
                                    Listctr(2) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0100"
                                    Listctr(3) = Val(mTempList(j * 2 + 1))
                                    Listctr(4) = Val(TempList(0))
                                    Listctr(5) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0101"
                                    Listctr(6) = Val(mTempList(j * 2 + 1))
                                    Listctr(7) = Val(TempList(0))
                                    Listctr(8) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0102"
                                    '电量
                                    Listctr(9) = Val(mTempList(j * 2 + 1))
                                    Listctr(10) = Val(TempList(0))
                                    Listctr(11) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0103"
                                    Listctr(12) = Val(mTempList(j * 2 + 1))
                                    Listctr(13) = Val(TempList(0))
                                    Listctr(14) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0104"
                                    Listctr(15) = Val(mTempList(j * 2 + 1))
                                    Listctr(16) = Val(TempList(0))
                                    Listctr(17) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0106"
                                    Listctr(18) = Val(mTempList(j * 2 + 1))
                                    Listctr(19) = Val(TempList(0))
                                    Listctr(20) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                                Case "C0105"
                                    '煤
                                    Listctr(21) = Val(mTempList(j * 2 + 1))
                                    Listctr(22) = Val(TempList(0))
                                    Listctr(23) = Val(TempList(0)) * Val(mTempList(j * 2 + 1))
                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    '向 Td_MachineryAnalysis 表中插入第 i 行的所有信息。
                    Astrcode = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    Astrcode = Astrcode + ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    Astrcode = Astrcode + ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    Astrcode = Astrcode + ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' Idx is appended unquoted here, while the mix export quotes it. maan_Price,
                    ' maan_FirPrice and maan_SecPrice come from columns 5, 9 and 10.
                    Astrcode = Astrcode + "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & Idx & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' maan_JXJC, the last column, takes the machine row's column 6 value.
                    Astrcode = Astrcode & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).DoubleValue & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    Astrcode = Astrcode & ",'" & Listctr(0) & "'," & Listctr(1) & "," & Listctr(2)
                    Astrcode = Astrcode & ",'" & Listctr(3) & "'," & Listctr(4) & "," & Listctr(5)
                    Astrcode = Astrcode & ",'" & Listctr(6) & "'," & Listctr(7) & "," & Listctr(8)
                    Astrcode = Astrcode & ",'" & Listctr(9) & "'," & Listctr(10) & "," & Listctr(11)
                    Astrcode = Astrcode & ",'" & Listctr(12) & "'," & Listctr(13) & "," & Listctr(14)
                    Astrcode = Astrcode & ",'" & Listctr(15) & "'," & Listctr(16) & "," & Listctr(17)
                    Astrcode = Astrcode & ",'" & Listctr(18) & "'," & Listctr(19) & "," & Listctr(20)
                    Astrcode = Astrcode & ",'" & Listctr(21) & "'," & Listctr(22) & "," & Listctr(23)
                    Astrcode = Astrcode & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(Astrcode)
                    Idx = Idx + 1
                End If
            Next
        End With
        Return True   '输出成功
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   函 数 名：SqlText
    '   入口参数：value:要写入SQL字符串常量的文本
    '   出口参数：String
    '   函数功能：将文本中的单引号转为两个单引号
    '-----------------------------------------------------------------------------------------------------------------------------------
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing becomes an empty string, so callers can pass unset cell text or tags without a
        ' null check.
        If value Is Nothing Then
            Return ""
        End If
        ' Each single quote is doubled, so text placed between quotes in the concatenated SQL
        ' stays one literal. For example, a'b becomes a''b. No other character is changed.
        Return value.Replace("'", "''")
    End Function

End Class

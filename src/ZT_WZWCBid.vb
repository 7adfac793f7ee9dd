''' <summary>
''' Exports the open estimate into a bid database built from a template. Every row it writes carries
''' ZT_PGuid as its project ID. The tree, material and machinery grids are read directly, and cell
''' tags that are still empty get a GUID written back, so later steps and later exports reuse the
''' same IDs.
''' </summary>
Public Class ZT_WZWCBid
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer
    Private Const NoGuid As String = ZT_RootGuid

    ''' <summary>
    ''' Scans from row 0 and returns the first row whose column 21 tag equals Asign, or -1 when
    ''' there is none. Callers treat -1 as "section absent".
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer '根据标志符返回位置
        With FXMQD.GridM
            Dim i As Integer
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a single-quoted SQL literal. Nothing becomes an
    ''' empty string. Every text value built into the statements below goes through here.
    ''' </summary>
    Private Function SqlText(ByVal AValue As Object) As String
        Return Convert.ToString(AValue).Replace("'", "''")
    End Function

    Public Sub Button_Click()
        Dim strFile, str1 As String
        '-----获取界面所填项目--------------------
        strFile = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        '-----判断有效性 判断目录是否存在 判断文件是否存在 文件不存在则创建--------------
        If Trim(strFile) = "" Then
            ' An empty path returns focus to the box and writes nothing.
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        '-----对项目编号进行重新排序-----
        Jllevel()
        ' The project GUID is created once and then kept. Repeated exports from one session write
        ' the same project ID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If
        ' An existing target file is deleted before export starts, so it is gone even if the
        ' export later fails.
        If My.Computer.FileSystem.FileExists(strFile) Then '如果文件存在
            My.Computer.FileSystem.DeleteFile(strFile)
        End If
        ' Of the calls below, only OutBidInfo clears this flag.
        mysuccess = True
        '-----------------------------------文件检查
        initPath() '初始化变量定义
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All inserts go into a temporary copy of the template. The target file only appears when
        ' that copy is copied out at the end.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        '---------------------------------导出项目
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()
        '---------------------------------导出版本信息 得到地区编号
        OutVerInfo()
        '---------------------------------计算基本资料与数量的金额
        CLCXJS.Jsdjhejzj()
        ' These calculation calls come before any export, because every export below reads amounts
        ' straight from the grids.
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' OutManageNode must run before OutBudgetNode. It gives GUIDs to the section rows (signs
        ' 1, 2 and 11), and OutBudgetNode reads that tag back as each item's manage-node ID.
        OutManageNode() '开始导出管理节点
        '------           工程量清单表-----------------------
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        Dim j As Integer = 0
        ' Each section is found by the first grid row whose column 21 tag equals its sign. A
        ' missing section is skipped, not treated as an error.
        j = GetPositionBySign("1")
        If j <> -1 Then OutBudgetNode(j) '开始导出预算节点

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        j = GetPositionBySign("2")
        If j <> -1 Then OutBudgetNode(j)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        j = GetPositionBySign("11")
        If j <> -1 Then OutBudgetNode(j)

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        j = GetPositionBySign("4")
        If j <> -1 Then OutMeasuresNode(j)

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        j = GetPositionBySign("5")
        If j <> -1 Then OutOtherNode(j)

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表"
        Tenderfrm.ProgressBar1.Value = 35
        OutOtherCost() '导出投标中的其他费用和监管类指定费
        '          招标指定的材料
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        '          工程造价汇总表
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' OutBasicListFX_Bid must run before the concrete and machinery analyses. It gives GUIDs
        ' to the FCLK, FJXK and FHNTK rows, and those analyses write the same tags as their own
        ' IDs, which keeps the tables linked.
        OutBasicListFX_Bid() '-----导出工料机分析表
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        ' The bill, quota and price-analysis exports below use the row tags that the node exports
        ' above generated. Moving them earlier would write empty or different IDs.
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
        UpdateBidFile() '----因导出原因 更新投标数据库的标题
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            Throw
        End Try
        ' The connection is closed before the temp file is copied, so the copy gets a file the
        ' connection no longer holds.
        Closeconnectdatebase()
        ' This copy runs even when mysuccess is False. On failure the temp file is kept and the
        ' form stays open.
        FileCopy(ZT_TempPath, strFile)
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
    ''' Writes the single project row. proj_Type is fixed at 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim str1 As String
        str1 = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        str1 = str1 & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(str1)
        Return True
    End Function

    Public Function OutVerInfo() As Boolean
        Dim str1 As String
        str1 = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        ' ZT_AreaID is written unquoted, so it must hold numeric text.
        str1 = str1 & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(str1)
        Return True
    End Function
    '----更新投标信息----
    Public Function UpdateBidinfo() As Boolean
        ' The update has no WHERE clause, so it sets every row of td_BidInfo.
        Dim strWriteDate As String = ""
        Dim strName As String = ""
        Dim strCorporate As String = ""
        Dim strWriter As String = ""
        GetValueList(strWriteDate, strName, strCorporate, strWriter)
        Dim Sql As String
        Sql = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(strName) & "'"
        Sql = Sql & ",biin_Corporate='" & SqlText(strCorporate) & "',biin_Writer='" & SqlText(strWriter) & "'"
        Sql = Sql & ",biin_WriteDate='" & SqlText(strWriteDate) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"
        CNN.Execute(Sql)
        Return True
    End Function

    '----更新投标库的工程名称----
    Public Function UpdateBidFile() As Boolean
        ' Stores the encrypted project name in every row of BidFile. Quotes are escaped after
        ' encryption, because the encrypted text may contain them.
        Dim str1 As String
        str1 = GetPValuebyCode("GCMC") 'm_Proj.Project
        str1 = "update BidFile set FileSource='" & SqlText(EncryptStr(str1)) & "'"
        CNN.Execute(str1)
        Return True
    End Function

    ''' <summary>
    ''' Builds a three-level tree. The root is 整体工程, with ID NoGuid and code 001. Under it is the
    ''' unit project 单位工程, whose ID is row 1's tag and whose code is 001001. Under that come the
    ''' sign 1, 2 and 11 sections, numbered 1, 2, 3 in grid order.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim str1, str2, s4 As String
        Dim j As Integer
        Dim sigh As String
        ' Row 1's tag is used as-is for the unit-project ID. Unlike the section rows, it is not
        ' given a GUID here.
        sigh = FXMQD.GridM.Cell(1, 1).Tag
        ' An ADODB State of 0 means the connection is closed, so it is reopened before writing.
        If CNN.State = 0 Then Call connectdatebase()
        str2 = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str2 = str2 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Each total here is column 17 plus column 18 of the same row. Both root and unit project
        ' take row 1's figures.
        str1 = str2 & "('" & ZT_PGuid & "','" & NoGuid & "','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(str1)
        str2 = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str2 = str2 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        str1 = str2 & "('" & ZT_PGuid & "','" & SqlText(sigh) & "','" & NoGuid & "','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(str1)
        j = 1 '--初始化第二级目录编号
        With FXMQD.GridM
            ' Starts at row 2 because row 1 is already written above as the unit project.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    s4 = .Cell(i, 1).Tag
                    str2 = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    str2 = str2 & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    str1 = str2 & "('" & ZT_PGuid & "','" & SqlText(s4) & "','" & SqlText(sigh) & "','" & GetTreedxIndex("001001", j) & "'," & j
                    ' The section sign goes unquoted into mano_SpecType, so the bid file gets 1, 2
                    ' or 11.
                    str1 = str1 & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(str1)
                    j = j + 1
                End If
            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Writes one bill section and its items to td_BudgetNode_Bid. Rows AIndex+1 through
    ''' AIndex+ChildrenCount are taken as the section's subtree. The level in column 5's tag indexes
    ''' arrays sized 0..20, and a row reads its parent at level-1, so levels must be in 1..19.
    ''' </summary>
    Public Function OutBudgetNode(AIndex As Integer) As Boolean
        Dim AryNo(20) As String  '编号数组
        Dim ArySign(20) As String  '标识数组
        Dim AryTemIndex(20) As Integer  '编号数组
        Dim str1, str2 As String
        Dim i, ToClass As Integer
        Dim Amount As Double
        Dim Price As Double
        Dim Idx As Integer


        Dim Price1, Memprice1 As Double
        Dim Price2, Memprice2 As Double
        Dim jgprice As Integer
        Dim AIdx As Integer
        Dim lastLeave As Integer
        Dim nowlevel As Integer
        Dim m_nowid, m_lastid As String
        ' AryTemIndex holds the next sibling number at each level, starting at 1.
        For i = 0 To 19
            AryTemIndex(i) = 1
        Next
        Dim worksign As Integer  '-- 是否计入合价
        With FXMQD.GridM
            m_nowid = FXMQD.GridM.Cell(1, 1).Tag
            m_lastid = FXMQD.GridM.Cell(AIndex, 1).Tag  '---记录上一节点的ID
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                worksign = 1
            Else
                worksign = 0
            End If
            str2 = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            str2 = str2 & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            str2 = str2 & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section row itself goes in as code 001, with ID NoGuid, an empty parent and its
            ' own tag as the manage-node ID. Every item below shares that manage-node ID.
            str1 = str2 & "('" & ZT_PGuid & "','" & SqlText(m_lastid) & "','" & NoGuid & "','','001','" & SqlText(.Cell(AIndex, 3).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            str1 = str1 & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            str1 = str1 & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue
            str1 = str1 & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(str1)  '------输出第二级节点 及部分明细节点
            ' The section's level seeds AryNo and ArySign, so its direct children take NoGuid as
            ' parent and 001 as their code prefix.
            lastLeave = Int(.Cell(AIndex, 5).Tag)
            AryNo(lastLeave) = NoGuid
            ArySign(lastLeave) = "001"   '-- 初始编号
            For X = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                '上、下级号不同
                jgprice = -1
                nowlevel = Int(.Cell(AIndex + X, 5).Tag)
                ' Moving back up the tree resets every counter deeper than the current level. A
                ' new branch then numbers its children from 1 again. For levels 2,3,3,2,3 with
                ' every row written, the counters give 1,1,2,2,1.
                If lastLeave > nowlevel Then    '----计算下一级目录 编号 
                    For AIdx = nowlevel + 1 To 19
                        AryTemIndex(AIdx) = 1
                    Next
                End If
                If Trim(.Cell(AIndex + X, 48).Text) = "1" Then
                    worksign = 1
                Else
                    worksign = 0
                End If
                lastLeave = Int(.Cell(AIndex + X, 5).Tag)
                Idx = AryTemIndex(lastLeave)
                If .Cell(AIndex + X, 1).Tag = "" Then
                    .Cell(AIndex + X, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                ' The parent ID and code prefix are recorded even for rows that are not written
                ' below, so deeper rows still take this row as their parent.
                AryNo(lastLeave) = .Cell(AIndex + X, 1).Tag
                ArySign(lastLeave) = GetTreedxIndex(ArySign(lastLeave - 1), Idx)
                ' The item type is 1 when index and name are filled but the quantity (column 12)
                ' is empty. It is 2 when a quantity is present and column 23 fails DEMC. Any other
                ' row is skipped.
                If _
                    .Cell(AIndex + X, 3).Text <> "" And
                    .Cell(AIndex + X, 6).Text <> "" And
                    .Cell(AIndex + X, 12).Text = "" Then
                    jgprice = 1
                ElseIf _
                    .Cell(AIndex + X, 3).Text <> "" And
                    .Cell(AIndex + X, 6).Text <> "" And
                    .Cell(AIndex + X, 12).Text <> "" And
                    Not DEMC(.Cell(AIndex + X, 23).Text) Then
                    jgprice = 2
                End If

                If jgprice <> -1 Then
                    Amount = 0
                    Price = 0
                    ' The sibling counter only advances when a row is actually written, so skipped
                    ' rows leave no gaps in the codes.
                    AryTemIndex(lastLeave) = Idx + 1
                    ' A zero or empty quantity is written as 1.
                    If .Cell(AIndex + X, 12).DoubleValue = 0 Then
                        Memprice1 = 1
                    Else
                        Memprice1 = .Cell(AIndex + X, 12).DoubleValue
                    End If
                    '------------判断是否暂定价----------------
                    If .Cell(AIndex + X, 23).Text = "暂定价项目" Then
                        ToClass = 1
                    Else
                        ToClass = 0
                    End If
                    '---   将明细节点的材料费 设备费 人工费 机械费 合并-----
                    If .Cell(AIndex + X, 17).Tag.Split(",").Length > 1 Then
                        Amount = Val(.Cell(AIndex + X, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(AIndex + X, 17).Tag.Split(",").Length > 3 Then
                        Price = Val(.Cell(AIndex + X, 17).Tag.Split(",").GetValue(2))
                    End If
                    str2 = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    str2 = str2 & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    str2 = str2 & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    str1 = str2 & "('" & ZT_PGuid & "','" & SqlText(m_lastid) & "','" & SqlText(.Cell(AIndex + X, 1).Tag) & "','" & SqlText(AryNo(lastLeave - 1))
                    str1 = str1 & "','" & ArySign(lastLeave) & "','" & SqlText(.Cell(AIndex + X, 3).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 6).Text) & "','" & SqlText(.Cell(AIndex + X, 10).Text) & "','" & Memprice1 & "'," & jgprice
                    str1 = str1 & "," & Amount & "," & Price
                    ' A provisional item (暂定价项目) with an empty price or total cell is written as
                    ' NULL, not 0. Any other empty cell is written as its DoubleValue.
                    If .Cell(AIndex + X, 15).Text = Nothing And .Cell(AIndex + X, 23).Text = "暂定价项目" Then
                        str1 = str1 & ",null"
                    Else
                        str1 = str1 & "," & .Cell(AIndex + X, 15).DoubleValue
                    End If
                    If .Cell(AIndex + X, 16).Text = Nothing And .Cell(AIndex + X, 23).Text = "暂定价项目" Then
                        str1 = str1 & ",null"
                    Else
                        str1 = str1 & "," & .Cell(AIndex + X, 16).DoubleValue
                    End If
                    If .Cell(AIndex + X, 17).Text = Nothing And .Cell(AIndex + X, 23).Text = "暂定价项目" Then
                        str1 = str1 & ",null"
                    Else
                        str1 = str1 & "," & .Cell(AIndex + X, 17).DoubleValue
                    End If
                    If .Cell(AIndex + X, 18).Text = Nothing And .Cell(AIndex + X, 23).Text = "暂定价项目" Then
                        str1 = str1 & ",null"
                    Else
                        str1 = str1 & "," & .Cell(AIndex + X, 18).DoubleValue
                    End If
                    str1 = str1 & ",1,'" & SqlText(.Cell(AIndex + X, 20).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 19).Text) & "','" & SqlText(.Cell(AIndex + X, 7).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 5).Text) & "','" & SqlText(.Cell(AIndex + X, 33).Tag) & "')"
                    CNN.Execute(str1)  '------输出最后一级节点
                End If

            Next
        End With
        Return True
    End Function
    '一级节点的输出

    Public Function OutMeasuresNode(AIndex As Integer) As Boolean
        ' Writes the temporary-works section (sign 4) to td_MeasuresNode_Bid. Level numbering and
        ' the level range rule are the same as in OutBudgetNode. Every row hangs under the root
        ' manage node NoGuid, not under a section.
        Dim AryNo(20) As String  '编号数组
        Dim ArySign(20) As String  '标识数组
        Dim AryTemIndex(20) As Integer  '编号数组
        Dim str1, str2 As String
        Dim i, ToClass As Integer
        Dim Amount As Double
        Dim Price As Double
        Dim Idx As Integer


        Dim Price1, Memprice1 As Double
        Dim Price2, Memprice2 As Double
        Dim jgprice As Integer
        Dim AIdx As Integer
        Dim lastLeave As Integer
        Dim nowlevel As Integer
        Dim m_nowid As String
        For i = 0 To 19
            AryTemIndex(i) = 1
        Next
        Dim intbsign As Integer
        With FXMQD.GridM
            m_nowid = NoGuid
            str2 = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            str2 = str2 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            str1 = str2 & "('" & ZT_PGuid & "','" & m_nowid & "','" & NoGuid & "','','001','" & SqlText(.Cell(AIndex, 3).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            str1 = str1 & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            str1 = str1 & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'"
            str1 = str1 & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            str1 = str1 & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(str1)  '------输出第一级节点 及部分明细节点
            lastLeave = Int(.Cell(AIndex, 5).Tag)
            AryNo(lastLeave) = NoGuid
            ArySign(lastLeave) = "001"   '-- 初始编号
            For X = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                '上、下级号不同
                nowlevel = Int(.Cell(AIndex + X, 5).Tag)
                If lastLeave > nowlevel Then    '----计算下一级目录 编号 
                    For AIdx = nowlevel + 1 To 19
                        AryTemIndex(AIdx) = 1
                    Next
                End If
                lastLeave = Int(.Cell(AIndex + X, 5).Tag)
                Idx = AryTemIndex(lastLeave)
                If .Cell(AIndex + X, 1).Tag = "" Then
                    .Cell(AIndex + X, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                AryNo(lastLeave) = .Cell(AIndex + X, 1).Tag
                ArySign(lastLeave) = GetTreedxIndex(ArySign(lastLeave - 1), Idx)
                '------判断工料机输出标记-----计算是否需要计算暂定价----
                jgprice = 0
                If _
                    .Cell(AIndex + X, 3).Text <> "" And
                    .Cell(AIndex + X, 6).Text <> "" And
                    .Cell(AIndex + X, 12).Text = "" Then
                    jgprice = 1
                ElseIf _
                    .Cell(AIndex + X, 3).Text <> "" And
                    .Cell(AIndex + X, 6).Text <> "" And
                    .Cell(AIndex + X, 12).Text <> "" And
                    Not DEMC(.Cell(AIndex + X, 23).Text) Then
                    jgprice = 2
                End If
                ' Only rows whose column 20 tag is "1" are written and numbered. The others still
                ' set parent ID and code prefix for deeper rows.
                If Trim(.Cell(AIndex + X, 20).Tag) = "1" Then
                    '----判断是否计入合价----
                    Amount = 0
                    AryTemIndex(lastLeave) = Idx + 1
                    If .Cell(AIndex + X, 12).DoubleValue = 0 Then
                        Memprice1 = 1
                    Else
                        Memprice1 = .Cell(AIndex + X, 12).DoubleValue
                    End If
                    '---   将明细节点的材料费 设备费 人工费 机械费 合并-----

                    If .Cell(AIndex + X, 17).Tag.Split(",").Length > 1 Then
                        Amount = Val(.Cell(AIndex + X, 17).Tag.Split(",").GetValue(0))
                    End If
                    str2 = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    str2 = str2 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    ' The first field of column 17's tag, when it has at least 2 fields, is
                    ' written to meno_BidPriceHyder.
                    str1 = str2 & "('" & ZT_PGuid & "','" & m_nowid & "','" & SqlText(.Cell(AIndex + X, 1).Tag) & "','" & SqlText(AryNo(lastLeave - 1))
                    str1 = str1 & "','" & ArySign(lastLeave) & "','" & SqlText(.Cell(AIndex + X, 3).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 6).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 10).Text) & "','" & Memprice1 & "'," & jgprice
                    str1 = str1 & ",'" & SqlText(.Cell(AIndex + X, 20).Text) & "'"
                    str1 = str1 & "," & .Cell(AIndex + X, 15).DoubleValue & "," & .Cell(AIndex + X, 17).DoubleValue
                    str1 = str1 & "," & Amount & ",1,'"
                    str1 = str1 & SqlText(.Cell(AIndex + X, 19).Text) & "','" & SqlText(.Cell(AIndex + X, 7).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 5).Text) & "')"
                    CNN.Execute(str1)  '------输出最后一级节点
                End If
            Next
        End With
        Return True
    End Function

    '其他项目指定
    Public Function OutOtherNode(AIndex As Integer) As Boolean
        ' Writes the other-items section (sign 5) to td_OtherNode_Bid. The section row uses its
        ' own tag as ID and code 001001. A root row 根 with code 001 is added after the loop.
        Dim tStr As String
        Dim str1, str2 As String
        Dim i As Integer
        Dim Price As Double

        Dim Idx As Integer
        Dim ToClass As Integer
        Dim Memprice1 As Double
        Dim Price2 As Double
        Dim jgprice As Integer
        Dim AIdx As Integer
        Dim lastLeave As Integer
        Dim nowlevel As Integer
        Dim THEM_NodeType As Integer

        Dim m_nowid As String
        Dim AryNo(20) As String  '编号数组
        Dim ArySign(20) As String  '标识数组
        Dim AryTemIndex(20) As Integer  '编号数组
        For i = 0 To 19
            AryTemIndex(i) = 1
        Next
        Dim intbsign As Integer
        With FXMQD.GridM
            m_nowid = NoGuid
            ' The section's own GUID becomes the parent ID of its direct children, so it is
            ' generated here if missing.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            Price = .Cell(AIndex, 17).DoubleValue
            tStr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            tStr = tStr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            tStr = tStr & "('" & ZT_PGuid & "','" & NoGuid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "'"
            tStr = tStr & ",'" & NoGuid & "','001001','" & SqlText(.Cell(AIndex, 3).Text) & "'"
            tStr = tStr & ",'" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            tStr = tStr & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(tStr)  '------输出第二级节点 及部分明细节点

            lastLeave = Int(.Cell(AIndex, 5).Tag)
            AryNo(lastLeave) = .Cell(AIndex, 1).Tag
            ' Child codes are built under 001001, not 001, because here the section itself holds
            ' 001001.
            ArySign(lastLeave) = "001001"    '-- 初始编号
            For X = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                '上、下级号不同
                nowlevel = Int(.Cell(AIndex + X, 5).Tag)
                If lastLeave > nowlevel Then    '----计算下一级目录 编号 
                    For AIdx = nowlevel + 1 To 19
                        AryTemIndex(AIdx) = 1
                    Next
                End If

                lastLeave = Int(.Cell(AIndex + X, 5).Tag)
                Idx = AryTemIndex(lastLeave)
                If .Cell(AIndex + X, 1).Tag = "" Then
                    .Cell(AIndex + X, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                AryNo(lastLeave) = .Cell(AIndex + X, 1).Tag
                ArySign(lastLeave) = GetTreedxIndex(ArySign(lastLeave - 1), Idx)

                If Trim(.Cell(AIndex + X, 20).Tag) = "1" Then
                    '----判断是否计入合价----
                    AryTemIndex(lastLeave) = Idx + 1
                    ' With no quantity, the amount is written as 1 and the price as the row total.
                    ' For example, a 5000 total with an empty quantity gives 1 × 5000. Otherwise
                    ' the unit price in column 15 is used.
                    If .Cell(AIndex + X, 12).DoubleValue = 0 Then
                        Memprice1 = 1
                        Price2 = .Cell(AIndex + X, 17).DoubleValue
                    Else
                        Memprice1 = .Cell(AIndex + X, 12).DoubleValue
                        Price2 = .Cell(AIndex + X, 15).DoubleValue
                    End If
                    ' Column 21's tag is assigned to an Integer, so on these rows it must hold a
                    ' number.
                    THEM_NodeType = .Cell(AIndex + X, 21).Tag
                    str2 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    str2 = str2 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    ' The column list puts PaySign before Source here, so the trailing 2,1 means
                    ' PaySign 2 and Source 1, matching the section row.
                    str1 = str2 & "('" & ZT_PGuid & "','" & NoGuid & "','" & SqlText(.Cell(AIndex + X, 1).Tag) & "','" & SqlText(AryNo(lastLeave - 1))
                    str1 = str1 & "','" & ArySign(lastLeave) & "','" & SqlText(.Cell(AIndex + X, 3).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 6).Text)
                    str1 = str1 & "','" & SqlText(.Cell(AIndex + X, 10).Text) & "','" & Memprice1 & "'," & Price2
                    str1 = str1 & "," & .Cell(AIndex + X, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex + X, 20).Text) & "',"
                    str1 = str1 & THEM_NodeType & ",2,1)"
                    CNN.Execute(str1)  '------输出最后一级节点
                End If
            Next
            ' The root row repeats the section's column 17 total as both its price and its total.
            str2 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            str2 = str2 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            str1 = str2 & "('" & ZT_PGuid & "','" & NoGuid & "','" & NoGuid & "','','001','根','qt'"
            str1 = str1 & ",'根','1'," & Price & "," & Price
            str1 = str1 & ",'',0,1,0)"
            CNN.Execute(str1)  '------输出最后一级节点


        End With
        Return True
    End Function


    ''' <summary>
    ''' Writes one tax row (税金) with the same value as both formula and total. That value comes from
    ''' GetValueListEx and starts as "0" before the call.
    ''' </summary>
    Public Function OutOtherCost() As Boolean
        Dim str2 As String = ""
        Dim str1 As String = ""
        Dim strWriter As String = ""
        Dim strcost As String = ""
        Dim otherProff As String = "0"
        Dim m_NoGuid As String = NoGuid
        '利润，计划利润，社会保障费，税金、
        GetValueListEx(str1, str2, strWriter, strcost, otherProff)

        str1 = "INSERT INTO  td_OtherCost_Bid (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula,otco_Total) values ("
        str1 = str1 & "'" & ZT_PGuid & "','" & m_NoGuid & "','" & m_NoGuid & "'"
        str1 = str1 & ",' 005', 1,'税金'"
        str1 = str1 & ",'5','" & SqlText(otherProff) & "','" & SqlText(otherProff) & "')"
        CNN.Execute(str1)
        Return True
    End Function

    '招标库的材料要求表输出
    Public Function OutBasicList() As Boolean
        ' Exports only materials marked 暂定价材料. Their 招标材料GUID becomes bali_BasicListID, the key
        ' that td_BasicListFX_Bid rows refer back to.
        Dim str As String
        Dim i, Basictype, Maintype As Integer
        With FCLK.GRID1
            Maintype = 2
            For i = 1 To .Rows - 1
                If .Cell(i, (GRID_COL("暂定材料"))).Text = "暂定价材料" Then
                    Basictype = GetBasictypeByCode(.Cell(i, 1).Text)
                    str = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    str = str & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    str = str & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    str = str & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & CDbl(.Cell(i, GRID_COL("用量")).DoubleValue) & "'," & .Cell(i, 8).DoubleValue
                    str = str & "," & Basictype & "," & Maintype & ",0," & .Cell(i, 7).DoubleValue
                    str = str & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(str)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the bid information row, with the total taken from row 1 columns 17 and 18.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim strWriteDate As String = ""
        Dim strName As String = ""
        Dim strCorporate As String = ""
        Dim strWriter As String = ""
        Dim str1 As String
        Dim strDogID As String
        GetValueList(strWriteDate, strName, strCorporate, strWriter)
        ' An empty compile date clears mysuccess and skips this row. The later exports still run,
        ' but Button_Click then reports failure.
        If strWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Dog.f26(4, strDogID)
        str1 = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        str1 = str1 & "'" & ZT_PGuid & "','" & SqlText(strName) & "','" & SqlText(strCorporate) & "','" & SqlText(strWriter) & "','" & SqlText(strWriteDate) & "',"
        str1 = str1 & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(strDogID) & "')"
        CNN.Execute(str1)
        Return True
    End Function

    ''' <summary>
    ''' Writes cost summary rows. Sections with signs 1, 2 and 11 get type 1, sign 4 gets type 2,
    ''' and sign 5 gets type 3. The unit row takes TotalPrice, which is the sum of the type-1
    ''' sections only: for sections of 100, 50 and 20 it gets 170. The whole-project row takes
    ''' row 1's total.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim str1 As String
        Dim TotalPrice As Double = 0
        Dim TotAmount As Double = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                '----添加建安工程费用 -----
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    TotAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    TotalPrice += TotAmount
                    str1 = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text)
                    str1 = str1 & "'," & TotAmount & ")"
                    CNN.Execute(str1)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    TotAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str1 = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & NoGuid
                    str1 = str1 & "',2,'" & SqlText(.Cell(i, 6).Text)
                    str1 = str1 & "'," & TotAmount & ")"
                    CNN.Execute(str1)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    TotAmount = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str1 = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str1 = str1 & "('" & ZT_PGuid & "','" & NoGuid
                    str1 = str1 & "',3,'" & SqlText(.Cell(i, 6).Text)
                    str1 = str1 & "'," & TotAmount & ")"
                    CNN.Execute(str1)
                End If
            Next
            '----添加单位工程费用 -----
            str1 = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & TotalPrice & ")"
            CNN.Execute(str1)
            '----添加整体工程费用 -----
            TotAmount = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            str1 = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            str1 = str1 & "('" & ZT_PGuid & "','" & NoGuid
            str1 = str1 & "',1,'整体工程'," & TotAmount & ")"
            CNN.Execute(str1)

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the material, machinery and concrete summaries to td_BasicListFX_Bid with types from
    ''' GetBasictypeByCode, 3 and 2. A row is written only when its usage is non-zero, except for
    ''' the explicitly listed codes.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i, Basictype As Integer
        Dim tempGuid As String
        Dim BaseSign As Double
        Dim TempAmount As Double   '每个节点内计算的人材机用量累加
        Dim mbasetype, mmaintype As Integer   '是否计算为人材机用量
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' The listed codes and provisional materials are written even with zero usage.
                If Not .Cell(i, (GRID_COL("用量"))).DoubleValue = 0 Or _
                    .Cell(i, 1).Text = "C0030" Or _
                    .Cell(i, 1).Text = "C0031" Or _
                    .Cell(i, 1).Text = "C0100" Or _
                    .Cell(i, 1).Text = "C0101" Or _
                    .Cell(i, 1).Text = "C0102" Or _
                    .Cell(i, 1).Text = "C0103" Or _
                    .Cell(i, 1).Text = "C0104" Or _
                    .Cell(i, 1).Text = "C0105" Or _
                    .Cell(i, 1).Text = "C0106" Or _
                    .Cell(i, (GRID_COL("暂定材料"))).Text = "暂定价材料" Then
                    Basictype = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' A non-empty 主材 cell sets blfx_Major to 1. A non-empty 基础材料标识 cell sets
                    ' blfx_BasePriceTag to 1.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        mmaintype = 1
                    Else
                        mmaintype = 0
                    End If

                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        mbasetype = 1
                    Else
                        mbasetype = 0
                    End If

                    Dim str As String
                    str = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    str = str & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    str = str & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    str = str & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & CDbl(.Cell(i, GRID_COL("用量")).DoubleValue) & "," & .Cell(i, 5).DoubleValue
                    str = str & "," & Basictype & "," & mmaintype & "," & .Cell(i, 6).DoubleValue
                    str = str & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & mbasetype & ")"
                    CNN.Execute(str)
                End If
            Next
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1

                If Not .Cell(i, 15).DoubleValue = 0 Or _
                    .Cell(i, 1).Text = "J0005" Or _
                    .Cell(i, 1).Text = "J0009" Then
                    Basictype = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' The base price is written only when column 6 is non-zero. Otherwise it is 0.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        BaseSign = .Cell(i, 5).DoubleValue
                    Else
                        BaseSign = 0
                    End If
                    Dim str As String
                    str = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    str = str & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    str = str & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    str = str & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue
                    str = str & "," & Basictype & ",0," & BaseSign & ",'')"
                    CNN.Execute(str)
                End If
            Next
        End With
        '-------混凝土、灰浆公共模块进行回写----
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If Not .Cell(i, 15).DoubleValue = 0 Then
                    Basictype = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' For concrete rows, column 9 is written as the base price only when column 10
                    ' is non-zero.
                    If .Cell(i, (10)).DoubleValue <> 0 Then
                        BaseSign = .Cell(i, 9).DoubleValue
                    Else
                        BaseSign = 0
                    End If
                    Dim str As String
                    str = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    str = str & ",blfx_Major,blfx_PriceHyder) values "
                    str = str & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    str = str & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue
                    str = str & "," & Basictype & ",0," & BaseSign & ")"
                    CNN.Execute(str)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Scans data rows from 1 and returns the last row matching all three keys (columns 1, 2 and
    ''' 4), or -1.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i, result As Integer
        result = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If _
                    AMGuid = .Cell(i, 1).Text And
                    ABGuid = .Cell(i, 2).Text And
                    ABCode = .Cell(i, 4).Text Then
                    result = i
                End If
            Next
        End With
        Return result
    End Function

    ''' <summary>
    ''' Totals each bill's material usage into a scratch grid, one row per manage node, bill and
    ''' material code, then writes one row each to td_BudgetBasicList_Bid. Row 0 of the scratch grid
    ''' is only a header.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim MyGrid As New FlexCell.Grid
        MyGrid.Cols = 6
        MyGrid.Rows = 1
        Dim i, k, j As Integer
        Dim AStr() As String
        Dim BudgetID, mID As String
        Dim RowIndex As Integer
        Dim BudgetGuid, MgGuid As String
        Dim str As String
        MgGuid = ""
        mID = ""
        With FXMQD.GridM

            For i = 1 To .Rows - 1
                ' Sections 4 and 5 also set MgGuid here, so their bills are grouped under their
                ' own section tag.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" _
                    Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then '--修改 部分小节 项目   2015-05-09
                    MgGuid = .Cell(i, 1).Tag
                ElseIf _
                    .Cell(i, 3).Text <> "" And
                    .Cell(i, 12).Text <> "" And
                    Not DEMC(.Cell(i, 23).Text) Then
                    BudgetGuid = .Cell(i, 1).Tag
                    ' Column 31 holds "code,amount" pairs. For "C1,2.5,C2,1,C1,0.5" the bill gets
                    ' C1 = 3 and C2 = 1. Pairs with an empty code are skipped.
                    AStr = Split(.Cell(i, 31).Text, ",")
                    For j = 0 To (AStr.Length / 2) - 1
                        If Not AStr(j * 2) = "" Then
                            RowIndex = FindBasicformGrudTemp(MgGuid, BudgetGuid, AStr(j * 2), MyGrid)
                            If RowIndex = -1 Then
                                MyGrid.AddItem("", True)
                                RowIndex = MyGrid.Rows - 1
                                MyGrid.Cell(RowIndex, 5).Text = Val(AStr(j * 2 + 1))
                            Else
                                MyGrid.Cell(RowIndex, 5).Text = MyGrid.Cell(RowIndex, 5).DoubleValue + Val(AStr(j * 2 + 1))
                            End If
                            MyGrid.Cell(RowIndex, 1).Text = MgGuid
                            MyGrid.Cell(RowIndex, 2).Text = BudgetGuid
                            mID = GetTenderBasicInfo(AStr(j * 2), 0)
                            ' Scratch column 3 takes the first |-separated field of
                            ' GetTenderBasicInfo, which becomes bubl_BasicListID.
                            MyGrid.Cell(RowIndex, 3).Text = mID.Split("|").GetValue(0)
                            MyGrid.Cell(RowIndex, 4).Text = AStr(j * 2)
                        End If
                    Next
                End If
            Next
        End With
        With MyGrid
            For i = 1 To .Rows - 1
                str = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                str = str & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(str)
            Next
        End With
        Return True
    End Function

    '----输出预算引用定额的部分分析-----
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, AMGuid As String, ABGuid As String, ANode As Node)
        ' Writes the quota rows of a referenced bill (ANode) under the current bill. Each child
        ' quantity is scaled by this bill's quantity over the referenced bill's quantity. With 200
        ' against 100, a child quantity of 3 becomes 6, and the total is the formatted 6 times the
        ' child price. Children with an empty name are skipped.
        Dim GridNodeIndex As Integer
        Dim AmountSign As Double
        Dim i As Integer
        With FXMQD.GridM
            AmountSign = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
        End With
        Dim MyNode As Node
        For i = 1 To ANode.Nodes.Count()
            MyNode = ANode.Nodes(i)
            If MyNode IsNot Nothing Then
                GridNodeIndex = MyNode.AbsIndex - 1
                '-------如果项目编号不为空 而且定额编号也不为空 则输出预算内容-------
                With FXMQD.GridM
                    If Not .Cell(GridNodeIndex, 6).Text = "" Then
                        Dim str1, str2 As String
                        If .Cell(GridNodeIndex, 1).Tag = "" Then .Cell(GridNodeIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        str2 = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        str2 = str2 & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        str1 = str2 & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(GridNodeIndex, 1).Tag)
                        str1 = str1 & "','" & SqlText(.Cell(GridNodeIndex, 43).Tag) & "','" & SqlText(.Cell(GridNodeIndex, 5).Text)
                        str1 = str1 & "', '" & SqlText(.Cell(GridNodeIndex, 6).Text) & "', '" & SqlText(.Cell(GridNodeIndex, 10).Text) & "','" & Formatprice(.Cell(GridNodeIndex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        str1 = str1 & "," & .Cell(GridNodeIndex, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(GridNodeIndex, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(GridNodeIndex, 15).DoubleValue) & ",'" & SqlText(.Cell(GridNodeIndex, 20).Text) & "')"
                        CNN.Execute(str1)
                    End If
                End With
            End If
        Next
    End Sub


    ''' <summary>
    ''' Writes quota rows to td_BudgetCalc_Bid. It handles bills inside sections 1, 2 and 11 only,
    ''' because sections 4 and 5 clear MgGuid. Grid row i is tree node i+1.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim MgGuid As String
        Dim BudGuid As String
        MgGuid = ""
        BudGuid = ""
        Dim str1 As String
        With FXMQD.GridM
            Dim ANode, MyNode As Node
            For i = 2 To .Rows - 1
                MyNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    MgGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    MgGuid = ""
                Else
                    If _
                        Not .Cell(i, 3).Text = "" And
                        Not .Cell(i, 12).Text = "" And
                        Not DEMC(.Cell(i, 23).Text) Then

                        BudGuid = .Cell(i, 1).Tag
                        ' A bill marked 引用单价 takes its quotas from the bill that column 15's tag
                        ' points to. When that bill cannot be found, nothing is written.
                        If .Cell(i, 23).Text = "引用单价" And Not MgGuid = "" Then


                            ANode = GetBillyyPostion(.Cell(i, 15).Tag)
                            If Not ANode Is Nothing Then
                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, MgGuid, BudGuid, ANode)
                            End If
                        ElseIf MyNode.Nodes.Count() = 0 And Not .Cell(i, 23).Text = "暂定价项目" And Not MgGuid = "" Then
                            ' A bill with no children that is not provisional is written as its
                            ' own quota. Its quota ID comes from column 29's tag, kept apart from
                            ' the bill ID in column 1.
                            If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = System.Guid.NewGuid.ToString.ToUpper
                            str1 = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            str1 = str1 & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            str1 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(BudGuid) & "','" & SqlText(.Cell(i, 29).Tag)
                            str1 = str1 & "','" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text)
                            str1 = str1 & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            str1 = str1 & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(str1)
                        End If
                    ElseIf _
                        Not .Cell(MyNode.Parent.AbsIndex - 1, 3).Text = "" And
                        Not .Cell(MyNode.Parent.AbsIndex - 1, 12).Text = "" And
                        Not DEMC(.Cell(MyNode.Parent.AbsIndex - 1, 23).Text) Then
                        ' This branch covers rows whose parent is a bill. They are written under
                        ' BudGuid, the last bill seen, so quota rows must follow their bill
                        ' directly in the grid.
                        If Not .Cell(i, 12).Text = "" Then
                            If Not MgGuid = "" Then
                                If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                                str1 = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                                str1 = str1 & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                                str1 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(BudGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                                str1 = str1 & "','" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text)
                                str1 = str1 & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                                str1 = str1 & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(str1)
                            End If
                        End If
                    End If
                End If
            Next
        End With
        Return True

    End Function


    ''' <summary>
    ''' Joins column 3 of the node and its ancestors with "-", from the top down. It stops at the
    ''' first node whose level is 1 or less. For a level-3 row "2" under a level-2 row "1" it
    ''' returns "1-2".
    ''' </summary>
    Public Function GetIdx(Anode As Node) As String
        Dim MyNode As Node = Anode
        Dim str1 As String = ""
        Do While Not MyNode Is Nothing And (Val(FXMQD.GridM.Cell(MyNode.AbsIndex - 1, 5).Tag) > 1)
            If str1 = "" Then
                str1 = FXMQD.GridM.Cell(MyNode.AbsIndex - 1, 3).Text
            Else
                str1 = FXMQD.GridM.Cell(MyNode.AbsIndex - 1, 3).Text & "-" & str1
            End If
            MyNode = MyNode.Parent
        Loop
        Return str1
    End Function

    '------获取数量与单价具体情况-----
    Public Sub OutPriceAnalysis_Bidde(ANode As Node)
        ' Shows a message for each child with its row index, name and parent name. It writes
        ' nothing to the database.
        Dim Index1 As Integer
        Dim MyNode1 As Node
        For Index1 = 1 To ANode.Nodes.Count()
            MyNode1 = ANode.Nodes(Index1)

            If MyNode1 IsNot Nothing Then
                Dim i As Integer
                i = MyNode1.AbsIndex - 1
                Dim id As String
                id = i & "|" & FXMQD.GridM.Cell(i, 6).Text & "|" & FXMQD.GridM.Cell(MyNode1.Parent.AbsIndex - 1, 6).Text
                MsgBox(id)
            End If

        Next
    End Sub


    ''' <summary>
    ''' For each row in sections 1, 2 and 11 that passes DEMC, writes its material lines and then
    ''' nine fixed summary lines to td_PriceAnalysis_Bid. pran_Idx runs 1, 2, 3 and so on across
    ''' both.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim gljfl As Double
        Dim str1, MBGuid, MgGuid, ATypeName As String
        Dim AStr() As String
        MgGuid = ""
        MBGuid = ""
        ATypeName = ""
        Dim AryStr() As String
        Dim str2 As String
        Dim ANum As Integer
        Dim JdxsPrice As Double
        ' GetPValuebyCode("JDXS") must return numeric text, or CDbl throws and the export stops
        ' here.
        JdxsPrice = CDbl(GetPValuebyCode("JDXS"))
        Dim iCkPrice As String
        Dim id As String
        Dim ANode As Node
        Dim Amount As Double
        Dim Price, Price1 As Double
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                AryStr = Split(.Cell(i, 26).Text, ",")
                ANode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    MgGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    MgGuid = ""
                ElseIf DEMC(.Cell(i, 23).Text) And Not MgGuid = "" Then

                    ANum = 1
                    MBGuid = .Cell(i, 1).Tag
                    id = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then
                        iCkPrice = 1
                    Else
                        iCkPrice = .Cell(i, 12).DoubleValue
                    End If

                    ' From here the rate fields come from column 25, not the column 26 value read
                    ' at the top of the loop.
                    AryStr = Split(.Cell(i, 25).Text, ",")
                    '输出单价数据 -----非暂定价项目
                    If Not id = "" Then
                        ' Column 41 holds triples "code,a,b". A triple with an empty code or a
                        ' zero a is skipped and takes no index number.
                        For j = 0 To (id.Split(",").Length / 3) - 1
                            If _
                                id.Split(",").GetValue(j * 3) <> "" And
                                Not Val(id.Split(",").GetValue((j * 3) + 1)) = 0 Then
                                ATypeName = GetTenderBasicInfo(id.Split(",").GetValue(j * 3), 1)
                                ' The total is the fourth GetTenderBasicInfo field times a times
                                ' b. With 10, 2 and 3 that is 60, written with quantity 6 and
                                ' price 10.
                                Amount = Val(ATypeName.Split("|").GetValue(4)) * Val(id.Split(",").GetValue((j * 3) + 1)) * Val(id.Split(",").GetValue(j * 3 + 2))
                                gljfl = DM.gljfl(id.Split(",").GetValue(j * 3))
                                If _
                                    gljfl = 11 Or gljfl = 21 Or gljfl = 22 Or gljfl = 23 Or gljfl = 31 Or gljfl = 32 _
                                    Or gljfl = 33 Or gljfl = 35 Then
                                    ' For the listed gljfl classes the total is divided by 100,
                                    ' and a and b go straight to quantity and price. The example
                                    ' above becomes 0.6 with quantity 2 and price 3.
                                    Amount = Amount / 100
                                    Price = Val(id.Split(",").GetValue(j * 3 + 2))
                                    Price1 = Val(id.Split(",").GetValue(j * 3 + 1))
                                Else
                                    Price = ATypeName.Split("|").GetValue(4)
                                    Price1 = Val(id.Split(",").GetValue(j * 3 + 1)) * Val(id.Split(",").GetValue(j * 3 + 2))
                                End If
                                str1 = Amount
                                str2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                str2 = str2 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                str2 = str2 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                                str2 = str2 & "','" & SqlText(ATypeName.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", ANum)
                                str2 = str2 & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text)
                                str2 = str2 & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                ' pran_FixAmount is column 28 and the unit joined together, for
                                ' example "100" and "m3" giving "100m3".
                                str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','" & SqlText(ATypeName.Split("|").GetValue(2))
                                str2 = str2 & "','" & SqlText(ATypeName.Split("|").GetValue(3)) & "','" & Price1 & "'"
                                str2 = str2 & ",'" & Price & "'," & str1
                                str2 = str2 & ",2," & GetBasictypeByCode(id.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(str2)
                                ANum += 1
                            End If
                        Next
                    End If
                    ' Column 27 must have at least 33 comma fields and column 25 at least 4,
                    ' because fixed positions up to 32 and 3 are read below.
                    AStr = Split(.Cell(i, 27).Text, ",")
                    '输出定额的数据 -----非暂定价项目
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ' The summary lines go in this order with these cost types: 直接工程费小计 4, 措施费 5,
                    ' 间接费 7, 利润 8, 人工补差 12, 材料补差 9, 税金 10, 合计 999, 单价 13. Each line gets a new
                    ' GUID as its material ID.
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    str2 = str2 & ",''," & Val(AStr(3))
                    str2 = str2 & ",2,4 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','措施费','元','"
                    ' A rate line writes the rate with "%" as its quantity, its base as price, and
                    ' its amount as total.
                    str2 = str2 & SqlText(AryStr(0)) & "%'"
                    str2 = str2 & ",'" & Val(AStr(3)) & "'," & Val(AStr(5))
                    str2 = str2 & ",2,5 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','间接费','元','"
                    str2 = str2 & SqlText(AryStr(1)) & "%'"
                    str2 = str2 & ",'" & Val(AStr(6)) & "'," & Val(AStr(7))
                    str2 = str2 & ",2,7 ,'')"
                    CNN.Execute(str2)
                    ANum += 1

                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','利润','元','"
                    str2 = str2 & SqlText(AryStr(2)) & "%'"
                    str2 = str2 & ",'" & Val(AStr(8)) & "'," & Val(AStr(9))
                    str2 = str2 & ",2,8 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','人工补差','元',''"
                    str2 = str2 & ",''," & Val(AStr(29))
                    str2 = str2 & ",2,12 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','材料补差','元',''"
                    str2 = str2 & ",''," & Val(AStr(10))
                    str2 = str2 & ",2,9 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','税金','元','"
                    str2 = str2 & SqlText(AryStr(3)) & "%'"
                    str2 = str2 & ",'" & Val(AStr(11)) & "'," & Val(AStr(12))
                    str2 = str2 & ",2,10 ,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','合计','元',''"
                    str2 = str2 & ",''," & Val(AStr(19))
                    str2 = str2 & ",2,999,'')"
                    CNN.Execute(str2)
                    ANum += 1
                    str1 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    str1 = str1 & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    str2 = str1 & "('" & ZT_PGuid & "','" & SqlText(MgGuid) & "','" & SqlText(MBGuid) & "','" & SqlText(.Cell(i, 1).Tag)
                    str2 = str2 & "','" & System.Guid.NewGuid.ToString().ToUpper
                    str2 = str2 & "','" & GetTreedxIndex("", ANum) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '"
                    str2 = str2 & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    str2 = str2 & ",'" & SqlText(.Cell(i, 28).Text & "" & .Cell(i, 10).Text) & "','单价','元',''"
                    str2 = str2 & ",''," & Val(AStr(32))
                    str2 = str2 & ",2,13,'')"
                    CNN.Execute(str2)
                    ANum += 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns column 5, the 材料分类 cell and column 6, separated by "|", for the first row with the
    ''' code.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        '----获取基本单价-------
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then Return .Cell(i, 5).Text & "|" & .Cell(i, (GRID_COL("材料分类"))).Text & "|" & .Cell(i, 6).Text
            Next
        End With
        ' For an unknown code this returns two empty fields. attr(1) can still be read, and it
        ' matches no category.
        Return "|"
    End Function

    ''' <summary>
    ''' Writes one row per concrete mix that has both usage and a composition. coan_Idx counts only
    ''' the rows that are written.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim BasicAmount(24) As String
        Dim str3() As String
        Dim str1() As String
        Dim str2, str4 As String

        With FHNTK.BG_HNT
            Dim attr() As String
            Dim RowNum As Integer = 1
            Dim Amount As String
            For i = 1 To .Rows - 1
                '配合比中没有数量不输出
                If Not .Cell(i, 15).DoubleValue = 0 And _
                    Not .Cell(i, (12)).Text = "" Then
                    ' The slots are reset for every mix. A category the mix lacks is written as 0.
                    For j = 0 To 23
                        BasicAmount(j) = "0"
                    Next

                    ' Column 12 holds "code,qty,coef" triples. The quantity goes through CDbl and
                    ' must be numeric. The coefficient goes through Val, so non-numeric text there
                    ' counts as 0.
                    str1 = Split(.Cell(i, (12)).Text, ",")
                    For j = 0 To (str1.Length / 3) - 1
                        If Not str1(j * 3) = "" Then
                            attr = Split(GetBasicPrice(str1(j * 3)), "|")
                            ' Only materials whose category is listed below are stored. Each
                            ' category fills four slots: amount, price, amount times price, and
                            ' column 6 of the material.
                            Amount = attr(1)
                            Select Case Amount
                                Case "水泥"
                                    ' For example, qty 0.3 and coef 1.05 give 0.315 before
                                    ' FormatAmount. At a price of 400 that is 126.
                                    BasicAmount(0) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(1) = Val(attr(0))
                                    BasicAmount(2) = Formatprice(Val(attr(0)) * Val(BasicAmount(0)))
                                    BasicAmount(3) = Val(attr(2))
                                Case "砂"
                                    BasicAmount(4) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(5) = Val(attr(0))
                                    BasicAmount(6) = Formatprice(Val(attr(0)) * Val(BasicAmount(4)))
                                    BasicAmount(7) = Val(attr(2))
                                ' These three stone categories share one slot group. A mix with
                                ' two materials in the same group keeps only the last one.
                                Case "碎石", "卵石", "石子"
                                    BasicAmount(8) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(9) = Val(attr(0))
                                    BasicAmount(10) = Formatprice(Val(attr(0)) * Val(BasicAmount(8)))
                                    BasicAmount(11) = Val(attr(2))
                                Case "水"
                                    BasicAmount(12) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(13) = Val(attr(0))
                                    BasicAmount(14) = Formatprice(Val(attr(0)) * Val(BasicAmount(12)))
                                    BasicAmount(15) = Val(attr(2))
                                Case "粉煤灰"
                                    BasicAmount(16) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(17) = Val(attr(0))
                                    BasicAmount(18) = Formatprice(Val(attr(0)) * Val(BasicAmount(16)))
                                    BasicAmount(19) = Val(attr(2))
                                Case "外加剂"
                                    BasicAmount(20) = FormatAmount(CDbl(str1(j * 3 + 1)) * Val(str1(j * 3 + 2)))
                                    BasicAmount(21) = Val(attr(0))
                                    BasicAmount(22) = Formatprice(Val(attr(0)) * Val(BasicAmount(20)))
                                    BasicAmount(23) = Val(attr(2))

                            End Select

                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    str4 = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    str4 = str4 & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    str4 = str4 & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    str4 = str4 & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' Amounts are written quoted and prices unquoted.
                    str2 = str4 & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & RowNum & "','" & SqlText(.Cell(i, 1).Text)
                    str2 = str2 & "','" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'" & "," & .Cell(i, 9).DoubleValue
                    str2 = str2 & ",'" & BasicAmount(0) & "'," & BasicAmount(1) & "," & BasicAmount(2) & "," & BasicAmount(3)
                    str2 = str2 & ",'" & BasicAmount(4) & "'," & BasicAmount(5) & "," & BasicAmount(6) & "," & BasicAmount(7)
                    str2 = str2 & ",'" & BasicAmount(8) & "'," & BasicAmount(9) & "," & BasicAmount(10) & "," & BasicAmount(11)
                    str2 = str2 & ",'" & BasicAmount(12) & "'," & BasicAmount(13) & "," & BasicAmount(14) & "," & BasicAmount(15)
                    str2 = str2 & ",'" & BasicAmount(16) & "'," & BasicAmount(17) & "," & BasicAmount(18) & "," & BasicAmount(19)
                    str2 = str2 & ",'" & BasicAmount(20) & "'," & BasicAmount(21) & "," & BasicAmount(22) & "," & BasicAmount(23)
                    str2 = str2 & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(str2)
                    RowNum += 1 '编号

                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one row per machine with non-zero usage and a composition in column 12. maan_Idx
    ''' counts only the rows that are written.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim BasicAmount(24) As String
        Dim str3() As String
        Dim str1() As String
        Dim str2, str4 As String

        With FJXK.GRID1
            Dim attr() As String
            Dim RowNum As Integer = 1
            Dim Amount As String
            For i = 1 To .Rows - 1
                '行中单价和数量同时满足的情况下才输出机械台班
                If Not .Cell(i, 15).DoubleValue = 0 And _
                    Not .Cell(i, 12).Text = "" Then

                    For j = 0 To 23
                        BasicAmount(j) = "0"
                    Next

                    ' Column 12 holds "code,qty" pairs. Only the codes listed below are stored.
                    ' Each fills a fixed group of three slots: quantity, price and their product.
                    ' A quantity of 1.2 at 150 gives 180.
                    str1 = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To (str1.Length / 2) - 1
                        If Not str1(j * 2) = "" Then
                            attr = Split(GetBasicPrice(str1(j * 2)), "|")
                            Amount = str1(j * 2)
                            Select Case Amount
                                Case "C0002" '--人工
                                    BasicAmount(0) = Val(str1(j * 2 + 1))
                                    BasicAmount(1) = Val(attr(0))
                                    BasicAmount(2) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0100" '--汽油
                                    BasicAmount(3) = Val(str1(j * 2 + 1))
                                    BasicAmount(4) = Val(attr(0))
                                    BasicAmount(5) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0101" '--柴油
                                    BasicAmount(6) = Val(str1(j * 2 + 1))
                                    BasicAmount(7) = Val(attr(0))
                                    BasicAmount(8) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0102" '--煤
                                    BasicAmount(9) = Val(str1(j * 2 + 1))
                                    BasicAmount(10) = Val(attr(0))
                                    BasicAmount(11) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0103" '--电
                                    BasicAmount(12) = Val(str1(j * 2 + 1))
                                    BasicAmount(13) = Val(attr(0))
                                    BasicAmount(14) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0104" '--风
                                    BasicAmount(15) = Val(str1(j * 2 + 1))
                                    BasicAmount(16) = Val(attr(0))
                                    BasicAmount(17) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0106" '--水
                                    BasicAmount(18) = Val(str1(j * 2 + 1))
                                    BasicAmount(19) = Val(attr(0))
                                    BasicAmount(20) = Val(attr(0)) * Val(str1(j * 2 + 1))
                                Case "C0105" '--砂
                                    BasicAmount(21) = Val(str1(j * 2 + 1))
                                    BasicAmount(22) = Val(attr(0))
                                    BasicAmount(23) = Val(attr(0)) * Val(str1(j * 2 + 1))
                            End Select

                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    str4 = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    str4 = str4 & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    str4 = str4 & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    str4 = str4 & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' The 24 slots are written in slot order after the price columns, followed by
                    ' column 6 as maan_JXJC.
                    str2 = str4 & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & RowNum & ",'" & SqlText(.Cell(i, 1).Text)
                    str2 = str2 & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).DoubleValue & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    str2 = str2 & ",'" & BasicAmount(0) & "'," & BasicAmount(1) & "," & BasicAmount(2)
                    str2 = str2 & ",'" & BasicAmount(3) & "'," & BasicAmount(4) & "," & BasicAmount(5)
                    str2 = str2 & ",'" & BasicAmount(6) & "'," & BasicAmount(7) & "," & BasicAmount(8)
                    str2 = str2 & ",'" & BasicAmount(9) & "'," & BasicAmount(10) & "," & BasicAmount(11)
                    str2 = str2 & ",'" & BasicAmount(12) & "'," & BasicAmount(13) & "," & BasicAmount(14)
                    str2 = str2 & ",'" & BasicAmount(15) & "'," & BasicAmount(16) & "," & BasicAmount(17)
                    str2 = str2 & ",'" & BasicAmount(18) & "'," & BasicAmount(19) & "," & BasicAmount(20)
                    str2 = str2 & ",'" & BasicAmount(21) & "'," & BasicAmount(22) & "," & BasicAmount(23)
                    str2 = str2 & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(str2)
                    RowNum += 1 '编号

                End If
            Next
        End With
        Return True
    End Function

End Class

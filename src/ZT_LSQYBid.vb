' Exports the bid data held in the project's grids into a copy of a template database.
' Button_Click copies the template to a temporary path, runs a fixed sequence of Out* methods over
' the shared CNN connection, and then copies the filled file to the path the user typed. Each Out*
' method turns grid rows into INSERT statements. Every row written carries ZT_PGuid as its project
' key. Rows refer to each other through GUIDs kept in grid cell Tags, created on first use and
' written back into the grid, so call order matters: OutManageNode gives the section rows marked
' 1, 2 and 11 the GUIDs that the budget, cost-summary and analysis methods later read as
' manage-node keys.
Imports ADODB
Imports FlexCell

Public Class ZT_LSQYBid

    ''' <summary>
    ''' Run outcome flag. Button_Click sets it True before exporting, OutBidInfo clears it when the
    ''' compile date is missing, and Button_Click reads it at the end to choose between the success
    ''' path (delete temp file, close form) and the failure message.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Lets a value sit inside a single-quoted SQL literal by doubling each apostrophe, so a'b
    ''' becomes a''b; Nothing becomes an empty string. Every text value concatenated into the INSERT
    ''' and UPDATE statements below passes through it, while ZT_PGuid, numbers and generated index
    ''' codes are concatenated directly.
    ''' </summary>
    Private Function SqlText(ByVal AValue As Object) As String
        If AValue Is Nothing Then
            Return ""
        End If
        Return Replace(CStr(AValue), "'", "''")
    End Function

    ''' <summary>
    ''' Finds a section's grid row by the marker in column 21's Tag, scanning FXMQD.GridM from row 0
    ''' and returning the first match, or -1 when no row carries it. Button_Click passes integers
    ''' such as 1 or 11, which VB converts to the strings "1" and "11" before the comparison, so
    ''' matching is on text, not number.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If CType(.Cell(i, 21).Tag, String) = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    '按钮回调函数
    Public Sub Button_Click()
        ' Runs the whole export: checks the target path, prepares a private copy of the template,
        ' fills it through the Out* methods in a fixed order while advancing ProgressBar1 and
        ' Label2, then copies it to the target. aa holds the row found for each section; -1 means
        ' the project has no such section and that section's export is skipped.
        Dim aa As Integer
        Dim strTextValue As String
        ''''''''''''''''''''''''''''''''''''''''''
        '01.导出TDB文件
        '获取文件的路径及文件名
        ''''''''''''''''''''''''''''''''''''''''''
        strTextValue = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path only returns focus to the text box, before anything is deleted or copied.
        If Trim(strTextValue) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        '首先判断工程的ObjectID是否存在，不存在则创建一个
        If ZT_PGuid = "" Then
            ' ZT_PGuid keys every row inserted below, so it is created here in upper-case GUID
            ' form when empty and stays the same for every statement of this run.
            ZT_PGuid = System.Guid.NewGuid().ToString().ToUpper()
        End If
        ' An existing file at the target is deleted up front; if the export later throws, nothing
        ' is copied back to this path.
        If My.Computer.FileSystem.FileExists(strTextValue) = True Then
            My.Computer.FileSystem.DeleteFile(strTextValue)
        End If
        ' Reset on every run so a failure flagged by OutBidInfo in an earlier run does not carry
        ' over.
        mysuccess = True
        ''''''''''''''''''''''''''''''''''''''''''
        '02:生成模板
        '首先获取模板的路径
        initPath()
        '复制模板文件，获得一个自己的供导出的模板文件
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        ' Only the temporary copy at ZT_TempPath is later copied to the target path; the template
        ' file at ZT_MbPath is only read here.
        Tenderfrm.ProgressBar1.Value = 10
        '复制模板到临时位置
        FileCopy(ZT_MbPath, ZT_TempPath)
        ''''''''''''''''''''''''''''''''''''''''''
        '03:开始数据导出
        ''''''''''''''''''''''''''''''''''''''''''
        connectdatebase()
        ' Any exception from the export steps closes the connection and is rethrown, which skips
        ' the final copy, so a half-filled file never reaches the target path; the temporary copy
        ' stays at ZT_TempPath.
        Try
        '1.导出项目划分表
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' Project and version rows come first, then the CLCXJS, CompelseBasic and CLSJCL steps,
        ' then OutManageNode, which must precede the section exports because it writes the column
        ' 1 Tags they read as manage-node keys.
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        OutManageNode()
        '4.2  永久工程
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' Sections are found by their column 21 marker: 1, 2 and 11 are exported as budget trees,
        ' 4 as the measures tree and 5 as the other-items tree. These are the same markers
        ' OutManageNode, OutCostSum and the analysis methods test.
        aa = GetPositionBySign(1)
        If aa <> -1 Then
            OutBudgetNode(aa)
        End If

        '4.3  设备
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        aa = GetPositionBySign(2)
        If aa <> -1 Then
            OutBudgetNode(aa)
        End If
        '4.4  金属
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        aa = GetPositionBySign(11)
        If aa <> -1 Then
            OutBudgetNode(aa)
        End If

        '4.5  临建工程
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        aa = GetPositionBySign(4)
        If aa <> -1 Then
            OutMeasuresNode(aa)
        End If

        '4.6 自定义项目清单表 
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        aa = GetPositionBySign(5)
        If aa <> -1 Then
            OutOtherNode(aa)
        End If

        '5.1 招标材料信息表
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        '7、导出项目信息表
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo is the only step here that clears mysuccess; its False return is not checked,
        ' so the remaining tables are still written and only the final message differs.
        OutBidInfo()
        '8、导出工料机汇总表
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()

        '11、导出清单工料机分析表
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()
        '12、清单套价分析表
        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()
        '13、单价分析表
        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()
        '14、导出混凝土单价表
        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()
        '15、导出施工机械台班单价表
        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()

        UpdateBidFile()

        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            Throw
        End Try
        ''''''''''''''''''''''''''''''''''''''''''
        '04:拷贝模板文件到指定位置
        ''''''''''''''''''''''''''''''''''''''''''
        Closeconnectdatebase()
        ' The filled copy is written to the target in both outcomes; only when mysuccess is True
        ' is the temporary file deleted and the form closed and disposed.
        FileCopy(ZT_TempPath, strTextValue)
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
    '导出项目
    Public Function OutProject() As Boolean
        Dim strSqlSave As String
        ' Writes the single project row: the ZT_PGuid key, the project name from GetPValuebyCode
        ' with the code GCMC, and a fixed type of 2. Like the other Out* methods it returns True
        ' once the statement runs; failures surface as exceptions from CNN.Execute.
        strSqlSave = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        strSqlSave += "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(strSqlSave)
        Return True
    End Function
    '导出版本信息
    Public Function OutVerInfo() As Boolean
        Dim strSqlSave As String
        ' Writes one version row with the current ZT_AreaID and the fixed values 3 and 1 for
        ' vein_Budget and vein_Struct; ZT_AreaID is concatenated unquoted, so it must be numeric
        ' text.
        strSqlSave = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        strSqlSave += "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(strSqlSave)

        Return True
    End Function
    '更新BidInfomation表
    Public Function UpdateBidinfo() As Boolean
        ' Rewrites the bid information fields from the four values GetValueList fills in. The
        ' UPDATE has no WHERE clause, so every row of td_BidInfo receives the same values,
        ' including ZT_PGuid and NetDog.dogCode.
        Dim strSqlSave As String
        Dim strWriteDate As String = ""
        Dim strCheckName As String = ""
        Dim strCorporateName As String = ""
        Dim strWrieName As String = ""
        GetValueList(strWriteDate, strCheckName, strCorporateName, strWrieName)
        strSqlSave = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(strCheckName) & "'"
        strSqlSave += ",biin_Corporate='" & SqlText(strCorporateName) & "',biin_Writer='" & SqlText(strWrieName) & "'"
        strSqlSave += ",biin_WriteDate='" & SqlText(strWriteDate) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(strSqlSave)
        Return True
    End Function

    ''' <summary>
    ''' Stores the project name, passed through EncryptStr and then quote-escaped, in FileSource;
    ''' with no WHERE clause every BidFile row gets it.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean

        Dim strSave As String
        Dim strSqlSave As String

        strSave = GetPValuebyCode("GCMC")
        strSqlSave = "update BidFile set FileSource='" & SqlText(EncryptStr(strSave)) & "'"
        CNN.Execute(strSqlSave)


        Return True


    End Function
    '2、导出预算
    '2.1导出项目划分表
    Public Function OutManageNode() As Boolean
        ' Builds the management tree in td_ManageNode_Bid. It writes a fixed root '整体工程' keyed by
        ' the all-zero GUID and one '单位工程' node keyed by row 1's column 1 Tag. It then writes one
        ' node for each section row marked 1, 2 or 11. Each total is column 17 plus column 18 of
        ' its row, so 800 and 200 give 1000.
        Dim strSqlSave As String
        Dim mystr As String
        Dim myguid As String
        Dim mylevel As Integer
        ' mystr is the unit node's key and becomes the parent of every section node written in the
        ' loop.
        mystr = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the shared connection if it is closed, so this step also works when called
        ' outside Button_Click.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then '数据库为关闭状态
            connectdatebase()

        End If
        '导出项目划分表
        '导出建设单位
        strSqlSave = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strSqlSave += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Root row: key is the all-zero GUID, parent is empty, index code is 001, and
        ' mano_Measures and mano_Other are 1 here while the unit and section rows set them to 0.
        strSqlSave += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(strSqlSave)
        strSqlSave = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strSqlSave += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Unit row: its parent is the root's all-zero GUID, and its index code 001001 is the
        ' prefix for the section codes built below.
        strSqlSave += "('" & ZT_PGuid & "','" & SqlText(mystr) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(strSqlSave)
        mylevel = 1
        With FXMQD.GridM
            '工程部分单位工程
            For i = 2 To .Rows - 1
                ' Rows 0 and 1 are skipped because the root and unit rows come from row 1 above.
                ' Only rows marked 1, 2 or 11 become section nodes. Each gets a GUID in column 1's
                ' Tag if it has none, and later exports reuse it as the manage-node key.
                If CType(.Cell(i, 21).Tag, String) = "1" Or CType(.Cell(i, 21).Tag, String) = "2" Or CType(.Cell(i, 21).Tag, String) = "11" Then
                    If CType(.Cell(i, 1).Tag, String) = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    myguid = .Cell(i, 1).Tag
                    strSqlSave = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strSqlSave += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ' mylevel numbers sections in grid order from 1 and feeds both the index code
                    ' and mano_Code. The first section gets GetTreedxIndex("001001", 1) and code
                    ' 1, and the second uses 2. mano_SpecType takes the raw column 21 marker.
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(myguid) & "','" & SqlText(mystr) & "','" & GetTreedxIndex("001001", mylevel) & "'," & mylevel
                    strSqlSave += ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(strSqlSave)
                    mylevel += 1
                End If
            Next
        End With
        Return True
    End Function
    '2.2 导出预算
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        ' Exports one section subtree to td_BudgetNode_Bid. The section row AIndex becomes the
        ' root, keyed by the all-zero GUID. The rows that follow it are then walked in grid order,
        ' as many as its tree node's ChildrenCount. Each heading or bill row is written with a
        ' parent key and an index code derived from its level in column 5's Tag.
        Dim dblCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim strSign As Double
        Dim intAmount As Double
        Dim strSqlSave As String
        Dim dblsign As Integer
        Dim strtt As Double
        Dim intTag As Integer
        Dim strJDGUID As String
        Dim k As Integer
        Dim intCount As Integer
        ' Per-level working arrays indexed by the level in column 5's Tag. intRecord holds the
        ' next sibling number, strTagGUID the key of the latest row seen at that level, and
        ' strDTag its index code. Levels must lie between 1 and 20, since both level and level-1
        ' are used as indexes.
        Dim intRecord(20) As Integer
        Dim strTagGUID(20) As String
        Dim strDTag(20) As String
        Dim mydcode As Integer
        Dim strJDGUID1 As String

        ' All sibling counters start at 1, so the first child at any level is numbered 1.
        For dblCount = 0 To 19
            intRecord(dblCount) = 1
        Next
        With FXMQD.GridM
            '首先需要导出包含当前子目的建设单位的节部分
            strJDGUID1 = FXMQD.GridM.Cell(1, 1).Tag
            ' strJDGUID is the section's own column 1 Tag, assigned by OutManageNode, and becomes
            ' buno_ManageNodeID on every row of this subtree.
            strJDGUID = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                intTag = 1
            Else
                intTag = 0
            End If
            '''''''''''''''''''''''''''''''
            strSqlSave = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            strSqlSave += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            strSqlSave += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section row itself is written as the root node: key is the all-zero GUID, parent
            ' is empty, index code is 001, amount is fixed at 1 and type is 0. Its price,
            ' equipment price, total and equipment total are copied straight from columns 15 to
            ' 18.
            strSqlSave += "('" & ZT_PGuid & "','" & SqlText(strJDGUID) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strSqlSave += "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            strSqlSave += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            strSqlSave += "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            strSqlSave += "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(strSqlSave)
            ' i starts at the section's own level, so for a first-level child strTagGUID(i - 1)
            ' resolves to the all-zero root key and strDTag(i - 1) to "001".
            i = Int(.Cell(AIndex, 5).Tag)
            strTagGUID(i) = "00000000-0000-0000-0000-000000000000"
            strDTag(i) = "001"
            ' Tree node numbers are grid row plus one, so FindNode(AIndex + 1) is the section's
            ' node; its ChildrenCount decides how many following rows belong to this section.
            For j = 1 To m_Root.FindNode((AIndex + 1)).ChildrenCount
                dblsign = -1
                mydcode = Int(.Cell(j + AIndex, 5).Tag)
                ' Moving back up to a shallower level resets the counters of all deeper levels to
                ' 1, so a new branch restarts its numbering. Example: levels 3, 4, 4, 3 are
                ' numbered 1, 1, 2 and then 2 at level 3, and a later level-4 row starts again at
                ' 1.
                If i > mydcode Then
                    For k = mydcode + 1 To 19
                        intRecord(k) = 1
                    Next
                End If
                If Trim(.Cell(j + AIndex, 48).Text) = "1" Then
                    intTag = 1
                Else
                    intTag = 0
                End If
                i = Int(.Cell(j + AIndex, 5).Tag)
                intCount = intRecord(i)
                ' A row without a key gets a new upper-case GUID stored back into the grid, so
                ' later exports that read column 1 see the same key.
                If .Cell((j + AIndex), 1).Tag = "" Then
                    .Cell((j + AIndex), 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                ' The key and index code for this level are recorded before it is known whether
                ' the row is exported, so a row that is not written still becomes the parent key
                ' for rows below it.
                strTagGUID(i) = .Cell((j + AIndex), 1).Tag
                ' The index code extends the parent level's code with this row's sibling number
                ' through GetTreedxIndex.
                strDTag(i) = GetTreedxIndex(strDTag(i - 1), intCount)
                ' buno_Type depends on the row. It is 1 when the row has a number (column 3) and a
                ' name (column 6) but no quantity in column 12. It is 2 when the row also has a
                ' quantity and DEMC rejects its column 23 text. Any other row keeps -1 and is not
                ' written.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    dblsign = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And (Not (DEMC(.Cell(j + AIndex, 23).Text))) Then
                    dblsign = 2
                End If
                If dblsign <> -1 Then
                    strSign = 0
                    intAmount = 0
                    ' Only written rows advance the sibling counter, so rows that are passed over
                    ' leave no gaps in the numbering.
                    intRecord(i) = intCount + 1
                    ' An empty or zero quantity is written as amount 1.
                    If .Cell((j + AIndex), 12).DoubleValue = 0 Then
                        strtt = 1
                    Else
                        strtt = .Cell((j + AIndex), 12).DoubleValue
                    End If
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        intTag = 1
                    Else
                        intTag = 0
                    End If
                    ' Column 17's Tag is a comma list. With at least two parts, the first becomes
                    ' buno_BidPriceHyder; with at least four, the third becomes
                    ' buno_EquPriceHyder. Example: "0.5,a,0.3,b" gives 0.5 and 0.3, while "0.5"
                    ' alone leaves both at 0.
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then
                        strSign = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 3 Then
                        intAmount = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If


                    strSqlSave = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    strSqlSave += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    strSqlSave += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' The parent key is the latest key one level up, so rows on the first level
                    ' under the section point at the all-zero root.
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(strJDGUID) & "','" & SqlText(.Cell((j + AIndex), 1).Tag) & "','" & SqlText(strTagGUID(i - 1)) & "','" & strDTag(i) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                    strSqlSave += "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & strtt & "'," & dblsign
                    strSqlSave += "," & strSign & "," & intAmount

                    ' For provisional-price items ('暂定价项目'), an empty cell is written as SQL null
                    ' instead of the 0 that DoubleValue would give. In VB, comparing a string with
                    ' Nothing by = is true for an empty string. The same rule covers price,
                    ' equipment price, total and equipment total.
                    If (.Cell(j + AIndex, 15).Text = Nothing) And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        strSqlSave += ",null"
                    Else
                        strSqlSave += "," & .Cell(j + AIndex, 15).DoubleValue
                    End If
                    If (.Cell(j + AIndex, 16).Text = Nothing) And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        strSqlSave += ",null"
                    Else
                        strSqlSave += "," & .Cell(j + AIndex, 16).DoubleValue
                    End If

                    If (.Cell(j + AIndex, 17).Text = Nothing) And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        strSqlSave += ",null"
                    Else
                        strSqlSave += "," & .Cell(j + AIndex, 17).DoubleValue
                    End If
                    If (.Cell(j + AIndex, 18).Text = Nothing) And .Cell(j + AIndex, 23).Text = "暂定价项目" Then

                        strSqlSave += ",null"
                    Else

                        strSqlSave += "," & .Cell(j + AIndex, 18).DoubleValue
                    End If

                    strSqlSave += ",1,'" & SqlText(.Cell(j + AIndex, 20).Text) & "','" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text)
                    strSqlSave += "','" & SqlText(.Cell(j + AIndex, 5).Text) & "','" & SqlText(.Cell(j + AIndex, 33).Tag) & "')"
                    CNN.Execute(strSqlSave)
                End If

            Next
        End With
        Return True

    End Function
    '2.3 导出临建
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean

        ' Exports the measures section to td_MeasuresNode_Bid using the same level walk as
        ' OutBudgetNode. Here every row's manage-node key is the all-zero GUID rather than a
        ' section GUID. A child is written only when its column 20 Tag trims to "1", whatever its
        ' type.
        Dim j As Integer
        Dim m As Integer
        Dim k As Integer
        Dim mydcode As Integer
        Dim strSign As Double
        Dim strSqlSave As String
        Dim dblsign As Integer
        Dim strtt As Double
        Dim intCount As Integer
        Dim intRecord(20) As Integer
        Dim strTagGUID(20) As String
        Dim strDTag(20) As String
        Dim strJDGUID1 As String

        For j = 0 To 19
            intRecord(j) = 1
        Next
        '首先需要导出包含当前子目的建设单位的节部分
        With FXMQD.GridM
            strJDGUID1 = "00000000-0000-0000-0000-000000000000"

            strSqlSave = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            strSqlSave += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_BudgetType,meno_Code) values "
            ' Root row: all-zero key, empty parent, code 001, amount 1, type 1, hyder 0, and
            ' meno_BudgetType from column 21's Tag, which is the section marker.
            strSqlSave += "('" & ZT_PGuid & "','" & strJDGUID1 & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            strSqlSave += ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            strSqlSave += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 21).Tag)
            strSqlSave = strSqlSave & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(strSqlSave)
            ' j starts at the section's level, so first-level children take the all-zero root as
            ' parent and extend the code 001.
            j = Int(.Cell(AIndex, 5).Tag)
            strTagGUID(j) = "00000000-0000-0000-0000-000000000000"
            strDTag(j) = "001"
            For m = 1 To m_Root.FindNode((AIndex + 1)).ChildrenCount
                mydcode = Int(.Cell(m + AIndex, 5).Tag)
                ' Same counter reset as in OutBudgetNode: returning to a shallower level restarts
                ' numbering for all deeper levels.
                If j > mydcode Then
                    For k = mydcode + 1 To 19
                        intRecord(k) = 1
                    Next
                End If

                j = Int(.Cell(m + AIndex, 5).Tag)
                intCount = intRecord(j)
                If .Cell((m + AIndex), 1).Tag = "" Then
                    .Cell((m + AIndex), 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                strTagGUID(j) = .Cell((m + AIndex), 1).Tag
                strDTag(j) = GetTreedxIndex(strDTag(j - 1), intCount)
                ' meno_Type is 0 for rows that are neither heading nor bill, 1 for a heading and 2
                ' for a bill, using the same column tests as OutBudgetNode. Type 0 rows are still
                ' written when their column 20 flag is set.
                dblsign = 0
                If .Cell(m + AIndex, 3).Text <> "" And .Cell(m + AIndex, 6).Text <> "" And .Cell(m + AIndex, 12).Text = "" Then
                    dblsign = 1
                ElseIf .Cell(m + AIndex, 3).Text <> "" And .Cell(m + AIndex, 6).Text <> "" And .Cell(m + AIndex, 12).Text <> "" And (Not (DEMC(.Cell(m + AIndex, 23).Text))) Then
                    dblsign = 2
                End If
                If Trim(.Cell(m + AIndex, 20).Tag) = "1" Then
                    strSign = 0
                    intRecord(j) = intCount + 1
                    If .Cell((m + AIndex), 12).DoubleValue = 0 Then
                        strtt = 1
                    Else
                        strtt = .Cell((m + AIndex), 12).DoubleValue
                    End If

                    ' Only the first part of column 17's comma Tag is used, and only when the Tag
                    ' has at least two parts; it becomes meno_BidPriceHyder, otherwise 0.
                    If .Cell(m + AIndex, 17).Tag.Split(",").Length > 1 Then
                        strSign = Val(.Cell(m + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    strSqlSave = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    strSqlSave += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_BudgetType,meno_Code) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & strJDGUID1 & "','" & SqlText(.Cell((m + AIndex), 1).Tag) & "','" & SqlText(strTagGUID(j - 1)) & "','" & strDTag(j) & "','" & SqlText(.Cell((m + AIndex), 3).Text) & "','" & SqlText(.Cell((m + AIndex), 6).Text)
                    strSqlSave += "','" & SqlText(.Cell((m + AIndex), 10).Text) & "','" & strtt & "'," & dblsign & ",'" & SqlText(.Cell((m + AIndex), 20).Text) & "'"
                    strSqlSave += "," & .Cell(m + AIndex, 15).DoubleValue & "," & .Cell(m + AIndex, 17).DoubleValue & "," & strSign & ",1,'" & SqlText(.Cell(m + AIndex, 19).Text) & "','" & SqlText(.Cell(m + AIndex, 7).Text) & "','" & SqlText(.Cell(m + AIndex, 21).Tag)
                    strSqlSave = strSqlSave & "','" & SqlText(.Cell(m + AIndex, 5).Text) & "')"
                    CNN.Execute(strSqlSave)

                End If
            Next

        End With

        Return True
    End Function
    '2.4 导出其他
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        ' Exports the other-items section to td_OtherNode_Bid. Here the section row keeps its own
        ' GUID as key, with code 001001, and its children hang under it. A separate root row keyed
        ' by the all-zero GUID is added after the loop as the section's parent.
        Dim j As Integer
        Dim m As Integer
        Dim k As Integer
        Dim mydcode As Integer
        Dim strSqlSave As String
        Dim dblsign As Double
        Dim strtt As Double
        Dim intCount As Integer
        Dim intRecord(20) As Integer
        Dim strTagGUID(20) As String
        Dim strDTag(20) As String
        Dim strJDGUID1 As String
        Dim dblsign1 As Integer
        Dim dblqt As Double

        For j = 0 To 19
            intRecord(j) = 1
        Next
        With FXMQD.GridM
            strJDGUID1 = "00000000-0000-0000-0000-000000000000"
            ' The section needs a real key here because its children use it as their parent.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
            End If
            ' dblqt keeps the section total for the closing root row, whose price and total both
            ' equal it.
            dblqt = .Cell(AIndex, 17).DoubleValue
            strSqlSave = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strSqlSave += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Section row: parent is the all-zero root, amount 1, price from column 15, total from
            ' column 17, type 5, source 1 and pay sign 2.
            strSqlSave += "('" & ZT_PGuid & "','" & strJDGUID1 & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strSqlSave += "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            strSqlSave += "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(strSqlSave)

            ' Children take the section's key at its level as parent and extend the code 001001
            ' instead of 001.
            j = Int(.Cell(AIndex, 5).Tag)
            strTagGUID(j) = .Cell((AIndex), 1).Tag
            strDTag(j) = "001001"
            For m = 1 To m_Root.FindNode((AIndex + 1)).ChildrenCount
                mydcode = Int(.Cell(m + AIndex, 5).Tag)
                If j > mydcode Then
                    For k = mydcode + 1 To 19
                        intRecord(k) = 1
                    Next
                End If
                j = Int(.Cell(m + AIndex, 5).Tag)
                intCount = intRecord(j)
                If .Cell((m + AIndex), 1).Tag = "" Then
                    .Cell((m + AIndex), 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                End If
                strTagGUID(j) = .Cell((m + AIndex), 1).Tag
                strDTag(j) = GetTreedxIndex(strDTag(j - 1), intCount)
                ' Only rows whose column 20 Tag trims to "1" are written and advance the counter.
                If Trim(.Cell(m + AIndex, 20).Tag) = "1" Then
                    intRecord(j) = intCount + 1
                    ' With no quantity, the row is written as one unit priced at its total;
                    ' otherwise the price comes from column 15. Example: an empty quantity and a
                    ' total of 500 give amount 1, price 500 and total 500. A quantity of 4 and a
                    ' price of 25 give amount 4 and price 25, with the total from column 17.
                    If .Cell((m + AIndex), 12).DoubleValue = 0 Then
                        strtt = 1
                        dblsign = .Cell(((m + AIndex)), 17).DoubleValue
                    Else
                        strtt = .Cell((m + AIndex), 12).DoubleValue
                        dblsign = .Cell(((m + AIndex)), 15).DoubleValue
                    End If
                    ' Column 21's Tag is converted to an Integer and written as otno_Type, while
                    ' otno_PaySign is fixed at 2 and otno_Source at 1; a non-numeric Tag makes the
                    ' conversion throw.
                    dblsign1 = .Cell((m + AIndex), 21).Tag
                    strSqlSave = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    strSqlSave += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & strJDGUID1 & "','" & SqlText(.Cell((m + AIndex), 1).Tag) & "','" & SqlText(strTagGUID(j - 1)) & "','" & strDTag(j) & "','" & SqlText(.Cell((m + AIndex), 3).Text) & "','" & SqlText(.Cell((m + AIndex), 6).Text)
                    strSqlSave += "','" & SqlText(.Cell((m + AIndex), 10).Text) & "','" & strtt & "'," & dblsign
                    strSqlSave += "," & .Cell(((m + AIndex)), 17).DoubleValue & ",'" & SqlText(.Cell(((m + AIndex)), 20).Text) & "'," & dblsign1 & ",2,1)"
                    CNN.Execute(strSqlSave)

                End If
            Next
            ' Closing root row: all-zero key, empty parent, code 001, fixed labels, amount 1,
            ' price and total both dblqt, type 0, source 1 and pay sign 0.
            strSqlSave = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strSqlSave += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            strSqlSave += "('" & ZT_PGuid & "','" & strJDGUID1 & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            strSqlSave += ",'根','1'," & dblqt & "," & dblqt
            strSqlSave += ",'',0,1,0)"
            CNN.Execute(strSqlSave)
        End With
        Return True


    End Function
    '5.1 导出招标材料要求
    Public Function OutBasicList() As Boolean
        ' Writes one td_BasicList_Bid row per material in FCLK.GRID1 whose provisional column
        ' reads '暂定价材料'. Keys come from the 招标材料GUID column, the same text OutBasicListFX_Bid
        ' writes as blfx_BasicListID. bali_Type comes from GetBasictypeByCode, bali_State is
        ' always 2 and bali_IsBudget 0.
        Dim i As Integer
        Dim intj As Integer
        Dim strSqlSave As String
        Dim strMajor As Integer

        With FCLK.GRID1
            intj = 2
            ' Data starts at row 1, below the header row. The amount is written as a quoted
            ' literal, the price comes from column 8 and the price hyder from column 7.
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    strMajor = GetBasictypeByCode(.Cell(i, 1).Text)
                    strSqlSave = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    strSqlSave += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    strSqlSave += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    strSqlSave += "," & strMajor & "," & intj & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(strSqlSave)

                End If

            Next

        End With
        Return True
    End Function

    '7、导出项目信息表
    Public Function OutBidInfo() As Boolean

        ' Writes the single td_BidInfo row from the four values GetValueList fills in. A missing
        ' compile date shows a message, clears mysuccess and returns False before anything is
        ' inserted. The total is row 1's column 17 plus column 18, as in OutManageNode's root row.
        Dim strSqlSave As String
        Dim strWriteDate As String = ""
        Dim strCheckName As String = ""
        Dim strCorporateName As String = ""
        Dim strWrieName As String = ""
        GetValueList(strWriteDate, strCheckName, strCorporateName, strWrieName)
        If strWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        strSqlSave = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        strSqlSave += "'" & ZT_PGuid & "','" & SqlText(strCheckName) & "','" & SqlText(strCorporateName) & "','" & SqlText(strWrieName) & "','"
        strSqlSave += SqlText(strWriteDate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & DOGNUMBER & "')"
        CNN.Execute(strSqlSave)
        Return True

    End Function

    '导出造价汇总表数据
    Public Function OutCostSum() As Boolean
        ' Builds td_CostSum_Bid in one pass over FXMQD.GridM. Sections marked 1, 2 or 11 give
        ' cost-type 1 rows keyed by their column 1 GUID, and their totals are summed into
        ' dblPrice. A section marked 4 gives a cost-type 2 row and one marked 5 a cost-type 3 row,
        ' both keyed by the all-zero GUID. Two summary rows follow the loop.
        Dim i As Integer
        Dim dblPrice As Double
        Dim dblSign1 As Double
        Dim strTemp As String
        Dim dhze As Double

        '首先导入各个单元工程的总价作为汇总值
        dblPrice = 0
        dhze = 0
        '单元工程
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If CType(.Cell(i, 21).Tag, String) = "1" Or CType(.Cell(i, 21).Tag, String) = "2" Or CType(.Cell(i, 21).Tag, String) = "11" Then
                    ' Each section's total is column 17 plus column 18 of its row.
                    dblSign1 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    dblPrice = dblPrice + dblSign1
                    strTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strTemp += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & dblSign1 & ")"
                    CNN.Execute(strTemp)
                End If
                '其他部分
                If CType(.Cell(i, 21).Tag, String) = "4" Then
                    dblSign1 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strTemp += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & dblSign1 & ")"
                    CNN.Execute(strTemp)
                End If
                If CType(.Cell(i, 21).Tag, String) = "5" Then
                    dblSign1 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strTemp += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & dblSign1 & ")"
                    CNN.Execute(strTemp)
                End If
            Next
            '单位工程
            strTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit row totals only the sections marked 1, 2 and 11: sections of 700 and 300
            ' give 1000, whatever the measures and other sections hold.
            strTemp += "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & dblPrice & ")"
            CNN.Execute(strTemp)
            '工程造价

            dblSign1 = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            ' The whole-project row instead takes row 1's own column 17 plus column 18, the same
            ' total OutManageNode and OutBidInfo write, so it can differ from the unit row.
            strTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strTemp += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & dblSign1 & ")"
            CNN.Execute(strTemp)
        End With

        Return True

    End Function


    '导出工料机分析表
    Public Function OutBasicListFX_Bid() As Boolean
        ' Fills td_BasicListFX_Bid from three grids in turn. Materials come from FCLK.GRID1 with
        ' their type from GetBasictypeByCode, machinery from FJXK.GRID1 with type 3, and concrete
        ' from FHNTK.BG_HNT with type 2. Each written row gets a GUID in its column 1 Tag if
        ' missing, which becomes blfx_BasicListFXID.
        Dim dblCount As Integer
        Dim dblAmount As Double
        Dim strSqlSave As String
        Dim intMajor As Integer
        Dim dblType As Integer
        Dim intType As Integer
        With FCLK.GRID1
            For dblCount = 1 To .Rows - 1
                ' A material is written when its usage is nonzero, when its code is one of the
                ' fixed codes listed here, or when it is a provisional material, so the listed
                ' codes appear even at zero usage.
                If .Cell(dblCount, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(dblCount, 1).Text = "C0030" Or .Cell(dblCount, 1).Text = "C0031" Or .Cell(dblCount, 1).Text = "C0100" Or .Cell(dblCount, 1).Text = "C0101" Or .Cell(dblCount, 1).Text = "C0102" Or .Cell(dblCount, 1).Text = "C0103" Or .Cell(dblCount, 1).Text = "C0104" Or .Cell(dblCount, 1).Text = "C0105" Or .Cell(dblCount, 1).Text = "C0106" Or .Cell(dblCount, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    intType = GetBasictypeByCode(.Cell(dblCount, 1).Text)
                    If .Cell(dblCount, 1).Tag = "" Then
                        .Cell(dblCount, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    ' blfx_Major is 1 when the 主材 column has any text, and blfx_BasePriceTag is 1
                    ' when the 基础材料标识 column has any text; the cell content is not otherwise
                    ' inspected.
                    If .Cell(dblCount, GRID_COL("主材")).Text <> "" Then
                        intMajor = 1
                    Else
                        intMajor = 0
                    End If
                    If .Cell(dblCount, GRID_COL("基础材料标识")).Text <> "" Then
                        dblType = 1
                    Else
                        dblType = 0
                    End If
                    strSqlSave = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlSave += ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(.Cell(dblCount, 1).Tag) & "','" & SqlText(.Cell(dblCount, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(dblCount, 1).Text) & "','" & SqlText(.Cell(dblCount, 2).Text) & "'"
                    strSqlSave += ",'" & SqlText(.Cell(dblCount, 3).Text) & "','" & SqlText(.Cell(dblCount, 4).Text) & "', " & .Cell(dblCount, GRID_COL("用量")).DoubleValue & "," & .Cell(dblCount, 5).DoubleValue
                    strSqlSave += "," & intType & "," & intMajor & "," & .Cell(dblCount, 6).DoubleValue & ",'" & SqlText(.Cell(dblCount, GRID_COL("备注")).Text) & "'," & dblType & ")"
                    CNN.Execute(strSqlSave)
                End If
            Next
        End With
        With FJXK.GRID1
            For dblCount = 1 To .Rows - 1
                ' Machinery is written when its column 15 amount is nonzero or for the two fixed
                ' codes. blfx_PriceHyder takes column 5 only when column 6 is nonzero, else 0, and
                ' blfx_BasicListID is left empty.
                If .Cell(dblCount, 15).DoubleValue <> 0 Or .Cell(dblCount, 1).Text = "J0005" Or .Cell(dblCount, 1).Text = "J0009" Then
                    intType = 3
                    If .Cell(dblCount, 1).Tag = "" Then
                        .Cell(dblCount, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    If .Cell(dblCount, 6).DoubleValue <> 0 Then
                        dblAmount = .Cell(dblCount, 5).DoubleValue
                    Else
                        dblAmount = 0
                    End If

                    strSqlSave = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlSave += ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(.Cell(dblCount, 1).Tag) & "','','" & SqlText(.Cell(dblCount, 1).Text) & "','" & SqlText(.Cell(dblCount, 2).Text) & "'"
                    strSqlSave += ",'" & SqlText(.Cell(dblCount, 3).Text) & "','" & SqlText(.Cell(dblCount, 4).Text) & "', " & .Cell(dblCount, 15).DoubleValue & "," & .Cell(dblCount, 8).DoubleValue
                    strSqlSave += "," & intType & ",0," & dblAmount & ",'')"
                    CNN.Execute(strSqlSave)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For dblCount = 1 To .Rows - 1
                ' Concrete follows the same pattern: nonzero column 15, price hyder from column 9
                ' only when column 10 is nonzero, and name, spec and unit from columns 3, 4 and 8.
                If .Cell(dblCount, 15).DoubleValue <> 0 Then
                    intType = 2
                    If .Cell(dblCount, 1).Tag = "" Then
                        .Cell(dblCount, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    If .Cell(dblCount, 10).DoubleValue <> 0 Then
                        dblAmount = .Cell(dblCount, 9).DoubleValue
                    Else
                        dblAmount = 0
                    End If
                    strSqlSave = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlSave += ",blfx_Major,blfx_PriceHyder) values "
                    strSqlSave += "('" & ZT_PGuid & "','" & SqlText(.Cell(dblCount, 1).Tag) & "','','" & SqlText(.Cell(dblCount, 1).Text) & "','" & SqlText(.Cell(dblCount, 3).Text) & "'"
                    strSqlSave += ",'" & SqlText(.Cell(dblCount, 4).Text) & "','" & SqlText(.Cell(dblCount, 8).Text) & "', " & .Cell(dblCount, 15).DoubleValue & "," & .Cell(dblCount, 11).DoubleValue
                    strSqlSave += "," & intType & ",0," & dblAmount & ")"
                    CNN.Execute(strSqlSave)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Looks up the accumulator row for a (manage node, bill, resource code) triple in AGridTemp,
    ''' comparing columns 1, 2 and 4. The loop does not stop early, so the last match wins; -1 means
    ''' no match. The search starts at row 1, below the header row.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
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
    '查找工料机分析表
    Public Function OutBudgetBasicList_Bid() As Boolean
        ' Sums resource amounts per bill into a scratch Grid, then writes one
        ' td_BudgetBasicList_Bid row per grid row. gClxLfx columns are: 1 manage-node key, 2 bill
        ' key, 3 BasicListID, 4 resource code and 5 summed amount. It starts with only header row
        ' 0, so data rows begin at 1.
        Dim i, k As Integer
        Dim gClxLfx As Grid
        Dim strSqlSave As String
        Dim strBA, strBD, strQD As String
        Dim intRecird As Integer
        Dim strBDArr() As String
        gClxLfx = New Grid
        With gClxLfx
            .Cols = 6
            .Rows = 1
        End With
        strQD = ""
        strBA = ""
        With FXMQD.GridM
            '取出所有的的节GUID
            For i = 1 To .Rows - 1
                ' Section rows set the current manage-node key. Unlike OutBudgetCalc_Bid, sections
                ' marked 4 and 5 also set it here, so their bills are aggregated too.
                If CType(.Cell(i, 21).Tag, String) = "1" Or CType(.Cell(i, 21).Tag, String) = "2" Or CType(.Cell(i, 21).Tag, String) = "11" Or CType(.Cell(i, 21).Tag, String) = "4" Or CType(.Cell(i, 21).Tag, String) = "5" Then
                    strQD = .Cell(i, 1).Tag
                ' A bill is a row with a number in column 3, a quantity in column 12, and a column
                ' 23 text that DEMC rejects.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    strBD = .Cell(i, 1).Tag

                    ' Column 31 holds code,amount pairs. Repeated codes within one bill merge into
                    ' a single row: "A,2,A,3" gives one row for A with amount 5.
                    strBDArr = Split(.Cell(i, 31).Text, ",")
                    For k = 0 To strBDArr.Length / 2 - 1
                        If strBDArr(k * 2) <> "" Then
                            intRecird = FindBasicformGrudTemp(strQD, strBD, strBDArr(k * 2), gClxLfx)
                            If intRecird = -1 Then
                                ' A new row starts with the pair's amount, and an existing row
                                ' adds the pair's amount to its total.
                                gClxLfx.AddItem("", True)
                                intRecird = gClxLfx.Rows - 1
                                gClxLfx.Cell(intRecird, 5).Text = Val(strBDArr(k * 2 + 1))
                            Else
                                gClxLfx.Cell(intRecird, 5).Text = gClxLfx.Cell(intRecird, 5).DoubleValue + Val(strBDArr(k * 2 + 1))
                            End If
                            gClxLfx.Cell(intRecird, 1).Text = strQD
                            gClxLfx.Cell(intRecird, 2).Text = strBD
                            ' The first '|' part of GetTenderBasicInfo(code, 0) becomes
                            ' bubl_BasicListID; columns 1 to 4 are rewritten on every hit with the
                            ' same values.
                            strBA = GetTenderBasicInfo(strBDArr(k * 2), 0)
                            gClxLfx.Cell(intRecird, 3).Text = strBA.Split("|").GetValue(0)
                            gClxLfx.Cell(intRecird, 4).Text = strBDArr(k * 2)
                        End If
                    Next
                End If
            Next
        End With
        With gClxLfx
            For i = 1 To .Rows - 1
                strSqlSave = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The summed amount is written as a quoted literal.
                strSqlSave += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(strSqlSave)
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the quota rows of a bill that borrows its unit price from another bill ('引用单价').
    ''' ANode is the referenced bill's tree node. Each direct child with a name in column 6 is
    ''' written under the borrowing bill's keys AMGuid and ABGuid. Its quantity is scaled by
    ''' ABillAmount over the referenced bill's column 12 quantity.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim i As Integer
        Dim j As Integer
        Dim strSqlSave As String
        Dim pnodet As Node
        Dim k As Double
        With FXMQD.GridM
            k = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue

            For j = 1 To ANode.Nodes.Count
                pnodet = ANode.Nodes.Item(j)
                If pnodet Is Nothing = False Then
                    i = pnodet.AbsIndex - 1
                    ' Rows without a name are skipped. A child's own column 1 GUID becomes
                    ' buca_QuotaID, so a bill referenced by several borrowing bills gives the same
                    ' quota key under each of them.
                    If .Cell(i, 6).Text <> "" Then
                        '''''''''''''''''''''''''''''''''''''''''''
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''
                        strSqlSave = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        strSqlSave += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        strSqlSave += "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell((i), 1).Tag) & "'"
                        ' Example: a referenced bill quantity of 10, a child quantity of 4 and a
                        ' borrowing quantity of 25 give an amount of 4 × 25 / 10 = 10 before
                        ' Formatprice. With a unit price of 3, the total is 30, computed from the
                        ' already formatted amount.
                        strSqlSave += ",'" & SqlText(.Cell(i, 43).Tag) _
                         & "','" & SqlText(.Cell((i), 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) _
                        & "', '" & SqlText(.Cell(i, 10).Text) & "','" & Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        strSqlSave += "," & .Cell(i, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(i, 15).DoubleValue) & _
                        ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(strSqlSave)
                    End If
                End If
            Next
        End With
    End Sub

    '导出清单套价表
    Public Function OutBudgetCalc_Bid() As Boolean
        ' Writes td_BudgetCalc_Bid, the quotas under each bill, in one pass from row 2. strQD
        ' tracks the current section key and is cleared in sections marked 4 and 5, so nothing
        ' under them is exported. strDA tracks the latest bill key, which becomes
        ' buca_BudgetNodeID for the quota rows that follow.
        Dim i As Integer
        Dim strSqlSave As String
        Dim strDA, strQD As String
        Dim pnodet As Node
        Dim cnode As Node
        With FXMQD.GridM
            '是节或者子目
            strQD = ""
            strDA = ""
            For i = 2 To .Rows - 1
                ' pnodet is the row's tree node (grid row plus one); it is used to test for child
                ' rows and to reach the parent row.
                pnodet = m_Root.FindNode((i + 1))
                If CType(.Cell(i, 21).Tag, String) = "1" Or CType(.Cell(i, 21).Tag, String) = "2" Or CType(.Cell(i, 21).Tag, String) = "11" Then
                    strQD = .Cell(i, 1).Tag
                ElseIf CType(.Cell(i, 21).Tag, String) = "4" Or CType(.Cell(i, 21).Tag, String) = "5" Then
                    strQD = ""
                Else
                    If .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And (Not DEMC(.Cell(i, 23).Text)) Then
                        strDA = .Cell(i, 1).Tag
                        ' A bill falls into one of three cases. A borrowed-price bill exports its
                        ' referenced bill's quotas through OutBudgetCalc_Bidyyqd; the referenced
                        ' bill is located from column 15's Tag by GetBillyyPostion. A bill with no
                        ' child rows that is not provisional is written as its own single quota.
                        ' Any other bill writes nothing here.
                        If .Cell(i, 23).Text = "引用单价" And strQD <> "" Then
                            cnode = GetBillyyPostion(.Cell(i, 15).Tag)
                            If cnode Is Nothing = False Then
                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, strQD, strDA, cnode)
                                ''''''''''''''''''''''''''''''''''''''''''

                            End If

                        ElseIf pnodet.Nodes.Count = 0 And .Cell(i, 23).Text <> "暂定价项目" And strQD <> "" Then
                            ' The self-quota's key uses column 29's Tag, kept apart from column 1,
                            ' which already serves as the bill's own budget-node key.
                            If .Cell(i, 29).Tag = "" Then
                                .Cell(i, 29).Tag = System.Guid.NewGuid().ToString().ToUpper()
                            End If
                            strSqlSave = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            strSqlSave += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            strSqlSave += "('" & ZT_PGuid & "','" & SqlText(strQD) & "','" & SqlText(strDA) & "','" & SqlText(.Cell(i, 29).Tag) & "'"
                            strSqlSave += ",'" & SqlText(.Cell(i, 43).Tag) _
                    & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) _
                    & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            strSqlSave += "," & .Cell(i, 15).DoubleValue _
                     & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(strSqlSave)
                        End If
                    ' A non-bill row counts as a quota when its parent row passes the bill test.
                    ' It is written under the latest bill key with its own column 1 GUID, the
                    ' column 12 text as amount, column 15 as price and column 17 as total.
                    ElseIf .Cell(pnodet.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(pnodet.Parent.AbsIndex - 1, 12).Text <> "" And (Not DEMC(.Cell(pnodet.Parent.AbsIndex - 1, 23).Text)) Then
                        If strQD <> "" Then
                            If .Cell(i, 1).Tag = "" Then
                                .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                            End If
                            strSqlSave = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            strSqlSave += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            strSqlSave += "('" & ZT_PGuid & "','" & SqlText(strQD) & "','" & SqlText(strDA) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                            strSqlSave += ",'" & SqlText(.Cell(i, 43).Tag) _
                    & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) _
                    & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            strSqlSave += "," & .Cell(i, 15).DoubleValue _
                     & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(strSqlSave)

                        End If
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Joins the column 3 numbers from this node up through its ancestors with "-", stopping once a
    ''' node's column 5 level is 1 or lower. Example: a level-3 node numbered 2 under a level-2 node
    ''' numbered 1 gives "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim MyTNode As Node
        MyTNode = Anode
        GetIdx = ""
        While Not (MyTNode Is Nothing) And Val(FXMQD.GridM.Cell(MyTNode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(MyTNode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(MyTNode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            MyTNode = MyTNode.Parent
        End While
    End Function

    ''' <summary>
    ''' Shows a message box for each direct child of ANode with its grid row, its column 6 text and
    ''' its parent's column 6 text, joined by '|'; it writes nothing to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim j As Integer
        Dim pnodet As Node
        Dim strB As String
        For j = 1 To ANode.Nodes.Count
            pnodet = ANode.Nodes.Item(j)
            If pnodet Is Nothing = False Then
                Dim i As Integer
                i = pnodet.AbsIndex - 1
                strB = i & "|" & FXMQD.GridM.Cell(i, 6).Text & "|" & FXMQD.GridM.Cell(pnodet.Parent.AbsIndex - 1, 6).Text
                MsgBox(strB)
            End If
        Next
    End Sub
    '单价分析表
    Public Function OutPriceAnalysis_Bid() As Boolean
        ' Writes td_PriceAnalysis_Bid, the unit-price breakdown of each quota row (one whose
        ' column 23 text DEMC accepts) inside sections marked 1, 2 or 11. Each quota gets its
        ' resource lines from column 41, followed by nine fixed summary lines. All lines are
        ' numbered by intajile through GetTreedxIndex("", n), so the summary numbers continue
        ' after the resource numbers.
        Dim i As Integer
        Dim j As Integer
        Dim strgj As String = ""
        Dim strGF() As String
        Dim strBAS As String = ""
        Dim strJMGUID As String = ""
        Dim strBD() As String
        Dim pnodet As Node
        Dim strsql2 As String
        Dim dblAmount As Double
        Dim intbasictype As Integer
        Dim dblQe As Double
        Dim cnnPrice As Double
        Dim cnnAmount As Double
        Dim jxjcjdcss As String
        Dim dblData As String
        Dim intajile As Integer
        Dim strDA As String

        dblQe = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                strGF = Split(.Cell(i, 26).Text, ",")
                pnodet = m_Root.FindNode((i + 1))
                ' strgj is the current section key; sections marked 4 and 5 clear it, so their
                ' quotas are skipped.
                If CType(.Cell(i, 21).Tag, String) = "1" Or CType(.Cell(i, 21).Tag, String) = "2" Or CType(.Cell(i, 21).Tag, String) = "11" Then
                    strgj = .Cell(i, 1).Tag
                ElseIf CType(.Cell(i, 21).Tag, String) = "4" Or CType(.Cell(i, 21).Tag, String) = "5" Then
                    strgj = ""
                ElseIf DEMC(.Cell(i, 23).Text) And strgj <> "" Then
                    intajile = 1
                    ' The quota's column 1 GUID is written as both pran_BudgetNodeID and
                    ' pran_QuotaID.
                    strJMGUID = .Cell(i, 1).Tag
                    jxjcjdcss = .Cell(i, 41).Text
                    If (.Cell(i, 12).DoubleValue) = 0 Then
                        strDA = 1
                    Else
                        strDA = .Cell(i, 12).DoubleValue
                    End If
                    ' Column 25 must hold at least four comma-separated rates; they become the
                    ' percent labels of the 措施费, 间接费, 利润 and 税金 lines.
                    strGF = Split(.Cell(i, 25).Text, ",")
                    If jxjcjdcss <> "" Then
                        ' Column 41 is a list of code, amount, factor triples, and a triple is
                        ' written only when it has a code and a nonzero amount.
                        ' GetTenderBasicInfo(code, 1) returns '|' parts used as 0 BasicListFXID, 2
                        ' name, 3 unit and 4 price.
                        For j = 0 To jxjcjdcss.Split(",").Length / 3 - 1
                            If jxjcjdcss.Split(",").GetValue(j * 3) <> "" And Val(jxjcjdcss.Split(",").GetValue(j * 3 + 1)) <> 0 Then
                                strBAS = GetTenderBasicInfo(jxjcjdcss.Split(",").GetValue(j * 3), 1)
                                cnnAmount = Val(strBAS.Split("|").GetValue(4)) * Val(jxjcjdcss.Split(",").GetValue(j * 3 + 1)) * Val(jxjcjdcss.Split(",").GetValue(j * 3 + 2))
                                intbasictype = DM.gljfl(jxjcjdcss.Split(",").GetValue(j * 3))
                                ' The value DM.gljfl returns for the code picks the layout. For
                                ' the listed values, the total is price × amount × factor / 100,
                                ' MacPrice is the factor and MacAmount the amount. Otherwise
                                ' MacPrice is the resource price and MacAmount is amount × factor.
                                ' Example with price 5, amount 2 and factor 1.5: listed values
                                ' give amount 2, price 1.5, total 0.15; others give amount 3,
                                ' price 5, total 15.
                                Select Case intbasictype
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        cnnAmount = cnnAmount / 100
                                        cnnPrice = Val(jxjcjdcss.Split(",").GetValue(j * 3 + 2))
                                        dblAmount = Val(jxjcjdcss.Split(",").GetValue(j * 3 + 1))
                                    Case Else
                                        cnnPrice = strBAS.Split("|").GetValue(4)
                                        dblAmount = Val(jxjcjdcss.Split(",").GetValue(j * 3 + 1)) * Val(jxjcjdcss.Split(",").GetValue(j * 3 + 2))
                                End Select

                                dblData = cnnAmount
                                strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                                ' pran_FixAmount is the texts of columns 28 and 10 joined,
                                ' pran_Content is column 30 and pran_IdxCode is column 43's Tag; a
                                ' resource line's pran_CostType comes from GetBasictypeByCode.
                                strsql2 += ",'" & SqlText(strBAS.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                                & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(strBAS.Split("|").GetValue(2)) & "','" & SqlText(strBAS.Split("|").GetValue(3)) & "','" & dblAmount & "'"
                                strsql2 += ",'" & cnnPrice & "'," & dblData & ""
                                strsql2 += ",2," & GetBasictypeByCode(jxjcjdcss.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(strsql2)
                                intajile = intajile + 1
                            End If
                        Next
                    End If
                    ' Column 27 must have at least 33 comma-separated parts, because the summary
                    ' lines read positions 3, 5 to 12, 19, 29 and 32 from it.
                    strBD = Split(.Cell(i, 27).Text, ",")
                    '直接工程费小计
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    strsql2 += ",''," & Val(strBD(3))
                    strsql2 += ",2,4 ,'')"
                    CNN.Execute(strsql2)

                    '措施费
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(strGF(0)) & "%'"
                    strsql2 += ",'" & Val(strBD(3)) & "'," & Val(strBD(5))
                    strsql2 += ",2,5 ,'')"
                    CNN.Execute(strsql2)
                    '间接费
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(strGF(1)) & "%'"
                    strsql2 += ",'" & Val(strBD(6)) & "'," & Val(strBD(7))
                    strsql2 += ",2,7 ,'')"
                    CNN.Execute(strsql2)
                    '利润
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(strGF(2)) & "%'"
                    strsql2 += ",'" & Val(strBD(8)) & "'," & Val(strBD(9))
                    strsql2 += ",2,8 ,'')"
                    CNN.Execute(strsql2)
                    '人工补差
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"
                    ' 人工补差 takes position 29 and 材料补差 position 10 of column 27; both lines are
                    ' written with only a total, with empty amount and price.
                    strsql2 += ",''," & Val(strBD(29))
                    strsql2 += ",2,12 ,'')"
                    CNN.Execute(strsql2)
                    '材料补差
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"
                    strsql2 += ",''," & Val(strBD(10))
                    strsql2 += ",2,9 ,'')"
                    CNN.Execute(strsql2)
                    '税金
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(strGF(3)) & "%'"
                    strsql2 += ",'" & Val(strBD(11)) & "'," & Val(strBD(12))
                    strsql2 += ",2,10 ,'')"
                    CNN.Execute(strsql2)
                    '合计
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    strsql2 += ",''," & Val(strBD(19))
                    strsql2 += ",2,999,'')"
                    CNN.Execute(strsql2)
                    '单价
                    intajile = intajile + 1
                    strsql2 = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strsql2 += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strsql2 += "('" & ZT_PGuid & "','" & SqlText(strgj) & "','" & SqlText(strJMGUID) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                    strsql2 += ",'" & System.Guid.NewGuid().ToString.ToUpper & "','" & GetTreedxIndex("", intajile) & "', '" & SqlText(.Cell(i, 43).Tag) _
                    & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strsql2 += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"
                    strsql2 += ",''," & Val(strBD(32))
                    strsql2 += ",2,13,'')"
                    CNN.Execute(strsql2)

                    ' intajile keeps counting past the last summary line but is set back to 1 at
                    ' the next quota.
                    intajile = intajile + 1
                End If
            Next
        End With

        Return True
    End Function

    '输入编号返回价格
    Public Function GetBasicPrice(ByVal Acode As String) As String
        ' Returns "price|category|col6" for the first FCLK.GRID1 row whose code matches, reading
        ' column 5, the 材料分类 column and column 6. An unknown code gives "|", which splits into two
        ' empty parts. Callers then see an empty category, and Val gives 0 for the price, but
        ' there is no third part.
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    Return .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                End If
            Next
        End With
        Return "|"
    End Function
    '4。5 混凝土配比书
    Public Function OutConcreteAnalysis_Bid() As Boolean
        ' Writes td_ConcreteAnalysis_Bid, one row per concrete mix in FHNTK.BG_HNT that has a
        ' nonzero column 15 and a mix list in column 12. The mix's materials are sorted by
        ' category into six fixed groups of four slots each: amount, price, total and the
        ' material's column 6 value.
        Dim i As Integer
        Dim j As Integer
        Dim intNum As Integer
        Dim strMy() As String
        Dim strxj(24) As String
        Dim strBR() As String
        Dim strja As String
        intNum = 1
        '计算的遍历程序
        '10种基础材料在一起算
        '全部计算出值以后
        With FHNTK.BG_HNT

            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    ' Slots are reset to "0" for each mix, so a category the mix lacks is written
                    ' as 0.
                    For j = 0 To 23
                        strxj(j) = "0"
                    Next
                    ' Column 12 holds code, amount, factor triples. The amount goes through CType
                    ' and must be numeric, while the factor goes through Val. The written amount
                    ' is FormatAmount(amount × factor), and the total is Formatprice(price × that
                    ' formatted amount). So an amount of 0.3 and a factor of 1.05 give about
                    ' 0.315, and at price 400 a total of about 126.
                    strMy = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To strMy.Length / 3 - 1
                        If strMy(j * 3) <> "" Then
                            strBR = Split(GetBasicPrice(strMy(j * 3)), "|")
                            ' Categories map to groups: 水泥 fills slots 0-3, 砂 4-7, any of 碎石, 卵石
                            ' or 石子 8-11, 水 12-15, 粉煤灰 16-19 and 外加剂 20-23. If a mix has two
                            ' materials of one category, the later one overwrites the earlier.
                            ' Unknown codes have an empty category and fill nothing.
                            Select Case strBR(1)
                                Case "水泥"
                                    strxj(0) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(1) = Val(strBR(0))
                                    strxj(2) = Formatprice(Val(strBR(0)) * Val(strxj(0)))
                                    strxj(3) = Val(strBR(2))
                                Case "砂"
                                    strxj(4) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(5) = Val(strBR(0))
                                    strxj(6) = Formatprice(Val(strBR(0)) * Val(strxj(4)))
                                    strxj(7) = Val(strBR(2))
                                Case "碎石", "卵石", "石子"
                                    strxj(8) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(9) = Val(strBR(0))
                                    strxj(10) = Formatprice(Val(strBR(0)) * Val(strxj(8)))
                                    strxj(11) = Val(strBR(2))
                                Case "水"
                                    strxj(12) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(13) = Val(strBR(0))
                                    strxj(14) = Formatprice(Val(strBR(0)) * Val(strxj(12)))
                                    strxj(15) = Val(strBR(2))
                                Case "粉煤灰"
                                    strxj(16) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(17) = Val(strBR(0))
                                    strxj(18) = Formatprice(Val(strBR(0)) * Val(strxj(16)))
                                    strxj(19) = Val(strBR(2))
                                Case "外加剂"
                                    strxj(20) = FormatAmount(CType(strMy(j * 3 + 1), Double) * Val(strMy(j * 3 + 2)))
                                    strxj(21) = Val(strBR(0))
                                    strxj(22) = Formatprice(Val(strBR(0)) * Val(strxj(20)))
                                    strxj(23) = Val(strBR(2))

                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    strja = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    strja += ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    strja += ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    strja += ",coan_WJJTotal,coan_CLJC,coan_SHB) values "
                    ' intNum numbers the written mixes from 1; rows that fail the filter do not
                    ' use a number.
                    strja += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & intNum & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    ' coan_Name is columns 3 and 4 joined, with spec from column 5, unit from
                    ' column 8, grade from column 6 and price from column 9. After the material
                    ' groups, coan_CLJC comes from column 10 and coan_SHB from column 7. Amount
                    ' slots are quoted; the other slots go in as bare numbers.
                    strja += ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) _
                    & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).DoubleValue
                    strja += ",'" & strxj(0) & "'," & strxj(1) & "," & strxj(2) & "," & strxj(3)
                    strja += ",'" & strxj(4) & "'," & strxj(5) & "," & strxj(6) & "," & strxj(7)
                    strja += ",'" & strxj(8) & "'," & strxj(9) & "," & strxj(10) & "," & strxj(11)
                    strja += ",'" & strxj(12) & "'," & strxj(13) & "," & strxj(14) & "," & strxj(15)
                    strja += ",'" & strxj(16) & "'," & strxj(17) & "," & strxj(18) & "," & strxj(19)
                    ' Slots 23 and 22 are written in swapped order compared with the other groups,
                    ' because the column list names Coan_WJJBCPrice before coan_WJJTotal.
                    strja += ",'" & strxj(20) & "'," & strxj(21) & "," & strxj(23) & "," & strxj(22)
                    strja += "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(strja)
                    intNum = intNum + 1
                End If
            Next
        End With

        Return True
    End Function
    '4。6 生成机械
    Public Function OutMachineryAnalysis_Bid() As Boolean
        ' Writes td_MachineryAnalysis_Bid, one row per machine in FJXK.GRID1 that has a nonzero
        ' column 15 and a resource list in column 12 of code, amount pairs. Eight fixed codes each
        ' fill a triple of amount, price and total, where total = price × amount without rounding.
        ' Other codes are ignored, and unfilled triples stay "0".
        Dim i As Integer
        Dim j As Integer
        Dim intNum As Integer
        Dim strMy() As String
        Dim strxj(24) As String
        Dim strBR() As String
        Dim strMj As String
        Dim strsql As String
        intNum = 1
        '计算的遍历程序
        '10种基础材料在一起算
        '全部计算出值以后
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For j = 0 To 23
                        strxj(j) = "0"
                    Next
                    strMy = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To strMy.Length / 2 - 1
                        If strMy(j * 2) <> "" Then
                            strBR = Split(GetBasicPrice(strMy(j * 2)), "|")
                            strMj = strMy(j * 2)
                            ' The triples follow the column list order: C0002 fills RG, C0100 QY,
                            ' C0101 CY, C0102 Dian, C0103 Feng, C0104 Shui, C0106 MC and C0105
                            ' Mei. Example: an amount of 2.5 at price 4 gives 2.5, 4 and 10.
                            Select Case strMj
                                Case "C0002"
                                    strxj(0) = Val(strMy(j * 2 + 1))
                                    strxj(1) = Val(strBR(0))
                                    strxj(2) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0100"
                                    strxj(3) = Val(strMy(j * 2 + 1))
                                    strxj(4) = Val(strBR(0))
                                    strxj(5) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0101"
                                    strxj(6) = Val(strMy(j * 2 + 1))
                                    strxj(7) = Val(strBR(0))
                                    strxj(8) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0102"
                                    strxj(9) = Val(strMy(j * 2 + 1))
                                    strxj(10) = Val(strBR(0))
                                    strxj(11) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0103"
                                    strxj(12) = Val(strMy(j * 2 + 1))
                                    strxj(13) = Val(strBR(0))
                                    strxj(14) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0104"
                                    strxj(15) = Val(strMy(j * 2 + 1))
                                    strxj(16) = Val(strBR(0))
                                    strxj(17) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0106"
                                    strxj(18) = Val(strMy(j * 2 + 1))
                                    strxj(19) = Val(strBR(0))
                                    strxj(20) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                                Case "C0105"
                                    strxj(21) = Val(strMy(j * 2 + 1))
                                    strxj(22) = Val(strBR(0))
                                    strxj(23) = Val(strBR(0)) * Val(strMy(j * 2 + 1))
                            End Select
                        End If
                    Next
                    '获取GUID值
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    End If
                    strsql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    strsql += ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    strsql += ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    strsql += ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' maan_Price, maan_FirPrice and maan_SecPrice come from columns 5, 9 and 10,
                    ' and maan_JXJC from column 6; intNum numbers the written machines from 1.
                    strsql += "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & intNum & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    strsql += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).DoubleValue & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    strsql += ",'" & strxj(0) & "'," & strxj(1) & "," & strxj(2)
                    strsql += ",'" & strxj(3) & "'," & strxj(4) & "," & strxj(5)
                    strsql += ",'" & strxj(6) & "'," & strxj(7) & "," & strxj(8)
                    strsql += ",'" & strxj(9) & "'," & strxj(10) & "," & strxj(11)
                    strsql += ",'" & strxj(12) & "'," & strxj(13) & "," & strxj(14)
                    strsql += ",'" & strxj(15) & "'," & strxj(16) & "," & strxj(17)
                    strsql += ",'" & strxj(18) & "'," & strxj(19) & "," & strxj(20)
                    strsql += ",'" & strxj(21) & "'," & strxj(22) & "," & strxj(23)
                    strsql += "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(strsql)
                    intNum = intNum + 1
                End If
            Next
        End With

        Return True
    End Function
End Class

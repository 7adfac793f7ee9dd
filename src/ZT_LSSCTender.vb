''' <summary>
''' Exports the open bill-of-quantities data into a tender database file. Button_Click copies a
''' template to a temporary path, connects, and calls the Out* methods in a fixed order. Each method
''' reads rows of FXMQD.GridM or FCLK.GRID1 and issues INSERT statements through the shared CNN
''' connection, with ZT_PGuid as the project key on every inserted row. Grid rows that lack an
''' identifier get a new upper-case GUID, stored back into the grid, so later methods and later
''' exports reuse it. Column 21's tag marks a grid row's role: 1, 2 and 11 are sections written as
''' budget nodes, 4 goes to OutMeasuresNode and 5 to OutOtherNode. Failures found along the way
''' clear mysuccess, which decides how the export ends.
''' </summary>
Public Class ZT_LSSCTender
    ''' <summary>
    ''' Set True at the start of each export. A missing section or an empty write date in OutProject
    ''' sets it False, which keeps the temporary copy and leaves the form open.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow, intCurrentCol As Integer

    '转义SQL字符串中的单引号
    Private Function SqlText(ByVal s As String) As String
        ' Doubling each quote keeps the value inside its quoted SQL literal, e.g. O'Neil becomes
        ' O''Neil.
        Return Replace(s, "'", "''")
    End Function

    ''' <summary>
    ''' The call order matters: OutManageNode assigns section GUIDs that OutBudgetNode and
    ''' OutCostSum read back from the grid, and UpdateTenderFile stamps the file after all tables
    ''' are filled.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' A blank target path stops the export before anything is touched and returns focus to the
        ' path box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then Tenderfrm.TextBox1.Focus() : Exit Sub

        Dim resultIndex As Integer
        Dim newpath As String : newpath = Tenderfrm.TextBox1.Text

        ' ZT_PGuid is shared state and is generated only when empty, so repeated exports in one
        ' session reuse the same project key.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If

        ' Any existing file at the target is removed, so the final FileCopy produces a fresh file.
        If My.Computer.FileSystem.FileExists(newpath) Then My.Computer.FileSystem.DeleteFile(newpath)

        mysuccess = True
        '连接后台
        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template at ZT_MbPath is copied over ZT_TempPath before connecting, so each export
        ' starts from the template's contents rather than a previous run's.
        FileCopy(ZT_MbPath, ZT_TempPath)
        Call connectdatebase()
        ' The Try has no Catch: on an exception, Finally still closes the connection, but the
        ' exception then propagates and the final copy and messages are skipped.
        Try

        '导出项目信息
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        Call OutProject()
        '导出编制信息
        Call OutVerInfo()
        '导出项目节点
        Call OutManageNode()

        '标段:建筑工程
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' GetPositionBySign gives the first grid row carrying this sign, or -1. A missing section
        ' is reported and marks failure, but the remaining parts are still exported.
        resultIndex = GetPositionBySign(1)
        If resultIndex <> -1 Then
            Call OutBudgetNode(resultIndex)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        resultIndex = GetPositionBySign(2)
        If resultIndex <> -1 Then
            Call OutBudgetNode(resultIndex)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        '标段:金属结构设备及安装工程
        resultIndex = GetPositionBySign(11)
        If resultIndex <> -1 Then
            Call OutBudgetNode(resultIndex)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        resultIndex = GetPositionBySign(4)
        If resultIndex <> -1 Then
            Call OutMeasuresNode(resultIndex)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        resultIndex = GetPositionBySign(5)
        If resultIndex <> -1 Then
            Call OutOtherNode(resultIndex)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        Call OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        Call OutCostSum()
        Call UpdateTenderFile()

        Tenderfrm.ProgressBar1.Value = 90
        Finally
        Call Closeconnectdatebase()
        End Try
        ' The target is written even when mysuccess is False, so a failed export still leaves a
        ' file at the chosen path.
        FileCopy(ZT_TempPath, newpath)

        Tenderfrm.ProgressBar1.Value = 100
        ' Only on success is the temporary copy deleted and the form closed and disposed. On
        ' failure, both remain.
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
    '导出项目信息
    Public Function OutProject() As Boolean
        ' GetValueList6 fills the project fields by reference. An empty write date stops before
        ' any insert and returns False, but Button_Click ignores the return value and goes on with
        ' the other parts.
        Dim Proj_WriteDate As String = "", Proj_code As String = "", Proj_Name As String = "", Proj_WriteUnit As String = "", Proj_Writer As String = "", Proj_Investor As String = ""
        Dim sSql As String, proj_Type As String = "", proj_PDate As String = ""
        GetValueList6(Proj_WriteDate, Proj_WriteUnit, proj_Type, Proj_code, Proj_Name, Proj_Writer, Proj_Investor, proj_PDate)
        If Proj_WriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        ' Values bind to the column list by position, so the order of the appended values decides
        ' which column each lands in. proj_Type is fixed at 2, and the area is inserted unquoted
        ' as a number.
        sSql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        sSql = sSql & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        sSql = sSql & ",'" & SqlText(Proj_Writer) & "','" & SqlText(Proj_Name) & "','" & SqlText(proj_PDate) & "'"
        sSql = sSql & ",'" & SqlText(Proj_code) & "','" & SqlText(Proj_WriteDate) & "','" & SqlText(Proj_Investor) & "')"
        CNN.Execute(sSql)

        Return True
    End Function


    '导出编制信息
    Public Function OutVerInfo() As Boolean
        Dim sSql As String
        ' Writes one version row with the fixed values 3 for vein_Budget and 1 for vein_Struct.
        sSql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        sSql = sSql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(sSql)
        Return True
    End Function

    '更新招标文件
    Public Function UpdateTenderFile() As Boolean
        Dim sSql As String
        ' There is no WHERE clause, so every TenderFile row receives the area and the EncryptStr
        ' result of ZT_PGuid joined to a fixed suffix.
        sSql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"
        CNN.Execute(sSql)
        Return True
    End Function

    '导出项目节点
    Public Function OutManageNode() As Boolean
        ' Builds the management tree: an all-zero-GUID whole-project root with index 001, one
        ' unit-project child keyed by row 1's tag with index 001001, then one child of the unit
        ' project for each section row tagged 1, 2 or 11.
        Dim mWBSGUID, selGuid, sSql As String
        Dim tID As New Guid

        ' Row 1's tag is the unit-project key. Storing a newly created one in the grid makes
        ' OutCostSum, which also reads Cell(1, 1).Tag, use the same value.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            tID = Guid.NewGuid()
            FXMQD.GridM.Cell(1, 1).Tag = tID.ToString.ToUpper
        End If
        mWBSGUID = FXMQD.GridM.Cell(1, 1).Tag

        ' If CNN.State is 0, connectdatebase is called again before the inserts.
        If CNN.State = 0 Then
            connectdatebase()
        End If

        '添加 “整体工程”节点
        sSql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sSql = sSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' The root sets mano_Measures and mano_Other to 1 and type 0. The unit-project row below
        ' has type 1, count 1 and all three flags 0.
        sSql = sSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(sSql)
        '添加 “单位工程”节点
        sSql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sSql = sSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        sSql = sSql & "('" & ZT_PGuid & "','" & mWBSGUID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(sSql)
        '添加 标段节点

        Dim nCount As Integer = 1
        With FXMQD.GridM
            ' Starts at row 2 so row 1, the unit project, is never taken as a section. nCount
            ' numbers sections 1, 2, 3 in grid order and feeds both GetTreedxIndex under 001001
            ' and mano_Code.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then

                    If .Cell(i, 1).Tag = "" Then
                        tID = Guid.NewGuid()
                        .Cell(i, 1).Tag = tID.ToString.ToUpper
                    End If
                    selGuid = .Cell(i, 1).Tag

                    sSql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    sSql = sSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & mWBSGUID & "','" & GetTreedxIndex("001001", nCount) & "'," & nCount
                    ' Each section gets type 2 and mano_Budget 1, and its column 21 sign is copied
                    ' into mano_SpecType, so a section tagged 11 stores 11 there.
                    sSql = sSql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(sSql)
                    nCount += 1
                End If
            Next
        End With


        Return True
    End Function

    ''' <summary>
    ''' Linear scan from row 0 that returns only the first row whose column 21 tag matches, or -1
    ''' when none does. Callers pass integers, which are converted to their string form for the
    ''' comparison.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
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

    '输出工程量清单表(建设工程，机电工程...)
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        ' Writes one section and the rows beneath it to td_BudgetNode. The next ChildrenCount rows
        ' of the tree node at AIndex + 1 are walked in grid order, with column 5's tag giving each
        ' row's nesting level. arr_node and arr_index keep the last key and index code seen at
        ' each level. arr_node_len keeps the next sibling number per level, so a row's parent is
        ' the latest row one level up.
        Dim i, p, ln, s_len, signIndex, cur_index As Integer
        Dim gCost As Integer
        Dim arr_node(20), arr_index(20) As String
        Dim arr_node_len(20) As Integer
        Dim sSql, selGuid, parentGuid As String
        Dim PonitBill As Integer

        ' Every level's sibling counter starts at 1, so the first child at any level gets number
        ' 1.
        For i = 0 To 19
            arr_node_len(i) = 1
        Next

        With FXMQD.GridM
            selGuid = FXMQD.GridM.Cell(1, 1).Tag
            parentGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' Column 48 text of 1 sets buno_PonitBill to 1. Any other text, including blank, gives
            ' 0.
            If CStr(Trim(.Cell(AIndex, 48).Text)) = "1" Then
                PonitBill = 1
            Else
                PonitBill = 0
            End If
            '添加 标段节点
            sSql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            sSql = sSql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            ' The section row sits under its own management node, parentGuid, taken from column
            ' 1's tag as set by OutManageNode. Its key is the all-zero GUID, its parent is empty,
            ' its amount is 1 and its type is 0.
            sSql = sSql & "('" & ZT_PGuid & "','" & parentGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 6).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            sSql = sSql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & PonitBill & ")"
            CNN.Execute(sSql)

            ' The section's level seeds the tables, so its children, one level deeper, take the
            ' all-zero GUID and 001 as parent key and parent index code. Levels must be at least
            ' 1, because level minus one is read below.
            signIndex = Int(.Cell(AIndex, 5).Tag)
            arr_node(signIndex) = "00000000-0000-0000-0000-000000000000"
            arr_index(signIndex) = "001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                gCost = -1
                cur_index = Int(.Cell(i + AIndex, 5).Tag)


                ' signIndex still holds the previous row's level here. Stepping back up, e.g. from
                ' level 3 to 2, resets all deeper counters to 1, so the next level-3 child under
                ' the new level-2 row starts again at 1.
                If signIndex > cur_index Then
                    For ln = cur_index + 1 To 19
                        arr_node_len(ln) = 1
                    Next
                End If

                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    PonitBill = 1
                Else
                    PonitBill = 0
                End If

                signIndex = Int(.Cell(i + AIndex, 5).Tag)
                ' Example with the section at level 1: a first level-2 bill row takes s_len 1 and
                ' its index is built from 001 and 1. A second one takes 2. A level-3 row after it
                ' builds from that second row's index with 1.
                s_len = arr_node_len(signIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then ' 工号，生成一个GUID
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If


                ' A row becomes the latest node at its level even if it is not exported below, so
                ' deeper rows still parent to it. The counter only advances for exported rows, so
                ' the next exported sibling reuses the skipped row's number.
                arr_node(signIndex) = .Cell(i + AIndex, 1).Tag
                arr_index(signIndex) = GetTreedxIndex(arr_index(signIndex - 1), s_len)

                '如果序号和名称都不为空，则为清单行
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    gCost = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And (DEMC(.Cell(i + AIndex, 23).Text) = False) Then
                    gCost = 2
                End If

                If gCost <> -1 Then
                    arr_node_len(signIndex) = s_len + 1
                    Dim UnitPrice As Double
                    ' buno_Amount receives column 12's number with 0 replaced by 1: 0 gives 1, and
                    ' 2.5 stays 2.5.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        UnitPrice = 1
                    Else
                        UnitPrice = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    ' Rows whose column 23 reads 暂定价项目 (provisional-price item) add price columns
                    ' from cells 15 and 16 and set buno_BudgetType p to 1. Other rows omit those
                    ' columns and use 0.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        p = 1
                        sSql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        sSql = sSql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & parentGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "'," & gCost

                        ' In VB, comparing a String with Nothing also matches an empty string, so
                        ' a blank cell writes SQL null rather than 0.
                        If .Cell(i + AIndex, 15).Text = Nothing Then
                            sSql = sSql & ",null"
                        Else
                            sSql = sSql & "," & .Cell(i + AIndex, 15).DoubleValue
                        End If
                        If .Cell(i + AIndex, 16).Text = Nothing Then
                            sSql = sSql & ",null"
                        Else
                            sSql = sSql & "," & .Cell(i + AIndex, 16).DoubleValue
                        End If
                        sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & p & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & PonitBill & ")"
                    Else
                        p = 0
                        sSql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        sSql = sSql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & parentGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "'," & gCost
                        sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & p & ",'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & PonitBill & ")"
                    End If
                    CNN.Execute(sSql)

                End If
            Next
        End With

        Return True
    End Function

    '输出措施
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        ' Performs the same level-tracking walk as OutBudgetNode, writing to td_MeasuresNode. The
        ' management node is always the all-zero GUID, there is no provisional-price branch or
        ' PonitBill, and meno_BudgetType comes from each row's column 21 tag.
        Dim i, ln, s_len, signIndex, cur_index As Integer
        Dim gCost As Integer
        Dim arr_node(20), arr_index(20) As String
        Dim arr_node_len(20) As Integer
        Dim sSql, selGuid As String

        For i = 0 To 19
            arr_node_len(i) = 1
        Next

        With FXMQD.GridM
            selGuid = "00000000-0000-0000-0000-000000000000"
            '添加 标段节点
            sSql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            sSql = sSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' The header row uses the all-zero GUID as its own key, an empty parent, index 001,
            ' amount 1 and type 0.
            sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 6).Text)
            sSql = sSql & "'"
            sSql = sSql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(sSql)

            signIndex = Int(.Cell(AIndex, 5).Tag)
            arr_node(signIndex) = "00000000-0000-0000-0000-000000000000"
            arr_index(signIndex) = "001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                gCost = -1
                cur_index = Int(.Cell(i + AIndex, 5).Tag)


                If signIndex > cur_index Then
                    For ln = cur_index + 1 To 19
                        arr_node_len(ln) = 1
                    Next
                End If

                signIndex = Int(.Cell(i + AIndex, 5).Tag)
                s_len = arr_node_len(signIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then ' 工号，生成一个GUID
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If


                arr_node(signIndex) = .Cell(i + AIndex, 1).Tag
                arr_index(signIndex) = GetTreedxIndex(arr_index(signIndex - 1), s_len)

                '如果序号和名称都不为空，则为清单行
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    gCost = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And (DEMC(.Cell(i + AIndex, 23).Text) = False) Then
                    gCost = 2
                End If
                If gCost <> -1 Then

                    arr_node_len(signIndex) = s_len + 1
                    Dim UnitPrice As Double
                    ' As in OutBudgetNode, the amount is column 12's number, with 0 turned into 1.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        UnitPrice = 1
                    Else
                        UnitPrice = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    sSql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    sSql = sSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                    sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "',"
                    sSql = sSql & gCost
                    sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                    sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 21).Tag & "')"
                    CNN.Execute(sSql)

                End If
            Next
        End With

        Return True
    End Function

    '输出其他项目
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        ' Writes the other-items part to td_OtherNode. A root row 根 comes first, with the all-zero
        ' GUID and index 001. Then comes the section row as its child, with index 001001, type 5
        ' and otno_PaySign 2. The section's level and key seed the tables, so its rows parent to
        ' the section rather than the root. Any row with columns 3 and 6 filled and DEMC False for
        ' column 23 is exported, whatever column 12 holds.
        Dim i, r, ln, s_len, signIndex, cur_index As Integer
        Dim UnitPrice As Double
        Dim arr_node(20), arr_index(20) As String
        Dim arr_node_len(20) As Integer
        Dim sSql, selGuid As String

        For i = 0 To 19
            arr_node_len(i) = 1
        Next

        With FXMQD.GridM


            selGuid = "00000000-0000-0000-0000-000000000000"
            '添加 根节点
            sSql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sSql = sSql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            sSql = sSql & ",'根','1'"
            sSql = sSql & ",'',0,0)"
            CNN.Execute(sSql)

            ' OutManageNode only keys rows tagged 1, 2 or 11, so this section row may still lack a
            ' key; one is created and kept in the grid.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            '添加 标段节点
            sSql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sSql = sSql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 6).Text)
            sSql = sSql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            sSql = sSql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(sSql)

            signIndex = Int(.Cell(AIndex, 5).Tag)
            arr_node(signIndex) = .Cell(AIndex, 1).Tag
            arr_index(signIndex) = "001001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                cur_index = Int(.Cell(i + AIndex, 5).Tag)


                If signIndex > cur_index Then
                    For ln = cur_index + 1 To 19
                        arr_node_len(ln) = 1
                    Next
                End If

                signIndex = Int(.Cell(i + AIndex, 5).Tag)
                s_len = arr_node_len(signIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then ' 工号，生成一个GUID
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If


                arr_node(signIndex) = .Cell(i + AIndex, 1).Tag
                arr_index(signIndex) = GetTreedxIndex(arr_index(signIndex - 1), s_len)

                '如果序号和名称都不为空，则为清单行
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And (DEMC(.Cell(i + AIndex, 23).Text) = False) Then

                    arr_node_len(signIndex) = s_len + 1
                    Dim UnitPrice_tax As Double
                    ' With column 12 at 0, the amount becomes 1 and the price comes from column
                    ' 17. Otherwise, the amount is column 12 and the price column 15. E.g. column
                    ' 12 = 0 and column 17 = 800 give amount 1 and price 800.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        UnitPrice = 1
                        UnitPrice_tax = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        UnitPrice = .Cell(i + AIndex, 12).DoubleValue
                        UnitPrice_tax = .Cell(i + AIndex, 15).DoubleValue
                    End If


                    ' r takes column 21's tag as a number, goes into otno_Type and steers the
                    ' branch below.
                    r = .Cell(i + AIndex, 21).Tag
                    ' Provisional-price rows and rows tagged 53 write the price with otno_PaySign
                    ' 1, and tag 53 also copies column 17 into otno_Total. All other rows write a
                    ' null price with otno_PaySign 2.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        sSql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sSql = sSql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "'," & UnitPrice_tax
                        sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & r & ",1)"

                    ElseIf .Cell(i + AIndex, 21).Tag = 53 Then
                        sSql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sSql = sSql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "'," & UnitPrice_tax
                        sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & r & ",1,"
                        sSql = sSql & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        sSql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sSql = sSql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & selGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & arr_node(signIndex - 1) & "','" & arr_index(signIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        sSql = sSql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & UnitPrice & "',null"
                        sSql = sSql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & r & ",2)"

                    End If
                    CNN.Execute(sSql)

                End If
            Next
        End With

        Return True
    End Function

    '保存基本表的信息(材料表，机械表，人工表）
    Public Function OutBasicList() As Boolean
        ' Exports materials from FCLK.GRID1, starting at row 1, writing only rows whose 暂定材料
        ' column reads 暂定价材料. Each row gets bali_State 2 (blKind) and bali_IsBudget 0. Columns 1
        ' to 4 give code, name, spec and unit, column 8 gives the price, column 7 gives
        ' PriceHyder, and the named columns come through GRID_COL.
        Dim i, blKind, n_type As Integer
        Dim sSql As String

        With FCLK.GRID1
            blKind = 2

            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing GUID is written into the cell's text, not its tag, so later
                    ' exports reuse the same bali_BasicListID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = Guid.NewGuid.ToString.ToUpper
                    End If

                    ' GetBasictypeByCode turns the material code in column 1 into the value stored
                    ' as bali_Type.
                    n_type = GetBasictypeByCode(.Cell(i, 1).Text)

                    sSql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    sSql = sSql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    sSql = sSql & "," & n_type & "," & blKind & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(sSql)
                End If
            Next
        End With
        Return True
    End Function

    Public Function OutCostSum() As Boolean
        ' Writes the fee summary to td_CostSum. Each section tagged 1, 2 or 11 gets a cost-type-1
        ' row keyed by its column 1 tag, so OutManageNode must already have keyed sections that
        ' had none. Rows tagged 4 and 5 give type 2 and type 3 rows. Unit-project and
        ' whole-project rows follow. Every total is column 17 plus column 18 of its row.
        Dim i As Integer
        Dim Total, UnWorkTotal As Double
        Dim sSql As String

        With FXMQD.GridM

            Total = 0
            UnWorkTotal = 0

            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Total is overwritten for each row; only UnWorkTotal accumulates, and only
                    ' over section rows.
                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    UnWorkTotal += Total
                    sSql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sSql)
                End If
                If .Cell(i, 21).Tag = "4" Then

                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    sSql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ' These rows belong to no section and use the all-zero GUID, the same
                    ' management node OutMeasuresNode and OutOtherNode give their rows.
                    sSql = sSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sSql)
                End If
                If .Cell(i, 21).Tag = "5" Then

                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    sSql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sSql = sSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sSql)
                End If
            Next

            ' The unit-project row carries UnWorkTotal. For example, sections with 100+20 and 50+0
            ' give 170. The whole-project row carries row 1's total.
            sSql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sSql = sSql & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & UnWorkTotal & ")"
            CNN.Execute(sSql)

            ' Row 1's own columns 17 and 18 are used rather than a sum of the rows above, e.g. 300
            ' and 45 give 345.
            Total = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            sSql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sSql = sSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & Total & ")"
            CNN.Execute(sSql)

        End With

        Return True
    End Function
End Class

' Exports the tender project held in the FXMQD and FCLK grids into td_* tables, then packs the
' template files into the chosen output file. Button_Click unpacks the template into ZT_TempPath,
' opens the shared connection CNN, runs the exporters in a fixed order, closes the connection and
' zips ZT_TempPath to the target path. Every row is keyed by the project id ZT_PGuid. The section
' rows' GUIDs are kept in the column-1 Tag of the grid, where OutManageNode creates them and the
' later steps read them back, so the steps must run in this order. Sections are found by their
' column-21 tag, and a missing section marks the run as failed without stopping it.
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data
Imports System.Math
Imports System.DBNull
Imports System.Web.HttpUtility
Public Class ZT_EVRELINTender
    ''' <summary>
    ''' Overall result flag for one export run. It is set True at the start, and any step may set it
    ''' False. Button_Click reads it at the end to choose between the success path and the failure
    ''' path, so a failed step still lets the remaining steps and the zip run.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As System.Data.DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Doubles every single quote so grid text can be placed inside a quoted SQL literal; for
    ''' example a'b becomes a''b.
    ''' </summary>
    Private Function SqlStr(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the whole export. An empty target path only moves focus back to the text box.
    ''' Everything else goes through unpack, connect, export, disconnect and pack.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim path As String, i As Integer
        path = Tenderfrm.TextBox1.Text
        ' The project id is created once and then reused, so running the export again writes the
        ' same proj_ProjectID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If

        ' Any existing output file is removed first, so the packed result replaces it instead of
        ' mixing with it.
        If My.Computer.FileSystem.FileExists(path) Then
            My.Computer.FileSystem.DeleteFile(path)
        End If

        ' The flag is reset here so a failure from an earlier run cannot carry over.
        mysuccess = True
        Call initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template archive is unpacked into the temporary location that is packed into the
        ' output path later. If unpacking fails, the Sub returns before any database work.
        If UnzipZTFile(ZT_MbPath, ZT_TempPath) = False Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        Call connectdatebase()
        ' There is no Catch. If a step throws, Finally still closes the connection, but the
        ' exception leaves the Sub, so the packing and the result messages are skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section lookup passes a number that GetPositionBySign compares as text against the
        ' column-21 tag: 1 building works, 2 electromechanical equipment, 11 metal structures, 4
        ' temporary works and 5 other items, as the status texts show.
        i = GetPositionBySign(1)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        i = GetPositionBySign(2)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        i = GetPositionBySign(11)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        i = GetPositionBySign(4)
        If i <> -1 Then
            OutMeasuresNode(i)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        i = GetPositionBySign(5)
        If i <> -1 Then
            OutOtherNode(i)         'xmqdb和开口项都用本函数
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        ' The cost summary runs after OutManageNode, because it reads the row-1 Tag and the
        ' section-row Tags that OutManageNode filled in.
        OutCostSum()
        Call UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
        Call Closeconnectdatebase()
        End Try
        ' Packing runs even when mysuccess is already False, so a partial export still produces an
        ' output file.
        If ZipZTFile(ZT_TempPath, path) = False Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If
        Tenderfrm.ProgressBar1.Value = 100
        ' Only on success are the temporary path deleted and the form closed and disposed. On
        ' failure the form stays open for another try.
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
    ''' Writes the single td_Project row. It returns False without inserting when the compile date
    ''' is empty. Button_Click ignores the return value and relies on mysuccess instead.
    ''' </summary>
    Function OutProject() As Boolean
        Dim bzsj As String = ""
        Dim Ssdw As String = "", Manager As String = "", Writer As String = ""
        Dim xmmc As String = ""
        Dim xmbh As String = ""
        Dim lxr As String = "", dh As String = ""
        ' GetValueList6 fills the eight ByRef strings with the project's basic information. Only
        ' the compile date (bzsj) is checked afterwards.
        Call GetValueList6(bzsj, Ssdw, Manager, Writer, xmmc, xmbh, lxr, dh)      '获取工程基本信息
        If bzsj = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Exit Function
        End If
        Dim stDml As String                             'SQL语句
        stDml = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,Proj_TenderTotal,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_WriteManager,Proj_Writer,proj_WriteDate) values ("
        ' Because + binds tighter than &, the total is added before it is turned into text. For
        ' example, columns 17 and 18 of row 1 holding 1000.5 and 200 give 1200.5. proj_Type is
        ' written as the fixed value 2.
        stDml = stDml & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",2"
        stDml = stDml & ",'" & SqlStr(xmbh) & "','" & SqlStr(xmmc) & "','" & SqlStr(Ssdw) & "'"
        stDml = stDml & ",'" & SqlStr(Manager) & "','" & SqlStr(Writer) & "','" & SqlStr(bzsj) & "')"
        CNN.Execute(stDml)
        Return True
    End Function

    ''' <summary>
    ''' Stamps TenderFile with the area and an encrypted marker. The UPDATE has no WHERE clause, so
    ''' it changes every row in that table.
    ''' </summary>
    Function UpdateTenderFile() As Boolean
        Dim stDml As String                             'SQL语句
        ' The encrypted text is the project GUID joined to a fixed key with a semicolon, which
        ' ties the file to this ZT_PGuid.
        stDml = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid + ";YOUR_FILE_SIGNATURE_KEY") & "'"
        CNN.Execute(stDml)
        Return True
    End Function

    ''' <summary>
    ''' Builds the management tree: a root, one unit-project node under it, and one child per
    ''' building, electromechanical or metal-structure section row.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim BudgetNodeid As String                    '工料机中的节点ID
        Dim stDml As String                             'SQL语句
        Dim ProjectNodeid As String                    '节点ID
        Dim NodeIndex As Integer                        '节点下标

        ' Row 1 stands for the unit project. Its GUID is created here if missing and stored back
        ' in the grid, where OutBudgetNode and OutCostSum read it later.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If
        ProjectNodeid = FXMQD.GridM.Cell(1, 1).Tag

        ' The connection is reopened if it was closed, so this method can also run outside
        ' Button_Click.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then Call connectdatebase()
        stDml = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        stDml = stDml & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ' The root node uses the all-zero GUID as its id and IdxCode 001. The unit-project node
        ' below refers to it as its parent.
        stDml = stDml & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(stDml)

        stDml = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        stDml = stDml & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
        ' The unit project hangs under the all-zero root with IdxCode 001001 and takes the same
        ' total as the project.
        stDml = stDml & "('" & ZT_PGuid & "','" & ProjectNodeid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(stDml)
        NodeIndex = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Only section rows tagged 1, 2 or 11 become management children. Their GUIDs,
                ' created here, become buno_ManageNodeID in OutBudgetNode and cosu_ManageNodeID in
                ' OutCostSum.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    BudgetNodeid = .Cell(i, 1).Tag
                    stDml = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    stDml = stDml & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
                    ' NodeIndex counts only the rows actually inserted, so the sections are
                    ' numbered 1, 2, 3 in grid order. The same number goes into mano_Code and into
                    ' GetTreedxIndex under 001001. mano_SpecType receives the section's tag value.
                    stDml = stDml & "('" & ZT_PGuid & "','" & BudgetNodeid & "','" & ProjectNodeid & "','" & GetTreedxIndex("001001", NodeIndex) & "'," & NodeIndex
                    stDml = stDml & ",'" & SqlStr(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(stDml)
                    NodeIndex = NodeIndex + 1             '节点下标递增
                End If
            Next i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Linear scan from row 0 that returns the first row whose column-21 tag equals the sign, or -1
    ''' if none does. The comparison is on exact strings, so "1" never matches a row tagged "11".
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


    ''' <summary>
    ''' Writes one bill-of-quantities section into td_BudgetNode. The section row at AIndex becomes
    ''' the all-zero root, and the rows under it become a tree whose parent and index codes come
    ''' from per-level arrays indexed by the column-5 level.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer, Amount As String, j As Integer
        Dim Arrcode(0 To 20) As String, Arrsortindex(0 To 20) As String                     '记录上一级的工料机编号和Index
        Dim ArrSonnumber(0 To 20) As Integer                             '记录子项个数
        Dim stDml As String                             'SQL语句
        Dim Parentid As String, BudgetNodeid As String                    '工料机中的节点ID
        Dim NodeIndex As Integer                        '节点下标
        Dim ParentIndex As Integer                      '父节点下标
        Dim Rflag As Integer
        Dim Bflag As Integer
        Dim strCode As String
        ' Sibling counters start at 1 for each level, so the first child at any level receives
        ' number 1.
        For i = 0 To 19 : ArrSonnumber(i) = 1 : Next
        Dim ProjectNodeid As String
        With FXMQD.GridM
            ProjectNodeid = FXMQD.GridM.Cell(1, 1).Tag
            ' The section row's Tag, set by OutManageNode, is the manage-node id on every row
            ' written here. If this runs first, the Tag is still empty.
            Parentid = FXMQD.GridM.Cell(AIndex, 1).Tag
            '明细表中写单位工程文件信息
            stDml = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            stDml = stDml & "buno_Unit,buno_Amount,buno_Type,buno_Memo) values "
            stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','00000000-0000-0000-0000-000000000000','','001','"
            stDml = stDml & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "','" & SqlStr(.Cell(AIndex, 10).Text) & "','1',0"
            stDml = stDml & ",'" & SqlStr(.Cell(AIndex, 20).Text) & "')"
            CNN.Execute(stDml)

            ' The section's own level maps to the all-zero GUID and index 001. Children one level
            ' deeper therefore get the header row as their parent.
            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            Arrcode(ParentIndex) = "00000000-0000-0000-0000-000000000000"
            Arrsortindex(ParentIndex) = "001"
            ' The loop visits as many rows after AIndex as FindNode(AIndex + 1) reports children.
            ' The rows are expected in depth-first order, each one at most one level deeper than
            ' the row before it, because the parent is always read from the level minus one.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Bflag = -1                              '-1：暂定按原项处理
                NodeIndex = Int(.Cell(i + AIndex, 5).Tag)
                ' On a step back up the tree, the counters for all deeper levels reset to 1, so a
                ' new branch starts numbering again. For example, levels 2,3,3,2 give numbers
                ' 1,1,2 and then 2 for the last row.
                If ParentIndex > NodeIndex Then
                    For j = NodeIndex + 1 To 19
                        ArrSonnumber(j) = 1
                    Next j
                End If
                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                ' Rflag is the number this row takes among its siblings. The counter moves on only
                ' if the row is actually inserted.
                Rflag = ArrSonnumber(ParentIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                Arrcode(ParentIndex) = .Cell(i + AIndex, 1).Tag               '记录节点下标
                ' The slot for this level is overwritten even for rows that are later skipped.
                ' Deeper rows then take their parent id and index prefix from the most recent row
                ' at the level above.
                Arrsortindex(ParentIndex) = GetTreedxIndex(Arrsortindex(ParentIndex - 1), Rflag)

                ' A row with a code and a name but an empty quantity (column 12) is written as a
                ' sub-item heading (type 1).
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    Bflag = 1                           '1'：按子目处理
                ' A row with a quantity is written as a resource item (type 2), unless DEMC
                ' returns true for its column-23 text. Rows matching neither case are not written.
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    Bflag = 2                           '2'：按工料机处理
                End If
                If Bflag <> -1 Then
                    ArrSonnumber(ParentIndex) = Rflag + 1             '子项个数递增
                    ' A zero or non-numeric quantity is written as 1. Otherwise the cell text is
                    ' written unchanged.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Amount = "1"
                    Else
                        Amount = .Cell(i + AIndex, 12).Text
                    End If
                    ' Provisional-price items also carry the prices from columns 15 and 16 and
                    ' buno_BudgetType 1. All other rows get BudgetType 0 and no prices.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        Dim bgztype As Integer
                        bgztype = 1
                        stDml = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        stDml = stDml & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType) values "
                        stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(i + AIndex, 1).Tag & "','" & Arrcode(ParentIndex - 1) & "','" & Arrsortindex(ParentIndex) & "','" & SqlStr(.Cell(i + AIndex, 3).Text)
                        stDml = stDml & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & SqlStr(Amount) & "'," & Bflag
                        ' In VB, comparing a String with Nothing is also true for an empty string,
                        ' so a blank price cell becomes SQL null.
                        If (.Cell(i + AIndex, 15).Text = Nothing) Then
                            stDml = stDml & ",null"
                        Else
                            stDml = stDml & "," & .Cell(i + AIndex, 15).DoubleValue
                        End If
                        If (.Cell(i + AIndex, 16).Text = Nothing) Then
                            stDml = stDml & ",null"
                        Else
                            stDml = stDml & "," & .Cell(i + AIndex, 16).DoubleValue
                        End If
                        stDml = stDml & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & bgztype & ")"
                    Else
                        Dim bgztype As Integer
                        bgztype = 0
                        stDml = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        stDml = stDml & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType) values "
                        stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(i + AIndex, 1).Tag & "','" & Arrcode(ParentIndex - 1) & "','" & Arrsortindex(ParentIndex) & "','" & SqlStr(.Cell(i + AIndex, 3).Text)
                        stDml = stDml & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & SqlStr(Amount) & "'," & Bflag
                        stDml = stDml & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & bgztype & ")"
                    End If
                    CNN.Execute(stDml)
                End If
            Next i

        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes the temporary-works section into td_MeasuresNode with the same level walk and type
    ''' rules as OutBudgetNode. It writes no prices, and the manage-node id is the all-zero GUID on
    ''' every row.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer, Amount As String, j As Integer
        Dim Arrcode(0 To 20) As String, Arrsortindex(0 To 20) As String                     '记录上一级的编号和Index
        Dim ArrSonnumber(0 To 20) As Integer                             '记录子项个数
        Dim stDml As String                             'SQL语句
        Dim Parentid As String, BudgetNodeid As String                    '工料机中的节点ID
        Dim NodeIndex As Integer                        '节点下标
        Dim ParentIndex As Integer                      '父节点下标
        Dim Rflag As Integer
        Dim Bflag As Integer
        Dim strCode As String
        For i = 0 To 19 : ArrSonnumber(i) = 1 : Next
        With FXMQD.GridM
            ' Parentid holds the all-zero GUID here and is written as meno_ManageNodeID on every
            ' row, not as the tree parent.
            Parentid = "00000000-0000-0000-0000-000000000000"
            '明细表中写措施文件信息
            stDml = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            stDml = stDml & "meno_Unit,meno_Amount,meno_Type,meno_Memo) values "
            stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','00000000-0000-0000-0000-000000000000','','001','"
            stDml = stDml & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "'"
            stDml = stDml & ",'" & SqlStr(.Cell(AIndex, 10).Text) & "','1',0"
            stDml = stDml & ",'" & SqlStr(.Cell(AIndex, 20).Text) & "')"
            CNN.Execute(stDml)
            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            Arrcode(ParentIndex) = "00000000-0000-0000-0000-000000000000"
            Arrsortindex(ParentIndex) = "001"
            ' Same depth-first walk as OutBudgetNode: reset deeper counters on a step back up,
            ' take the sibling number, then build the index from the level above.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Bflag = -1                              '-1：暂定按原项处理
                NodeIndex = Int(.Cell(i + AIndex, 5).Tag)
                If ParentIndex > NodeIndex Then
                    For j = NodeIndex + 1 To 19
                        ArrSonnumber(j) = 1
                    Next j
                End If
                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                Rflag = ArrSonnumber(ParentIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                Arrcode(ParentIndex) = .Cell(i + AIndex, 1).Tag               '记录节点下标
                Arrsortindex(ParentIndex) = GetTreedxIndex(Arrsortindex(ParentIndex - 1), Rflag)

                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    Bflag = 1                           '1'：按子目处理
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    Bflag = 2                           '2'：按工料机处理
                End If
                If Bflag <> -1 Then
                    ArrSonnumber(ParentIndex) = Rflag + 1             '子项个数递增
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Amount = "1"
                    Else
                        Amount = .Cell(i + AIndex, 12).Text
                    End If
                    ' Only the type-1 and type-2 rows reach this insert. The header row was
                    ' inserted earlier with type 0 and IdxCode 001.
                    stDml = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    stDml = stDml & "meno_Unit,meno_Amount,meno_Type,meno_Memo) values "
                    stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(i + AIndex, 1).Tag & "','" & Arrcode(ParentIndex - 1) & "','" & Arrsortindex(ParentIndex) & "','" & SqlStr(.Cell(i + AIndex, 3).Text)
                    stDml = stDml & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & SqlStr(Amount) & "'," & Bflag
                    stDml = stDml & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "')"
                    CNN.Execute(stDml)
                End If
            Next i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section into td_OtherNode under a fixed root. It then adds the row
    ''' tagged 6, if present, as a second child of that root.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer, Amount As String, j As Integer
        Dim Arrcode(0 To 20) As String, Arrsortindex(0 To 20) As String                     '记录上一级的工料机编号和Index
        Dim ArrSonnumber(0 To 20) As Integer                             '记录子项个数
        Dim stDml As String                             'SQL语句
        Dim Parentid As String, BudgetNodeid As String                    '工料机中的节点ID
        Dim NodeIndex As Integer                        '节点下标
        Dim ParentIndex As Integer                      '父节点下标
        Dim Rflag As Integer
        Dim Bflag As Integer
        Dim Total As Double, Unit As String, strCode As String
        For i = 0 To 19 : ArrSonnumber(i) = 1 : Next
        With FXMQD.GridM
            Parentid = "00000000-0000-0000-0000-000000000000"
            '明细表中写开口文件信息
            stDml = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            stDml = stDml & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' The fixed root row has the all-zero GUID as its id and IdxCode 001, and type 0 and
            ' pay sign 0.
            stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            stDml = stDml & ",'根','1'"
            stDml = stDml & ",'',0,0)"
            CNN.Execute(stDml)
            ' Unlike the budget export, the section row gets its own GUID here and becomes the
            ' first child (001001) of the root.
            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

            stDml = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            stDml = stDml & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','"
            stDml = stDml & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "','" & SqlStr(.Cell(AIndex, 10).Text) & "','1'"
            stDml = stDml & ",'" & SqlStr(.Cell(AIndex, 20).Text) & "',1,2)"
            CNN.Execute(stDml)

            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            ' The section's level maps to its own GUID and index 001001, so the first-level items
            ' are numbered under 001001 rather than under 001.
            Arrcode(ParentIndex) = .Cell(AIndex, 1).Tag
            Arrsortindex(ParentIndex) = "001001"
            ' The items use the same per-level walk as in OutBudgetNode. Every inserted row gets
            ' type 1 and pay sign 2.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                NodeIndex = Int(.Cell(i + AIndex, 5).Tag)
                If ParentIndex > NodeIndex Then
                    For j = NodeIndex + 1 To 19
                        ArrSonnumber(j) = 1
                    Next j
                End If
                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                Rflag = ArrSonnumber(ParentIndex)

                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                Arrcode(ParentIndex) = .Cell(i + AIndex, 1).Tag '记录节点下标
                Arrsortindex(ParentIndex) = GetTreedxIndex(Arrsortindex(ParentIndex - 1), Rflag)

                ' Unlike the other exporters, a row needs only a code and a name and DEMC false
                ' for column 23. The quantity column decides nothing here.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    ArrSonnumber(ParentIndex) = Rflag + 1             '子项个数递增
                    ' The price source depends on the quantity. With no quantity, the amount is 1
                    ' and the price comes from column 17. Otherwise the quantity text and the
                    ' column-15 value are used.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Amount = "1"
                        Total = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        Amount = .Cell(i + AIndex, 12).Text
                        Total = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' Only provisional-price items write the chosen value into otno_Price. Other
                    ' items leave that column out.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        stDml = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        stDml = stDml & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(i + AIndex, 1).Tag & "','" & Arrcode(ParentIndex - 1) & "','" & Arrsortindex(ParentIndex) & "','" & SqlStr(.Cell(i + AIndex, 3).Text)
                        stDml = stDml & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & SqlStr(Amount) & "'," & Total
                        stDml = stDml & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "',1,2)"
                    Else
                        stDml = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        stDml = stDml & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
                        stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(i + AIndex, 1).Tag & "','" & Arrcode(ParentIndex - 1) & "','" & Arrsortindex(ParentIndex) & "','" & SqlStr(.Cell(i + AIndex, 3).Text)
                        stDml = stDml & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & SqlStr(Amount) & "'"
                        stDml = stDml & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "',1,2)"
                    End If
                    CNN.Execute(stDml)
                End If
            Next i
            ' The row tagged 6 is looked up separately and, if found, gets its own GUID.
            NodeIndex = GetPositionBySign(6)              '其中开口工程中的施工措施项开口
            If NodeIndex <> -1 Then
                If .Cell(NodeIndex, 1).Tag = "" Then .Cell(NodeIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                ParentIndex = Int(.Cell(AIndex, 5).Tag) + 1
                Rflag = ArrSonnumber(ParentIndex)
                Arrsortindex(ParentIndex) = GetTreedxIndex(Arrsortindex(ParentIndex - 1), Rflag)
                stDml = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                stDml = stDml & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign) values "
                ' This row has an empty parent id and the fixed IdxCode 001002, which places it
                ' beside the section row under the root. Column 17 is written as both the price
                ' and the total.
                stDml = stDml & "('" & ZT_PGuid & "','" & Parentid & "','" & .Cell(NodeIndex, 1).Tag & "',''"
                stDml = stDml & ",'001002','" & SqlStr(.Cell(NodeIndex, 3).Text) & "','" & SqlStr(.Cell(NodeIndex, 6).Text)
                stDml = stDml & "','" & SqlStr(.Cell(NodeIndex, 10).Text) & "','1'," & .Cell(NodeIndex, 17).DoubleValue
                stDml = stDml & "," & .Cell(NodeIndex, 17).DoubleValue
                stDml = stDml & ",'" & SqlStr(.Cell(NodeIndex, 20).Text) & "',2,1)"
                CNN.Execute(stDml)
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Copies each provisional-price material from the FCLK material grid into td_BasicList.
    ''' Columns are found by header name through GRID_COL, except for the fixed columns 1 to 4, 7
    ''' and 8.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer, j As Integer, ztype As Integer, stDml As String '材料表里有可能有主材等，端对端的没有做
        With FCLK.GRID1
            j = 2
            For i = 1 To .Rows - 1
                ' Only rows whose provisional-material column reads the provisional-price-material
                ' text are exported.
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing material GUID is written into the grid cell, so the next export
                    ' reuses the same id.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' The material type comes from GetBasictypeByCode using the material code in
                    ' column 1.
                    ztype = GetBasictypeByCode(.Cell(i, 1).Text)
                    stDml = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    stDml = stDml & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    stDml = stDml & "('" & ZT_PGuid & "','" & .Cell(i, GRID_COL("招标材料GUID")).Text & "','" & SqlStr(.Cell(i, 1).Text)
                    stDml = stDml & "','" & SqlStr(.Cell(i, 2).Text) & "'"
                    stDml = stDml & ",'" & SqlStr(.Cell(i, 3).Text) & "','" & SqlStr(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ' j is set to 2 before the loop and never changes, so bali_State is 2 on every
                    ' row. bali_IsBudget is always 0.
                    stDml = stDml & "," & ztype & "," & j & ",0," & .Cell(i, 7).DoubleValue
                    stDml = stDml & ",'" & SqlStr(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(stDml)
                End If
            Next i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the fee summary to td_CostSum: one row per section, then a unit-project total and a
    ''' whole-project total.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer, j As Integer, ztype As Integer, stDml As String
        Dim dTotal As Double, dTotal2 As Double
        dTotal = 0 : dTotal2 = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Each building, electromechanical or metal-structure section gets a type-1 row
                ' keyed by its management GUID. Its total (columns 17 plus 18) is also added to
                ' dTotal. For example, sections of 100, 50 and 30 give a unit total of 180.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then     '建筑安装工程费   (每个表的总金额要加起来)
                    dTotal2 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    dTotal = dTotal + dTotal2
                    stDml = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    stDml = stDml & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlStr(.Cell(i, 6).Text) & "'," & dTotal2 & ")"
                    CNN.Execute(stDml)
                End If
                ' The temporary-works row is cost type 2 and is keyed to the all-zero GUID, since
                ' it has no management node.
                If .Cell(i, 21).Tag = "4" Then              '施工措施项目费
                    dTotal2 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    stDml = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    stDml = stDml & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlStr(.Cell(i, 6).Text) & "'," & dTotal2 & ")"
                    CNN.Execute(stDml)
                End If
                ' The other-items row is cost type 3 and is also keyed to the all-zero GUID.
                If .Cell(i, 21).Tag = "5" Then              '其他措施项目费
                    dTotal2 = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    stDml = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    stDml = stDml & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlStr(.Cell(i, 6).Text) & "'," & dTotal2 & ")"
                    CNN.Execute(stDml)
                End If
            Next
            ' The unit-project row uses the row-1 GUID and the sum collected from the sections.
            ' Temporary works and other items are not part of this sum.
            stDml = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            stDml = stDml & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & dTotal & ")"
            CNN.Execute(stDml)
            ' The whole-project total is taken from row 1's columns 17 and 18, not from the sum
            ' above. It is keyed to the all-zero root id.
            dTotal2 = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            stDml = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            stDml = stDml & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & dTotal2 & ")"
            CNN.Execute(stDml)
        End With
        Return True
    End Function
End Class

' Exports the current estimate as a tender database. The template is copied to a temporary path
' and filled through the shared ADODB connection CNN with INSERT statements built from the
' FXMQD.GridM bill grid and the FCLK.GRID1 material grid. The result is then copied to the path
' typed into Tenderfrm. Button_Click runs the writers in a fixed order: project, version and
' management nodes first, then each bill section found by the sign in grid column 21, then
' materials and the TenderFile update. Every row carries the project key ZT_PGuid, and row keys
' are GUIDs kept in column 1 tags, which are written back to the grid when blank so later steps
' and later exports reuse them.
Imports ADODB
Public Class ZT_TZTender

    ''' <summary>
    ''' Run-wide result flag. Button_Click sets it True before exporting. A missing required
    ''' section, or an empty write date in OutProject, sets it False. Its final value picks the
    ''' success or failure message and decides whether the temporary database is deleted and the
    ''' form closed.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As System.Data.DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Runs the export end to end. The order matters: the temporary copy and the connection exist
    ''' before any writer runs. OutManageNode runs before OutBudgetNode because it fills the column
    ''' 1 GUID tags that budget rows use as their management-node key. The connection is closed
    ''' before the temporary file is copied to the target. A missing section only records failure;
    ''' the remaining sections are still written.
    ''' </summary>
    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' An empty or whitespace-only path stops the run before any file is touched, and focus
        ' goes back to the path box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            GoTo exit_
        End If

        Dim FileName As String = Tenderfrm.TextBox1.Text
        Dim rowi As Integer

        '== 判断内码 ==
        If ZT_PGuid = "" Then
            ' The project key is created once and then kept in ZT_PGuid, so repeated exports in
            ' one session write the same key into every table.
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If
        ' An existing file at the target path is removed before export starts, so it is gone even
        ' if the run later stops with an exception.
        If My.Computer.FileSystem.FileExists(FileName) Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If
        mysuccess = True

        ' initPath is called before the template copy below, which reads ZT_MbPath and
        ' ZT_TempPath.
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        '== 复制一个数据库
        FileCopy(ZT_MbPath, ZT_TempPath)
        ' The template is copied first and the connection opened second; every writer below then
        ' sends its SQL through CNN.
        connectdatebase()
        ' There is no Catch. An exception from any writer closes the connection in Finally and
        ' then leaves the method, so the copy to the target, the final progress value and the
        ' messages after End Try are not reached.
        Try

        '== 导出工程详细信息 ==
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' The writers' Boolean results are not checked here. OutProject reports an empty write
        ' date only by clearing mysuccess, and the export carries on.
        OutProject()
        OutVerInfo()
        OutManageNode()

        '== 导出永久工程节点信息 ==
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is located by the sign in its grid row's column 21 tag: signs 1, 2 and 11
        ' go to td_BudgetNode, 4 to td_MeasuresNode and 5 to td_OtherNode. GetPositionBySign
        ' returns -1 when no row carries the sign; that case shows a message and marks the run
        ' failed.
        rowi = GetPositionBySign("1")
        If rowi <> -1 Then
            OutBudgetNode(rowi)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        rowi = GetPositionBySign("2")
        If rowi <> -1 Then
            OutBudgetNode(rowi)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        rowi = GetPositionBySign("11")
        If rowi <> -1 Then
            OutBudgetNode(rowi)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        '== 导出措施节点 ==
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        rowi = GetPositionBySign("4")
        If rowi <> -1 Then
            OutMeasuresNode(rowi)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        rowi = GetPositionBySign("5")
        If rowi <> -1 Then
            OutOtherNode(rowi)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表"
        ' The tax row of td_OtherCost is written whatever the outcome of the sections above.
        OutOtherCost()

        '== 导出其他专业表 ==
        Tenderfrm.Label2.Text = "正在导出其他专业表..."
        ' Sign 6 is optional: when no row carries it, nothing is written and mysuccess is left
        ' unchanged.
        rowi = GetPositionBySign("6")
        If rowi <> -1 Then
            OutOtherSpec(rowi)
        End If
        '===========导出招标材料要求表 ============'所有的材料表
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        ' Stamps the TenderFile table of the temporary database with the area and an encrypted
        ' project key.
        UpdateTenderFile()

        Tenderfrm.ProgressBar1.Value = 90

        Finally
        Closeconnectdatebase()
        End Try

        ' The temporary database is copied to the target even when mysuccess is False, so a failed
        ' run still leaves a file at the chosen path.
        FileCopy(ZT_TempPath, FileName)
        Tenderfrm.ProgressBar1.Value = 100

        ' Only a successful run deletes the temporary copy and closes and disposes the form. After
        ' a failure, the form stays open and the temporary file is kept.
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            '=== 删除临时文件
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")

            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If

exit_:

    End Sub
    '==== 导出到招标模块 Button_titlist招标书目录
    Function OutProject() As Boolean

        Dim ProjSql As String

        Dim Proj_WriteDate As String = ""
        Dim Proj_WriteUnit As String = ""
        Dim proj_Investor As String = ""
        Dim proj_Area As String = ""
        Dim Proj_Writer As String = ""
        Dim proj_ProjectCode As String = ""
        Dim proj_ProjectName As String = ""
        Dim proj_Type As String = ""

        ' GetValueList6 supplies the eight project fields. The locals start as empty strings,
        ' which lets the empty write-date test below detect a missing date.
        GetValueList6(Proj_WriteDate, proj_Area, Proj_WriteUnit, proj_Type, proj_ProjectCode, _
        proj_ProjectName, proj_Investor, Proj_Writer)


        ' The write date is the only field checked. When it is empty, the run is marked failed and
        ' the td_Project insert is skipped, so the rows other writers add under ZT_PGuid have no
        ' project row.
        If Proj_WriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        '== 项目所在地，默认全是省内，那就有可能直接在导入的时候，把地区匹配一下 ==
        ProjSql = "INSERT INTO  td_Project " _
        & " (proj_ProjectID" _
        & ",proj_Area" _
        & ",proj_Type" _
        & ",proj_Code" _
        & ",proj_Name" _
        & ",Proj_WriteUnit" _
        & ",Proj_Writer" _
        & ",proj_WriteDate" _
        & ",proj_Investor" _
        & ") values ("

        ' The project row is keyed by ZT_PGuid, the key every other table row carries, with
        ' ZT_AreaID in the second position and a fixed 2 in the third. The text values follow in
        ' the order they are appended, each passed through QuoteSql.
        ProjSql = ProjSql & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"

        ProjSql = ProjSql & ",'" & QuoteSql(proj_ProjectName) & "','" & QuoteSql(proj_ProjectCode) & "','" & QuoteSql(Proj_Writer) & "'"
        ProjSql = ProjSql & ",'" & QuoteSql(proj_Type) & "','" & QuoteSql(Proj_WriteDate) & "','" & QuoteSql(proj_Investor) & "')"

        CNN.Execute(ProjSql)

        Return True
    End Function
    ''' <summary>
    ''' Writes the single td_VerInfo row for the project key and area, with the fixed numbers 5 and
    ''' 1 in vein_Budget and vein_Struct.
    ''' </summary>
    Function OutVerInfo() As Boolean

        Dim ProjSql As String
        ProjSql = "INSERT INTO  td_VerInfo " _
        & " (vein_ProjectID" _
        & ",vein_AreaID" _
        & ",vein_Budget" _
        & ",vein_Struct" _
        & ") values ("

        ProjSql = ProjSql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 5 & "," & 1
        ProjSql = ProjSql & ")"
        CNN.Execute(ProjSql)

        Return True
    End Function
    Function UpdateTenderFile() As Boolean

        Dim SqlStr As String
        Dim Str1 As String

        ' The UPDATE has no WHERE clause, so every TenderFile row in the temporary database gets
        ' the area and FileSourceDJ. That value is EncryptStr applied to the project key followed
        ' by a semicolon and a fixed suffix.
        SqlStr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"

        CNN.Execute(SqlStr)

        Return True

    End Function
    ''' <summary>
    ''' Builds the management-node tree. A whole-project root gets the all-zero key and index code
    ''' 001, one unit-project node under it gets row 1's GUID and code 001001, and one child is
    ''' added for each grid row signed 1, 2 or 11. The GUIDs stored into column 1 tags here are the
    ''' ones OutBudgetNode later reads as buno_ManageNodeID.
    ''' </summary>
    Function OutManageNode() As Boolean

        Dim Proj_GUID As String
        Dim SqlStr As String
        Dim UnitGUID As String
        Dim ManageNodeID As Guid
        Dim SXNNo As Integer

        ' Row 1's tag is the unit-project key. It is created here if blank and is read again by
        ' OutBudgetNode and OutCostSum.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If

        '== 总体工程节点 ==

        Proj_GUID = FXMQD.GridM.Cell(1, 1).Tag

        If CNN.State = ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If

        SqlStr = "INSERT INTO td_ManageNode (" _
        & "mano_ProjectID" _
        & ",mano_ManageNodeID" _
        & ",mano_ParentID" _
        & ",mano_IdxCode" _
        & ",mano_Code" _
        & ",mano_Name" _
        & ",mano_Type" _
        & ",mano_Count" _
        & ",mano_SpecType" _
        & ",mano_Budget" _
        & ",mano_Measures" _
        & ",mano_Other) " _
        & "values "
        ' The root has an empty parent and index code 001. It is the only node written with 1 in
        ' mano_Measures and mano_Other.
        SqlStr = SqlStr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(SqlStr)

        SqlStr = "INSERT INTO td_ManageNode (" _
        & "mano_ProjectID" _
        & ",mano_ManageNodeID" _
        & ",mano_ParentID" _
        & ",mano_IdxCode" _
        & ",mano_Code" _
        & ",mano_Name" _
        & ",mano_Type" _
        & ",mano_Count" _
        & ",mano_SpecType" _
        & ",mano_Budget" _
        & ",mano_Measures" _
        & ",mano_Other) " _
        & "values "
        ' The unit-project node points at the all-zero root, has type 1 and count 1, and its
        ' 001001 code is the prefix for the section codes below.
        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & Proj_GUID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(SqlStr)

        ' SXNNo numbers the section nodes in grid order from 1. It serves both as the ordinal
        ' passed to GetTreedxIndex under 001001 and as the unquoted mano_Code. For example, rows
        ' signed 1, 11 and 2 in that order get codes 1, 2 and 3.
        SXNNo = 1

        With FXMQD.GridM

            ' Scanning starts at row 2, so row 1, already written as the unit node, is never taken
            ' as a section.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    UnitGUID = .Cell(i, 1).Tag
                    SqlStr = "INSERT INTO td_ManageNode (" _
                    & "mano_ProjectID" _
                    & ",mano_ManageNodeID" _
                    & ",mano_ParentID" _
                    & ",mano_IdxCode" _
                    & ",mano_Code" _
                    & ",mano_Name" _
                    & ",mano_Type" _
                    & ",mano_Count" _
                    & ",mano_SpecType" _
                    & ",mano_Budget" _
                    & ",mano_Measures" _
                    & ",mano_Other) " _
                    & "values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & UnitGUID & "','" & Proj_GUID & "','" & GetTreedxIndex("001001", SXNNo) & "'," & SXNNo
                    ' mano_SpecType receives the sign itself, unquoted, and these nodes have type
                    ' 2 and mano_Budget 1.
                    SqlStr = SqlStr & ",'" & QuoteSql(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(SqlStr)
                    SXNNo = SXNNo + 1
                End If
            Next
        End With

        Return True

    End Function
    ''' <summary>
    ''' Linear scan from row 0 that returns the first row whose column 21 tag equals the given sign
    ''' string. When two rows carry the same sign, only the first is ever found, so only that
    ''' section is exported.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        '==== 按符号，获得位置索引 ===2015207可以更新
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
    ''' Writes the section at grid row AIndex and the rows below it into td_BudgetNode. The section
    ''' row itself becomes the root, with the all-zero key and code 001. Each following row's parent
    ''' key and index code come from a level walk over column 5 tags.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean

        Dim i As Integer, j As Integer
        Dim n As Double
        Dim PonitBill As Integer
        Dim buno_ParentID As String
        Dim buno_IdxCode As String

        ' The arrays are indexed by grid level, the integer in column 5's tag. id holds the key of
        ' the last row seen at each level, sxno that row's index code, and sorderno the next
        ' ordinal to hand out. Child levels must be 1 to 20, since a row reads its parent from
        ' level minus 1.
        Dim id(0 To 20) As String
        Dim sxno(0 To 20) As String
        Dim sorderno(0 To 20) As Integer

        ' Every level starts counting at ordinal 1. Only levels 0 to 19 are reset.
        For i = 0 To 19
            sorderno(i) = 1
        Next

        Dim SqlStr As String
        Dim ahno_Total As Integer
        Dim rowk As Integer
        Dim NowGridLevel As Integer
        Dim UnitGUID As String


        UnitGUID = FXMQD.GridM.Cell(1, 1).Tag
        ' The section row's GUID becomes buno_ManageNodeID for every row of the section. It
        ' matches the td_ManageNode key OutManageNode wrote for this row, and stays blank if that
        ' method has not run.
        buno_ParentID = FXMQD.GridM.Cell(AIndex, 1).Tag

        With FXMQD.GridM

            ' A trimmed 1 in column 48 makes buno_PonitBill 1; any other text gives 0. The same
            ' test is repeated for each child row.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                PonitBill = 1
            Else
                PonitBill = 0
            End If

            SqlStr = "INSERT INTO td_BudgetNode (" _
            & "buno_ProjectID" _
            & ",buno_ManageNodeID" _
            & ",buno_BudgetNodeID" _
            & ",buno_ParentID" _
            & ",buno_IdxCode" _
            & ",buno_Idx" _
            & ",buno_Name" _
            & ",buno_Unit" _
            & ",buno_Amount" _
            & ",buno_Type" _
            & ",buno_Memo" _
            & ",buno_JobContent" _
            & ",buno_JobIdentity" _
            & ",buno_Code" _
            & ",buno_PonitBill) " _
            & "values "

            ' The root row has the all-zero key, an empty parent, code 001, amount '1' and type 0.
            ' Its code, name, unit, memo, job content, identity and column 5 text come from the
            ' section row.
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & buno_ParentID & "','00000000-0000-0000-0000-000000000000','','001'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 3).Text) & "','" & QuoteSql(.Cell(AIndex, 6).Text) & "','" & QuoteSql(.Cell(AIndex, 10).Text) & "','" & "1" & "',0"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 20).Text) & "','" & QuoteSql(.Cell(AIndex, 19).Text) & "','" & QuoteSql(.Cell(AIndex, 7).Text) & "','" & QuoteSql(.Cell(AIndex, 5).Text) & "'," & PonitBill & ")"
            CNN.Execute(SqlStr)

            ' Seeds the walk with the section row's level, so its direct children take the
            ' all-zero key as parent and 001 as code prefix.
            i = Int(.Cell(AIndex, 5).Tag)
            id(i) = "00000000-0000-0000-0000-000000000000"
            sxno(i) = "001"

            ' The node's ChildrenCount is used as the number of consecutive grid rows after AIndex
            ' that belong to this section.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                ahno_Total = -1

                rowk = Int(.Cell(j + AIndex, 5).Tag)
                ' When the level rises back toward the root, ordinals of all deeper levels restart
                ' at 1. Example: rows at levels 2, 3, 3, 2 under a level 1 section give the level
                ' 3 rows ordinals 1 and 2 under the first level 2 row. The second level 2 row then
                ' takes ordinal 2 and resets level 3.
                If i > rowk Then
                    For k = rowk + 1 To 19
                        sorderno(k) = 1
                    Next
                End If

                If Trim(.Cell(j + AIndex, 48).Text) = "1" Then
                    PonitBill = 1
                Else
                    PonitBill = 0
                End If

                ' id and sxno are updated for every row, even one skipped below. A skipped row's
                ' key therefore still becomes the parent key of the rows beneath it, although no
                ' record is written for it.
                i = Int(.Cell(j + AIndex, 5).Tag)
                NowGridLevel = sorderno(i)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                id(i) = .Cell(j + AIndex, 1).Tag
                ' The index code is derived from the code of the last row one level up and this
                ' level's current ordinal.
                sxno(i) = GetTreedxIndex(sxno(i - 1), NowGridLevel)

                ' Rows without both code (column 3) and name (column 6) are skipped. With quantity
                ' text in column 12 empty, the type is 1. With quantity present, the type is 2
                ' only when DEMC on column 23 returns False. Otherwise ahno_Total stays -1 and
                ' nothing is inserted.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    ahno_Total = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And DEMC(.Cell(j + AIndex, 23).Text) = False Then
                    ahno_Total = 2
                End If

                If ahno_Total <> -1 Then
                    ' The ordinal advances only for inserted rows. If a skipped row sits between
                    ' two inserted siblings, both the skipped row and the next sibling compute
                    ' their code with the same ordinal.
                    sorderno(i) = NowGridLevel + 1
                    ' A zero quantity is written as amount 1; otherwise the column 12 value is
                    ' used.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        n = 1
                    Else
                        n = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    ' A provisional-price row additionally writes buno_BidPriceHyder and
                    ' buno_EquPriceHyder from columns 15 and 16 and gets 1 in buno_BudgetType; all
                    ' other rows get 0 there.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then   ' = 23
                        ' --1为是暂定价,0为不是暂定价
                        Dim IsHypothesizeGC As Integer = 1

                        SqlStr = "INSERT INTO td_BudgetNode (" _
                        & "buno_ProjectID" _
                        & ",buno_ManageNodeID" _
                        & ",buno_BudgetNodeID" _
                        & ",buno_ParentID" _
                        & ",buno_IdxCode" _
                        & ",buno_Idx" _
                        & ",buno_Name" _
                        & ",buno_Unit" _
                        & ",buno_Amount" _
                        & ",buno_Type" _
                        & ",buno_BidPriceHyder" _
                        & ",buno_EquPriceHyder" _
                        & ",buno_Memo" _
                        & ",buno_BudgetType" _
                        & ",buno_JobContent" _
                        & ",buno_JobIdentity" _
                        & ",buno_Code" _
                        & ",buno_PonitBill) " _
                        & "values "
                        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & buno_ParentID & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "'," & ahno_Total
                        ' VB string equality treats Nothing and "" alike, so an empty cell also
                        ' yields SQL null instead of a number.
                        If .Cell(j + AIndex, 15).Text = Nothing Then
                            SqlStr = SqlStr & ",null"
                        Else
                            SqlStr = SqlStr & "," & .Cell(j + AIndex, 15).DoubleValue
                        End If
                        If .Cell(j + AIndex, 16).Text = Nothing Then
                            SqlStr = SqlStr & ",null"
                        Else
                            SqlStr = SqlStr & "," & .Cell(j + AIndex, 16).DoubleValue
                        End If
                        SqlStr = SqlStr & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "'," & IsHypothesizeGC & ",'" & QuoteSql(.Cell(j + AIndex, 19).Text) & "','" & QuoteSql(.Cell(j + AIndex, 7).Text)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 5).Text) & "'," & PonitBill & ")"
                    Else
                        Dim IsHypothesizeGC As Integer = 0
                        SqlStr = "INSERT INTO td_BudgetNode (" _
                        & "buno_ProjectID" _
                        & ",buno_ManageNodeID" _
                        & ",buno_BudgetNodeID" _
                        & ",buno_ParentID" _
                        & ",buno_IdxCode" _
                        & ",buno_Idx" _
                        & ",buno_Name" _
                        & ",buno_Unit" _
                        & ",buno_Amount" _
                        & ",buno_Type" _
                        & ",buno_Memo" _
                        & ",buno_BudgetType" _
                        & ",buno_JobContent" _
                        & ",buno_JobIdentity" _
                        & ",buno_Code" _
                        & ",buno_PonitBill) " _
                        & "values "
                        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & buno_ParentID & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "'," & ahno_Total
                        SqlStr = SqlStr & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "'," & IsHypothesizeGC & ",'" & QuoteSql(.Cell(j + AIndex, 19).Text) & "','" & QuoteSql(.Cell(j + AIndex, 7).Text)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 5).Text) & "'," & PonitBill & ")"
                    End If
                    CNN.Execute(SqlStr)
                End If

            Next

        End With
        Return True

    End Function
    ''' <summary>
    ''' Writes the section at AIndex into td_MeasuresNode using the same level walk and row test as
    ''' OutBudgetNode. Every row here uses the all-zero key as meno_ManageNodeID, and no point-bill
    ''' or provisional-price columns are written.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean

        Dim i As Integer, j As Integer
        Dim n As Double
        Dim ahno_Total As Integer
        Dim meno_ParentID As String
        Dim meno_IdxCode As String

        Dim id(0 To 20) As String
        Dim sxno(0 To 20) As String
        Dim sorderno(0 To 20) As Integer

        For i = 0 To 19
            sorderno(i) = 1
        Next

        Dim SqlStr As String
        Dim rowk As Integer
        Dim NowGridLevel As Integer

        Dim meno_ManageNodeID As String
        Dim PonitBill As Integer

        With FXMQD.GridM

            meno_ManageNodeID = "00000000-0000-0000-0000-000000000000"
            SqlStr = "INSERT INTO td_MeasuresNode (" _
            & "meno_ProjectID" _
            & ",meno_ManageNodeID" _
            & ",meno_MeasuresNodeID" _
            & ",meno_ParentID" _
            & ",meno_IdxCode" _
            & ",meno_Idx" _
            & ",meno_Name" _
            & ",meno_Unit" _
            & ",meno_Amount" _
            & ",meno_Type" _
            & ",meno_Memo" _
            & ",meno_JobContent" _
            & ",meno_JobIdentity" _
            & ",meno_Code) " _
            & "values "
            ' The root row has the all-zero node key, an empty parent and code 001, with the
            ' section row's texts, amount '1' and type 0.
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & meno_ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 3).Text) & "','" & QuoteSql(.Cell(AIndex, 6).Text) & "'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 10).Text) & "','" & "1" & "',0"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 20).Text) & "','" & QuoteSql(.Cell(AIndex, 19).Text) & "','" & QuoteSql(.Cell(AIndex, 7).Text) & "','" & QuoteSql(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(SqlStr)

            i = Int(.Cell(AIndex, 5).Tag)

            id(i) = "00000000-0000-0000-0000-000000000000"
            sxno(i) = "001"

            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                ahno_Total = -1

                rowk = Int(.Cell(j + AIndex, 5).Tag)
                ' Same rule as in OutBudgetNode: moving up a level restarts the ordinals of every
                ' deeper level at 1.
                If i > rowk Then
                    For k = rowk + 1 To 19
                        sorderno(k) = 1
                    Next
                End If

                i = Int(.Cell(j + AIndex, 5).Tag)
                NowGridLevel = sorderno(i)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                id(i) = .Cell(j + AIndex, 1).Tag
                sxno(i) = GetTreedxIndex(sxno(i - 1), NowGridLevel)

                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    ahno_Total = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And DEMC(.Cell(j + AIndex, 23).Text) = False Then
                    ahno_Total = 2
                End If

                ' Only typed rows are inserted and advance the ordinal. Amount falls back to 1
                ' when the quantity is zero.
                If ahno_Total <> -1 Then
                    sorderno(i) = NowGridLevel + 1
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        n = 1
                    Else
                        n = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    SqlStr = "INSERT INTO td_MeasuresNode (" _
                    & "meno_ProjectID" _
                    & ",meno_ManageNodeID" _
                    & ",meno_MeasuresNodeID" _
                    & ",meno_ParentID" _
                    & ",meno_IdxCode" _
                    & ",meno_Idx" _
                    & ",meno_Name" _
                    & ",meno_Unit" _
                    & ",meno_Amount" _
                    & ",meno_Type" _
                    & ",meno_Memo" _
                    & ",meno_JobContent" _
                    & ",meno_JobIdentity" _
                    & ",meno_Code) " _
                    & "values "

                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & meno_ManageNodeID & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i) _
                    & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text) & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" _
                    & n & "'," & ahno_Total & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "','" & QuoteSql(.Cell(j + AIndex, 19).Text) & "','" & QuoteSql(.Cell(j + AIndex, 7).Text) & "','" & QuoteSql(.Cell(j + AIndex, 5).Text) & "')"
                    CNN.Execute(SqlStr)
                End If

            Next
        End With


        Return True

    End Function
    ''' <summary>
    ''' Writes the section at AIndex into td_OtherNode under a fixed root row. The section row
    ''' becomes a second node with code 001001, and its descendants are placed below it by the
    ''' shared level walk. Each descendant's price and its values for otno_Type and otno_PaySign
    ''' depend on its quantity, its column 23 text and its column 21 sign.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        Dim i As Integer, j As Integer
        Dim n As Double
        Dim ahno_Total As Double
        Dim PaySign As Integer
        Dim id(0 To 20) As String
        Dim sxno(0 To 20) As String
        Dim sorderno(0 To 20) As Integer

        For i = 0 To 19
            sorderno(i) = 1
        Next

        Dim SqlStr As String
        Dim rowk As Integer
        Dim NowGridLevel As Integer
        Dim OtherNodeID As String

        With FXMQD.GridM

            OtherNodeID = "00000000-0000-0000-0000-000000000000"
            SqlStr = "INSERT INTO td_OtherNode (" _
            & "otno_ProjectID" _
            & ",otno_ManageNodeID" _
            & ",otno_OtherNodeID" _
            & ",otno_ParentID" _
            & ",otno_IdxCode" _
            & ",otno_Idx" _
            & ",otno_Name" _
            & ",otno_Unit" _
            & ",otno_Amount" _
            & ",otno_Memo" _
            & ",otno_Type" _
            & ",otno_PaySign) " _
            & "values "
            ' Fixed root row with the all-zero key, empty parent, code 001 and constant texts,
            ' amount 1, empty memo, and type and pay sign 0.
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & OtherNodeID & "','00000000-0000-0000-0000-000000000000','','001'"
            SqlStr = SqlStr & ",'根','qt'"
            SqlStr = SqlStr & ",'根','1'"
            SqlStr = SqlStr & ",'',0,0)"
            CNN.Execute(SqlStr)

            ' The section row gets a GUID if blank, so it can serve as the parent key of its
            ' children.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If

            SqlStr = "INSERT INTO td_OtherNode (" _
            & "otno_ProjectID" _
            & ",otno_ManageNodeID" _
            & ",otno_OtherNodeID" _
            & ",otno_ParentID" _
            & ",otno_IdxCode" _
            & ",otno_Idx" _
            & ",otno_Name" _
            & ",otno_Unit" _
            & ",otno_Amount" _
            & ",otno_Memo" _
            & ",otno_Type" _
            & ",otno_PaySign) " _
            & "values "
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & OtherNodeID
            ' The section node has an empty parent, code 001001, amount '1', type 5 and pay sign
            ' 2.
            SqlStr = SqlStr & "','" & .Cell(AIndex, 1).Tag & "','','001001','" & QuoteSql(.Cell(AIndex, 3).Text) & "','" & QuoteSql(.Cell(AIndex, 6).Text)
            SqlStr = SqlStr & "','" & QuoteSql(.Cell(AIndex, 10).Text) & "','" & "1" & "'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(SqlStr)

            i = Int(.Cell(AIndex, 5).Tag)
            ' Unlike the other writers, the walk is seeded with the section row's own key and code
            ' 001001, so its direct children sit under the section node, not under the root.
            id(i) = .Cell(AIndex, 1).Tag
            sxno(i) = "001001"
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                rowk = Int(.Cell(j + AIndex, 5).Tag)
                If i > rowk Then
                    For k = rowk + 1 To 19
                        sorderno(k) = 1
                    Next
                End If
                i = Int(.Cell(j + AIndex, 5).Tag)
                NowGridLevel = sorderno(i)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                id(i) = .Cell(j + AIndex, 1).Tag
                sxno(i) = GetTreedxIndex(sxno(i - 1), NowGridLevel)

                ' Rows need code, name and a False result from DEMC on column 23; the quantity
                ' cell plays no part in this test.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And DEMC(.Cell(j + AIndex, 23).Text) = False Then

                    sorderno(i) = NowGridLevel + 1
                    ' With zero quantity, the amount is 1 and the price comes from column 17;
                    ' otherwise the amount is the quantity and the price comes from column 15.
                    ' Example: quantity 0 and column 17 = 5000 give amount 1, price 5000; quantity
                    ' 3 and column 15 = 200 give amount 3, price 200.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        n = 1
                        ahno_Total = .Cell(j + AIndex, 17).DoubleValue
                    Else
                        n = .Cell(j + AIndex, 12).DoubleValue
                        ahno_Total = .Cell(j + AIndex, 15).DoubleValue
                    End If
                    ' The row's sign tag is converted to Integer and written into otno_Type; a
                    ' non-numeric tag would throw here.
                    PaySign = .Cell(j + AIndex, 21).Tag
                    ' Provisional-price rows write the price and store 1 in otno_PaySign.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then   ' = 23
                        SqlStr = "INSERT INTO td_OtherNode (" _
                        & "otno_ProjectID" _
                        & ",otno_ManageNodeID" _
                        & ",otno_OtherNodeID" _
                        & ",otno_ParentID" _
                        & ",otno_IdxCode" _
                        & ",otno_Idx" _
                        & ",otno_Name" _
                        & ",otno_Unit" _
                        & ",otno_Amount" _
                        & ",otno_Price" _
                        & ",otno_Memo" _
                        & ",otno_Type" _
                        & ",otno_PaySign) " _
                        & "values "
                        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & OtherNodeID
                        SqlStr = SqlStr & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text)
                        SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "'," & ahno_Total
                        SqlStr = SqlStr & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "'," & PaySign & ",1)"
                    Else    '---------------暂列金额
                        ' Rows signed 53 also get otno_Total from column 17 and pay sign 1.
                        If .Cell(j + AIndex, 21).Tag = 53 Then
                            SqlStr = "INSERT INTO td_OtherNode (" _
                            & "otno_ProjectID" _
                            & ",otno_ManageNodeID" _
                            & ",otno_OtherNodeID" _
                            & ",otno_ParentID" _
                            & ",otno_IdxCode" _
                            & ",otno_Idx" _
                            & ",otno_Name" _
                            & ",otno_Unit" _
                            & ",otno_Amount" _
                            & ",otno_Price" _
                            & ",otno_Memo" _
                            & ",otno_Type" _
                            & ",otno_PaySign" _
                            & ",otno_Total) " _
                            & "values "
                            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & OtherNodeID
                            SqlStr = SqlStr & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i)
                            SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text)
                            SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "'," & ahno_Total
                            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "'," & PaySign & ",1," & .Cell(j + AIndex, 17).DoubleValue & ")"
                        Else
                            ' All remaining rows get a null price and pay sign 2.
                            SqlStr = "INSERT INTO td_OtherNode (" _
                            & "otno_ProjectID" _
                            & ",otno_ManageNodeID" _
                            & ",otno_OtherNodeID" _
                            & ",otno_ParentID" _
                            & ",otno_IdxCode" _
                            & ",otno_Idx" _
                            & ",otno_Name" _
                            & ",otno_Unit" _
                            & ",otno_Amount" _
                            & ",otno_Price" _
                            & ",otno_Memo" _
                            & ",otno_Type" _
                            & ",otno_PaySign) " _
                            & "values "
                            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & OtherNodeID
                            SqlStr = SqlStr & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i)
                            SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text)
                            SqlStr = SqlStr & "','" & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "',null"
                            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "'," & PaySign & ",2)"
                        End If
                    End If
                    CNN.Execute(SqlStr)
                End If
            Next
        End With


        Return True
    End Function
    ''' <summary>
    ''' Exports only the materials in FCLK.GRID1 marked as provisional-price materials into
    ''' td_BasicList, one row each, scanning from row 1.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim basicType As Integer  '主材为1,辅材为2
        Dim SqlStr As String
        Dim rowk As Integer
        Dim IsBudget As Integer

        basicType = 2

        With FCLK.GRID1

            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        ' A missing material GUID is created and stored in the grid's Text, so the
                        ' same key is reused on the next export.
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' Values go in column order: the GetBasictypeByCode result for the code in
                    ' column 1 fills bali_Type, the fixed basicType 2 fills bali_State, 0 fills
                    ' bali_IsBudget, and column 7 fills bali_PriceHyder.
                    IsBudget = GetBasictypeByCode(.Cell(i, 1).Text)
                    SqlStr = "INSERT INTO td_BasicList (" _
                    & "bali_ProjectID" _
                    & ",bali_BasicListID" _
                    & ",bali_Code" _
                    & ",bali_Name" _
                    & ",bali_Spec" _
                    & ",bali_Unit" _
                    & ",bali_Amount" _
                    & ",bali_Price" _
                    & ",bali_Type" _
                    & ",bali_State" _
                    & ",bali_IsBudget" _
                    & ",bali_PriceHyder" _
                    & ",bali_Memo) " _
                    & "values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & QuoteSql(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & QuoteSql(.Cell(i, 1).Text) & "','" & QuoteSql(.Cell(i, 2).Text) & "'"
                    SqlStr = SqlStr & ",'" & QuoteSql(.Cell(i, 3).Text) & "','" & QuoteSql(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    SqlStr = SqlStr & "," & IsBudget & "," & basicType & "," & 0 & "," & .Cell(i, 7).DoubleValue
                    SqlStr = SqlStr & ",'" & QuoteSql(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(SqlStr)
                End If
            Next

        End With

        Return True
    End Function
    ''' <summary>
    ''' Builds td_CostSum from the bill grid. Sections signed 1, 2 or 11 write cost type 1 under
    ''' their own GUID and are summed into Budgetfee. Sign 4 writes type 2 and sign 5 type 3, both
    ''' under the all-zero key. Each amount is column 17 plus column 18.
    ''' </summary>
    Function OutCostSum() As Boolean
        '====导出费用汇总表=====招标不导出费用汇总表
        Dim i As Integer
        Dim Amountc As Double
        Dim SqlStr As String

        Dim Budgetfee As Double = 0
        Amountc = 0
        With FXMQD.GridM

            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Example: a section with 100 in column 17 and 20 in column 18 adds 120. A
                    ' second section with 50 and 0 brings Budgetfee to 170.
                    Amountc = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Budgetfee = Budgetfee + Amountc

                    SqlStr = "INSERT INTO td_CostSum (" _
                    & "cosu_ProjectID" _
                    & ",cosu_ManageNodeID" _
                    & ",cosu_CostType" _
                    & ",cosu_Name" _
                    & ",cosu_Total) " _
                    & "values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & QuoteSql(.Cell(i, 6).Text) & "',"
                    SqlStr = SqlStr & "" & Amountc & ")"
                    CNN.Execute(SqlStr)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    Amountc = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SqlStr = "INSERT INTO td_CostSum (" _
                    & "cosu_ProjectID" _
                    & ",cosu_ManageNodeID" _
                    & ",cosu_CostType" _
                    & ",cosu_Name" _
                    & ",cosu_Total) " _
                    & "values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & QuoteSql(.Cell(i, 6).Text) & "',"
                    SqlStr = SqlStr & "" & Amountc & ")"
                    CNN.Execute(SqlStr)

                End If
                If .Cell(i, 21).Tag = "5" Then
                    Amountc = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SqlStr = "INSERT INTO td_CostSum (" _
                    & "cosu_ProjectID" _
                    & ",cosu_ManageNodeID" _
                    & ",cosu_CostType" _
                    & ",cosu_Name" _
                    & ",cosu_Total) " _
                    & "values "
                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & QuoteSql(.Cell(i, 6).Text) & "',"
                    SqlStr = SqlStr & "" & Amountc & ")"
                    CNN.Execute(SqlStr)
                End If

            Next

        End With
        SqlStr = "INSERT INTO td_CostSum (" _
            & "cosu_ProjectID" _
            & ",cosu_ManageNodeID" _
            & ",cosu_CostType" _
            & ",cosu_Name" _
            & ",cosu_Total) " _
            & "values "
        ' The unit-project row uses row 1's GUID and the summed Budgetfee, so it covers only the
        ' sections signed 1, 2 and 11.
        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & FXMQD.GridM.Cell(1, 1).Tag & "',1,'单位工程',"
        SqlStr = SqlStr & "" & Budgetfee & ")"
        CNN.Execute(SqlStr)

        Amountc = FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue
        SqlStr = "INSERT INTO td_CostSum (" _
            & "cosu_ProjectID" _
            & ",cosu_ManageNodeID" _
            & ",cosu_CostType" _
            & ",cosu_Name" _
            & ",cosu_Total) " _
            & "values "
        ' The whole-project row uses the all-zero key and is also written with Budgetfee.
        SqlStr = SqlStr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'整体工程',"
        SqlStr = SqlStr & "" & Budgetfee & ")"
        CNN.Execute(SqlStr)
        Return True
    End Function
    ''' <summary>
    ''' Writes the section at AIndex into td_AWHLNode with the same level walk and row test as
    ''' OutBudgetNode. Every row uses the all-zero key as ahno_ManageNodeID and stores the column 5
    ''' text as ahno_Code.
    ''' </summary>
    Function OutOtherSpec(ByVal AIndex As Integer) As Boolean
        '导出子目表
        Dim i As Integer, j As Integer
        Dim n As Double
        Dim ahno_Total As Integer

        Dim id(0 To 20) As String
        Dim sxno(0 To 20) As String
        Dim sorderno(0 To 20) As Integer

        For i = 0 To 19
            sorderno(i) = 1
        Next

        Dim SqlStr As String
        Dim rowk As Integer
        Dim NowGridLevel As Integer
        Dim AWHLNodeID As String

        With FXMQD.GridM

            AWHLNodeID = "00000000-0000-0000-0000-000000000000"
            SqlStr = "INSERT INTO td_AWHLNode (" _
            & "ahno_ProjectID" _
            & ",ahno_ManageNodeID" _
            & ",ahno_AWHLNodeID" _
            & ",ahno_ParentID" _
            & ",ahno_IdxCode" _
            & ",ahno_Idx" _
            & ",ahno_Code" _
            & ",ahno_Name" _
            & ",ahno_Unit" _
            & ",ahno_Amount" _
            & ",ahno_Type" _
            & ",ahno_Memo) " _
            & "values "
            ' The root row has the all-zero key, an empty parent and code 001, with the section
            ' row's texts, amount '1' and type 0.
            SqlStr = SqlStr & "('" & ZT_PGuid & "','" & AWHLNodeID & "','00000000-0000-0000-0000-000000000000','','001'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 3).Text) & "','" & QuoteSql(.Cell(AIndex, 5).Text) & "','" & QuoteSql(.Cell(AIndex, 6).Text) & "'"
            SqlStr = SqlStr & ",'" & QuoteSql(.Cell(AIndex, 10).Text) & "','" & "1" & "'"
            SqlStr = SqlStr & ",0,'" & QuoteSql(.Cell(AIndex, 20).Text) & "')"
            CNN.Execute(SqlStr)

            i = Int(.Cell(AIndex, 5).Tag)
            id(i) = "00000000-0000-0000-0000-000000000000"
            sxno(i) = "001"
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ahno_Total = -1
                rowk = Int(.Cell(j + AIndex, 5).Tag)
                If i > rowk Then
                    For k = rowk + 1 To 19
                        sorderno(k) = 1
                    Next
                End If
                i = Int(.Cell(j + AIndex, 5).Tag)
                NowGridLevel = sorderno(i)
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                id(i) = .Cell(j + AIndex, 1).Tag
                sxno(i) = GetTreedxIndex(sxno(i - 1), NowGridLevel)

                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    ahno_Total = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And DEMC(.Cell(j + AIndex, 23).Text) = False Then
                    ahno_Total = 2
                End If

                If ahno_Total <> -1 Then
                    sorderno(i) = NowGridLevel + 1
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        n = 1
                    Else
                        n = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    SqlStr = "INSERT INTO td_AWHLNode (" _
                        & "ahno_ProjectID" _
                        & ",ahno_ManageNodeID" _
                        & ",ahno_AWHLNodeID" _
                        & ",ahno_ParentID" _
                        & ",ahno_IdxCode" _
                        & ",ahno_Idx" _
                        & ",ahno_Code" _
                        & ",ahno_Name" _
                        & ",ahno_Unit" _
                        & ",ahno_Amount" _
                        & ",ahno_Price" _
                        & ",ahno_Total" _
                        & ",ahno_BidPriceHyder" _
                        & ",ahno_Type" _
                        & ",ahno_Memo) " _
                        & "values "

                    SqlStr = SqlStr & "('" & ZT_PGuid & "','" & AWHLNodeID & "','" & .Cell(j + AIndex, 1).Tag & "','" & id(i - 1) & "','" & sxno(i) _
                    & "','" & QuoteSql(.Cell(j + AIndex, 3).Text) & "','" & QuoteSql(.Cell(j + AIndex, 5).Text) & "','" & QuoteSql(.Cell(j + AIndex, 6).Text) & "','" _
                    & QuoteSql(.Cell(j + AIndex, 10).Text) & "','" & n & "'"

                    ' Provisional-price rows fill ahno_Price and ahno_BidPriceHyder from column 15
                    ' and ahno_Total from column 17, all as quoted numbers. Other rows leave all
                    ' three null.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then   ' = 23
                        SqlStr = SqlStr & ",'" & .Cell(j + AIndex, 15).DoubleValue & "','" & .Cell(j + AIndex, 17).DoubleValue & "','" & .Cell(j + AIndex, 15).DoubleValue & "'"
                    Else
                        SqlStr = SqlStr & ",null,null,null"
                    End If
                    SqlStr = SqlStr & "," & ahno_Total & ",'" & QuoteSql(.Cell(j + AIndex, 20).Text) & "')"
                    CNN.Execute(SqlStr)
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes one fixed tax row into td_OtherCost, keyed by the all-zero GUID for both management
    ''' node and cost id.
    ''' </summary>
    Function OutOtherCost() As Boolean
        Dim ProjSql As String
        'Proj_WriteDate此处所生成的招标文件的日期
        Dim Proj_WriteDate As String = ""
        Dim proj_Area As String = ""
        Dim Proj_WriteUnit As String = ""  '编制单位(工程造价咨询单位名称)
        Dim proj_Type As String = ""
        Dim Proj_old_unit_name As String = "0"
        Dim Proj_unit_GUID As String = "00000000-0000-0000-0000-000000000000"
        ' Of the values GetValueListEx supplies, only Proj_old_unit_name is used. It starts as "0"
        ' and its value after the call becomes otco_Formula.
        GetValueListEx(Proj_WriteDate, proj_Area, Proj_WriteUnit, proj_Type, Proj_old_unit_name)


        ProjSql = "INSERT INTO  td_OtherCost " _
        & "(otco_ProjectID" _
        & ",otco_ManageNodeID" _
        & ",otco_OtherCostID" _
        & ",otco_IdxCode" _
        & ",otco_Idx" _
        & ",otco_Name" _
        & ",otco_CostType" _
        & ",otco_Formula) " _
        & "values ("
        ProjSql = ProjSql & "'" & ZT_PGuid & "','" & Proj_unit_GUID & "','" & Proj_unit_GUID & "'"
        ' The index code is written with a leading space, followed by index 1 and the tax name;
        ' the cost type is the string '5'.
        ProjSql = ProjSql & ",' 005', 1,'税金'"
        ProjSql = ProjSql & ",'5','" & QuoteSql(Proj_old_unit_name) & "')"
        CNN.Execute(ProjSql)

        Return True
    End Function
    ''' <summary>
    ''' Makes a text value fit inside a single-quoted SQL literal by doubling each single quote, for
    ''' example a'b becomes a''b. Nothing becomes an empty string, so the statement still gets ''.
    ''' </summary>
    Private Function QuoteSql(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

End Class

' Refreshes the open bill-of-quantities grid FXMQD.GridM from a chosen tender file while keeping
' the user's priced work. Button_Click drives one fixed sequence. Savefile copies the current
' project XML to the new save path, GridM is snapshotted into a scratch grid, the tender is copied
' to ZT_TempPath and a connection opened, and the tender's project ID, region and version rows are
' checked. GridM is then cut to two rows and rebuilt by ImportManageNode, ImportBudgetNode,
' ImportMeasuresNode and ImportOtherNode, while other routines refill the material grid and
' FrmMAIN fields; UpdateZjInfo then uses SearchRowbyGuid and InsertNewGridM to merge the snapshot
' back. Queries share the connection CNN and, where a routine does not open its own Recordset, the
' recordset RST; missing sections clear mysuccess rather than stopping the run.
Imports System.Xml
Imports ADODB
Imports FlexCell
Public Class ZT_WZWCUpdateTender
    ''' <summary>
    ''' Set to False once the backup or any section fails. It decides whether the update is committed in
    ''' the form.
    ''' </summary>
    Dim mysuccess As Boolean

    ''' <summary>
    ''' Load-then-Save rewrites the current project XML into the new file, so the source must parse
    ''' as XML. Stpath already names AOutPath when CLBCGC.baocun runs and stays that way after
    ''' success; the file at the old path is only read.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and stops the update before
        ' progress reaches 10.
        On Error GoTo SaveFailed
        Dim doc As XmlDocument = New XmlDocument()
        ' Stpath1 must capture the old path before Stpath is overwritten, since the error handler
        ' restores Stpath from it.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' The source is read from the old path and written to the new one; if both name the same
        ' file, the XML is simply rewritten in place.
        doc.Load(Stpath1)
        doc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Runs the whole update once per click, moving the progress bar in steps of ten (20 is set
    ''' twice). Each early exit after the connection opens closes it first, and the exits before
    ''' that have nothing open.
    ''' </summary>
    Public Sub Button_Click()
        Dim INO As Integer, JNO As Integer
        ' ZBGrid1 is a scratch copy of GridM's rows as they were before the rebuild; UpdateZjInfo
        ' later reads it to carry prices, references and user-added child rows into the new grid.
        Dim ZBGrid1 As Grid = New Grid()
        ' Only the tender path must exist; the output path is checked just for being non-empty and
        ' may name a new file.
        If Not My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim ZB1File, WBFile As String

        ZB1File = UpdateTenderfrm.TextBox1.Text
        WBFile = UpdateTenderfrm.TextBox2.Text

        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""

        ' mysuccess starts True on each click because the later steps only ever set it False.
        mysuccess = True
        ModuleZTcontrol.initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(WBFile)
        ' Savefile signals failure only through mysuccess; this exit comes before any database
        ' connection is opened, so there is nothing to close.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        ' The copy starts with just the header row and 50 columns. AddItem appends one row per
        ' source row, so row INO exists when its cells are filled. Both Text and Tag are copied
        ' because the merge matches on tags: GUID in column 1, level in column 5, node marker in
        ' column 20.
        ZBGrid1.Rows = 1
        ZBGrid1.Cols = 50
        With FXMQD.GridM
            For INO = 1 To .Rows - 1
                ZBGrid1.AddItem("", 1)
                For JNO = 1 To .Cols - 1
                    ZBGrid1.Cell(INO, JNO).Text = .Cell(INO, JNO).Text
                    ZBGrid1.Cell(INO, JNO).Tag = .Cell(INO, JNO).Tag
                Next
            Next
        End With
        ' The chosen tender is copied over ZT_TempPath on each run, before the connection is
        ' opened.
        FileCopy(ZB1File, ZT_TempPath)
        ModuleZTcontrol.connectdatebase()
        Dim newGuid As String
        newGuid = GetTenderGuid()
        '这个过程完成以下你工作内容
        'check projectID 
        If ZT_PGuid <> newGuid Then
            ' ZT_PGuid still holds the project ID stored by the last ImportTenderFile, so only a
            ' tender whose td_Project ID is exactly the same string is accepted.
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            ModuleZTcontrol.Closeconnectdatebase()
            Exit Sub
        End If
        'import project
        'delete原有工程量清单
        'import 工程量清单
        'import other node
        'import other Cost
        'import basicList
        'Set LockTag for all project bill list grid
        'refresh 
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile runs before GridM is cut down, so a rejected tender leaves the grid as
        ' it was.
        If Not ImportTenderFile() Then
            ModuleZTcontrol.Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags stay in their import state until the recalculation below. YNCX is set back
        ' only when the update succeeds.
        Module2FHCX.YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Redraw stays off during the bulk appends and is switched back on in both outcome
        ' branches. Rows = 2 keeps the header and row 1, which ImportManageNode fills as the top
        ' node. Every later import appends below it with AddItem, so the order of these calls
        ' fixes the section order in the grid.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ' Its return value is always True; a missing node is reported only through mysuccess.
        ImportManageNode()

        '################################
        Dim foundID As String
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' Each spec type is looked up separately. An absent one marks the update failed, but the
        ' later sections are still imported, so GridM is filled even when the run ends as failed.
        foundID = GetGuidByAtype(1)
        If foundID <> "" Then
            ' ImportBudgetNode takes AType ByRef, but a literal is passed, so nothing comes back
            ' through it.
            ImportBudgetNode(foundID, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        '################################
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30

        foundID = GetGuidByAtype(2)
        If foundID <> "" Then
            ImportBudgetNode(foundID, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '################################
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        foundID = GetGuidByAtype(11)
        If foundID <> "" Then
            ImportBudgetNode(foundID, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50

        ' Measures rows and then other-item rows are appended after the three budget sections.
        ImportMeasuresNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60

        ImportOtherNode()
        UpdateTenderfrm.Label2.Text = "正在导入招标指定费用项表..."

        ' A False return from ImportOtherCost does not touch mysuccess, so an empty td_OtherCost
        ' table only shows its own message.
        ImportOtherCost()
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70

        ' ImportBasicList works on the material grid FCLK.GRID1, not on GridM; xmxx and Getzbbzsm
        ' then fill FrmMAIN fields from td_AuditPara and td_Project.
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80

        freshAmount()
        ' The merge runs only after every section is in GridM, so SearchRowbyGuid can find each
        ' snapshot node wherever its section landed; the return value is not used.
        UpdateZjInfo(ZBGrid1)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' Only on success are myAL and myhf cleared and the grid locked. On failure the form stays
        ' open.
        If mysuccess Then
            myAL.Clear()
            myhf.Clear()
            LockFXMQD_GridM()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            Module2FHCX.YNCX = True
            UpdateTenderfrm.Label2.Text = "更新成功！"
            MsgBox("更新成功！")
            UpdateTenderfrm.Close()
            UpdateTenderfrm.Dispose()
        Else
            ' On failure the grid is redrawn but left unlocked, with YNCX still False.
            FXMQD.GridM.AutoRedraw = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If
        ' The connection is closed on both outcomes.
        ModuleZTcontrol.Closeconnectdatebase()
    End Sub

    ''' <summary>
    ''' Only the first td_Project row is read. RST is left open, and the next routine closes it
    ''' through its own State check.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim strSQL As String
        strSQL = "select * from td_Project  "
        ' State 1 is ADO's open state; opening an already open recordset raises an error, so every
        ' routine that uses the shared RST closes it first.
        If RST.State = 1 Then
            RST.Close()
        End If
        ' A static cursor is needed for RecordCount to be a real count; a forward-only cursor
        ' would report -1.
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function

    ''' <summary>
    ''' Tells whether the row IDs in a reference tag still match a column-2 tag in GridM. Blank
    ''' input counts as found. Atype 0 checks one numeric ID. Atype 1 checks a comma list and fails
    ''' on the first missing entry, so "5,9" with only a 5 present returns False. Any other Atype
    ''' returns True without looking.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim myStr() As String
        Dim IRow As Integer
        Dim INO As Integer
        Dim myFlag As Boolean
        Dim tmpRowID As Integer
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If
        If Atype = 0 Then
            tmpRowID = Val(ARowID)
        ElseIf Atype = 1 Then
            myStr = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        myStr = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                myFlag = False
                For INO = 1 To .Rows - 1
                    ' Tags are compared through Val, so a non-numeric tag reads as 0, and the scan
                    ' runs to the last row even after a match.
                    If Val(.Cell(INO, 2).Tag) = tmpRowID Then
                        myFlag = True
                    End If
                Next
                If Not myFlag Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                For IRow = 0 To myStr.Length - 1
                    myFlag = False
                    For INO = 1 To .Rows - 1
                        ' Each entry goes through Val, which reads only the leading number, so an
                        ' entry such as "12-3" is looked up as 12.
                        If Val(.Cell(INO, 2).Tag) = Val(myStr(IRow)) Then
                            myFlag = True
                        End If
                    Next
                    If Not myFlag Then
                        SearchRowIDExist = False
                        Exit Function
                    End If
                Next
            End If
        End With
        SearchRowIDExist = True
    End Function

    ''' <summary>
    ''' Finds the GridM row for snapshot row ARow, copies that row's edited values onto it and
    ''' returns its index, or -1 when no row matches.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim INO As Integer
        With FXMQD.GridM
            For INO = 1 To .Rows - 1
                ' The first row with the same GUID (the measures root: section type "4") wins. The
                ' GUID is also kept in the column-3 tag, and columns 38 and 40 are copied as they
                ' are.
                If .Cell(INO, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(INO, 21).Tag = "4") Then
                    .Cell(INO, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(INO, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(INO, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 are filled only when the rebuilt row has them empty, so
                    ' prices set from the tender, such as the provisional prices from
                    ' ImportBudgetNode, win over the user's old ones.
                    If .Cell(INO, 15).Text = "" Then .Cell(INO, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(INO, 16).Text = "" Then .Cell(INO, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference in column 23 is restored only when its column-15 tag is
                    ' non-empty and every row ID it names still exists in the rebuilt grid.
                    ' Otherwise the row keeps the text and tag the import gave it.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(INO, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(INO, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(INO, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(INO, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    SearchRowbyGuid = INO
                    Exit Function
                End If
            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Copies snapshot row ARow into GridM as a child of row ANewRow, placed after ANewRow's
    ''' existing descendants.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim INO, ITaxLevel, IRow As Integer
        Dim myhf(20) As String
        With FXMQD.GridM
            ITaxLevel = .Cell(ANewRow, 5).Tag
            IRow = .Rows
            ' The subtree ends at the first later row whose level tag is not deeper. For a level-2
            ' parent at row 4, followed by level-3 rows 5 and 6 and a level-2 row 7, the copy goes
            ' in at row 7. When no such row exists, it is appended.
            For INO = ANewRow + 1 To .Rows - 1
                If Val(.Cell(INO, 5).Tag) <= ITaxLevel Then
                    IRow = INO
                    Exit For
                End If
            Next
            If IRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(IRow, 1)
            End If
            ' Every cell from column 1 on comes across with text and tag. The tags in columns 1,
            ' 20, 21 and 22 are then cleared, so the copy is not marked as a node. With column 1
            ' empty and column 21 not "4", no later SearchRowbyGuid call can match it.
            For INO = 1 To .Cols - 1
                .Cell(IRow, INO).Text = AGrid.Cell(ARow, INO).Text
                .Cell(IRow, INO).Tag = AGrid.Cell(ARow, INO).Tag
            Next
            '################
            .Cell(IRow, 1).Tag = ""
            .Cell(IRow, 20).Tag = ""
            .Cell(IRow, 21).Tag = ""
            .Cell(IRow, 22).Tag = ""
            ' The level is the parent's level plus Alevel, which UpdateZjInfo always passes as 1.
            .Cell(IRow, 5).Tag = ITaxLevel + Alevel
            '################
        End With
    End Sub

    ''' <summary>
    ''' Walks the snapshot from top to bottom. A row with a GUID and a column-20 tag of 1 is a node
    ''' and is matched into GridM. Other rows are user rows and are copied under the last matched
    ''' node only when they sit exactly one level below it. After a level-3 node matched at GridM
    ''' row 8, level-4 rows become children of row 8 and level-5 rows are skipped. Nothing is copied
    ''' after an unmatched node, and row 1 is never copied as a user row.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim INO, JNO, JNO1, ITaxLevel As Integer
        Dim LevelRow(20) As Integer
        Dim newRow As Integer
        Dim NewLevelRow(20) As Integer
        ITaxLevel = -1
        newRow = 0
        With AGrid
            For INO = 0 To 19
                LevelRow(INO) = -1
                NewLevelRow(INO) = -1
            Next
            For INO = 1 To .Rows - 1
                JNO1 = .Cell(INO, 5).Tag
                If .Cell(INO, 1).Tag <> "" And .Cell(INO, 20).Tag = "1" Then
                    newRow = SearchRowbyGuid(AGrid, INO)
                    ITaxLevel = .Cell(INO, 5).Tag
                    NewLevelRow(ITaxLevel) = INO
                    If newRow = -1 Then
                        For JNO = ITaxLevel To 19
                            LevelRow(JNO) = -1
                        Next
                    End If
                ElseIf newRow <> -1 And INO <> 1 Then
                    ' newRow > 0 also excludes row 0, the header.
                    If ITaxLevel <> -1 And newRow > 0 And JNO1 = ITaxLevel + 1 Then
                        InsertNewGridM(AGrid, 1, newRow, INO)
                    End If
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Only the first td_ManageNode row with mano_Type 1 is used; its ID goes into row 1, the one
    ''' data row left after the grid was cut to two rows.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        'all of Bill 一段到位
        Dim strSQL As String
        strSQL = "select * from td_ManageNode  where mano_Type=" & "1"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' The top row takes the ID of the node with mano_Type 1. When no such node exists,
                ' a message is shown, the update is marked failed and the function still returns True.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                ' Column 20 and 22 tags get 1 as on every node row the imports add, so in the next
                ' update's snapshot row 1 counts as a node and is matched by its ID.
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ImportManageNode = True
    End Function

    ''' <summary>
    ''' Reads three tables in order. TenderFile sets ZT_ZBVersion, which is left unchanged when the
    ''' table is empty. td_Project sets ZT_PGuid and the project name, and td_VerInfo drives the
    ''' region check. The function returns False when the project or version row is missing or the
    ''' region differs; on the region and version failures ZT_PGuid has already been overwritten.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim strSQL As String
        Dim myRow As Integer
        strSQL = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        strSQL = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The name goes into the FrmMAIN.Grid8 row found for code "GCMC"; when GetPRowbyCode
            ' returns -1 the name is not written.
            myRow = GetPRowbyCode("GCMC")
            If myRow > -1 Then
                FrmMAIN.Grid8.Cell(myRow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If
        strSQL = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed, so only spaces at the ends are ignored; any other difference
            ' rejects the tender.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                ImportTenderFile = False
                Exit Function
            End If
        Else
            MsgBox("版本控制信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If
        RST.Close()
        ImportTenderFile = True

    End Function

    ''' <summary>
    ''' Returns the ID of the first td_ManageNode row with the given spec type, or "" when there is
    ''' none. The integer is joined into the SQL directly, so no quoting is needed. RST stays open
    ''' afterwards.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strSQL As String
        strSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If

    End Function
    ''' <summary>
    ''' Appends two blank rows one level below ALevel at the end of GridM.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", 1)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", 1)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With

    End Sub

    '导入项目树节点
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        ' Appends one GridM row per td_BudgetNode row of the manage node AGuid, ordered by index
        ' code. It uses its own Recordset, so the shared RST is left alone, and it loops to EOF
        ' instead of relying on RecordCount.
        Dim strSQL As String
        Dim RecordSet1 As New Recordset
        Dim iLevel As Integer
        ' Apostrophes in the ID are doubled so the string literal stays closed.
        strSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RecordSet1.State = 1 Then
            RecordSet1.Close()
        End If
        RecordSet1.Open(strSQL, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not RecordSet1.EOF
            With FXMQD.GridM
                ' Each three characters of the index code add a level: "001" gives Int(3/3)+1 = 2
                ' and "001002" gives 3. A code sorts after its prefix, so every parent lands above
                ' its children.
                iLevel = Int(RecordSet1.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", 1)
                ' The root row "001" takes the manage node ID and the section type in column 21,
                ' so a later snapshot matches it by that ID; other rows take their own budget-node
                ' ID.
                If RecordSet1.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RecordSet1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RecordSet1.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, .Rows is the new row's index plus one, so a row added at index 10
                ' gets tag 11; SearchRowIDExist checks references against these tags.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = iLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RecordSet1.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RecordSet1.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RecordSet1.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RecordSet1.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RecordSet1.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RecordSet1.Fields("buno_JobContent").Value.ToString
                ' Quantity is set only for type "2" rows. Val normalises the number, and a null
                ' amount leaves the cell empty.
                If RecordSet1.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RecordSet1.Fields("buno_Amount").Value), "", CStr(Val(RecordSet1.Fields("buno_Amount").Value)))
                End If
                ' Provisional-price rows get their label in column 23. Only non-zero, non-null
                ' prices go into columns 15 and 16, and blank cells there may later be filled from
                ' the snapshot by SearchRowbyGuid.
                If RecordSet1.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If Not (IsDBNull(RecordSet1.Fields("buno_BidPriceHyder").Value)) Then
                        If Val(RecordSet1.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RecordSet1.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If Not (IsDBNull(RecordSet1.Fields("buno_EquPriceHyder").Value)) Then
                        If Val(RecordSet1.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RecordSet1.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RecordSet1.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RecordSet1.Fields("buno_PonitBill").Value.ToString
            End With

            RecordSet1.MoveNext()
        Loop
        RecordSet1.Close()
        ImportBudgetNode = True
    End Function

    '导入施工临时设施
    Public Function ImportMeasuresNode() As Boolean
        ' Uses the same row layout and level rule as ImportBudgetNode, over every td_MeasuresNode
        ' row in index-code order.
        Dim strSQL As String
        Dim RecordSet1 As New Recordset
        Dim iLevel As Integer
        strSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RecordSet1.State = 1 Then
            RecordSet1.Close()
        End If
        RecordSet1.Open(strSQL, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not RecordSet1.EOF
            With FXMQD.GridM
                iLevel = Int(RecordSet1.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", 1)
                If RecordSet1.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The measures root takes no node ID from the table, so it gets a new GUID and
                    ' section type "4", by which SearchRowbyGuid matches it.
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RecordSet1.Fields("meno_MeasuresNodeID").Value.ToString
                    ' Non-root rows take meno_BudgetType as their column-21 tag.
                    .Cell(.Rows - 1, 21).Tag = RecordSet1.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = iLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' On a fresh row, column 17's tag becomes the BidPriceHyder value, a comma, then
                ' the BidPriceUnder value, with an empty part for each zero: 120 and 0 give
                ' "120,", and 0 and 80 give ",80".
                If Val(RecordSet1.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RecordSet1.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RecordSet1.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RecordSet1.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RecordSet1.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RecordSet1.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RecordSet1.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RecordSet1.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RecordSet1.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RecordSet1.Fields("meno_JobContent").Value.ToString
                If RecordSet1.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RecordSet1.Fields("meno_Amount").Value), "", CStr(Val(RecordSet1.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RecordSet1.Fields("meno_Memo").Value.ToString
            End With
            RecordSet1.MoveNext()
        Loop
        RecordSet1.Close()
        ImportMeasuresNode = True
    End Function

    '导入其他项目清单表
    Public Function ImportOtherNode() As Boolean
        ' Appends the td_OtherNode rows except the root "001", one level shallower than the other
        ' imports: "001002" gives Int(6/3) = 2.
        Dim strSQL As String
        Dim RecordSet1 As New Recordset
        Dim iLevel As Integer
        strSQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RecordSet1.State = 1 Then
            RecordSet1.Close()
        End If
        RecordSet1.Open(strSQL, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not RecordSet1.EOF
            ' MoveNext is called in both branches; leaving it out of either would loop forever on
            ' the same record.
            If RecordSet1.Fields("otno_IdxCode").Value.ToString = "001" Then
                RecordSet1.MoveNext()
            Else
                With FXMQD.GridM
                    iLevel = Int(RecordSet1.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", 1)
                    .Cell(.Rows - 1, 1).Tag = RecordSet1.Fields("otno_OtherNodeID").Value.ToString
                    ' Column 21 holds the type as a number through Val, so a non-numeric type
                    ' reads as 0.
                    .Cell(.Rows - 1, 21).Tag = Val(RecordSet1.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = iLevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RecordSet1.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RecordSet1.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RecordSet1.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RecordSet1.Fields("otno_Amount").Value), "", CStr(Val(RecordSet1.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = RecordSet1.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RecordSet1.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RecordSet1.Fields("otno_Memo").Value.ToString
                End With
                RecordSet1.MoveNext()
            End If
        Loop
        RecordSet1.Close()
        ImportOtherNode = True
    End Function

    '导入招标指定费用项表
    Public Function ImportOtherCost() As Boolean
        ' Writes the first td_OtherCost row's formula into the Grid8 row for code "GCSJ" and locks
        ' that cell. It returns False with a message when the table has no rows.
        Dim strSQL As String
        Dim RecordSet1 As New Recordset
        Dim myrow As Integer
        strSQL = "select * from td_OtherCost "
        If RecordSet1.State = 1 Then
            RecordSet1.Close()
        End If
        RecordSet1.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RecordSet1.RecordCount > 0 Then
            myrow = GetPRowbyCode("GCSJ")
            If myrow > -1 Then
                FrmMAIN.Grid8.Cell(myrow, 2).Text = RecordSet1.Fields("otco_Formula").Value.ToString
                FrmMAIN.Grid8.Cell(myrow, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
            RecordSet1.Close()
            ImportOtherCost = True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            RecordSet1.Close()
            ImportOtherCost = False
        End If
    End Function


    '导入材料表-暂定材料
    Public Function ImportBasicList() As Boolean
        ' Clears the provisional markers on every material row. Then, for each td_BasicList
        ' record, it updates and locks the rows whose column-1 code matches, or appends a new row
        ' when none matches.
        Dim strSQL As String
        Dim RecordSet1 As New Recordset
        Dim Found As Boolean
        strSQL = "select * from td_BasicList   "
        If RecordSet1.State = 1 Then
            RecordSet1.Close()
        End If
        Dim GRID1 As Grid = FCLK.GRID1
        RecordSet1.Open(strSQL, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        With GRID1
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                ' Unlocks the grid as a whole; matched rows are then locked one by one below.
                .Locked = False
            Next
        End With
        GRID1.AutoRedraw = True
        GRID1.Refresh()
        Do While Not RecordSet1.EOF
            Found = False
            With GRID1
                ' The scan does not stop at the first match, so every row with the same code is
                ' updated and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RecordSet1.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RecordSet1.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RecordSet1.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RecordSet1.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RecordSet1.Fields("bali_Price").Value.ToString
                        ' Column 7 is overwritten only by a non-zero PriceHyder, so an existing
                        ' value survives a zero in the tender.
                        If Val(RecordSet1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RecordSet1.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = RecordSet1.Fields("bali_Memo").Value.ToString
                        ' State "2" marks the row with the provisional label, the tender's
                        ' material ID and a 1 in the main-material column; other states keep the
                        ' markers cleared by the reset.
                        If RecordSet1.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RecordSet1.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        Found = True
                    End If
                Next
                If Not Found Then
                    .AddItem("", 1)
                    .Cell(.Rows - 1, 1).Text = RecordSet1.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RecordSet1.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RecordSet1.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RecordSet1.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RecordSet1.Fields("bali_Price").Value.ToString
                    If Val(RecordSet1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RecordSet1.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RecordSet1.Fields("bali_Memo").Value.ToString
                    If RecordSet1.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RecordSet1.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
            End With
            RecordSet1.MoveNext()
        Loop
        GRID1.AutoRedraw = True
        GRID1.Refresh()
        GRID1 = Nothing
        RecordSet1.Close()
        ImportBasicList = True

    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue of the first td_AuditPara row with the given name. Errors are
    ''' skipped, so a missing row returns Nothing, which joins as "" and reads as 0 through Val.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim mysql As String
        ' Apostrophes in the name are doubled so the string literal stays closed.
        mysql = "select * from td_AuditPara  where aupa_ParaName= " & "'" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(mysql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function


    ''' <summary>
    ''' Fills three cells of FrmMAIN.GridZB. The first rate is shown as stored with "%". The second
    ''' is divided by 10, so "25" shows "2.5%". The third is AssurePrice times ZRXRate times 10, so
    ''' 100 and 0.5 give 500.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(3, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With

    End Sub

    ''' <summary>
    ''' Shows the first td_Project row's Proj_Memo in FrmMAIN.RichTextBoxPrintCtrl1; the function
    ''' sets no return value.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim mysql As String
        mysql = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(mysql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' Errors are skipped, so a tender without a project record leaves the text empty.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value

    End Function

End Class

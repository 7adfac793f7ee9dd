' Updates an open project from a new tender file while keeping the user's own pricing work.
' Button_Click first copies the current project file to a chosen path with Savefile and snapshots
' every FXMQD.GridM cell (text and tag). It then copies the tender file to ZT_TempPath, opens it
' as the database and checks that its project GUID matches ZT_PGuid. Next it rebuilds GridM from
' the management, budget, measures and other node tables and refreshes the material grid. Finally
' UpdateZjInfo merges the snapshot back into the rebuilt rows. The query helpers share the RST
' recordset and CNN connection, so they must run after connectdatebase and before
' Closeconnectdatebase; mysuccess carries failure across all steps.
Imports ADODB
Imports FlexCell

Public Class ZT_LSQYUpdateTender
    ''' <summary>
    ''' Set True at the start of each Button_Click and cleared by a failed Savefile, a missing
    ''' type-1 management node or a missing spec-type node. It picks the final success or failure
    ''' branch. A GUID mismatch or a failed ImportTenderFile exits early without touching it.
    ''' </summary>
    Dim mysuccess As Boolean


    Public Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and stops the update.
        On Error GoTo SaveFailed

        ' With no resolver, Load does not fetch external DTDs or entities that the project XML
        ' refers to.
        Dim CreatexmlFile As New Xml.XmlDocument
        CreatexmlFile.XmlResolver = Nothing

        ' Stpath1 keeps the current project path, so the error handler can put Stpath back.
        Stpath1 = Stpath

        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched to the new path before the load and save. The old content is read
        ' from Stpath1 and written to AOutPath, and baocun then runs with Stpath already pointing
        ' at the copy.
        Stpath = AOutPath
        CreatexmlFile.Load(Stpath1)
        CreatexmlFile.Save(Stpath)
        CLBCGC.baocun()

        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Runs the whole update in a fixed order: validate inputs, copy the project, snapshot GridM,
    ''' open the tender copy, check the GUID, rebuild GridM, merge the snapshot, then recalculate.
    ''' Each early exit after connectdatebase closes the connection first.
    ''' </summary>
    Public Sub Button_Click()
        Dim i, j As Integer
        Dim currentguid As String
        Dim Temp_GridM As FlexCell.Grid
        Temp_GridM = New FlexCell.Grid
        Dim myfileAND, mysaveTnd As String
        ' The tender file must exist on disk, but the save path is only checked for being
        ' non-blank.
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        myfileAND = UpdateTenderfrm.TextBox1.Text
        mysaveTnd = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""

        ' Reset here so that a failure from an earlier run does not carry over.
        mysuccess = True

        initPath()

        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' The copy is made before GridM is cleared, so a failure here leaves the grid untouched.
        Savefile(mysaveTnd)
        If mysuccess = False Then Exit Sub

        UpdateTenderfrm.ProgressBar1.Value = 20

        ' The snapshot keeps GridM's row numbering: header row 0, then AddItem appends rows 1, 2
        ' and so on in step with i. For example, a GridM with 5 rows gives snapshot rows 1 to 4.
        ' Tags are copied as well as text because the column 1 GUID and column 5 level tags drive
        ' the merge in UpdateZjInfo.
        Temp_GridM.Rows = 1
        Temp_GridM.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                Temp_GridM.AddItem("", True)
                For j = 1 To .Cols - 1
                    Temp_GridM.Cell(i, j).Text = .Cell(i, j).Text
                    Temp_GridM.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With

        ' The tender file is copied over the temporary path, and connectdatebase then opens that
        ' copy, so the chosen tender file itself is only read.
        FileCopy(myfileAND, ZT_TempPath)

        '连接临时文件
        connectdatebase()

        ' ZT_PGuid still holds the GUID of the project currently loaded. ImportTenderFile
        ' overwrites it only after this check passes.
        currentguid = GetTenderGuid()

        If ZT_PGuid <> currentguid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags stay in this state while the grid is rebuilt and are switched back after the
        ' merge (cxjsing and YNsrdeh) and on success (YNCX).
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Redraw is off for the bulk import. Cutting to 2 rows leaves only the header and row 1,
        ' which ImportManageNode tags as the root; every later import appends below it.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()


        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in that order. A missing node marks the update
        ' failed but the import continues, so the remaining sections still load.
        currentguid = GetGuidByAtype(1)
        If currentguid <> "" Then
            ImportBudgetNode(currentguid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        currentguid = GetGuidByAtype(2)
        If currentguid <> "" Then
            ImportBudgetNode(currentguid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        currentguid = GetGuidByAtype(11)
        If currentguid <> "" Then
            ImportBudgetNode(currentguid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        '刷新金额基数，金额根数
        freshAmount()
        UpdateZjInfo(Temp_GridM)

        cxjsing = False
        YNsrdeh = True

        ' XMQDJLS and Jllevel run after the merge, so they see the inserted rows too.
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()

        UpdateTenderfrm.ProgressBar1.Value = 100
        ' Only a full success clears myAL and myhf, locks the grid and closes the form. On failure
        ' the form stays open.
        If mysuccess = True Then
            myAL.Clear()
            myhf.Clear()
            LockFXMQD_GridM()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            YNCX = True
            UpdateTenderfrm.Label2.Text = "更新成功！"
            MsgBox("更新成功！")
            UpdateTenderfrm.Close()
            UpdateTenderfrm.Dispose()
        Else
            FXMQD.GridM.AutoRedraw = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")

        End If
        ' The temporary database is closed on both the success and failure paths.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Reads the first td_Project row through the shared RST with a static cursor (3) and read-only
    ''' lock (1), and leaves RST open. An empty table shows a message and yields an empty result,
    ''' which the caller compares with ZT_PGuid.
    ''' </summary>
    Function GetTenderGuid() As String

        Dim Sqlstr As String = "select * from td_Project  "

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    '查询RowID是否存在于表中
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, j As Integer
        Dim mytemp() As String
        Dim myDjid As Integer
        Dim mybz As Boolean

        ' A blank or all-space reference counts as present. Atype 0 checks one id; Atype 1 checks
        ' a comma list in which every id must be found; any other Atype returns True.
        If Trim(ARowID) = "" Then Return True
        If Atype = 0 Then
            myDjid = Val(ARowID)
        ElseIf Atype = 1 Then
            mytemp = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' Example for Atype 1: "3,7" returns True only if some row has column 2 tag 3 and some row
        ' has tag 7. Val turns a non-numeric part into 0.
        mytemp = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                mybz = False
                For i = 1 To .Rows - 1
                    ' Column 2 tags are the row sequence numbers written by the import routines,
                    ' so this compares against the rebuilt grid, not the snapshot.
                    If Val(.Cell(i, 2).Tag) = myDjid Then
                        mybz = True
                    End If
                Next i
                If mybz = False Then Return False
            ElseIf Atype = 1 Then
                For j = 0 To mytemp.Length - 1
                    mybz = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(mytemp(j)) Then
                            mybz = True
                        End If
                    Next i
                    If mybz = False Then Return False
                Next
            End If
        End With


        Return True
    End Function
    '通过GUID查找指定的行号
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        '该行多次定义，直接循环读取
        Dim i As Integer
        ' Returns the first GridM row whose column 1 tag equals the snapshot row's (the measures
        ' root by its column 21 tag "4"), or -1 if there is none. On a match it copies the column
        ' 38 and 40 text and puts the GUID in column 3 tag.
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Prices in columns 15 and 16 from the tender import win. Snapshot prices only
                    ' fill cells the import left blank.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    '如果是单价直接读取单价，如果是基数读取基数

                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then

                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If


                    Return i
                End If
            Next
        End With
        Return -1
    End Function

    '插入新的gridm行
    '第一个同层的定位
    '插入新的行和单元格
    '赋值
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        ' Places a snapshot row that has no tender GUID into GridM as a child of the matched row
        ' ANewRow. It scans down to the first row whose level (column 5 tag) is not deeper than
        ' ANewRow's, which is the end of that row's subtree. For example, if ANewRow 10 is level
        ' 2, rows 11 and 12 are level 3 and row 13 is level 2, the new row goes in at 13. If no
        ' such row exists, it is appended.
        Dim i, apreDjLsh, ainsertRow As Integer
        Dim zjxx(20) As String
        With FXMQD.GridM
            apreDjLsh = .Cell(ANewRow, 5).Tag
            ainsertRow = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= apreDjLsh Then
                    ainsertRow = i
                    Exit For
                End If
            Next i

            If ainsertRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(ainsertRow, 1)
            End If
            ' Every column's text and tag is copied from the snapshot row, then the GUID and
            ' source tags are cleared. This keeps the row from being taken for a tender-imported
            ' row and from matching a tender row in a later search.
            For i = 1 To .Cols - 1
                .Cell(ainsertRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(ainsertRow, i).Tag = AGrid.Cell(ARow, i).Tag
            Next i
            '重新插入项目删除GUID
            .Cell(ainsertRow, 1).Tag = ""
            .Cell(ainsertRow, 20).Tag = ""
            .Cell(ainsertRow, 21).Tag = ""
            .Cell(ainsertRow, 22).Tag = ""
            ' The level becomes the parent's level plus Alevel. UpdateZjInfo passes 1, so the row
            ' sits one level under ANewRow.
            .Cell(ainsertRow, 5).Tag = apreDjLsh + Alevel

        End With
    End Sub
    ''' <summary>
    ''' Walks the snapshot top to bottom. A row with a GUID and column 20 tag "1" came from the
    ''' tender; it is matched into GridM with SearchRowbyGuid, and the result and level are
    ''' remembered. Each following unmarked row exactly one level deeper is inserted under that
    ''' match. Example: snapshot row 5, a tender row at level 3, matches GridM row 40. Row 6, a user
    ''' row at level 4, is inserted under row 40. Row 7 at level 5 is skipped.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j, f, kb As Integer
        Dim zjxx(20) As Integer

        Dim mylsh(20) As Integer
        Dim mysrcRow As Integer = 0
        Dim mypreDjLsh As Integer = -1
        Dim Zdmyz As Boolean

        With AGrid
            For i = 0 To 19
                zjxx(i) = -1
                mylsh(i) = -1
            Next i

            For i = 1 To .Rows - 1
                ' Column 5 tags are written as integers, so the string-to-integer assignment
                ' assumes every snapshot row has a numeric level.
                kb = .Cell(i, 5).Tag
                If Not (.Cell(i, 1).Tag = "") And .Cell(i, 20).Tag = "1" Then
                    '查找该行是否存在于GridM中
                    mysrcRow = SearchRowbyGuid(AGrid, i)
                    mypreDjLsh = .Cell(i, 5).Tag
                    ' The level indexes mylsh directly, so levels must stay within 0 to 20, the
                    ' bounds of the array.
                    mylsh(mypreDjLsh) = i
                    '如果查不到，且

                    If mysrcRow = -1 Then
                        For j = mypreDjLsh To 19
                            zjxx(j) = -1
                        Next j
                    End If
                ElseIf mysrcRow <> -1 And i <> 1 Then
                    If Not (mypreDjLsh = -1) And mysrcRow > 0 And kb = mypreDjLsh + 1 Then
                        InsertNewGridM(AGrid, 1, mysrcRow, i)
                    End If
                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Tags row 1 of GridM with the type-1 management node id and marks columns 20 and 22 as
    ''' tender-imported. This lets UpdateZjInfo match the snapshot's row 1 to it.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim Sqlstr1 As String = "select * from td_ManageNode  where mano_Type=1"

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            ' Returns True even when the type-1 node is missing, so the caller carries on with row
            ' 1 untagged, but the update is marked failed.
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False

        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads three tables in order. TenderFile supplies ZT_ZBVersion, which stays as it was if the
    ''' table is empty. td_Project supplies ZT_PGuid and the project name, which goes into
    ''' FrmMAIN.Grid8 at the GCMC row when that row is found. td_VerInfo supplies the area id, which
    ''' must match ZT_AreaID after trimming. An early False leaves RST open; the caller then closes
    ''' the connection.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim currentrow As Integer
        Dim Sqlstr1 As String = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        Sqlstr1 = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            currentrow = GetPRowbyCode("GCMC")
            If currentrow > -1 Then
                FrmMAIN.Grid8.Cell(currentrow, 2).Text = RST.Fields("proj_Name").Value.ToString()
            End If

        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        '模板版本控制
        Sqlstr1 = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If

        RST.Close()

        Return True
    End Function

    ''' <summary>
    ''' Returns the first td_ManageNode id with the given spec type, or an empty string if there is
    ''' none. The integer is concatenated straight into the query, so no quoting is needed.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim Sqlstr1 As String = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    '增加空白行
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With

    End Sub

    '建设工程
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        ' Uses its own recordset, so the shared RST used by the other helpers is left alone. The
        ' rows arrive in buno_IdxCode order, so parents come before children in the grid.
        Dim RST2 As New ADODB.Recordset
        Dim Sqlstr As String = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        Dim myAmtBase As String = ""
        Dim myLevel As Integer
        If RST2.State = 1 Then
            RST2.Close()
        End If
        RST2.Open(Sqlstr, CNN)
        Do While Not RST2.EOF
            With FXMQD.GridM
                ' Each 3 characters of IdxCode is one level deeper: "001" gives level 2 and
                ' "001002" gives level 3, under the level-1 root row.
                myLevel = Int(RST2.Fields("buno_IdxCode").Value.ToString.Length() / 3) + 1
                .AddItem("", True)
                ' The section's top row takes the management node id as its GUID and the section
                ' type in column 21. This matches what a saved project holds for that row, so
                ' SearchRowbyGuid can find it.
                If RST2.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST2.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RST2.Fields("buno_BudgetNodeID").Value.ToString
                End If

                ' After AddItem the new row is Rows - 1, so this tag is the row index plus one.
                ' For example, a row appended as row 7 gets 8. SearchRowIDExist checks price
                ' references against these numbers.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = myLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17 tag collects BidPriceHyder, BidPriceUnder, EquPriceHyder and
                ' EquPriceUnder as four comma-separated slots, with zero values left empty.
                ' Example: 0, 5, 0, 0 gives ",5,,".
                If Val(RST2.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST2.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(RST2.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST2.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST2.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST2.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                If Val(RST2.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST2.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST2.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST2.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST2.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST2.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST2.Fields("buno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RST2.Fields("buno_JobContent").Value.ToString
                ' The quantity is filled only for buno_Type "2". A null amount gives an empty
                ' cell, and Val normalises the number's text.
                If RST2.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST2.Fields("buno_Amount").Value), "", CStr(Val(RST2.Fields("buno_Amount").Value)))
                End If
                ' Provisional-price items show their capped bid and equipment prices only when
                ' those are non-null and non-zero.
                If RST2.Fields("buno_BudgetType").Value.ToString = "1" Then
                    '暂定价
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RST2.Fields("buno_BidPriceHyder").Value) Then

                    ElseIf Val(RST2.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RST2.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(RST2.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(RST2.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RST2.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RST2.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RST2.Fields("buno_PonitBill").Value.ToString
                ' A row with an amount expression stores it in column 38 followed by the "┊┊"
                ' separator, takes its price from BidPriceBudg and is also labelled as a
                ' provisional item.
                If RST2.Fields("buno_AmountExp").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 38).Text = RST2.Fields("buno_AmountExp").Value & "┊┊"
                    .Cell(.Rows - 1, 15).Text = RST2.Fields("buno_BidPriceBudg").Value.ToString

                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
            End With
            RST2.MoveNext()
        Loop
        RST2.Close()
        Return True
    End Function

    '施工临时工程
    Public Function ImportMeasuresNode() As Boolean
        ' Follows the same level rule and column layout as ImportBudgetNode, but column 17 holds
        ' only the two bid-price slots, and column 21 of each child row holds meno_BudgetType.
        Dim RST2 As New ADODB.Recordset
        Dim Sqlstr As String = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        Dim myLevel As Integer
        If RST2.State = 1 Then
            RST2.Close()
        End If
        RST2.Open(Sqlstr, CNN)
        Do While Not RST2.EOF
            With FXMQD.GridM
                myLevel = Int(RST2.Fields("meno_IdxCode").Value.ToString.Length() / 3) + 1
                .AddItem("", True)

                If RST2.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The measures root gets a new GUID on every import, so SearchRowbyGuid
                    ' matches it to its snapshot row by its column 21 tag "4".
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST2.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RST2.Fields("meno_BudgetType").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = myLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(RST2.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST2.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST2.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST2.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST2.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST2.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST2.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST2.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST2.Fields("meno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RST2.Fields("meno_JobContent").Value.ToString
                If RST2.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST2.Fields("meno_Amount").Value), "", CStr(Val(RST2.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RST2.Fields("meno_Memo").Value.ToString
            End With
            RST2.MoveNext()
        Loop
        RST2.Close()
        Return True
    End Function

    '有单价其他
    Public Function ImportOtherNode() As Boolean
        ' The "001" root record is skipped rather than added. Both branches advance the recordset,
        ' so the loop always ends.
        Dim RST2 As New ADODB.Recordset
        Dim Sqlstr As String = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST2.State = 1 Then
            RST2.Close()
        End If
        RST2.Open(Sqlstr, CNN)
        Do While Not RST2.EOF
            If RST2.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST2.MoveNext()
            Else
                With FXMQD.GridM
                    ' Unlike the budget and measures imports, no 1 is added here: "001002" gives
                    ' level 2 and "001002003" gives level 3.
                    Dim myLevel As Integer = Int(RST2.Fields("otno_IdxCode").Value.ToString.Length() / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RST2.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(RST2.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = myLevel
                    .Cell(.Rows - 1, 10).Tag = "True"

                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RST2.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RST2.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RST2.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST2.Fields("otno_Amount").Value), "", CStr(Val(RST2.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = RST2.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RST2.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RST2.Fields("otno_Memo").Value.ToString

                End With
                RST2.MoveNext()
            End If
        Loop
        RST2.Close()
        Return True
    End Function


    ''' <summary>
    ''' Refreshes the material grid FCLK.GRID1 from td_BasicList. Every row first loses its
    ''' provisional label and tender GUID. Then each record updates all rows with the same code in
    ''' column 1, or appends a new row if none matches. Every updated or added row is locked.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim RST2 As New ADODB.Recordset
        Dim bSearch As Boolean

        Dim Sqlstr As String = "select * from td_BasicList   "


        If RST2.State = 1 Then
            RST2.Close()
        End If

        With FCLK.GRID1
            RST2.Open(Sqlstr, CNN)
            For i = 1 To .Rows - 1
                .Cell(i, Module5.GRID_COL("暂定材料")).Text = ""
                .Cell(i, Module5.GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            Do While Not RST2.EOF
                bSearch = False
                .AutoRedraw = True
                .Refresh()
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST2.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST2.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST2.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST2.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST2.Fields("bali_Price").Value.ToString
                        ' The capped price in column 7 is overwritten only when the tender gives a
                        ' non-zero value, so an existing value survives a zero.
                        If Val(RST2.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST2.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, Module5.GRID_COL("备注")).Text = RST2.Fields("bali_Memo").Value.ToString

                        ' State "2" marks a provisional-price material. Such a row gets the label,
                        ' its tender GUID and the main-material flag.
                        If RST2.Fields("bali_State").Value.ToString = "2" Then

                            .Cell(i, Module5.GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, Module5.GRID_COL("招标材料GUID")).Text = RST2.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, Module5.GRID_COL("主材")).Text = 1

                        End If
                        .Row(i).Locked = True
                        bSearch = True

                    End If
                Next
                ' After the search loop, i equals the row count before AddItem, which is the index
                ' the new row receives. So the lines below that use i address the appended row.
                If bSearch = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST2.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST2.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST2.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST2.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST2.Fields("bali_Price").Value.ToString
                    If Val(RST2.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST2.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, Module5.GRID_COL("备注")).Text = RST2.Fields("bali_Memo").Value.ToString

                    If RST2.Fields("bali_State").Value.ToString = "2" Then

                        .Cell(.Rows - 1, Module5.GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, Module5.GRID_COL("招标材料GUID")).Text = RST2.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, Module5.GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If

                RST2.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With

        RST2.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns the value of the named td_AuditPara parameter. If no row exists, the failing field
    ''' read is skipped and the function returns Nothing.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next

        Dim Sqlstr As String = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value

    End Function
    ''' <summary>
    ''' Fills column 3 of FrmMAIN.GridZB. Row 2 shows the stored rate with "%" appended. Row 3
    ''' divides by 10, so 25 shows "2.5%". Row 4 is AssurePrice times ZRXRate times 10, so 100 and
    ''' 0.5 give 500.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With


    End Sub
    Public Function Getzbbzsm() As String
        ' If the project or its memo is missing, the error is skipped and the box stays empty.
        On Error Resume Next
        ' Reads the first td_Project row's memo into the main form's text box. The box is cleared
        ' first, so an old memo never stays behind.
        Dim Sqlstr As String = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)

        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value

    End Function

End Class

' Refreshes an open bid project from a newer tender file. The current project is first saved under
' a new path and the visible bill grid is copied into a snapshot. The tender file is then copied
' to a temporary database, checked against the project's tender GUID and area, and the grid is
' rebuilt from the tender's management, budget, measures and other nodes plus its material list.
' The snapshot is merged back so that matched rows keep earlier values and rows added under tender
' nodes return. The methods share CNN, the recordset RST, the grids FXMQD.GridM and FCLK.GRID1,
' and mysuccess, and Button_Click sets the order they run in.
Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports System.Xml
Imports FlexCell


Public Class ZT_JXHNUpdateTender


    ''' <summary>
    ''' Set True at the start of each run; any import step that finds missing data clears it, and
    ''' the end of Button_Click reads it to choose between the success and failure paths.
    ''' </summary>
    Private mysuccess As Boolean


    ''' <summary>
    ''' A failed load or save is reported, Stpath is set back to the old path and mysuccess is
    ''' cleared, so the update stops.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' Any error from the XML load or save, or from CLBCGC.baocun, jumps to SaveFailed.
        On Error GoTo SaveFailed

        Dim doc As XmlDocument = New XmlDocument
        ' Stpath1 keeps the old path so the error handler can restore Stpath if a later step
        ' throws.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' The old project XML is read from its current path and written unchanged to AOutPath, so
        ' the new file starts as a copy of the current one.
        doc.Load(Stpath1)
        doc.Save(Stpath)

        ' Stpath already points at AOutPath when CLBCGC.baocun runs.
        CLBCGC.baocun()

        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Drives the whole update: check inputs, save a copy, snapshot the grid, open the tender,
    ''' verify it, rebuild the grid, merge the snapshot back and refresh the totals. The order
    ''' matters because the merge reads rows that only exist after every import has run.
    ''' </summary>
    Public Sub Button_Click()
        Dim i, j As Integer
        Dim myGrid As New FlexCell.Grid

        Dim DocFile, strPath As String

        ' The tender file must exist and a target path must be given before anything is saved or
        ' changed.
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = 0 Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If

        Dim ZBFile, GCFile As String
        ZBFile = UpdateTenderfrm.TextBox1.Text
        GCFile = UpdateTenderfrm.TextBox2.Text


        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        ' Paths are set up before Savefile copies the project.
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(GCFile)
        ' When the save failed, Savefile has already restored Stpath and shown the error, so the
        ' run stops before the grid is touched.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20


        ' The snapshot starts with only its header row; each AddItem below appends one row, so
        ' snapshot row i lines up with GridM row i. Column 0 and row 0 are not copied.
        myGrid.Rows = 1 : myGrid.Cols = 50

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                myGrid.AddItem("", True)

                For j = 1 To .Cols - 1
                    myGrid.Cell(i, j).Text = .Cell(i, j).Text
                    myGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j

            Next i
        End With

        ' The tender file is copied to ZT_TempPath, and connectdatebase is called after the copy,
        ' so the later queries read that copy.
        FileCopy(ZBFile, ZT_TempPath)
        connectdatebase()

        Dim ZBGuid As String

        ' GetTenderGuid returns an empty string when the tender has no project record, and that
        ' cannot equal a project GUID, so the run stops here.
        ZBGuid = GetTenderGuid()

        ' ZT_PGuid still holds the current project's tender GUID at this point; ImportTenderFile
        ' overwrites it only after this check passes.
        If ZT_PGuid <> ZBGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()

            Exit Sub
        End If

        ' ImportTenderFile returns False when the project record or version info is missing or the
        ' area differs, and nothing has been written to the grid yet at that point.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags are held in this state during the bulk load and are switched back before
        ' XMQDJLS and Jllevel run.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        ' Redraw stays off during the import and is turned back on at the end.
        FXMQD.GridM.AutoRedraw = False
        ' Cuts the grid back to the header and row 1; ImportManageNode fills row 1 as the root and
        ' every later import appends rows after it.
        FXMQD.GridM.Rows = 2

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20


        ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' The spec types 1, 2 and 11 are imported in that order, each under its own management
        ' node. A missing node is reported and fails the run, but the remaining imports still go
        ' ahead.
        strPath = GetGuidByAtype(1)
        If strPath <> "" Then
            ImportBudgetNode(strPath, 1)

        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30

        strPath = GetGuidByAtype(2)
        If strPath <> "" Then
            ImportBudgetNode(strPath, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        strPath = GetGuidByAtype(11)
        If strPath <> "" Then
            ImportBudgetNode(strPath, 11)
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
        ' The merge runs after all imports and after freshAmount, so SearchRowbyGuid can find
        ' every new tender row by its GUID.
        freshAmount()
        UpdateZjInfo(myGrid)

        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' myAL and myhf are cleared and the grid is locked only on success. In both branches
        ' redraw is turned back on and the connection is closed afterwards.
        If mysuccess Then
            myAL.Clear()
            myhf.Clear()
            '锁定工作区域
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

        Closeconnectdatebase()

    End Sub

    ''' <summary>
    ''' Reads the project ID from the first td_Project record of the opened tender and leaves RST
    ''' open. With no record it warns and returns an empty string.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim sql As String

        sql = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)


        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Checks that row references still point at rows in the new grid by comparing them with each
    ''' row's column 2 tag, which the imports set to the row count after AddItem. A row appended at
    ''' index 5 gets tag 6, for example.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, j As Integer
        Dim myExist As Boolean
        Dim strArr() As String
        Dim tmStr As String
        Dim tmCell As Integer
        ' An empty or blank reference counts as present, so rows without references are never
        ' rejected.
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If

        ' Type 0 holds a single number: "7" is found if any row's column 2 tag is 7.
        If Atype = 0 Then
            tmCell = Val(ARowID)
        ElseIf Atype = 1 Then

            strArr = Split(ARowID.Split(",").GetValue(0), "-")
        End If


        strArr = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                myExist = False
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = tmCell Then
                        myExist = True
                    End If
                Next i
                If myExist = False Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                For j = 0 To strArr.Length - 1
                    myExist = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(strArr(j)) Then
                            myExist = True
                        End If
                    Next i
                    If myExist = False Then
                        SearchRowIDExist = False
                        Exit Function
                    End If

                Next

            End If

        End With

        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' Returns the row in the new grid whose column 1 GUID equals the snapshot row's, or -1 if none
    ''' has it; the temporary-works root matches by its column 21 tag "4" instead. Before returning,
    ''' it copies the earlier values from columns 38 and 40 onto that row.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer


        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Because of the scan order, the first matching row wins. The snapshot GUID is
                ' stored in column 3's tag of the new row.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 keep whatever the tender import wrote and take the earlier
                    ' value only when the new cell is empty.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' A reference mode in column 23 is carried over only if the rows it names
                        ' in column 15's tag exist in the rebuilt grid. Otherwise the new row
                        ' keeps its own mode and tag.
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

                    SearchRowbyGuid = i
                    Exit Function
                End If
            Next i
        End With

        SearchRowbyGuid = -1
    End Function

    ''' <summary>
    ''' Re-inserts a snapshot row that was not part of the tender under the matched parent row
    ''' ANewRow in the new grid, placing it at the parent's level plus Alevel.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, j, k, L As Integer
        Dim strarr(20) As String


        With FXMQD.GridM
            j = .Cell(ANewRow, 5).Tag
            L = .Rows
            ' Finds the end of the parent's subtree, which is the first later row whose level is
            ' not deeper. For a parent at level 2 followed by rows at levels 3, 3 and 2, L is the
            ' third of those rows, so the new row lands after the existing children.
            For i = ANewRow + 1 To .Rows - 1

                If Val(.Cell(i, 5).Tag) <= j Then
                    L = i
                    Exit For
                End If
            Next i
            ' When the subtree runs to the end of the grid, the row is appended; otherwise it is
            ' inserted in front of the next sibling or uncle.
            If L = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(L, 1)
            End If


            For i = 1 To .Cols - 1
                .Cell(L, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(L, i).Tag = AGrid.Cell(ARow, i).Tag
            Next i


            ' Clearing the GUID and the tags in columns 20, 21 and 22 keeps the copied row from
            ' being taken for a tender node by SearchRowbyGuid or by the next update's merge.
            .Cell(L, 1).Tag = "" : .Cell(L, 20).Tag = "" : .Cell(L, 21).Tag = ""
            .Cell(L, 22).Tag = ""

            .Cell(L, 5).Tag = j + Alevel
        End With

    End Sub

    ''' <summary>
    ''' Walks the snapshot in row order and tracks the last tender node seen (non-empty GUID and
    ''' column 20 tag "1"). That node's matched row in the new grid is kept in TmpRow, and each
    ''' following non-tender row exactly one level below it is re-inserted there. Deeper rows are
    ''' not re-inserted.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j, k As Integer
        Dim myrow(20) As Integer
        Dim myTopRow(20) As Integer

        Dim myTopNodeLevel As Integer
        Dim TmpRow As Integer


        myTopNodeLevel = -1
        TmpRow = 0

        With AGrid
            For i = 0 To 19
                myrow(i) = -1
                myTopRow(i) = -1
            Next i


            For i = 1 To .Rows - 1
                k = .Cell(i, 5).Tag
                ' SearchRowbyGuid copies earlier values onto the match as a side effect, so every
                ' tender row is merged here even when no child follows it.
                If Not (.Cell(i, 1).Tag = "") And (.Cell(i, 20).Tag = "1") Then
                    TmpRow = SearchRowbyGuid(AGrid, i)
                    myTopNodeLevel = .Cell(i, 5).Tag
                    myTopRow(myTopNodeLevel) = i

                    ' With no match, TmpRow stays -1 and the children of this node are skipped
                    ' until the next tender node.
                    If TmpRow = -1 Then
                        For j = myTopNodeLevel To 19
                            myrow(j) = -1
                        Next j
                    End If
                ElseIf Not (TmpRow = -1) AndAlso i <> 1 AndAlso (Not (myTopNodeLevel = -1) And TmpRow > 0 And (k = myTopNodeLevel + 1)) Then
                    InsertNewGridM(AGrid, 1, TmpRow, i)

                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Puts the tender's root management node on row 1. It returns True even when the node is
    ''' missing, so that case does not stop the update, but marks it failed.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim sql As String

        ' Only the first mano_Type=1 record is used, and its ID becomes the GUID of row 1, so the
        ' merge can match the old root by GUID.
        sql = "select * from td_ManageNode  where mano_Type=1"

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)


        If RST.RecordCount > 0 Then

            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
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
    ''' Reads the tender's version, project GUID and name, and area. The name goes into
    ''' FrmMAIN.Grid8 on the row that GetPRowbyCode finds for "GCMC", if one exists.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim sql As String
        Dim TmpRow As Integer
        sql = "select * from TenderFile  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)


        If RST.RecordCount > 0 Then

            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()


        sql = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)


        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            TmpRow = GetPRowbyCode("GCMC")
            If TmpRow > -1 Then
                FrmMAIN.Grid8.Cell(TmpRow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If


        sql = "select * from td_VerInfo"

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)


        If RST.RecordCount > 0 Then
            ' Both area IDs are trimmed before comparing, so padding does not cause a mismatch. A
            ' mismatch shows both IDs and stops the update.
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
    ''' Returns the ID of the first management node with the given spec type, or an empty string if
    ''' there is none; Button_Click treats the empty result as a missing node.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sql As String

        sql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)

        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function

    ''' <summary>
    ''' Appends two empty rows one level below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        Dim i As Integer
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ''' <summary>
    ''' Appends one grid row per budget node of the given management node. Each row keeps its GUID
    ''' in column 1's tag, its level in column 5's tag, and code, name, unit and memo text in fixed
    ''' columns.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim sql As String
        Dim rs As New ADODB.Recordset
        Dim itm As Integer

        ' Ordering by the index code puts parents before children, because codes grow by three
        ' characters per level: "001", "001001", "001002", "002".
        sql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"

        If rs.State = 1 Then rs.Close()
        rs.Open(sql, CNN)

        Do While Not rs.EOF

            '创建子节点
            With FXMQD.GridM

                ' Level is one more than the number of three-character groups: "001" gives level 2
                ' and "001002" gives level 3, which places every budget root under the level-1
                ' root on row 1.
                itm = Int(rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1


                .AddItem("", True)
                ' The root budget row takes its management node's ID as GUID and records the spec
                ' type in column 21, while other rows use their own budget node ID.
                If rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_BudgetNodeID").Value.ToString
                End If


                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = itm
                .Cell(.Rows - 1, 10).Tag = "True"


                .Cell(.Rows - 1, 20).Tag = 1 : .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rs.Fields("buno_Idx").Value.ToString : .Cell(.Rows - 1, 5).Text = rs.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rs.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("buno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = rs.Fields("buno_JobContent").Value.ToString
                ' Only type "2" rows get a quantity; a null amount gives an empty cell, and
                ' otherwise Val normalises the text, so "12.50" becomes "12.5".
                If rs.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("buno_Amount").Value), "", CStr(Val(rs.Fields("buno_Amount").Value)))
                End If
                If rs.Fields("buno_BudgetType").Value.ToString = "1" Then ''如果是暂定价项目
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' Provisional-price bounds are shown only when present and non-zero; null or
                    ' zero leaves the cell empty for the bidder.
                    If IsDBNull(rs.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = rs.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(rs.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = rs.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = rs.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = rs.Fields("buno_PonitBill").Value.ToString

            End With
            rs.MoveNext()
        Loop
        rs.Close()


        ImportBudgetNode = True
    End Function

    ''' <summary>
    ''' Appends the measures nodes with the same level rule and columns as ImportBudgetNode, and
    ''' also stores the price bounds in column 17's tag.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim sql As String
        Dim rs As New ADODB.Recordset
        Dim itm As Integer

        sql = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If rs.State = 1 Then rs.Close()
        rs.Open(sql, CNN)

        Do While Not rs.EOF

            '创建子节点
            With FXMQD.GridM

                itm = Int(rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1


                .AddItem("", True)
                If rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The root gets a new GUID on every run, so SearchRowbyGuid matches it by its
                    ' column 21 tag 4 instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = rs.Fields("meno_BudgetType").Value.ToString
                End If


                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = itm
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag always ends up as "upper,lower" with empty parts for zero
                ' values: upper 3 and lower 0 gives "3,", and upper 0 and lower 5 gives ",5".
                If Val(rs.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rs.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(rs.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rs.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If


                .Cell(.Rows - 1, 20).Tag = 1 : .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rs.Fields("meno_Idx").Value.ToString : .Cell(.Rows - 1, 5).Text = rs.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rs.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("meno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = rs.Fields("meno_JobContent").Value.ToString
                If rs.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("meno_Amount").Value), "", CStr(Val(rs.Fields("meno_Amount").Value)))

                End If


                .Cell(.Rows - 1, 20).Text = rs.Fields("meno_Memo").Value.ToString

            End With
            rs.MoveNext()
        Loop
        rs.Close()


        ImportMeasuresNode = True


    End Function

    ''' <summary>
    ''' Appends the other-item nodes. Unlike the budget and measures imports, this one skips the
    ''' tender's own root and stores price and total directly.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim sql As String
        Dim rs As New ADODB.Recordset
        Dim itm As Integer

        sql = "select * from td_OtherNode   order by otno_IdxCode asc"

        If rs.State = 1 Then rs.Close()
        rs.Open(sql, CNN)

        Do While Not rs.EOF

            '创建子节点
            With FXMQD.GridM
                ' The "001" root row is skipped, so the other nodes hang directly under the grid
                ' root.
                If rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                    rs.MoveNext()
                    Continue Do
                Else
                    ' With no +1, "001001" gives level 2, the same level as the budget and
                    ' measures roots.
                    itm = Int(rs.Fields("otno_IdxCode").Value.ToString.Length / 3)

                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Tag = rs.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(rs.Fields("otno_Type").Value)

                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = itm
                    .Cell(.Rows - 1, 10).Tag = "True"


                    .Cell(.Rows - 1, 20).Tag = 1 : .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = rs.Fields("otno_Idx").Value.ToString

                    .Cell(.Rows - 1, 6).Text = rs.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = rs.Fields("otno_Unit").Value.ToString


                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("otno_Amount").Value), "", CStr(Val(rs.Fields("otno_Amount").Value)))

                    .Cell(.Rows - 1, 15).Text = rs.Fields("otno_Price").Value.ToString

                    .Cell(.Rows - 1, 17).Text = rs.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = rs.Fields("otno_Memo").Value.ToString

                End If
            End With
            rs.MoveNext()
        Loop
        rs.Close()


        ImportOtherNode = True


    End Function

    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1 by material code in column 1, updating
    ''' matching rows and appending unknown codes. Provisional-price marks from an earlier run are
    ''' cleared first, so only the current tender's state "2" materials stay marked.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim sql As String
        Dim rs As New ADODB.Recordset
        Dim findret As Boolean

        sql = "select * from td_BasicList   "

        If rs.State = 1 Then rs.Close()

        With FCLK.GRID1
            rs.Open(sql, CNN)

            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next


            .AutoRedraw = True
            .Refresh()

            Do While Not rs.EOF


                findret = False

                ' 查找匹配行
                For i = 1 To .Rows - 1

                    ' Every row whose code matches is updated, not only the first, and each
                    ' updated row is locked so its tender values stay fixed.
                    If .Cell(i, 1).Text = rs.Fields("bali_Code").Value.ToString Then

                        .Cell(i, 2).Text = rs.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rs.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rs.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rs.Fields("bali_Price").Value.ToString

                        ' A zero or missing upper price leaves column 7 unchanged.
                        If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString

                        ' State "2" marks a provisional-price material: it records the tender
                        ' material GUID and sets the main-material column to 1.
                        If rs.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If


                        .Row(i).Locked = True
                        findret = True
                    End If
                Next
                If findret = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rs.Fields("bali_Price").Value.ToString

                    If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString

                    If rs.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True

                End If

                rs.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With

        rs.Close()

        ImportBasicList = True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue of the first audit parameter with the given name. On Error Resume
    ''' Next means a missing record leaves the result as Nothing, which shows as an empty string,
    ''' and Val then turns it into 0.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim mystr As String

        mystr = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(mystr, CNN, 3, 1)

        Getxmxx = RST.Fields("aupa_ParaValue").Value

    End Function
    Public Sub xmxx()

        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            ' The stored rate is divided by ten before display: a value of 25 shows as "2.5%".
            .Cell(2, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            ' The cell holds AssurePrice times ZRXRate times 10; with 100 and 0.5 it shows 500. A
            ' missing parameter makes it 0.
            .Cell(3, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With

    End Sub
    ''' <summary>
    ''' Copies the tender project's memo into FrmMAIN.RichTextBoxPrintCtrl1. Errors are ignored, so
    ''' a missing project record leaves the box unchanged.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim mystr As String

        mystr = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(mystr, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function

End Class

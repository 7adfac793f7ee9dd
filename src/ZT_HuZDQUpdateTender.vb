' Rebuilds the bill tree in FXMQD.GridM from a newly chosen tender file and carries values over
' from the rows the grid held before. Button_Click first backs up the project file through
' Savefile and copies GridM into a temporary grid. It then cuts GridM back to its root row and
' refills it from the tender tables: manage node, budget nodes per spec type, measures, other
' items, the material list, audit parameters and the project memo. UpdateZjInfo then walks the
' copy and uses SearchRowbyGuid to pair each old tender row with its new row by the GUID in the
' column-1 tag, copying selected cells across. InsertNewGridM puts back the old child rows that
' had no GUID. The field mysuccess, the shared RST recordset and the CNN connection carry state
' from one step to the next.
Imports System.Data.OleDb
Imports System.Xml
Imports ADODB
Imports FlexCell


Public Class ZT_HuZDQUpdateTender
    ''' <summary>
    ''' Overall outcome of one Button_Click run. It is set True at the start and cleared by a failed
    ''' backup in Savefile, a missing manage node or a missing spec-type node. Later steps still run
    ''' after it is cleared, and the final branch in Button_Click reads it.
    ''' </summary>
    Dim mysuccess As Boolean
    Public Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath and clears mysuccess, so the update stops.
        On Error GoTo SaveFailed
        Dim Mydocument1 As New XmlDocument
        ' Stpath1 must be set before Stpath is reassigned. The load below reads the old project
        ' file through it, and the error handler uses it to put Stpath back.
        Module1.Stpath1 = Module1.Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Module1.Stpath = AOutPath
        ' Loading and re-saving through XmlDocument copies the current project file to AOutPath. A
        ' file that does not parse as XML ends up in the error handler.
        Mydocument1.Load(Stpath1)
        Mydocument1.Save(Stpath)
        ' baocun runs with Stpath already pointing at AOutPath.
        Module1.CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Module1.Stpath = Module1.Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Runs the whole update in a fixed order: validate the inputs, back up, snapshot the grid,
    ''' open and check the tender database, clear and reimport the tree, merge the old values, then
    ''' finish according to mysuccess. Each import appends rows to GridM, so the order of the import
    ''' calls below is the row order of the rebuilt tree.
    ''' </summary>
    Public Sub Button_Click()
        Dim i As Integer
        Dim j As Integer
        Dim TenderGuid As String
        Dim gridtemp As New FlexCell.Grid
        If (My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False) Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        If (UpdateTenderfrm.TextBox2.Text = "") Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If

        Dim CXfrom As FlexCell.Grid
        Dim myCXKey As String
        Dim ATemplatePath As String
        Dim ANewPath As String
        ATemplatePath = UpdateTenderfrm.TextBox1.Text
        ANewPath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        ModuleZTcontrol.initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."

        ' The backup happens before any validation of the tender file's contents. A later exit for
        ' a project-GUID or area mismatch therefore leaves Stpath on the new path.
        Savefile(ANewPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' The snapshot begins with only header row 0. Each AddItem appends at index i, so row i of
        ' gridtemp mirrors row i of GridM, cell text and tag both. It must be taken before
        ' GridM.Rows is cut to 2 below, because UpdateZjInfo reads the old tree only from this
        ' copy.
        gridtemp.Rows = 1
        gridtemp.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                gridtemp.AddItem("", True)
                For j = 1 To .Cols - 1
                    gridtemp.Cell(i, j).Text = .Cell(i, j).Text
                    gridtemp.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' The chosen tender file is copied to ZT_TempPath before connectdatebase runs. Every query
        ' in this class then goes through CNN.
        FileSystem.FileCopy(ATemplatePath, ZT_TempPath)
        connectdatebase()
        TenderGuid = GetTenderGuid()
        ' ZT_PGuid still holds the GUID of the project already loaded, because ImportTenderFile
        ' overwrites it only after this check. A tender file with no project row returns "" here,
        ' so it also fails this check.
        If ZT_PGuid <> TenderGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        ' ImportTenderFile also rejects a file whose area ID differs from ZT_AreaID. No rows have
        ' been touched at that point, so GridM is still intact on this exit.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.GridM.AutoRedraw = False
        ' Keeping two rows leaves header row 0 and root row 1. ImportManageNode fills the root,
        ' and every import after it appends below.
        FXMQD.GridM.Rows = 2
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        
        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' Spec types 1, 2 and 11 are imported in that order. A missing node marks the run failed,
        ' but the remaining imports still run, so the grid is still rebuilt.
        myCXKey = GetGuidByAtype(1)
        If myCXKey <> "" Then
            ImportBudgetNode(myCXKey, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        myCXKey = GetGuidByAtype(2)

        If myCXKey <> "" Then
            ImportBudgetNode(myCXKey, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        myCXKey = GetGuidByAtype(11)
        If myCXKey <> "" Then
            ImportBudgetNode(myCXKey, 11)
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
        freshAmount()
        ' The merge runs only after the whole new tree is in GridM, because SearchRowbyGuid
        ' searches all of GridM for each old row.
        UpdateZjInfo(gridtemp)
        cxjsing = False
        YNsrdeh = True
        Module_tree.XMQDJLS()
        Module_tree.Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' mysuccess is cleared only by a missing manage node. Locking is
        ' restored only on success.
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
        ' The connection opened by connectdatebase is closed on both the success and the failure
        ' path.
        Closeconnectdatebase()
    End Sub
    Public Function GetTenderGuid() As String
        ' Only the first project row is read. RecordCount is reliable here because the recordset
        ' is opened with a static cursor (3) and is read-only (1).
        Dim strSql As String = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' RST is left open. The next helper that uses RST closes it first when its State is 1.
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Checks whether the row IDs in ARowID still exist as column-2 tags in GridM. An empty or
    ''' blank ARowID counts as existing, and an Atype other than 0 or 1 also returns True.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i As Integer
        Dim J As Integer
        Dim TempID As Integer
        Dim TempArr() As String
        If Trim(ARowID) = "" Then
            Return True
        End If
        If Atype = 0 Then
            ' For Atype 0 the whole string is one ID. Val stops at the first character that is not
            ' part of a number, so "12-15" becomes 12.
            TempID = CInt(Val(ARowID))
        ElseIf Atype = 1 Then
            TempArr = Split(ARowID.Split(",").GetValue(0), "-")
        End If

        ' For Atype 1 every comma-separated piece is checked, and all of them must be found. With
        ' "3,7", both 3 and 7 must occur as a column-2 tag, or the result is False. Each piece
        ' also goes through Val, so "3-5" is compared as 3.
        TempArr = Split(ARowID, ",")
        Dim TempGrid As FlexCell.Grid = FXMQD.GridM
        If Atype = 0 Then
            Dim Temp As Boolean = False
            ' Column-2 tags are set by the import routines to the row count just after AddItem.
            ' That is the row's own index plus one, so row 9 carries 10.
            For i = 1 To TempGrid.Rows - 1
                If Val(TempGrid.Cell(i, 2).Tag) = TempID Then
                    Temp = True
                End If
            Next
            If Temp = False Then Return False
        ElseIf Atype = 1 Then
            For j = 0 To TempArr.Length - 1
                Dim Temp As Boolean = False
                For i = 1 To TempGrid.Rows - 1
                    If Val(TempGrid.Cell(i, 2).Tag) = Val(TempArr(j)) Then
                        Temp = True
                    End If
                Next
                If Temp = False Then Return False
            Next
        End If

        TempGrid = Nothing
        Return True

    End Function
    ''' <summary>
    ''' Returns the first GridM row whose column-1 tag equals the GUID of AGrid row ARow (the
    ''' temporary-works root by its column-21 tag "4"), or -1. On
    ''' a match, columns 38 and 40 and the GUID as column-3 tag are carried over. A reference
    ''' ("引用单价" or "引用基数") is carried only if the rows it points to still exist.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        Dim TempGrid As FlexCell.Grid = FXMQD.GridM
        For i = 1 To TempGrid.Rows - 1
            ' The Or branch pairs any AGrid row whose column-21 tag is "4" with the first GridM
            ' row tagged "4", whatever the GUIDs. Only the first match is used, because the method
            ' returns inside the loop.
            If TempGrid.Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And TempGrid.Cell(i, 21).Tag = "4") Then
                TempGrid.Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                TempGrid.Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                TempGrid.Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                ' Columns 15 and 16 are filled only when blank, so prices already written by
                ' ImportBudgetNode for provisional items are kept.
                If TempGrid.Cell(i, 15).Text = "" Then TempGrid.Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                If TempGrid.Cell(i, 16).Text = "" Then TempGrid.Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                If AGrid.Cell(ARow, 23).Text = "引用单价" Then

                    ' The reference IDs in the column-15 tag are old column-2 IDs. They are
                    ' carried over only if SearchRowIDExist finds them among the column-2 tags of
                    ' the rebuilt GridM. Otherwise column 23 keeps the text the import gave it.
                    If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                        TempGrid.Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                        TempGrid.Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                    End If

                ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                    If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                        TempGrid.Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                        TempGrid.Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                    End If

                End If
                Return i
            End If
        Next
        TempGrid = Nothing
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a copy of AGrid row ARow as the last row in the subtree of GridM row ANewRow, at
    ''' Alevel levels below it.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i As Integer
        Dim TempLevel As Integer
        Dim TempArr(20) As String
        Dim TempGrid As FlexCell.Grid = FXMQD.GridM
        Dim TempInsertRow As Integer
        TempLevel = TempGrid.Cell(ANewRow, 5).Tag
        TempInsertRow = TempGrid.Rows
        ' The subtree ends at the first later row whose level tag (column 5) is at or above
        ' ANewRow's level. Example: ANewRow at level 3 followed by rows at levels 4, 4 and 3 gives
        ' an insert position of ANewRow+3. If no such row follows, the copy is appended.
        For i = ANewRow + 1 To TempGrid.Rows - 1
            If Val(TempGrid.Cell(i, 5).Tag) <= TempLevel Then
                TempInsertRow = i
                Exit For
            End If
        Next
        If TempInsertRow = TempGrid.Rows Then
            TempGrid.AddItem("", True)
        Else
            TempGrid.InsertRow(TempInsertRow, 1)
        End If
        ' Only GridM's columns are copied. The column-2 tag comes over unchanged from the old
        ' grid.
        For i = 1 To TempGrid.Cols - 1
            TempGrid.Cell(TempInsertRow, i).Text = AGrid.Cell(ARow, i).Text
            TempGrid.Cell(TempInsertRow, i).Tag = AGrid.Cell(ARow, i).Tag
        Next
        ' The cleared tags mark the copy as a row not taken from the tender file: no GUID, no
        ' column-20 flag "1", no column-21 type and no column-22 flag. A later merge will not pair
        ' it by GUID.
        TempGrid.Cell(TempInsertRow, 1).Tag = ""
        TempGrid.Cell(TempInsertRow, 20).Tag = ""
        TempGrid.Cell(TempInsertRow, 21).Tag = ""
        TempGrid.Cell(TempInsertRow, 22).Tag = ""
        TempGrid.Cell(TempInsertRow, 5).Tag = TempLevel + Alevel
        TempGrid = Nothing
    End Sub
    ''' <summary>
    ''' Walks the snapshot grid AGrid in row order. The boolean it returns is never assigned, so it
    ''' is always False.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim TempLevel As Integer

        Dim TempArr(20) As Integer
        Dim LastLevelRow() As Integer
        ' parentRow starts at 0, so rows that come before the first GUID row are never inserted,
        ' because the insert needs parentRow > 0. mypRow stays -1 until a GUID row has been seen.
        Dim mypRow As Integer = -1
        Dim parentRow As Integer = 0
        ReDim LastLevelRow(20)
        Dim TempBool As Boolean
        Dim TempRow As Integer
        Dim TempLevelBefore As Integer
        Dim ApLevel As Integer
        Dim TempGrid As FlexCell.Grid = AGrid
        For i = 0 To 19
            TempArr(i) = -1
            LastLevelRow(i) = -1
        Next
        For i = 1 To TempGrid.Rows - 1

            ApLevel = CInt(TempGrid.Cell(i, 5).Tag)
            'UPDATE为1也更新，并且上一结点也为0时更新
            If TempGrid.Cell(i, 1).Tag <> "" And TempGrid.Cell(i, 20).Tag = "1" Then

                ' SearchRowbyGuid copies the matched cells as a side effect and returns the new
                ' row index, or -1. That value stays in parentRow for the rows without a GUID that
                ' follow.
                parentRow = SearchRowbyGuid(AGrid, i)
                mypRow = TempGrid.Cell(i, 5).Tag
                LastLevelRow(mypRow) = i
                If parentRow = -1 Then
                    For j = mypRow To 19
                        TempArr(j) = -1
                    Next
                End If
            Else

                ' Only rows exactly one level below the last GUID row are re-inserted. Example: a
                ' GUID row at level 4 matched to new row 12 is followed by two level-5 rows. Each
                ' goes to the end of row 12's subtree, so they keep their order. A level-6 row
                ' under them is dropped, and row 1, the root, is never inserted.
                If parentRow <> -1 And i <> 1 Then
                    If mypRow <> -1 And parentRow > 0 And ApLevel = mypRow + 1 Then
                        InsertNewGridM(AGrid, 1, parentRow, i)
                    End If
                End If

            End If
        Next

        TempGrid = Nothing
        Return TempBool
    End Function
    ''' <summary>
    ''' Writes the type-1 management node ID into the root row. It returns True even when the node
    ''' is missing; a message is shown and the update is marked failed.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim strSql As String = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                ' The root gets the same column-20 and column-22 flags as imported rows.
                ' UpdateZjInfo needs the column-20 flag "1" to pair the old root with the new one
                ' by GUID.
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    Public Function ImportTenderFile() As Boolean
        Dim i As Integer
        Dim strSql As String
        strSql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
           
            ' ZT_ZBVersion is set only when the TenderFile table has a row. Otherwise it keeps its
            ' previous value.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
           
        End If
        RST.Close()

        strSql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The project name is written only if GetPRowbyCode finds a "GCMC" row in
            ' FrmMAIN.Grid8, that is, when it returns a value above -1.
            i = GetPRowbyCode("GCMC") ' 保存工程名称
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        strSql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so surrounding spaces do not cause a
            ' mismatch. The early False returns leave RST open, and the caller then closes the
            ' connection.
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
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        ' The spec type is an Integer, so it is concatenated into the SQL text without quoting. If
        ' several nodes share a type, the first row returned is used.
        Dim strSql As String = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Appends two rows at ALevel + 1 to the end of GridM. The rows have no GUID and no other tags.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        Dim Tgrid As FlexCell.Grid
        Tgrid = FXMQD.GridM
        Tgrid.AddItem("", True)
        Tgrid.Cell(Tgrid.Rows - 1, 5).Tag = ALevel + 1
        Tgrid.AddItem("", True)
        Tgrid.Cell(Tgrid.Rows - 1, 5).Tag = ALevel + 1
        Tgrid = Nothing
    End Sub
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim InptLevel As Integer
        ' A local recordset; since VB names are case-insensitive, it hides the shared RST inside
        ' this method. The default cursor does not give RecordCount, so the loop stops on EOF
        ' instead.
        Dim rst As New ADODB.Recordset
        Dim strSql As String = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"

        If rst.State = 1 Then rst.Close()
        rst.Open(strSql, CNN)
        Dim TempGrid As FlexCell.Grid
        Do While rst.EOF = False

            TempGrid = FXMQD.GridM
            ' The level comes from the index code in groups of three characters: "001" gives level
            ' 2 and "001002" gives level 3, under root row 1 at the level ImportManageNode leaves.
            InptLevel = Int(rst.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
            TempGrid.AddItem("", True)

            ' The spec-type root "001" takes the manage node's ID as its GUID and records AType in
            ' the column-21 tag. All other nodes use their own budget node ID.
            If rst.Fields("buno_IdxCode").Value.ToString = "001" Then
                TempGrid.Cell(TempGrid.Rows - 1, 1).Tag = rst.Fields("buno_ManageNodeID").Value.ToString
                TempGrid.Cell(TempGrid.Rows - 1, 21).Tag = AType
            Else
                TempGrid.Cell(TempGrid.Rows - 1, 1).Tag = rst.Fields("buno_BudgetNodeID").Value.ToString
            End If
            ' The column-2 tag is the row's index plus one. SearchRowIDExist checks reference IDs
            ' against these tags.
            TempGrid.Cell(TempGrid.Rows - 1, 2).Tag = TempGrid.Rows
            TempGrid.Cell(TempGrid.Rows - 1, 5).Tag = InptLevel
            TempGrid.Cell(TempGrid.Rows - 1, 10).Tag = "True"
            TempGrid.Cell(TempGrid.Rows - 1, 20).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 22).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 3).Text = rst.Fields("buno_Idx").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 5).Text = rst.Fields("buno_Code").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 6).Text = rst.Fields("buno_Name").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 7).Text = rst.Fields("buno_JobIdentity").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 10).Text = rst.Fields("buno_Unit").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 19).Text = rst.Fields("buno_JobContent").Value.ToString
            ' A quantity is written only for buno_Type "2". A DBNull amount gives "", and any
            ' other value is rewritten through Val and CStr.
            If rst.Fields("buno_Type").Value.ToString = "2" Then
                TempGrid.Cell(TempGrid.Rows - 1, 12).Text = If(IsDBNull(rst.Fields("buno_Amount").Value), "", CStr(Val(rst.Fields("buno_Amount").Value)))
            End If


            ' For provisional-price items, a zero or DBNull price leaves columns 15 and 16 blank.
            ' SearchRowbyGuid fills blank cells with the old values and leaves any price set here
            ' alone.
            If rst.Fields("buno_BudgetType").Value.ToString = "1" Then '暂定价项目
                TempGrid.Cell(TempGrid.Rows - 1, 23).Text = "暂定价项目"
                If IsDBNull(rst.Fields("buno_BidPriceHyder").Value) Then
                   
                ElseIf Val(rst.Fields("buno_BidPriceHyder").Value) <> 0 Then
                  
                    TempGrid.Cell(TempGrid.Rows - 1, 15).Text = rst.Fields("buno_BidPriceHyder").Value.ToString
                 
                End If
                If IsDBNull(rst.Fields("buno_EquPriceHyder").Value) Then

                ElseIf Val(rst.Fields("buno_EquPriceHyder").Value) <> 0 Then
                    
                    TempGrid.Cell(TempGrid.Rows - 1, 16).Text = rst.Fields("buno_EquPriceHyder").Value.ToString
                    
                End If
            End If
            TempGrid.Cell(TempGrid.Rows - 1, 20).Text = rst.Fields("buno_Memo").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 48).Text = rst.Fields("buno_PonitBill").Value.ToString
            TempGrid = Nothing
            rst.MoveNext()

        Loop
        rst.Close()
        Return True
    End Function
    Public Function ImportMeasuresNode() As Boolean
        Dim InptLevel As Integer
        Dim rst As New ADODB.Recordset
        Dim strSql As String = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If rst.State = 1 Then rst.Close()
        rst.Open(strSql, CNN)
        Dim TempGrid As FlexCell.Grid
        Do While rst.EOF = False

            TempGrid = FXMQD.GridM
            ' Levels follow the same rule as budget nodes: code length divided by three, plus one.
            InptLevel = Int(rst.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
            TempGrid.AddItem("", True)

            If rst.Fields("meno_IdxCode").Value.ToString = "001" Then
                ' The measures root gets a fresh GUID on every run, so SearchRowbyGuid matches it
                ' by its column-21 tag "4" instead.
                TempGrid.Cell(TempGrid.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                TempGrid.Cell(TempGrid.Rows - 1, 21).Tag = "4"
            Else
                TempGrid.Cell(TempGrid.Rows - 1, 1).Tag = rst.Fields("meno_MeasuresNodeID").Value.ToString
                TempGrid.Cell(TempGrid.Rows - 1, 21).Tag = rst.Fields("meno_BudgetType").Value.ToString
            End If
            TempGrid.Cell(TempGrid.Rows - 1, 2).Tag = TempGrid.Rows
            TempGrid.Cell(TempGrid.Rows - 1, 5).Tag = InptLevel
            TempGrid.Cell(TempGrid.Rows - 1, 10).Tag = "True"
            ' The column-17 tag holds "hyder,under", with an empty side for a zero value. Example:
            ' 120 and 80 give "120,80", 0 and 80 give ",80", 120 and 0 give "120,", and both zero
            ' give ",".
            If Val(rst.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                TempGrid.Cell(TempGrid.Rows - 1, 17).Tag = rst.Fields("meno_BidPriceHyder").Value.ToString
            End If

            If Val(rst.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                TempGrid.Cell(TempGrid.Rows - 1, 17).Tag = TempGrid.Cell(TempGrid.Rows - 1, 17).Tag & "," & rst.Fields("meno_BidPriceUnder").Value.ToString
            Else
                TempGrid.Cell(TempGrid.Rows - 1, 17).Tag = TempGrid.Cell(TempGrid.Rows - 1, 17).Tag & ","
            End If
            TempGrid.Cell(TempGrid.Rows - 1, 20).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 22).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 3).Text = rst.Fields("meno_Idx").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 5).Text = rst.Fields("meno_Code").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 6).Text = rst.Fields("meno_Name").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 7).Text = rst.Fields("meno_JobIdentity").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 10).Text = rst.Fields("meno_Unit").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 19).Text = rst.Fields("meno_JobContent").Value.ToString
            If rst.Fields("meno_Type").Value.ToString = "2" Then
                TempGrid.Cell(TempGrid.Rows - 1, 12).Text = If(IsDBNull(rst.Fields("meno_Amount").Value), "", CStr(Val(rst.Fields("meno_Amount").Value)))
            End If
            TempGrid.Cell(TempGrid.Rows - 1, 20).Text = rst.Fields("meno_Memo").Value.ToString
            TempGrid = Nothing
            rst.MoveNext()

        Loop
        rst.Close()
        Return True
    End Function

    Public Function ImportOtherNode() As Boolean
        Dim InptLevel As Integer
        Dim rst As New ADODB.Recordset
        Dim strSql As String = "select * from td_OtherNode   order by otno_IdxCode asc"

        If rst.State = 1 Then rst.Close()
        rst.Open(strSql, CNN)
        Dim TempGrid As FlexCell.Grid
        Do While rst.EOF = False
            ' The "001" root of the other-items table is skipped, so no row stands for it.
            If rst.Fields("otno_IdxCode").Value.ToString = "001" Then
                rst.MoveNext()
                Continue Do
            End If
            TempGrid = FXMQD.GridM
            ' No +1 is added here, so "001002" gives level 2. That is the same level that "001"
            ' roots get in ImportBudgetNode and ImportMeasuresNode.
            InptLevel = Int(rst.Fields("otno_IdxCode").Value.ToString.Length / 3)

            TempGrid.AddItem("", True)

            TempGrid.Cell(TempGrid.Rows - 1, 1).Tag = rst.Fields("otno_OtherNodeID").Value.ToString
            ' Val turns the type into a number. A DBNull or non-numeric type therefore becomes 0
            ' in the column-21 tag.
            TempGrid.Cell(TempGrid.Rows - 1, 21).Tag = Val(rst.Fields("otno_Type").Value)
            TempGrid.Cell(TempGrid.Rows - 1, 2).Tag = TempGrid.Rows
            TempGrid.Cell(TempGrid.Rows - 1, 5).Tag = InptLevel
            TempGrid.Cell(TempGrid.Rows - 1, 10).Tag = "True"
            TempGrid.Cell(TempGrid.Rows - 1, 20).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 22).Tag = 1
            TempGrid.Cell(TempGrid.Rows - 1, 3).Text = rst.Fields("otno_Idx").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 6).Text = rst.Fields("otno_Name").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 10).Text = rst.Fields("otno_Unit").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 12).Text = If(IsDBNull(rst.Fields("otno_Amount").Value), "", CStr(Val(rst.Fields("otno_Amount").Value)))
            TempGrid.Cell(TempGrid.Rows - 1, 15).Text = rst.Fields("otno_Price").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 17).Text = rst.Fields("otno_Total").Value.ToString
            TempGrid.Cell(TempGrid.Rows - 1, 20).Text = rst.Fields("otno_Memo").Value.ToString
            TempGrid = Nothing
            rst.MoveNext()

        Loop
        rst.Close()
        Return True
    End Function

    ''' <summary>
    ''' Merges the td_BasicList materials into FCLK.GRID1 by the code in column 1. Matching rows are
    ''' updated and locked, and codes with no match are appended.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim b As Boolean
        Dim rst As New ADODB.Recordset
        Dim strSql As String = "select * from td_BasicList   "
        If rst.State = 1 Then rst.Close()
        Dim grid As FlexCell.Grid = FCLK.GRID1
        rst.Open(strSql, CNN)
        ' The provisional marker and tender GUID are first cleared on every row. After this, only
        ' materials that are still provisional in this tender file get them back.
        For i = 1 To grid.Rows - 1
            grid.Cell(i, GRID_COL("暂定材料")).Text = ""
            grid.Cell(i, GRID_COL("招标材料GUID")).Text = ""
            grid.Locked = False
        Next
        Do While rst.EOF = False
            b = False

            grid.AutoRedraw = True
            grid.Refresh()
            ' The search does not stop at the first match, so every row with the same code is
            ' updated and locked.
            For i = 1 To grid.Rows - 1
                If grid.Cell(i, 1).Text = rst.Fields("bali_Code").Value.ToString Then
                    grid.Cell(i, 2).Text = rst.Fields("bali_Name").Value.ToString
                    grid.Cell(i, 3).Text = rst.Fields("bali_Spec").Value.ToString
                    grid.Cell(i, 4).Text = rst.Fields("bali_Unit").Value.ToString
                    grid.Cell(i, 8).Text = rst.Fields("bali_Price").Value.ToString
                    If Val(rst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        grid.Cell(i, 7).Text = rst.Fields("bali_PriceHyder").Value.ToString
                    End If
                    grid.Cell(i, GRID_COL("备注")).Text = rst.Fields("bali_Memo").Value.ToString
                    '“暂定材料”列
                    If rst.Fields("bali_State").Value.ToString = "2" Then
                        grid.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                        grid.Cell(i, GRID_COL("招标材料GUID")).Text = rst.Fields("bali_BasicListID").Value.ToString
                        grid.Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    grid.Row(i).Locked = True
                    b = True
                End If
            Next
            If b = False Then
                grid.AddItem("", True)
                grid.Cell(grid.Rows - 1, 1).Text = rst.Fields("bali_Code").Value.ToString
                grid.Cell(grid.Rows - 1, 2).Text = rst.Fields("bali_Name").Value.ToString
                grid.Cell(grid.Rows - 1, 3).Text = rst.Fields("bali_Spec").Value.ToString
                grid.Cell(grid.Rows - 1, 4).Text = rst.Fields("bali_Unit").Value.ToString
                grid.Cell(grid.Rows - 1, 8).Text = rst.Fields("bali_Price").Value.ToString
                If Val(rst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                    ' The search loop has no Exit For, so i ends at the row count taken before
                    ' AddItem. That is the index of the row just appended. Example: with rows 0–9,
                    ' i is 10 and the new row is 10.
                    grid.Cell(i, 7).Text = rst.Fields("bali_PriceHyder").Value.ToString
                End If
                grid.Cell(grid.Rows - 1, GRID_COL("备注")).Text = rst.Fields("bali_Memo").Value.ToString

                '“暂定材料”列
                If rst.Fields("bali_State").Value.ToString = "2" Then
                    grid.Cell(grid.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                    grid.Cell(grid.Rows - 1, GRID_COL("招标材料GUID")).Text = rst.Fields("bali_BasicListID").Value.ToString
                    grid.Cell(i, GRID_COL("主材")).Text = 1
                End If
                grid.Row(i).Locked = True

            End If
            rst.MoveNext()
        Loop
        grid.AutoRedraw = True
        grid.Refresh()
        grid = Nothing
        rst.Close()
        Return True
    End Function

    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        ' Fetches one td_AuditPara value by name.
        Dim strSql As String = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        ' Under Resume Next, a missing parameter or a value that cannot convert to String skips
        ' this Return. The function then returns Nothing, which gives an empty string when
        ' concatenated.
        Return RST.Fields("aupa_ParaValue").Value

    End Function
    Public Sub xmxx()
        With FrmMAIN.GridZB
            ' Example: AQSCRate "2" shows "2%". With YQXRate "50" the second cell shows "5%". With
            ' AssurePrice 2 and ZRXRate 3 the third cell shows 60.
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%" '安全生产费
            .Cell(2, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"  '预见费
            .Cell(3, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10 '担保保额
        End With
    End Sub
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim strSql As String = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSql, CNN, 3, 1)
        ' Under Resume Next, a missing project row or memo field leaves the rich text box as it
        ' was.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

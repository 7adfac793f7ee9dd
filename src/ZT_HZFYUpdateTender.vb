' Refreshes the open project's bill grid FXMQD.GridM from a tender database while carrying over
' values already entered against its rows. Button_Click saves the project to a new path, snapshots
' the grid, connects through the shared CNN and RST objects, and checks that the tender's project
' GUID equals ZT_PGuid. It then rebuilds the grid from the manage, budget, measures and other node
' tables and refreshes the material grid and project info. UpdateZjInfo walks the snapshot,
' matches tender rows to rebuilt rows by GUID through SearchRowbyGuid, and reinserts the user's
' own child rows with InsertNewGridM. Rows keep their meaning in cell tags: column 1 holds the
' node GUID, column 2 a row number, column 5 the level, and column 20 "1" marks a tender row.
Imports System.Xml
Imports ADODB.DataTypeEnum
Imports ADODB.Recordset
Imports ADODB.Command
Imports ADODB.CursorTypeEnum
Imports ADODB.Connection
Imports ADODB.LockTypeEnum
Public Class ZT_HZFYUpdateTender
    ''' <summary>
    ''' Button_Click sets this to True at the start. A failed Savefile clears it and the update
    ''' stops; a missing manage or spec node also clears it but the import keeps going, and only
    ''' this flag decides between the success and failure endings.
    ''' </summary>
    Dim mysuccess As Boolean

    ''' <summary>
    ''' Writes the project XML at the current path to AOutPath, then points Stpath at the new file
    ''' before baocun saves. A failed copy restores Stpath, clears mysuccess and stops the update.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        On Error GoTo SaveFailed
        Dim AXMLDocument As XmlDocument
        AXMLDocument = New Xml.XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        AXMLDocument.Load(Stpath1)
        AXMLDocument.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Runs the whole update. The order matters: snapshot before the grid is cut, GUID check before
    ''' any import, every node table loaded before UpdateZjInfo searches the grid, and the
    ''' connection closed on every path after it is opened.
    ''' </summary>
    Public Sub Button_Click()
        Dim ii, j As Integer


        Dim tmpGrid As New FlexCell.Grid
        Dim GUID As String
        ' The tender file must exist and a save path must be given before anything is touched;
        ' either check failing leaves the project unchanged.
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
        Dim mysourcepath As String = UpdateTenderfrm.TextBox1.Text
        Dim mydestpath As String = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' The project is written to the new path before the import, so a mismatched or failing
        ' tender file later still leaves that saved copy in place.
        Savefile(mydestpath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        '保存当前的预算科目
        tmpGrid.Rows = 1
        tmpGrid.Cols = 50

        With FXMQD.GridM
            For ii = 1 To .Rows - 1
                tmpGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    tmpGrid.Cell(ii, j).Text = .Cell(ii, j).Text
                    tmpGrid.Cell(ii, j).Tag = .Cell(ii, j).Tag
                Next
            Next
        End With

        ' The tender file is copied to ZT_TempPath before the connection is opened, and this
        ' happens whatever the GUID check below decides.
        FileCopy(mysourcepath, ZT_TempPath)

        connectdatebase()

        GUID = GetTenderGuid()

        ' ZT_PGuid still holds the GUID of the loaded project at this point; ImportTenderFile
        ' overwrites it only after this check has passed.
        If ZT_PGuid <> GUID Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' On failure the connection is closed and the sub returns before the grid is cut.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags stay in their import state until UpdateZjInfo has run. YNCX goes back to
        ' True only on the success path.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.GridM.AutoRedraw = False
        ' Cutting to two rows keeps the header and row 1, which ImportManageNode fills; every
        ' later import appends below it.
        FXMQD.GridM.Rows = 2
        Call ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' The three spec types 1, 2 and 11 are imported in this order. A missing node shows a
        ' message and fails the update, but the next type is still tried.
        GUID = GetGuidByAtype(1)
        If GUID <> "" Then
            Call ImportBudgetNode(GUID, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        GUID = GetGuidByAtype(2)
        If GUID <> "" Then
            Call ImportBudgetNode(GUID, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        GUID = GetGuidByAtype(11)
        If GUID <> "" Then
            Call ImportBudgetNode(GUID, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        Call ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        Call ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        Call ImportBasicList()

        Call xmxx()
        Getzbbzsm()

        UpdateTenderfrm.ProgressBar1.Value = 80
        ' UpdateZjInfo runs after all node tables are loaded, because SearchRowbyGuid scans the
        ' whole rebuilt grid for each snapshot row.
        Call freshAmount()
        Call UpdateZjInfo(tmpGrid)

        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' On success the grid is locked and redrawn and the form is closed. On failure the
        ' imported rows stay in the grid with redraw switched back on.
        If mysuccess Then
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

        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Returns proj_ProjectID of the first td_Project record, or "" after a message when the table
    ''' is empty.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim AStr As String
        AStr = "select * from td_Project  "
        ' RST is shared by every query here, so it is closed first if open (State 1 is
        ' adStateOpen). A static cursor is used so RecordCount gives a real count.
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function

    ''' <summary>
    ''' Checks that every row number in ARowID appears as a column 2 tag in GridM. Blank input
    ''' counts as found, and an Atype other than 0 or 1 also returns True. Type 0 takes one number.
    ''' Type 1 takes a comma list, and "3,7" is True only when both 3 and 7 are present. Comparison
    ''' goes through Val, so "7" and "7.0" match.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim ARowArray() As String
        Dim ii, jj As Integer
        Dim locrowid As Integer
        Dim tmpfalg As Boolean
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If

        If Atype = 0 Then
            locrowid = Val(ARowID)
        ElseIf Atype = 1 Then
            ARowArray = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' The comma split here is the list the type 1 loop checks.
        ARowArray = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                tmpfalg = False
                ' The search does not stop at the first hit; a single matching row anywhere is
                ' enough.
                For ii = 1 To .Rows - 1

                    If Val(.Cell(ii, 2).Tag) = locrowid Then
                        tmpfalg = True
                    End If

                Next
                If tmpfalg = False Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                For jj = 0 To ARowArray.Length - 1
                    tmpfalg = False
                    For ii = 1 To .Rows - 1

                        If Val(.Cell(ii, 2).Tag) = Val(ARowArray(jj)) Then
                            tmpfalg = True
                        End If

                    Next
                    If tmpfalg = False Then
                        SearchRowIDExist = False
                        Exit Function
                    End If
                Next
            End If
        End With
        SearchRowIDExist = True
    End Function

    ''' <summary>
    ''' Finds the reloaded row with the same GUID (column 1 tag) as snapshot row ARow and returns
    ''' its index, or -1; the temporary-works root matches by its column 21 tag "4" instead.
    ''' It copies back columns 38 and 40. A reference type ("引用单价" or "引用基数") is
    ''' copied back only when every row it points to still exists.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim ii As Integer
        With FXMQD.GridM
            For ii = 1 To .Rows - 1
                ' The first matching row wins. When both rows carry column 21 tag "4", they match
                ' even if their GUIDs differ.
                If .Cell(ii, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(ii, 21).Tag = "4") Then
                    ' The snapshot GUID is kept in column 3's tag of the rebuilt row.
                    .Cell(ii, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(ii, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(ii, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 are filled only where the import left them empty. The
                    ' budget import fills them only for provisional price rows with a non-zero
                    ' price, so those keep the tender's values while other rows get the earlier
                    ' ones back.
                    If .Cell(ii, 15).Text = "" Then .Cell(ii, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(ii, 16).Text = "" Then .Cell(ii, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' The row numbers in column 15's tag are checked against the rebuilt
                        ' grid's column 2 tags, which the import renumbered. A reference survives
                        ' only if those numbers still exist.
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                            .Cell(ii, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(ii, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then

                            .Cell(ii, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(ii, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If

                    End If
                    SearchRowbyGuid = ii
                    Exit Function
                End If
            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Inserts a copy of snapshot row ARow into GridM as the last row of the subtree under ANewRow.
    ''' The copy's level is ANewRow's level plus Alevel.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)

        Dim NewRow As Integer
        Dim ii As Integer
        Dim tmpvalue(20) As String
        Dim newLevel As Integer
        With FXMQD.GridM
            newLevel = .Cell(ANewRow, 5).Tag
            NewRow = .Rows
            ' The subtree ends at the first row below whose level is not deeper. Example: ANewRow
            ' at level 2 followed by levels 3, 3, 2; the copy goes in front of the level 2 row.
            ' When no such row exists, it is appended.
            For ii = ANewRow + 1 To .Rows - 1
                If Val(.Cell(ii, 5).Tag) <= newLevel Then
                    NewRow = ii
                    Exit For
                End If
            Next
            If NewRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(NewRow, 1)
            End If

            ' Every column is copied, tags included, up to GridM's column count.
            For ii = 1 To .Cols - 1
                .Cell(NewRow, ii).Text = AGrid.Cell(ARow, ii).Text
                .Cell(NewRow, ii).Tag = AGrid.Cell(ARow, ii).Tag
            Next
            ' Clearing the GUID and the tender markers in columns 20 to 22 makes the copy a user
            ' row again. A later snapshot pass will not treat it as a tender row.
            .Cell(NewRow, 1).Tag = ""

            .Cell(NewRow, 20).Tag = ""
            .Cell(NewRow, 21).Tag = ""
            .Cell(NewRow, 22).Tag = ""
            ' The level comes from the rebuilt row, not from the snapshot. Each new copy is deeper
            ' than ANewRow, so the next copy lands after it and sibling order is kept.
            .Cell(NewRow, 5).Tag = newLevel + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks snapshot AGrid top to bottom. A row with a GUID and column 20 tag "1" is a tender row
    ''' and is matched into GridM, which also restores its values. A following non-tender row is
    ''' reinserted only when its level is exactly one deeper than the last tender row and that row
    ''' was found. Rows under an unmatched tender row, rows deeper than one level, and rows before
    ''' the first tender row are dropped. No return value is assigned.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j, AGridLevel, lastLevel, ANewRow, mlevel As Integer
        Dim tmpvalue(20) As Integer
        Dim pvalue(20) As Integer
        Dim tmpGrid As FlexCell.Grid

        lastLevel = -1
        ANewRow = 0
        Dim jswc As Boolean
        tmpGrid = AGrid
        With tmpGrid
            For i = 0 To 19
                tmpvalue(i) = -1
                pvalue(i) = -1
            Next
            For i = 1 To .Rows - 1
                ' Levels come from column 5's tag, which the imports write as the index code
                ' length divided by 3, plus 1 for budget and measures rows.
                AGridLevel = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    ANewRow = SearchRowbyGuid(AGrid, i)
                    lastLevel = .Cell(i, 5).Tag
                    ' The level is used as an index into arrays of 21 entries.
                    pvalue(lastLevel) = i

                    If ANewRow = -1 Then
                        For j = lastLevel To 19
                            tmpvalue(j) = -1
                        Next
                    End If
                Else
                    If ANewRow <> -1 Then
                        ' Snapshot row 1 is skipped here; in the rebuilt grid it is the manage
                        ' node row.
                        If i <> 1 Then

                            ' ANewRow > 0 also rejects the starting value 0, so nothing is
                            ' inserted until a tender row has been matched.
                            If lastLevel <> -1 And ANewRow > 0 And AGridLevel = lastLevel + 1 Then
                                InsertNewGridM(AGrid, 1, ANewRow, i)
                            End If
                        End If

                    End If

                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Puts the type-1 manage node ID on row 1 and marks it as a tender row. A missing node shows
    ''' a message and fails the update; the result is still True.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim AStr As String
        AStr = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then

            With FXMQD.GridM

                ' Row 1 exists because Button_Click cut the grid to two rows just before this
                ' call.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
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
    ''' <summary>
    ''' Reads three tables in order: the file version into ZT_ZBVersion, then the project GUID into
    ''' ZT_PGuid and the project name into FrmMAIN.Grid8, then the area check. Returns False with a
    ''' message on a missing project, a missing version record, or an area mismatch.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim AStr, TempStr As String
        Dim ARow, j As Integer

        AStr = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        AStr = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The name is written only if a parameter row with code "GCMC" is found (index > -1).
            ARow = GetPRowbyCode("GCMC")

            If ARow > -1 Then
                FrmMAIN.Grid8.Cell(ARow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If

        Else
            MsgBox("招标文件项目信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If

        AStr = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then

            ' Both sides are trimmed, so IDs that differ only by surrounding spaces are accepted.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("vein_AreaID").Value.ToString + "）")
                ImportTenderFile = False
                Exit Function
            End If


        Else
            MsgBox("版本控制信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If
        RST.Close()

        Return True
    End Function

    ''' <summary>
    ''' Returns the first manage node ID with the given mano_SpecType, or "" when there is none.
    ''' Button_Click treats "" as a missing spec node.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim AStr As String
        AStr = "select * from td_ManageNode  where mano_SpecType= " + CStr(ASpecType)
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString

        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows, both one level below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    ''' <summary>
    ''' Appends one grid row per budget node of the manage node AGuid, in index code order. The
    ''' recordset is opened with default options and read with an EOF loop rather than RecordCount.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean

        Dim AStr As String
        Dim RBudgetNode As New ADODB.Recordset()
        Dim keyRow, mlevel As Integer
        ' Single quotes are doubled so the GUID stays inside the SQL string literal.
        AStr = "select * from td_BudgetNode  where buno_ManageNodeID='" + Replace(AGuid, "'", "''") + "' order by buno_IdxCode asc"
        If RBudgetNode.State = 1 Then
            RBudgetNode.Close()
        End If

        RBudgetNode.Open(AStr, CNN)
        While Not RBudgetNode.EOF

            With FXMQD.GridM
                ' The level grows by one per three characters of index code: "001" gives 2 and
                ' "001002" gives 3, so every section sits below the level-1 manage row.
                mlevel = Int(RBudgetNode.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)

                ' The root row takes the manage node ID as its GUID and the spec type in column
                ' 21. This is what snapshot rows of that section are matched against.
                If RBudgetNode.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RBudgetNode.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RBudgetNode.Fields("buno_BudgetNodeID").Value.ToString
                End If

                ' After AddItem, .Rows is the new row's index plus one. For example, with rows 0
                ' and 1 present, the new row 2 gets tag 3. SearchRowIDExist looks these numbers
                ' up.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = CStr(mlevel)
                .Cell(.Rows - 1, 10).Tag = "True"

                ' Columns 20 and 22 tagged 1 mark the row as a tender row; UpdateZjInfo only
                ' matches rows where column 20 reads "1".
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RBudgetNode.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RBudgetNode.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RBudgetNode.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RBudgetNode.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RBudgetNode.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RBudgetNode.Fields("buno_JobContent").Value.ToString

                If RBudgetNode.Fields("buno_Type").Value.ToString = "2" Then

                    ' The quantity is filled only for nodes of type "2". A null gives "", and
                    ' anything else is normalised through Val, so "12.50" becomes "12.5".
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RBudgetNode.Fields("buno_Amount").Value), "", CStr(Val(RBudgetNode.Fields("buno_Amount").Value)))

                End If

                ' Provisional price nodes get the label in column 23. Columns 15 and 16 are set
                ' only from non-null, non-zero values; otherwise they stay empty and
                ' SearchRowbyGuid may fill them from the snapshot.
                If RBudgetNode.Fields("buno_BudgetType").Value.ToString = "1" Then

                    .Cell(.Rows - 1, 23).Text = "暂定价项目"

                    If IsDBNull(RBudgetNode.Fields("buno_BidPriceHyder").Value) Then

                    Else
                        If Val(RBudgetNode.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RBudgetNode.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RBudgetNode.Fields("buno_EquPriceHyder").Value) Then

                    Else
                        If Val(RBudgetNode.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RBudgetNode.Fields("buno_EquPriceHyder").Value.ToString
                        End If

                    End If
                End If

                .Cell(.Rows - 1, 20).Text = RBudgetNode.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RBudgetNode.Fields("buno_PonitBill").Value.ToString

            End With
            RBudgetNode.MoveNext()
        End While
        RBudgetNode.Close()
        Return True

    End Function

    ''' <summary>
    ''' Same row layout as ImportBudgetNode for the construction measures table, with level = length
    ''' / 3 + 1. The differences are the root GUID and the price bounds in column 17's tag.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim AStr As String
        Dim RMeasuresNode As New ADODB.Recordset()
        Dim keyRow, mlevel As Integer
        AStr = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RMeasuresNode.State = 1 Then
            RMeasuresNode.Close()
        End If
        RMeasuresNode.Open(AStr, CNN)
        While Not RMeasuresNode.EOF

            With FXMQD.GridM
                mlevel = Int(RMeasuresNode.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RMeasuresNode.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' A new GUID is made on every run, so SearchRowbyGuid matches this root by its
                    ' column 21 tag "4" instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RMeasuresNode.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RMeasuresNode.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = CStr(mlevel)
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag becomes "upper,lower"; an upper of 10 with a lower of 5 gives
                ' "10,5", and a zero lower gives "10,".
                If Val(RMeasuresNode.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RMeasuresNode.Fields("meno_BidPriceHyder").Value.ToString

                End If
                If Val(RMeasuresNode.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RMeasuresNode.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","

                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RMeasuresNode.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RMeasuresNode.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RMeasuresNode.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RMeasuresNode.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RMeasuresNode.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RMeasuresNode.Fields("meno_JobContent").Value.ToString

                If RMeasuresNode.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RMeasuresNode.Fields("meno_Amount").Value), "", CStr(Val(RMeasuresNode.Fields("meno_Amount").Value)))

                End If
                .Cell(.Rows - 1, 20).Text = RMeasuresNode.Fields("meno_Memo").Value.ToString
            End With
            RMeasuresNode.MoveNext()
        End While
        RMeasuresNode.Close()
        Return True

    End Function
    ''' <summary>
    ''' Appends the other-items rows but skips the root "001". The level is the index code length /
    ''' 3 without the +1, so "001002" gets level 2, the same as the budget roots.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim AStr As String
        Dim ROtherNode As New ADODB.Recordset()
        Dim keyRow, mlevel As Integer
        AStr = "select * from td_OtherNode   order by otno_IdxCode asc"
        If ROtherNode.State = 1 Then
            ROtherNode.Close()
        End If

        ROtherNode.Open(AStr, CNN)
        While Not ROtherNode.EOF
            If ROtherNode.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' MoveNext has to run in both branches, or the loop would never leave a "001"
                ' record.
                ROtherNode.MoveNext()
            Else

                With FXMQD.GridM
                    mlevel = Int(ROtherNode.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = ROtherNode.Fields("otno_OtherNodeID").Value.ToString
                    ' Column 21 holds the item type as a number through Val; the unit price goes
                    ' to column 15 and the total to column 17.
                    .Cell(.Rows - 1, 21).Tag = Val(ROtherNode.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = CStr(mlevel)
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = ROtherNode.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = ROtherNode.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = ROtherNode.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(ROtherNode.Fields("otno_Amount").Value), "", CStr(Val(ROtherNode.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = ROtherNode.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = ROtherNode.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = ROtherNode.Fields("otno_Memo").Value.ToString

                End With
                ROtherNode.MoveNext()
            End If
        End While
        ROtherNode.Close()
        Return True
    End Function


    ''' <summary>
    ''' Refreshes the material grid FCLK.GRID1 from td_BasicList. Provisional markers are cleared
    ''' first, then each record updates every row whose code in column 1 matches, or appends a new
    ''' row when none does. Touched rows are locked.
    ''' </summary>
    Public Function ImportBasicList() As Boolean

        Dim AStr As String
        Dim RBasicList As New ADODB.Recordset()
        Dim isExit As Boolean
        AStr = "select * from td_BasicList   "
        If RBasicList.State = 1 Then
            RBasicList.Close()
        End If
        With FCLK.GRID1

            RBasicList.Open(AStr, CNN)
            ' All rows lose their provisional label and tender GUID first, so a material that is
            ' no longer provisional in this tender does not keep the mark.
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""

                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            While Not RBasicList.EOF
                isExit = False

                ' The scan does not stop at a match, so duplicate codes in the grid are all
                ' updated.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RBasicList.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RBasicList.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RBasicList.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RBasicList.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RBasicList.Fields("bali_Price").Value.ToString
                        ' A zero or empty upper price leaves column 7 as it was.
                        If Val(RBasicList.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RBasicList.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RBasicList.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional price material. It stores the tender's
                        ' record ID and sets the main-material column to 1.
                        If RBasicList.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RBasicList.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        .Row(i).Locked = True
                        isExit = True
                    End If
                Next
                ' When the scan finds no match, i ends at the old row count. After AddItem that is
                ' the new row's index, so the cells written through i below land on the appended
                ' row.
                If isExit = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RBasicList.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RBasicList.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RBasicList.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RBasicList.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RBasicList.Fields("bali_Price").Value.ToString
                    If Val(RBasicList.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RBasicList.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RBasicList.Fields("bali_Memo").Value.ToString
                    If RBasicList.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RBasicList.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If

                    .Row(i).Locked = True
                End If
                RBasicList.MoveNext()
            End While
            .AutoRedraw = True
            .Refresh()
        End With

        RBasicList.Close()
        Return True

    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue of the audit parameter named ASpecType. Because errors are skipped, a
    ''' missing record leaves the function's default result instead of raising.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim AStr As String
        Dim XMstr As String
        AStr = "select * from td_AuditPara  where aupa_ParaName= '" + Replace(ASpecType, "'", "''") + "'"

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills column 3 of rows 1 to 4 of FrmMAIN.GridZB from four or five audit parameters.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") + "%"
            ' The stored value is divided by 10 before the percent sign, so "25" shows as "2.5%".
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            ' This cell is the product of two parameters times 10; for example, 2 and 3 give 60.
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub


    ''' <summary>
    ''' Copies Proj_Memo of the first td_Project record into the main form's rich text box. Errors
    ''' are skipped, and no value is returned.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim XMstr As String
        Dim AStr As String
        AStr = "select * from td_Project "

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(AStr, CNN, adOpenStatic, adLockReadOnly)

        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class

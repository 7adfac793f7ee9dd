' Updates the open project from a tender database. It backs up the project XML to a new path and
' snapshots the FXMQD.GridM rows into a temporary grid. It then opens a copy of the tender file,
' checks that the tender's project ID matches ZT_PGuid, and rebuilds GridM from the tender's
' management, budget, measures and other nodes before refreshing the FCLK.GRID1 material list.
' UpdateZjInfo then matches snapshot rows to new rows by their column 1 tag, carrying over priced
' values and re-inserting child rows. The readers share CNN and mostly reuse the shared RST, so
' each closes RST before reopening it. mysuccess gathers failures from every step and decides at
' the end whether the grid is locked and the form closed.
Imports ADODB
Imports System.Xml
Imports FlexCell

Public Class ZT_BELBENIXUpdateTender
    '检查是否组成功标记
    Private mysuccess As Boolean
    ''' <summary>
    ''' Copies the current project XML to the new save path. Stpath is switched to that path before
    ''' CLBCGC.baocun runs, while the old file stays as the backup. A failed load or save restores
    ''' Stpath, clears mysuccess and stops the update.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' Failures in Load, Save or baocun all jump here. By then Stpath may already point at
        ' AOutPath, which is why the handler puts Stpath1 back.
        On Error GoTo SaveFailed
        Dim xml1 As XmlDocument
        xml1 = New XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' Load reads from Stpath1, the path in effect before the switch, so the old file is read
        ' and written unchanged to the new path.
        xml1.Load(Stpath1) '载入XML文件
        xml1.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    Public Sub Button_Click()
        Dim i As Integer, j As Integer
        Dim GridT As Grid
        GridT = New Grid
        ' Only the tender file must exist. The save path is only checked for being non-empty, and
        ' a bad path surfaces later as a failure inside Savefile.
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
        Dim AFilePath As String
        Dim ASaveFilePath As String
        AFilePath = UpdateTenderfrm.TextBox1.Text
        ASaveFilePath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' mysuccess is cleared by a failed backup, which stops the update, or when no unit project
        ' is chosen or a section's management node is missing, where the rest of the import still
        ' runs.
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(ASaveFilePath)
        ' Only a failed backup aborts here. At this point GridM has not been touched, so stopping
        ' leaves the loaded project as it was.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' GridT starts with just its header row, so each AddItem puts snapshot row i at the same
        ' index as GridM row i. The snapshot must be taken before GridM.Rows is cut to 2 below,
        ' because UpdateZjInfo reads the old rows from it.
        GridT.Rows = 1
        GridT.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                GridT.AddItem("", True)
                For j = 1 To .Cols - 1
                    GridT.Cell(i, j).Text = .Cell(i, j).Text
                    GridT.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' The tender file is copied to ZT_TempPath before the connection is opened, and the
        ' selected file is not opened directly here.
        FileCopy(AFilePath, ZT_TempPath)
        connectdatebase()
        Dim FTenderGuid As String
        ' The match has to be tested before ImportTenderFile, which overwrites ZT_PGuid with the
        ' tender's own ID. An empty td_Project gives "" here, which fails the test unless ZT_PGuid
        ' is also empty.
        FTenderGuid = GetTenderGuid()
        If FTenderGuid <> ZT_PGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A failed tender check only closes the connection. The backup has been written, but GridM
        ' still holds the old rows.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These three flags are changed for the duration of the import. cxjsing and YNsrdeh are
        ' restored after UpdateZjInfo, while YNCX returns to True only in the success branch.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.GridM.AutoRedraw = False
        ' Cutting Rows to 2 keeps only the header and row 1. ImportManageNode tags row 1, and
        ' every imported section is appended after it.
        FXMQD.GridM.Rows = 2
        ' GetGuidByAtype reads under DWGCGUID, so this call must come before it.
        If ImportManageNode() = False Then mysuccess = False

        Dim Manguid As String
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Each section is looked up by mano_SpecType (1, 2, then 11), so the grid holds those
        ' sections in that order, followed by measures and other nodes. A missing section shows a
        ' message and clears mysuccess, but the later sections are still imported.
        Manguid = GetGuidByAtype(1)
        If Manguid <> "" Then
            ImportBudgetNode(Manguid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If


        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        Manguid = GetGuidByAtype(2)
        If Manguid <> "" Then
            ImportBudgetNode(Manguid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        Manguid = GetGuidByAtype(11)
        If Manguid <> "" Then
            ImportBudgetNode(Manguid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' The return values of these three importers are not checked. Each one returns True once
        ' its recordset loop ends.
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
        ' UpdateZjInfo searches the whole of GridM for matches, so it must run after every section
        ' has been appended.
        freshAmount()
        UpdateZjInfo(GridT)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' On failure the imported rows stay in GridM with redraw turned back on and the form left
        ' open. The connection is closed on both paths.
        If mysuccess = True Then
            Module2FHCX.myAL.Clear()
            Module2FHCX.myhf.Clear()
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
    Public Function GetTenderGuid() As String
        Dim StrSQL As String
        StrSQL = "select * from td_Project  "
        ' State 1 is ADO's open state. The shared RST may still be open from an earlier reader,
        ' and Open on an open recordset would fail.
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 (static) and lock type 1 (read-only) make RecordCount reliable, whereas a
        ' forward-only cursor reports -1. RST is left open on return.
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Tests whether referenced row numbers exist in GridM by comparing them with Val of each row's
    ''' column 2 tag. A blank ARowID counts as found, and an Atype other than 0 or 1 also returns
    ''' True.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i As Integer, j As Integer, ARowIDs() As String
        Dim YNFind As Boolean
        Dim FRowID As Integer
        If Trim(ARowID) = "" Then Return True
        If Atype = 0 Then
            FRowID = Val(ARowID)
        ElseIf Atype = 1 Then
            ARowIDs = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' For Atype 1, each comma-separated entry must match some row, or the result is False. For
        ' example, "5,9" with only 5 present returns False. Val reads a leading number, so an
        ' entry such as "3-7" is compared as 3.
        ARowIDs = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                YNFind = False
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = FRowID Then YNFind = True
                Next


                If YNFind = False Then Return False
            ElseIf Atype = 1 Then
                For j = 0 To ARowIDs.Length - 1
                    YNFind = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(ARowIDs(j)) Then YNFind = True
                    Next
                    If YNFind = False Then Return False
                Next
            End If
        End With
        Return True
    End Function
    ''' <summary>
    ''' Finds the first GridM row whose column 1 tag equals the snapshot row's tag and copies the
    ''' old values onto it. Columns 38 and 40 are overwritten, while columns 15 and 16 are filled
    ''' only if the new row left them blank. Returns that row index, or -1 when there is no match.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference in column 23 is kept only if the row numbers stored in column
                    ' 15's tag still exist among the column 2 tags of the rebuilt grid. Otherwise
                    ' the new row keeps its imported column 23 text.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then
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
    ''' <summary>
    ''' Copies snapshot row ARow under GridM row ANewRow. The insert point is the first later row
    ''' whose level (column 5 tag) is no deeper than the parent's, which is the end of the parent's
    ''' subtree. For example, with the parent at row 4 with level 2, rows 5 and 6 at level 3 and row
    ''' 7 at level 2, the copy goes in at row 7 with level 3.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim tempGrid(20) As String
        Dim i As Integer, manid As Integer, InsertRow As Integer
        Dim ATempLevel As Integer
        With FXMQD.GridM
            ATempLevel = .Cell(ANewRow, 5).Tag

            InsertRow = .Rows
            For i = ANewRow + 1 To .Rows - 1

                If Val(.Cell(i, 5).Tag) <= ATempLevel Then
                    InsertRow = i
                    Exit For
                End If
            Next
            ' When the subtree runs to the end of the grid, the row is appended, because inserting
            ' at .Rows would point past the last row.
            If InsertRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(InsertRow, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(InsertRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(InsertRow, i).Tag = AGrid.Cell(ARow, i).Tag

            Next
            ' Clearing the tags in columns 1, 20, 21 and 22 stops the copied row from looking like
            ' an imported node. Its level is taken from the parent's level in the new grid, not
            ' from the snapshot.
            .Cell(InsertRow, 1).Tag = ""
            .Cell(InsertRow, 20).Tag = ""
            .Cell(InsertRow, 21).Tag = ""
            .Cell(InsertRow, 22).Tag = ""
            .Cell(InsertRow, 5).Tag = ATempLevel + Alevel
        End With

    End Sub
    ''' <summary>
    ''' Walks the snapshot in order. A row with a non-empty column 1 tag and column 20 tag "1" is an
    ''' imported node: it is matched into GridM, OldLastLevel receives the matched GridM row (or
    ''' -1), and OldLastRow receives the node's own level. Other rows that sit exactly one level
    ''' below the last matched node are copied under it with InsertNewGridM. Deeper rows, rows after
    ''' an unmatched node, and rows before the first node (OldLastLevel still 0) are dropped.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim UpdateEj As Integer
        Dim i As Integer
        Dim templevel As Integer
        Dim tempArray(20) As Integer
        Dim tempArray2(20) As Integer
        Dim OldLastLevel As Integer, OldLastRow As Integer
        OldLastRow = -1
        OldLastLevel = 0
        With AGrid
            For i = 0 To 19
                tempArray(i) = -1
                tempArray2(i) = -1
            Next
            For i = 1 To .Rows - 1
                templevel = .Cell(i, 5).Tag
                ' Row 1 never reaches InsertNewGridM, because it is either matched as a node or
                ' excluded by the check on i below.
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    OldLastLevel = SearchRowbyGuid(AGrid, i)
                    OldLastRow = .Cell(i, 5).Tag
                    tempArray2(OldLastRow) = i
                    If OldLastLevel = -1 Then
                        For UpdateEj = OldLastRow To 19
                            tempArray(UpdateEj) = -1
                        Next
                    End If
                ElseIf OldLastLevel <> -1 Then
                    If i <> 1 Then
                        ' Successive children are each placed at the end of the parent's growing
                        ' subtree, so they keep their snapshot order. Because inserts happen below
                        ' the parent, the stored parent row index stays valid.
                        If OldLastRow <> -1 And OldLastLevel > 0 And templevel = OldLastRow + 1 Then
                            InsertNewGridM(AGrid, 1, OldLastLevel, i)
                        End If
                    End If
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Shows the mano_Type 1 nodes in the DWGCXZ dialog as name and ID, tab-separated into two
    ''' columns. The dialog's choice comes back through DWGCGUID.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim StrSQL As String
        StrSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Dim FDWGCXZ As DWGCXZ
            FDWGCXZ = New DWGCXZ
            Do Until RST.EOF
                FDWGCXZ.Grid1.AddItem(RST.Fields("mano_Name").Value.ToString + Chr(9) + RST.Fields("mano_ManageNodeID").Value.ToString, True)
                RST.MoveNext()
            Loop
            ' DWGCGUID is reset only when there are rows to choose from. With no matching nodes
            ' the dialog is not shown, and DWGCGUID keeps whatever value it held before.
            DWGCGUID = ""
            FDWGCXZ.ShowDialog()

        End If
        RST.Close()
        If DWGCGUID = "" Then
            ' Exit Function leaves the Boolean result at its default, False, which Button_Click
            ' treats as a failed update without stopping.
            Exit Function
        Else
            With FXMQD.GridM
                ' Tagging row 1 with the chosen ID and the markers in columns 20 and 22 lets
                ' UpdateZjInfo match the old row 1 to it.
                .Cell(1, 1).Tag = DWGCGUID
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1

            End With
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads the tender's file version, project ID and name, then requires the tender's trimmed
    ''' area ID to equal ZT_AreaID. ZT_PGuid and the main form's project name are updated before the
    ''' area check, so a failing area check still leaves them changed.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim StrSQL As String
        Dim ARow As Integer
        StrSQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' A missing TenderFile row is not an error, and ZT_ZBVersion is then left unchanged.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        StrSQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString

            ARow = GetPRowbyCode("GCMC")
            If ARow > -1 Then
                FrmMAIN.Grid8.Cell(ARow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        StrSQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("vein_AreaID").Value.ToString + "）")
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
    ''' Returns the ID of the first node with the given spec type, or "" when none exists. The value
    ''' is an Integer, so concatenating it into the SQL only ever adds a number.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim StrSQL As String
        StrSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then

            Return RST.Fields("mano_ManageNodeID").Value.ToString

        End If
        Return ""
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
    ''' Appends one GridM row per budget node of a section, in index-code order, which keeps parents
    ''' ahead of their children. It returns True whenever the loop completes.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim RST1 As Recordset
        Dim StrSQL As String
        Dim Alevel As Integer
        RST1 = New Recordset
        StrSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" + Replace(AGuid, "'", "''") + "' order by buno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        ' The default cursor is enough here because the loop relies only on EOF and never on
        ' RecordCount.
        RST1.Open(StrSQL, CNN)
        Do Until RST1.EOF
            With FXMQD.GridM
                ' Every three characters of index code is one level: "001" gives level 2 and
                ' "001001" gives level 3. A length such as 4 is rounded down, so it gives level 2.
                Alevel = Int(RST1.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The section root "001" is tagged with the management node ID, which is the ID
                ' ImportManageNode-style lookups and GetGuidByAtype return, and it carries the
                ' section type in column 21.
                If RST1.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The column 2 tag is the row count after AddItem, which is one more than the new
                ' row's index. The first row added after row 1 sits at index 2 and gets tag 3.
                ' SearchRowIDExist compares against these numbers.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag becomes four comma-joined limits: bid upper, bid lower,
                ' equipment upper and equipment lower, with zero or blank parts left empty. Bid
                ' upper 100 and the rest zero give "100,,,", and all four set give "100,80,50,40".
                If Val(RST1.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST1.Fields("buno_BidPriceHyder").Value.ToString()
                End If
                If Val(RST1.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If

                If Val(RST1.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_EquPriceHyder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                If Val(RST1.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_EquPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST1.Fields("buno_Idx").Value.ToString
                ' Column 5 holds the item code as text while its tag holds the level. Both are
                ' kept separately.
                .Cell(.Rows - 1, 5).Text = RST1.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST1.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST1.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST1.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST1.Fields("buno_JobContent").Value.ToString
                If RST1.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantities are filled only for buno_Type "2" rows. A null amount becomes an
                    ' empty cell instead of 0.
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST1.Fields("buno_Amount").Value), "", Val(RST1.Fields("buno_Amount").Value.ToString))
                End If
                ' For provisional-price rows, nonzero upper limits are shown as the unit prices in
                ' columns 15 and 16.
                If RST1.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"


                    If IsDBNull(RST1.Fields("buno_BidPriceHyder").Value) Then

                    Else
                        If Val(RST1.Fields("buno_BidPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 15).Text = RST1.Fields("buno_BidPriceHyder").Value.ToString
                    End If

                    If IsDBNull(RST1.Fields("buno_EquPriceHyder").Value) Then

                    Else
                        If Val(RST1.Fields("buno_EquPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 16).Text = RST1.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RST1.Fields("buno_Memo").Value.ToString

                .Cell(.Rows - 1, 48).Text = RST1.Fields("buno_PonitBill").Value.ToString
                ' A non-empty amount expression also labels the row as provisional-price and takes
                ' its price from buno_BidPriceBudg. This can overwrite a column 15 value set
                ' above.
                If RST1.Fields("buno_AmountExp").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 38).Text = RST1.Fields("buno_AmountExp").Value & "┊┊"
                    .Cell(.Rows - 1, 15).Text = RST1.Fields("buno_BidPriceBudg").Value.ToString
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Works like ImportBudgetNode for the measures table. The root row gets "4" in column 21 and
    ''' the other rows get their own budget type there. Column 17's tag has only two parts, so bid
    ''' upper 100 and no lower gives "100,".
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim RST1 As Recordset
        Dim StrSQL As String
        Dim Alevel As Integer
        RST1 = New Recordset
        StrSQL = "select * from td_MeasuresNode order by meno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(StrSQL, CNN)
        Do Until RST1.EOF
            With FXMQD.GridM
                Alevel = Int(RST1.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST1.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("meno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RST1.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(RST1.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST1.Fields("meno_BidPriceHyder").Value.ToString()
                End If
                If Val(RST1.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("meno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST1.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST1.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST1.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST1.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST1.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST1.Fields("meno_JobContent").Value.ToString

                If RST1.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST1.Fields("meno_Amount").Value), "", Val(RST1.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = RST1.Fields("meno_Memo").Value.ToString
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function

    ''' <summary>
    ''' The root "001" row is skipped. Levels use the code length divided by three without adding
    ''' one, so "001001" lands at level 2, one level shallower than the same code in the budget
    ''' sections.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim RST1 As Recordset
        Dim StrSQL As String
        Dim Alevel As Integer
        RST1 = New Recordset
        StrSQL = "select * from td_OtherNode  order by otno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(StrSQL, CNN)
        Do Until RST1.EOF
            If RST1.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST1.MoveNext()
                Continue Do
            End If
            With FXMQD.GridM
                Alevel = Int(RST1.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RST1.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(RST1.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST1.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST1.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST1.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST1.Fields("otno_Amount").Value), "", Val(RST1.Fields("otno_Amount").Value.ToString))
                .Cell(.Rows - 1, 15).Text = RST1.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RST1.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RST1.Fields("otno_Memo").Value.ToString
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Refreshes FCLK.GRID1 from td_BasicList by code. First the provisional-material and GUID
    ''' columns are cleared and the grid is unlocked. Then every row with a matching code in column
    ''' 1 is updated and locked, and codes with no match are appended.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim RST1 As Recordset
        Dim StrSQL As String
        Dim YNadd As Boolean
        RST1 = New Recordset
        StrSQL = "select * from td_BasicList   "
        If RST1.State = 1 Then RST1.Close()
        With FCLK.GRID1
            RST1.Open(StrSQL, CNN)
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next i
            .AutoRedraw = True
            .Refresh()
            Do Until RST1.EOF
                YNadd = False
                ' The search does not stop at the first match, so duplicate codes in the grid are
                ' all updated and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST1.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST1.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST1.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST1.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST1.Fields("bali_Price").Value.ToString
                        If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString
                        .Cell(i, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: the row gets the
                        ' provisional label, the tender material ID, and 1 in the main-material
                        ' column.
                        If RST1.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        YNadd = True

                    End If
                Next i
                ' When the search finds nothing, i ends at the old row count. After AddItem that
                ' count is the new row's index, so the cells written through i land on the
                ' appended row.
                If YNadd = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST1.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST1.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST1.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST1.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST1.Fields("bali_Price").Value.ToString
                    If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString
                    If RST1.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                RST1.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' On Error Resume Next means a missing parameter row skips the Return. The function then
    ''' yields its default, Nothing, and the callers convert that with "+" or Val.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim StrSQL As String
        StrSQL = "select * from td_AuditPara  where aupa_ParaName= '" + Replace(ASpecType, "'", "''") + "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    Public Sub xmxx()
        With FrmMAIN.GridZB
            ' The displayed values are derived from the fetched parameters. For example, a YQXRate
            ' of 25 is shown as "2.5%", and an AssurePrice of 1000 with a ZRXRate of 0.5 gives
            ' 5000.
            .Cell(2, 3).Text = Getxmxx("AQSCRate") + "%"
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub
    Public Function Getzbbzsm() As String
        ' Errors are skipped, so a missing project row leaves the text box as it was.
        On Error Resume Next
        Dim StrSQL As String
        Dim zbbzsm As String
        StrSQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(StrSQL, CNN, 3, 1)
        ' Reads the memo from the first td_Project row into the rich text box on the main form.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
        Return zbbzsm
    End Function
End Class

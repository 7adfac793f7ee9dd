' Refreshes an open bid project from a new tender file. It copies the current project file to a
' new path and snapshots the main bill grid. It then rebuilds that grid from the tender database
' tables and grafts the user's extra rows and prices from the snapshot back under the matching
' nodes. Button_Click is the only entry point; it runs Savefile, the snapshot, the project-ID
' check, ImportTenderFile, the node, cost, material and parameter imports, then UpdateZjInfo, in
' that order. Queries share the module-level RST and CNN, so each caller closes RST before
' reopening it. The mysuccess flag gathers failures from every step and decides whether the result
' is committed.
Option Explicit On
Imports System.Xml
Imports ADODB

Public Class ZT_TZTTUpdateTender
    ''' <summary>
    ''' Set to True at the start of Button_Click. Savefile, ImportManageNode and the three spec-type
    ''' lookups set it to False, but the later imports still run; it is read only right after
    ''' Savefile and at the very end.
    ''' </summary>
    Dim mysuccess As Boolean

    Sub Savefile(ByVal AOutPath As String)
        ' Errors are not raised; a failed load or save restores the old path and marks the update as failed.
        On Error Resume Next
        ' Loads the current project file from its old path and saves it, unchanged, to the chosen
        ' output path, so the rest of the update works on the new copy.
        Dim doc As XmlDocument = New XmlDocument
        ' With no resolver, Load fetches no external DTDs or entities while parsing the project
        ' file.
        doc.XmlResolver = Nothing
        ' The old path is kept before Stpath is switched. The copy can then read from it, and the
        ' failure branch can put it back.
        stpath1 = stpath
        '存储主路径
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath

        doc.Load(Stpath1)
        ' Save runs only when Load raised nothing, so a load error cannot leave a half-written
        ' file at the new path.
        If Err.Number = 0 Then doc.Save(Stpath)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Stpath = stpath1
            mysuccess = False
            Exit Sub
        End If

        ' Runs only after a successful copy, when Stpath already names the new file.
        CLBCGC.baocun() '公用数据存储

        UpdateTenderfrm.ProgressBar1.Value = 10
    End Sub

    ''' <summary>
    ''' Checks both text boxes before touching anything. After Savefile it snapshots the grid and
    ''' verifies that the new tender belongs to the same project. It then rebuilds the grid and
    ''' calls UpdateZjInfo to merge the snapshot back.
    ''' </summary>
    Sub Button_Click()
        Dim i As Integer, J As Integer
        Dim GRIDTemp As FlexCell.Grid
        ' A detached grid that holds the whole pre-update content of FXMQD.GridM. The live grid is
        ' cut to two rows further down, so this snapshot is the only source UpdateZjInfo has for
        ' old prices and user rows.
        GRIDTemp = New FlexCell.Grid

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

        Dim mydbpath As String
        mydbpath = UpdateTenderfrm.TextBox1.Text
        Dim destpath As String
        destpath = UpdateTenderfrm.TextBox2.Text

        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' Reset before every run, so a failure from an earlier click does not carry over.
        mysuccess = True

        initPath()

        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."

        Savefile(destpath)
        If Not mysuccess Then
            UpdateTenderfrm.Label2.Text = "更新失败！"
            Exit Sub
        End If

        UpdateTenderfrm.ProgressBar1.Value = 20

        ' The snapshot starts with only its header row. Each AddItem appends one row, so snapshot
        ' row i holds source row i, and the cell copy below can use the same index for both grids.
        GRIDTemp.Rows = 1
        GRIDTemp.Cols = 50

        Dim OldGuid As String
        '进行标底文件数据copy

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                GRIDTemp.AddItem("", True)
                For J = 1 To .Cols - 1
                    GRIDTemp.Cell(i, J).Text = .Cell(i, J).Text
                    GRIDTemp.Cell(i, J).Tag = .Cell(i, J).Tag
                Next
            Next
        End With

        ' The tender file is copied to ZT_TempPath before connectdatebase, so the queries below
        ' run against that copy.
        FileCopy(mydbpath, ZT_TempPath)

        connectdatebase()

        ' ZT_PGuid still holds the project ID from the previous import, because ImportTenderFile
        ' only sets it later. An empty td_Project makes GetTenderGuid return an empty string,
        ' which also fails this check unless ZT_PGuid is empty.
        OldGuid = GetTenderGuid()
        If ZT_PGuid <> OldGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            ' On this exit the grid is untouched, but Stpath already points at the copy that
            ' Savefile wrote.
            Exit Sub
        End If

        '更新项目划分表
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A failed project or region check ends the update here, before the grid is cut back.
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.GridM.AutoRedraw = False
        ' Two rows leave the header and row 1, which ImportManageNode tags as the root. Each
        ' import below appends after it, so the row order is: budget types 1, 2 and 11, then
        ' measures, then other nodes.
        FXMQD.GridM.Rows = 2  '每节点只默认一空行

        ' ImportManageNode always returns True. A missing root node shows a message and marks the
        ' update as failed.
        ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim strGuid As String
        ' A missing management node for a spec type skips only that section and marks the update
        ' as failed. The following sections still import.
        strGuid = GetGuidByAtype(1)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."

        UpdateTenderfrm.ProgressBar1.Value = 30

        strGuid = GetGuidByAtype(2)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."

        UpdateTenderfrm.ProgressBar1.Value = 40

        strGuid = GetGuidByAtype(11)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 11)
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

        UpdateTenderfrm.Label2.Text = "正在导入招标指定费用项表..."

        ImportOtherCost()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."

        UpdateTenderfrm.ProgressBar1.Value = 70

        ImportBasicList()

        xmxx()

        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80

        freshAmount()

        ' Runs after every import, so SearchRowIDExist and the node matching see the complete
        ' rebuilt grid.
        UpdateZjInfo(GRIDTemp)

        cxjsing = False
        YNsrdeh = True

        XMQDJLS()
        Jllevel()

        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()

        UpdateTenderfrm.ProgressBar1.Value = 100


        ' Only a successful update clears myAL and myhf and locks the grid. On failure the form
        ' stays open.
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

        ' Reached on both outcomes; the earlier Exit Sub paths close the connection themselves.
        Closeconnectdatebase()

    End Sub
    ''' <summary>
    ''' Uses the shared RST and reads only the first td_Project row. The recordset is left open, and
    ''' the next query closes it.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim strSQL As String
        strSQL = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()

        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Checks that row references stored in a price cell still point at rows of the rebuilt grid. A
    ''' row is found by the value of its column 2 tag. A blank reference, or any Atype other than 0
    ''' or 1, counts as existing.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim I As Integer, J As Integer
        Dim YN As Boolean

        Dim strtmp() As String
        Dim Rcount As Integer

        If Trim(ARowID) = "" Then
            Return True
        End If

        If Atype = 0 Then
            ' Atype 0 holds a single row number; Val reads its leading digits, so "12" gives 12.
            Rcount = Val(ARowID)
        ElseIf Atype = 1 Then
            strtmp = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' For Atype 1 each comma-separated entry must match some row. For "3,7" both 3 and 7 need
        ' a row whose column 2 tag has that value; one missing entry returns False.
        strtmp = Split(ARowID, ",")

        With FXMQD.GridM
            If Atype = 0 Then
                YN = False
                For I = 1 To .Rows - 1
                    If Val(.Cell(I, 2).Tag) = Rcount Then
                        YN = True
                    End If
                Next
                If YN = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                For J = 0 To strtmp.Length - 1
                    YN = False
                    For I = 1 To .Rows - 1
                        If Val(.Cell(I, 2).Tag) = Val(strtmp(J)) Then
                            YN = True
                        End If
                    Next
                    If YN = False Then
                        Return False
                    End If
                Next
            End If

        End With

        Return True
    End Function
    ''' <summary>
    ''' Finds the row of the rebuilt grid that corresponds to snapshot row ARow and carries the old
    ''' pricing onto it. Column 23 reference modes and the column 15 tag are restored only if
    ''' SearchRowIDExist confirms that their targets still exist. The found index becomes the parent
    ''' for UpdateZjInfo's inserts; -1 means no match.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim I As Integer

        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ' Only the first row with the same node ID (the measures root: column 21 tag "4")
                ' is updated. It receives the node ID in its column 3 tag, plus the texts of
                ' columns 38 and 40.
                If .Cell(I, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(I, 21).Tag = "4") Then
                    .Cell(I, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(I, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(I, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 may already hold provisional prices from ImportBudgetNode.
                    ' The snapshot value fills them only when they are empty, so tender-supplied
                    ' prices take precedence.
                    If .Cell(I, 15).Text = "" Then .Cell(I, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(I, 16).Text = "" Then .Cell(I, 16).Text = AGrid.Cell(ARow, 16).Text

                    ' The first reference mode stores one row number and is checked with Atype 0.
                    ' The second stores a list and is checked with Atype 1. A failed check leaves
                    ' the new row's column 23 as imported.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(I, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(I, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(I, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(I, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If

                    Return I
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Copies snapshot row ARow into the live grid as the last child of row ANewRow. It scans down
    ''' for the first row whose column 5 level is not deeper than the parent's, inserts there, or
    ''' appends when the parent's subtree runs to the end. Example: a parent at level 2 on row 10,
    ''' children on rows 11 and 12, and a level 2 row on 13 give an insert at row 13. Repeated calls
    ''' for one parent keep the snapshot order.
    ''' </summary>
    Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim I As Integer, J As Integer
        Dim PreLevel As Integer

        Dim Rstr(20) As String

        With FXMQD.GridM
            PreLevel = .Cell(ANewRow, 5).Tag
            J = .Rows
            For I = ANewRow + 1 To .Rows - 1
                If Val(.Cell(I, 5).Tag) <= PreLevel Then
                    J = I
                    Exit For
                End If
            Next

            If J = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow((J), 1)
            End If

            For I = 1 To .Cols - 1
                .Cell(J, I).Text = AGrid.Cell(ARow, I).Text
                .Cell(J, I).Tag = AGrid.Cell(ARow, I).Tag
            Next

            ' Clearing the ID, source and type tags marks the inserted row as user-added. A later
            ' update therefore takes the insert branch for it rather than node matching.
            .Cell(J, 1).Tag = ""
            .Cell(J, 20).Tag = ""
            .Cell(J, 21).Tag = ""
            .Cell(J, 22).Tag = ""
            .Cell(J, 5).Tag = PreLevel + Alevel
        End With

    End Sub

    ''' <summary>
    ''' Walks the snapshot top to bottom. A row with a node ID and column 20 tag "1" is matched
    ''' through SearchRowbyGuid and becomes the current parent. Any other row is inserted under that
    ''' parent only if its level is exactly one deeper. Rows nested under user rows, or under an
    ''' unmatched node, are not inserted.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim I As Integer, J As Integer, nlevel As Integer, preRow As Integer
        Dim Rver(20) As Integer
        Dim preLevel As Integer
        Dim NodeLevelT(20) As Integer

        preRow = 0
        preLevel = -1

        With AGrid
            For I = 0 To 19
                Rver(I) = -1
                NodeLevelT(I) = -1
            Next
            For I = 1 To .Rows - 1
                nlevel = .Cell(I, 5).Tag
                ' After a failed match preRow is -1, which blocks inserts until the next node
                ' matches.
                If .Cell(I, 1).Tag <> "" And .Cell(I, 20).Tag = "1" Then

                    preRow = SearchRowbyGuid(AGrid, I)
                    preLevel = .Cell(I, 5).Tag
                    NodeLevelT(preLevel) = I
                    If preRow = -1 Then
                        For J = preLevel To 19
                            Rver(J) = -1
                        Next
                    End If

                Else '空行
                    ' Inserts go below preRow, so preRow's own index stays valid for the next user
                    ' rows under the same node.
                    If Not I = 1 And Not preLevel = -1 And preRow > 0 Then
                        If nlevel = preLevel + 1 Then
                            InsertNewGridM(AGrid, 1, preRow, I)
                        End If
                    End If
                End If

            Next
        End With

    End Function
    ''' <summary>
    ''' Gives the root row left by Button_Click the ID of the td_ManageNode record with mano_Type 1.
    ''' Only the first such record is used.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim strsql As String
        strsql = "select * from td_ManageNode  where mano_Type=1"

        If RST.State = 1 Then RST.Close()
        RST.Open((strsql), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                ' Row 1 gets the same column 20 and 22 tags that the node importers set. When the
                ' next update snapshots this grid, UpdateZjInfo can then match row 1 as a node.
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
    ''' Runs three queries in order: the file version, then the project ID and name, then the area
    ''' check. It returns False, with a message, when the project row or the version row is missing,
    ''' or when the area differs from ZT_AreaID. ZT_PGuid and the project name are already written
    ''' before the area check can fail.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim strSQL As String
        Dim i As Integer
        strSQL = "select * from TenderFile  "

        If RST.State = 1 Then RST.Close()
        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        strSQL = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()

        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' A result of -1 means no GCMC row, so the project name is not shown.
            i = GetPRowbyCode("GCMC")
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        strSQL = "select * from td_VerInfo"

        If RST.State = 1 Then RST.Close()

        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed first, so padding alone does not fail the check.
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
    ''' Returns the ID of the first management node with that spec type, or an empty string.
    ''' Button_Click treats the empty string as a missing section.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strSQL As String
        strSQL = "select * from td_ManageNode  where mano_SpecType= " & CStr(ASpecType)

        If RST.State = 1 Then RST.Close()
        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows, each one level below ALevel.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)

        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = CStr(ALevel + 1)
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = CStr(ALevel + 1)
        End With
    End Sub
    ''' <summary>
    ''' Appends one row per budget node of AGuid, in index-code order. The order matters, because
    ''' each row's level comes from its code length and child rows must follow their parent. The
    ''' local RST leaves the shared recordset alone.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim RST As New ADODB.Recordset

        Dim num As Integer
        Dim strSQL As String
        strSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"

        If RST.State = 1 Then RST.Close()

        RST.Open(strSQL, CNN)


        Do While Not RST.EOF
            With FXMQD.GridM
                ' Each three characters of index code add one level, starting from 2. "001" gives
                ' 2 and "001002" gives 3, which puts every section root one level below row 1.
                num = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The section root carries the management node ID and spec type rather than its
                ' own budget node ID. That is the ID GetGuidByAtype looked up, so the next update
                ' can match it again.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = CStr(AType)
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The tag is the row count after AddItem, which is the row index plus one. For
                ' example, the first row appended after the two kept rows sits at index 2 and gets
                ' "3". SearchRowIDExist looks rows up by this value.
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(num)
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag packs four prices in fixed comma-separated slots, and a zero
                ' price leaves its slot empty. A bid upper of 0, a bid lower of 50 and zero
                ' equipment prices give ",50,,".
                If Val(RST.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)

                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("buno_JobContent").Value.ToString
                ' Only type "2" nodes get an amount. A null amount leaves the cell empty, and
                ' otherwise Val normalises the value, so "12.50" shows as "12.5".
                If RST.Fields("buno_Type").Value.ToString = "2" Then .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("buno_Amount").Value), "", CStr(Val(RST.Fields("buno_Amount").Value)))
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If Not IsDBNull(RST.Fields("buno_BidPriceHyder").Value) Then
                        If Val(RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    ' A null equipment price jumps past only the equipment-price step. The memo
                    ' and column 48 are still filled.
                    If IsDBNull(RST.Fields("buno_EquPriceHyder").Value) Then
                        GoTo line20
                    End If
                    If Val(RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RST.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
line20:
                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RST.Fields("buno_PonitBill").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True

    End Function
    ''' <summary>
    ''' Works like ImportBudgetNode with the same level rule. Its column 17 tag has only two slots:
    ''' a bid upper of 100 and a lower of 0 give "100,". Its own RST leaves the shared recordset
    ''' alone.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim RST As New ADODB.Recordset

        Dim num As Integer
        Dim strSQL As String
        strSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If RST.State = 1 Then RST.Close()

        RST.Open(strSQL, CNN)


        Do While Not RST.EOF
            With FXMQD.GridM
                num = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The measures root has no management node ID, so a new upper-case GUID is
                    ' generated for it. Column 21 marks it as type 4, by which SearchRowbyGuid
                    ' matches it to its snapshot row.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(num)
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("meno_JobContent").Value.ToString
                If RST.Fields("meno_Type").Value.ToString = "2" Then .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("meno_Amount").Value), "", CStr(Val(RST.Fields("meno_Amount").Value)))
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True

    End Function
    ''' <summary>
    ''' Appends other-node rows but drops the "001" root. The level is the code length divided by
    ''' three with no offset, so "001002" gives 2. That places these rows directly under row 1, one
    ''' level higher than budget rows with codes of the same length.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim RST As New ADODB.Recordset

        Dim num As Integer
        Dim strSQL As String
        strSQL = "select * from td_OtherNode   order by otno_IdxCode asc"

        If RST.State = 1 Then RST.Close()

        RST.Open(strSQL, CNN)


        Do While Not RST.EOF
            If RST.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' The jump goes to the label just before Loop, which skips the MoveNext at the end
                ' of the body. Each record therefore advances exactly once.
                RST.MoveNext()
                GoTo Line20
            End If
            With FXMQD.GridM
                num = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = CStr(Val(RST.Fields("otno_Type").Value))
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(num)
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("otno_Amount").Value), "", CStr(Val(RST.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString
            End With
            RST.MoveNext()
Line20:
        Loop
        RST.Close()
        Return True

    End Function
    ''' <summary>
    ''' Copies only the first td_OtherCost formula into the GCSJ row of Grid8 and locks that cell.
    ''' An empty table shows a message and returns False.
    ''' </summary>
    Function ImportOtherCost() As Boolean
        Dim RST As New ADODB.Recordset
        Dim strSQL As String
        Dim i As Integer

        strSQL = "select * from td_OtherCost "

        If RST.State = 1 Then RST.Close()

        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then

            i = GetPRowbyCode("GCSJ")
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Text = RST.Fields("otco_Formula").Value.ToString
                FrmMAIN.Grid8.Cell(i, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
            RST.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            Return False
        End If

    End Function
    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1 by code in column 1. First it clears the
    ''' provisional flag and tender ID on all rows. Then every row whose code matches a record is
    ''' refreshed and locked. Codes found on no row are appended.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim RST As New ADODB.Recordset

        Dim sfcz As Boolean
        Dim strSQL As String
        strSQL = "select * from td_BasicList   "

        If RST.State = 1 Then RST.Close()

        With FCLK.GRID1

            RST.Open(strSQL, CNN)

            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next

            Do While Not RST.EOF
                sfcz = False
                .AutoRedraw = True
                .Refresh()

                ' The scan does not stop at the first match, so every row with the same code is
                ' refreshed and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString
                        If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material; such rows also get the
                        ' tender material ID and the main-material flag.
                        If RST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        .Row(i).Locked = True
                        sfcz = True
                    End If
                Next
                If Not sfcz Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString
                    If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                    If RST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                RST.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads the value of a named td_AuditPara parameter through the shared RST. Under Resume Next
    ''' a missing row or a null value ends the function without ever setting a return value.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next


        Dim strSQL As String
        strSQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"

        If RST.State = 1 Then RST.Close()
        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Return CStr(RST.Fields("aupa_ParaValue").Value)

    End Function

    ''' <summary>
    ''' Fills column 3 of GridZB rows 1 to 4 from four parameters, in a fixed row order.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' A stored 25 is divided by ten and shown as "2.5%".
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            ' The product of the two parameters is multiplied by ten, so 1000 and 0.5 give 5000.
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub

    ''' <summary>
    ''' Shows the first project's memo in the rich text box. Any error is skipped, and the function
    ''' sets no return value.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim strSQL As String

        strSQL = "select * from td_Project "

        If RST.State = 1 Then RST.Close()
        RST.Open((strSQL), CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function
End Class

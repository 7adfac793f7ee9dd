' Refreshes an existing priced project from a newly issued tender file while keeping the pricing
' work already entered. Button_Click runs the steps in order. It copies the current project XML to
' the chosen output path and snapshots FXMQD.GridM into a temporary grid. It then reads the tender
' tables through CNN and rebuilds the grid from them: the root node, three budget sections,
' temporary works and other items, followed by the material list. Finally UpdateZjInfo merges the
' snapshot back by matching column 1 tags. Most queries share the module-level RST, so each closes
' it before reopening, and the class field mysuccess collects failures that decide the final
' outcome.
Imports ADODB
Imports FlexCell
Imports System
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports SPLIT
Public Class ZT_LSLQUpdateTender
    ''' <summary>
    ''' Set True at the start of each Button_Click run and cleared by Savefile, ImportManageNode or
    ''' a missing budget section; only a True value at the end locks the grid and closes the form.
    ''' </summary>
    Private mysuccess As Boolean


    '保存工程文件
    Sub Savefile(ByVal AOutPath As String)
        ' Covers the XML load, the XML save and CLBCGC.baocun, so a failure in any of them takes
        ' the SaveFailed path.
        On Error GoTo SaveFailed
        Dim ADOC As New XmlDocument
        ' Stpath1 has to take the old path before Stpath is repointed. The current project XML is
        ' copied to AOutPath, and baocun then saves into the new file. A failed copy restores
        ' Stpath, clears mysuccess and stops the update.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' Stpath already holds AOutPath here, so the load has to use Stpath1.
        ADOC.Load(Stpath1)
        ADOC.Save(Stpath)

        CLBCGC.baocun()

        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Every check that can reject the tender runs before FXMQD.GridM is cleared, so an early exit
    ''' leaves the grid unchanged.
    ''' </summary>
    Public Sub Button_Click()
        Dim i, j As Integer
        Dim TmpGrid As New Grid
        ' Both paths are validated before anything is written; the output path is only checked for
        ' being non-empty.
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
        Dim AOpenFilePath As String   '导入文件名
        Dim AOutPath As String
        AOpenFilePath = UpdateTenderfrm.TextBox1.Text
        AOutPath = UpdateTenderfrm.TextBox2.Text

        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' mysuccess is reset for each run, because the import steps below can only clear it.
        mysuccess = True
        ModuleZTcontrol.initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."

        ' Savefile has already repointed Stpath to AOutPath when it returns, and it leaves
        ' mysuccess True on success.
        Savefile(AOutPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        ' TmpGrid starts with only a header row, and AddItem below adds one row per grid row, so
        ' snapshot row i mirrors grid row i; the snapshot is needed because the grid is cut back
        ' to two rows further down.
        TmpGrid.Rows = 1
        TmpGrid.Cols = 50

        '=================================
        Dim LastRow As Integer
        '备份组价数据
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                TmpGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    TmpGrid.Cell(i, j).Text = .Cell(i, j).Text
                    TmpGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next

            Next
        End With

      
        ' FileCopy overwrites any earlier file at ZT_TempPath, and the connection is opened only
        ' after the copy.
        FileCopy(AOpenFilePath, ZT_TempPath)
        ModuleZTcontrol.connectdatebase()

        Dim AGuid As String
        Dim AType As Integer
        Dim ligji As Integer

        ' Comparing proj_ProjectID with the current ZT_PGuid rejects a tender from a different
        ' project; the output XML written by Savefile stays in place in that case.
        AGuid = GetTenderGuid()
        If ZT_PGuid <> AGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            ModuleZTcontrol.Closeconnectdatebase()
            Exit Sub
        End If

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile can reject on a missing project record, a missing version record or an
        ' area mismatch, and the connection is closed before leaving.
        If Not ImportTenderFile() Then
            ModuleZTcontrol.Closeconnectdatebase()
            Exit Sub
        End If
        ' These three flags are held in their import state while rows are rebuilt, and restored at
        ' the end (YNsrdeh and cxjsing always, YNCX only on success).
        Module2FHCX.YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Redraw is off during the rebuild; keeping two rows preserves the header and row 1, which
        ' ImportManageNode reuses as the root row.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()    '工程信息

        '导入项目划分（导入矩阵）
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 select the three budget sections; a missing section clears
        ' mysuccess but the import still continues, so the remaining sections are loaded.
        AGuid = GetGuidByAtype(1)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        AGuid = GetGuidByAtype(2)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        AGuid = GetGuidByAtype(11)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' Temporary works, other items and materials do not affect mysuccess; only the root node
        ' and the three budget sections can fail the run.
        ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        Call ImportBasicList()

        Call xmxx()
        Call Getzbbzsm()
        ' freshAmount runs before the snapshot merge, and UpdateZjInfo then inserts the snapshot's
        ' extra rows under the matched tender rows.
        UpdateTenderfrm.ProgressBar1.Value = 80
        ''更新价格
        freshAmount()

        ''数量
        UpdateZjInfo(TmpGrid)

        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Call Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' The grid is only locked, and the form closed, when every section was found.
        If mysuccess Then
            ' myAL and myhf are cleared only on success, so a failed run leaves them as they were.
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
            ' On failure the imported rows stay in the grid unlocked and the form stays open.
            FXMQD.GridM.AutoRedraw = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If
        ' The connection is closed on both outcomes of the final check.
        ModuleZTcontrol.Closeconnectdatebase()
    End Sub

    '导入工程文件信息
    Public Function GetTenderGuid() As String
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ARowid As Integer


        ' Only the first project record is read; a static cursor is used because ADO only reports
        ' a real RecordCount for such cursors, not for forward-only ones.
        SQLStr = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then

            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
           
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function
    '查找数据表里的GUID号是否存在与GRID中
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        ' A blank reference counts as existing, so callers can pass empty tags without a special
        ' case.
        If Trim(ARowID) = "" Then SearchRowIDExist = True : Exit Function
        Dim i, j As Integer
        Dim SelectRowArr() As String
        Dim tmpRowID As Integer
        ' Type 0 is a single row number; type 1 is a comma-separated list in which every entry
        ' must be found.
        If Atype = 0 Then
            tmpRowID = Val(ARowID)
        ElseIf Atype = 1 Then
            SelectRowArr = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' For example, "12,15" requires both 12 and 15 among the column 2 tags; Val reads only the
        ' leading number, so an entry such as "7-2" compares as 7.
        SelectRowArr = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                Dim YNFind As Boolean
                YNFind = False
                ' Column 2 tags are the row numbers set by the import functions, so a match means
                ' the referenced row exists in the rebuilt grid; the loop scans every row without
                ' stopping early.
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = tmpRowID Then
                        YNFind = True
                    End If
                Next
                If Not YNFind Then
                    SearchRowIDExist = False : Exit Function
                End If
            ElseIf Atype = 1 Then

                For j = 0 To SelectRowArr.Length - 1
                    Dim YNFind As Boolean
                    YNFind = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(SelectRowArr(j)) Then
                            YNFind = True
                        End If
                    Next
                    If Not YNFind Then
                        SearchRowIDExist = False : Exit Function
                    End If
                Next

            End If
        End With
        SearchRowIDExist = True
    End Function

    ''' <summary>
    ''' Returns the first grid row whose column 1 tag equals the snapshot row's tag (the
    ''' temporary-works root by its column 21 tag "4"), or -1. Before
    ''' returning, it carries over the row's column 38 and 40 text, and its reference type and
    ''' target when the reference still resolves.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim k As Integer

        With FXMQD.GridM
            For k = 1 To .Rows - 1
                If .Cell(k, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(k, 21).Tag = "4") Then
                    ' Column 3 tag records the snapshot row's column 1 ID on the matched grid row.
                    .Cell(k, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(k, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(k, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 are filled only when the import left them empty, so prices
                    ' that came from the tender are kept.
                    If .Cell(k, 15).Text = "" Then .Cell(k, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(k, 16).Text = "" Then .Cell(k, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' A 引用单价 reference is checked as one row number and a 引用基数 reference as a
                        ' list; the reference is dropped when any target is missing from the
                        ' rebuilt grid.
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(k, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(k, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then '引用基数
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(k, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(k, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If

                    SearchRowbyGuid = k
                    Exit Function
                End If
            Next
        End With

        SearchRowbyGuid = -1  '全部新增
    End Function

    Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim j, k, tmplevel As Integer
        Dim tmpstring(20) As String


        ' ANewRow is the matched parent in FXMQD.GridM; its column 5 tag is its level.
        With FXMQD.GridM
            '找到当前行
            tmplevel = .Cell(ANewRow, 5).Tag
            k = .Rows
            ' Finds the end of the parent's subtree, the first later row at the same or a higher
            ' level; for a level 2 parent followed by levels 3, 3 and 2, k is that last level 2
            ' row.
            For j = ANewRow + 1 To .Rows - 1
                If Val(.Cell(j, 5).Tag) <= tmplevel Then k = j : Exit For

            Next
            ' When the subtree runs to the end of the grid, the row is appended instead of
            ' inserted.
            If k = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(k, 1)
            End If

            ' Copies every column of the snapshot row, then clears the tags that mark
            ' tender-sourced rows (ID and section markers), so the copy is not taken for an
            ' imported tender row.
            For j = 1 To .Cols - 1
                .Cell(k, j).Text = AGrid.Cell(ARow, j).Text
                .Cell(k, j).Tag = AGrid.Cell(ARow, j).Tag
            Next
            .Cell(k, 1).Tag = ""   '项目划分ID清除
            .Cell(k, 20).Tag = ""
            .Cell(k, 21).Tag = ""
            .Cell(k, 22).Tag = ""

            ' The new row sits Alevel below the parent, and a later insert under the same parent
            ' lands after it, because it too is deeper than the parent; this keeps the snapshot
            ' order.
            .Cell(k, 5).Tag = tmplevel + Alevel

        End With

    End Sub

    Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim i, j, k As Integer
        Dim tmplevel As Integer
        Dim tmparrlevel(20) As Integer
        Dim ReturnRow As Integer
        Dim tmpRowArr(20) As Integer
        Dim tmpRowlevel As Integer
        Dim YNInsert As Boolean

        Dim AGridM As Grid

        ' ReturnRow tracks the match for the most recent tender row seen in the snapshot: -1 when
        ' it had no match, and 0 before any tender row is seen.
        tmpRowlevel = -1

        ReturnRow = 0

        AGridM = AGrid

        ' Both arrays are indexed by level, so snapshot levels must stay within their bounds.
        For k = 0 To 19
            tmparrlevel(k) = -1
            tmpRowArr(k) = -1
        Next


        '遍历本行以上同级定额
        For k = 1 To AGridM.Rows - 1
            ' Each snapshot row's level is read before the branch, because the else branch
            ' compares it with the last tender row's level.
            tmplevel = AGridM.Cell(k, 5).Tag
            ' A non-empty column 1 ID together with column 20 tag "1" marks a row that came from
            ' the tender import.
            If AGridM.Cell(k, 1).Tag <> "" And AGridM.Cell(k, 20).Tag = "1" Then    '定额行
                '寻找GUID是否存在
                ReturnRow = SearchRowbyGuid(AGrid, k)
                tmpRowlevel = AGridM.Cell(k, 5).Tag
                tmpRowArr(tmpRowlevel) = k
                If ReturnRow = -1 Then    '全部新增
                    For j = tmpRowlevel To 19
                        tmparrlevel(j) = -1
                    Next
                End If
            Else   '空行或章节行时
                ' Rows after an unmatched tender row are dropped until the next tender row
                ' appears, and snapshot row 1 (the old root) is never copied.
                If ReturnRow = -1 Then GoTo [continue]
                ' Only rows exactly one level below the last tender row are copied: if tender row
                ' 10 at level 3 matched grid row 40, snapshot rows 11 and 12 at level 4 are
                ' inserted under row 40, while a level 5 row is skipped.
                If k = 1 Then GoTo [continue]
                '新增行（定额行）
                If tmpRowlevel <> -1 And ReturnRow > 0 And tmplevel = tmpRowlevel + 1 Then
                    ''增行
                    InsertNewGridM(AGrid, 1, ReturnRow, k)
                End If
            End If
[continue]:
        Next

    End Function
    '导入工程文件信息
    Function ImportManageNode() As Boolean
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ARowid As Integer


        ' The single mano_Type=1 node becomes the root of the rebuilt grid.
        SQLStr = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Row 1 survives the cut to two rows, so the root ID goes there rather than onto a
                ' new row.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString

                .Cell(1, 20).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(1, 22).Tag = 1   '定额说明 1为工程量清单    2 施组
            End With

        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ' The result is True even when the node is missing; failure is reported only through
        ' mysuccess.
        ImportManageNode = True
    End Function
    Function ImportTenderFile() As Boolean
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ARowid As Integer


        ' A missing TenderFile record leaves ZT_ZBVersion unchanged and is not an error.
        SQLStr = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        SQLStr = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then

            ' Button_Click has already checked that this ID equals ZT_PGuid, so the assignment
            ' keeps the same value.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode gives -1 when no GCMC row exists, and the project name is then not
            ' shown.
            ARowid = ModuleZTcontrol.GetPRowbyCode("GCMC")
            If ARowid > -1 Then
                FrmMAIN.Grid8.Cell(ARowid, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            ImportTenderFile = False : Exit Function
        End If
        SQLStr = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both area IDs are trimmed before comparing, so padding differences do not reject the
            ' file.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                ImportTenderFile = False : Exit Function
            End If
        Else
            MsgBox("版本控制信息不存在！")
            ImportTenderFile = False : Exit Function
        End If
        ' The early exits above leave RST open, which the next query handles through its State
        ' check.
        RST.Close()
        ImportTenderFile = True
    End Function
    '根据施工段类型获取GUID值
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim SQLStr As String
        ' The spec type is an Integer, so it is concatenated without quotes; only the first
        ' matching node is used.
        SQLStr = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' An empty string signals a missing section to Button_Click.
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Adds two empty rows one level below ALevel at the end of the grid.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    '导入工程量清单
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ALevel As Integer
        ' The local recordset hides the module-level RST, so its loop is not disturbed by other
        ' queries.
        Dim RST As New ADODB.Recordset
        ' Doubling quotes keeps a quote inside the GUID from breaking the SQL literal.
        SQLStr = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        ' The default cursor is used, so the loop tests EOF rather than RecordCount.
        RST.Open(SQLStr, CNN)
        Do While Not RST.EOF

            With FXMQD.GridM
                ' Each three characters of buno_IdxCode is one level: "001" gives 2 and "001002"
                ' gives 3, which leaves level 1 for the root row.
                ALevel = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The section root "001" takes the management node ID and the section type, so it
                ' can be matched across updates by that ID.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then

                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType '章节类型
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, .Rows is one more than the new row's index, so the column 2 tag
                ' is the row index plus one.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = True
                ' Column 17 tag becomes four comma-separated fields in the order
                ' buno_BidPriceHyder, buno_BidPriceUnder, buno_EquPriceHyder, buno_EquPriceUnder,
                ' with zero values left empty; 500, 0, 0, 20 gives "500,,,20".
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
                .Cell(.Rows - 1, 20).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 22).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("buno_JobContent").Value.ToString
                ' An amount is only imported for buno_Type "2"; a null gives an empty cell, and
                ' Val normalises any other value.
                If RST.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("buno_Amount").Value), "", CStr(Val(RST.Fields("buno_Amount").Value)))
                End If

                ' Budget type 1 marks a 暂定价项目 row whose price columns 15 and 16 take the nonzero
                ' Hyder values.
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RST.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If

                    If IsDBNull(RST.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RST.Fields("buno_EquPriceHyder").Value.ToString
                        End If

                    End If

                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RST.Fields("buno_PonitBill").Value.ToString

                ' A row with an amount expression stores it in column 38 with a "┊┊" suffix, takes
                ' its price from buno_BidPriceBudg and is also marked 暂定价项目.
                If RST.Fields("buno_AmountExp").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 38).Text = RST.Fields("buno_AmountExp").Value & "┊┊"
                    .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceBudg").Value.ToString
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If

            End With
            RST.MoveNext()
        Loop
        RST.Close()
        ImportBudgetNode = True
    End Function

    '导入措施费文件信息
    Function ImportMeasuresNode() As Boolean
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ALevel As Integer
        Dim RST As New ADODB.Recordset

        SQLStr = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN)
        Do While Not RST.EOF
            With FXMQD.GridM

                ' The level rule matches ImportBudgetNode, so temporary-works rows nest like
                ' budget rows.
                ALevel = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then

                    ' The tender gives the root temporary-works row no ID of its own, so it gets a
                    ' new GUID on every import. SearchRowbyGuid matches it by its column 21 tag "4".
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString.ToUpper  '章节GUID    
                    .Cell(.Rows - 1, 21).Tag = "4" '章节类型
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                    ' Rows other than the root take their section type from meno_BudgetType.
                    .Cell(.Rows - 1, 21).Tag = RST.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel

                .Cell(.Rows - 1, 10).Tag = True
                ' Only two fields are built in the column 17 tag here: meno_BidPriceHyder and
                ' meno_BidPriceUnder.
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","

                End If
                .Cell(.Rows - 1, 20).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 22).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("meno_JobContent").Value.ToString

                If RST.Fields("meno_Type").Value.ToString = "2" Then '按总额
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("meno_Amount").Value), "", CStr(Val(RST.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        ImportMeasuresNode = True
    End Function


    Function ImportOtherNode() As Boolean
        Dim SQLStr As String
        Dim Auvalue As String
        Dim ALevel As Integer
        Dim RST As New ADODB.Recordset
        SQLStr = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN)
        Do While Not RST.EOF
            ' The "001" root of other items is not imported; MoveNext must come before the jump
            ' because the label sits after the loop's own MoveNext.
            If RST.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST.MoveNext() : GoTo [continue]
            End If
            With FXMQD.GridM

                ' No +1 is added here, so "001002" gives level 2, one level less than a budget row
                ' with a code of the same length.
                ALevel = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)

                .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                ' otno_Type is stored as a number in column 21.
                .Cell(.Rows - 1, 21).Tag = Val(RST.Fields("otno_Type").Value)

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel

                .Cell(.Rows - 1, 10).Tag = True

                .Cell(.Rows - 1, 20).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 22).Tag = 1   '定额说明 1为工程量清单    2 施组
                .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString

                .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString
                ' Amount, price and total are all taken from the tender, with a null amount shown
                ' as empty text.
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("otno_Amount").Value), "", CStr(Val(RST.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString

            End With
            RST.MoveNext()
[continue]:
        Loop
        RST.Close()
        ImportOtherNode = True
    End Function

    Function ImportBasicList() As Boolean
        Dim SQLStr As String
        Dim ystr As Boolean
        Dim Rst As New ADODB.Recordset

        SQLStr = "select * from td_BasicList   "
        If Rst.State = 1 Then Rst.Close()
        With FCLK.GRID1
            ' The provisional-material marks and material IDs are cleared on every row, so
            ' materials the tender no longer lists lose them.
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next i
            .AutoRedraw = True
            .Refresh()
            ' The query opens only after the grid is reset, so each material row is marked again
            ' from the tender data.
            Rst.Open(SQLStr, CNN)
            Do While Not Rst.EOF
                ystr = False
                '查找

                For i = 1 To .Rows - 1
                    ' Matching is on the code in column 1, and the loop does not stop at the first
                    ' match, so duplicate codes are all updated.
                    If .Cell(i, 1).Text = Rst.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = Rst.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = Rst.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = Rst.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = Rst.Fields("bali_Price").Value.ToString
                        ' The column 7 price changes only when bali_PriceHyder is nonzero;
                        ' otherwise the existing value stays.
                        If Val(Rst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = Rst.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = Rst.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional material: it records the tender material
                        ' ID and sets the 主材 column to 1.
                        If Rst.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = Rst.Fields("bali_BasicListID").Value.ToString
                            '设置主材
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        ' Rows that came from the tender are locked against editing.
                        .Row(i).Locked = True
                        ystr = True
                    End If
                Next i
                ' A material code not yet in the grid is appended as a new row.
                If Not ystr Then
                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Text = Rst.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = Rst.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = Rst.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = Rst.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = Rst.Fields("bali_Price").Value.ToString
                    If Val(Rst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = Rst.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = Rst.Fields("bali_Memo").Value.ToString
                    If Rst.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = Rst.Fields("bali_BasicListID").Value.ToString
                        '设置主材
                        .Cell(i, GRID_COL("主材")).Text = 1

                    End If
                    .Row(i).Locked = True
                End If

                Rst.MoveNext()


            Loop
            .AutoRedraw = True
            .Refresh()

        End With
        Rst.Close()
        ImportBasicList = True
    End Function

    '招标控制价
    Function Getxmxx(ByVal ASpecType As String) As String
        ' Errors are suppressed, so a missing parameter returns Nothing, which shows as empty
        ' text.
        On Error Resume Next
        Dim SQLStr As String
        ' The parameter name is quoted into SQL, so its quotes are doubled.
        ASpecType = Replace(ASpecType, "'", "''")

        SQLStr = "select * from td_AuditPara  where aupa_ParaName= '" & ASpecType & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    Sub xmxx()
        Dim TmpStr As String
        Dim myVer As Integer
        With FrmMAIN.GridZB
            ' Each row of GridZB column 3 shows one td_AuditPara value, reformatted as needed.
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' The stored YQXRate value is divided by 10 before the percent sign is added: "25"
            ' shows as "2.5%".
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            ' AssurePrice is multiplied by ZRXRate and by 10: 100 and 0.5 give 500; a missing
            ' value reads as 0 through Val.
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10


        End With

    End Sub


    Function Getzbbzsm() As String
        ' Errors are suppressed, so a missing memo leaves the text box empty.
        On Error Resume Next
        Dim SQLStr$

        ' Only the first project record's Proj_Memo is used.
        SQLStr = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQLStr, CNN)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value

    End Function


End Class

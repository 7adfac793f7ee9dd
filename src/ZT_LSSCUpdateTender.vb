' Rebuilds the open project's bill grid (FXMQD.GridM) from a tender file and keeps the user's
' pricing work. Button_Click checks the form inputs and copies the current project XML to the new
' path through Savefile. It then snapshots GridM into a temporary grid, copies the tender file to
' ZT_TempPath, opens the connection and checks that the tender's project GUID matches ZT_PGuid.
' Next it clears GridM and appends rows from the management, budget, measures and other node
' tables, and refills the material grid, the parameter grid and the memo. Last, UpdateZjInfo
' merges the snapshot's prices and user rows back in. The class-level recordset RST is shared and
' reopened by most helpers, and the mysuccess flag decides whether the run ends locked and closed
' or reports failure.
Imports System.Web
Imports System.Xml
Public Class ZT_LSSCUpdateTender
    ''' <summary>
    ''' Set True at the start of each Button_Click run and cleared by a failed save, a missing
    ''' management node or a missing specialty node. It is read to abort after Savefile and to
    ''' choose the success or failure ending.
    ''' </summary>
    Private mysuccess As Boolean
   Public Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and stops the update.
        On Error GoTo SaveFailed
        ' Copies the project XML by loading it from the old Stpath and saving it to AOutPath.
        ' Stpath1 keeps the old path so the error handler can put it back.
        Dim mydocument As New XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched to the output path before the load, save and CLBCGC.baocun() calls,
        ' so any code reading Stpath during and after them sees the new location.
        Stpath = AOutPath
        mydocument.Load(Stpath1)
        mydocument.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    Public Sub Button_Click()
        Dim i, j As Integer
        Dim myGridtemp As New FlexCell.Grid
        '选择处理-------------------------------------------------
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False Then '判断使用文件存不存在
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim YqFile As String = UpdateTenderfrm.TextBox1.Text
        Dim ToSavePath As String = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(ToSavePath)
        ' A failed copy stops the update before the grid or the database is touched.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        '过滤表处理路径-----------------------------------

        myGridtemp.Rows = 1
        ' The snapshot keeps the text and tags of rows 1 onward, column-aligned with GridM.
        ' AddItem creates row i just before it is written, so a GridM with 5 rows yields snapshot
        ' rows 1 to 4.
        myGridtemp.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                myGridtemp.AddItem("", True)
                For j = 1 To .Cols - 1
                    myGridtemp.Cell(i, j).Text = .Cell(i, j).Text
                    myGridtemp.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With

        ' The query helpers below all read through CNN, so connectdatebase() must run before any
        ' of them, and every exit path after it calls Closeconnectdatebase().
        FileCopy(YqFile, ZT_TempPath)
        connectdatebase()
        Dim projGuid As String = GetTenderGuid()
        ' On a GUID mismatch nothing in the grid has changed yet. The project copy from Savefile
        ' has already been written, however, and Stpath already points at it.
        If ZT_PGuid <> projGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile fails on a missing project row, a missing version row or an area ID
        ' mismatch, and the grid has not been cleared at that point.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Setting Rows to 2 keeps the header and row 1, which ImportManageNode tags as the
        ' management root; every import after it appends below. Redraw stays off during the bulk
        ' inserts and is turned back on in both endings.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()   '导入管理节点
        Dim Abc As String
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Each specialty type (1, 2, 11) is imported under its own management node. A missing node
        ' clears mysuccess but the remaining imports still run, so the failure shows only at the
        ' end.
        Abc = GetGuidByAtype(1)  '导入建设工程
        If Abc <> "" Then
            ImportBudgetNode(Abc, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        Abc = GetGuidByAtype(2)  '导入机电设备及安装工程
        If Abc <> "" Then
            ImportBudgetNode(Abc, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        Abc = GetGuidByAtype(11)  '导入金属结构设备及安装工程
        If Abc <> "" Then
            ImportBudgetNode(Abc, 11)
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
        ' UpdateZjInfo runs only after every import has appended its rows, because it searches the
        ' whole rebuilt grid for GUID matches and for the row IDs that references point to.
        freshAmount()
        UpdateZjInfo(myGridtemp)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' The grid is locked only on success.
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
    ''' Reads the first td_Project row's proj_ProjectID. If there is no row it shows a message and
    ''' returns an empty string, and the recordset is left open for the next helper to close.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim strSql As String = "select * from td_Project  "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strSql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' A blank ARowID counts as existing. Atype 0 treats the whole string as one row ID, so "12"
    ''' must equal Val of some row's column 2 tag. Atype 1 splits on commas and needs every part to
    ''' match, so "3,7" returns False if either 3 or 7 is absent. Any other Atype returns True
    ''' without checking.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean  '检查ID号是否都存在
        Dim strtemp() As String
        Dim Arow As Integer
        Dim i, j As Integer
        Dim aa As Boolean
        If Trim(ARowID) = "" Then Return True
        If Atype = 0 Then
            Arow = Val(ARowID)
        ElseIf Atype = 1 Then
            strtemp = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        strtemp = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                aa = False
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = Arow Then
                        aa = True
                    End If
                Next
                If aa = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                ' Each comma part is scanned against all rows. Val reads the leading number, so
                ' "3-5" compares as 3.
                For j = 0 To strtemp.Length - 1
                    aa = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(strtemp(j)) Then
                            aa = True
                        End If
                    Next
                    If aa = False Then
                        Return False
                    End If
                Next
            End If
            
        End With
        Return True
    End Function

    '查找行是否存在
    Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Rows are matched by the GUID in column 1's tag (the measures root by its column
                ' 21 tag "4"), and the first match wins.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' Column 3's tag records the snapshot GUID, and columns 38 and 40 are always
                    ' taken from the snapshot. Columns 15 and 16 are filled only where the import
                    ' left them empty, so prices written by the tender import win.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' A reference type in column 23 is carried over only when the referenced
                        ' row IDs in column 15's tag exist in the rebuilt grid. Otherwise the new
                        ' row keeps no reference.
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

    '插入新行
    Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, Althat, Alevel0 As Integer
        Dim Astr(20) As String
        With FXMQD.GridM
            Alevel0 = .Cell(ANewRow, 5).Tag
            Althat = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= Alevel0 Then
                    Althat = i
                    Exit For
                End If
            Next
            If Althat = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(Althat, 1)
            End If
            With AGrid
                ' Every column's text and tag is copied. The GUID, column 20, 21 and 22 tags are
                ' then blanked so the copy is not taken as a tender row, and its level becomes the
                ' parent's level plus Alevel.
                For i = 1 To FXMQD.GridM.Cols - 1
                    FXMQD.GridM.Cell(Althat, i).Text = .Cell(ARow, i).Text
                    FXMQD.GridM.Cell(Althat, i).Tag = .Cell(ARow, i).Tag
                Next
            End With
            .Cell(Althat, 1).Tag = ""
            .Cell(Althat, 20).Tag = ""
            .Cell(Althat, 21).Tag = ""
            .Cell(Althat, 22).Tag = ""
            .Cell(Althat, 5).Tag = Alevel0 + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks the snapshot top to bottom. A tender row (GUID set and column 20 tag "1") is matched
    ''' into GridM and becomes the current parent. A later non-tender row exactly one level deeper
    ''' than that parent is inserted under its match. Example: tender row at level 3 matched at
    ''' GridM row 40, followed by user rows at levels 4 and 5; the level-4 row is inserted under row
    ''' 40 and the level-5 row is not carried over.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, Alevel, j As Integer
        Dim ARow(20) As Integer
        Dim ApRow As Integer = -1
        Dim apTmpRow As Integer = 0
        Dim NewRow(20) As Integer
        
        With AGrid
            ' NewRow and ARow are indexed by level tag, so they cover only levels 0 to 20.
            For i = 0 To 19
                ARow(i) = -1
                NewRow(i) = -1
            Next
            For i = 1 To .Rows - 1
                Alevel = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    apTmpRow = SearchRowbyGuid(AGrid, i)
                    ApRow = .Cell(i, 5).Tag
                    NewRow(ApRow) = i
                    ' If the parent has no match in the rebuilt grid, apTmpRow stays -1 and the
                    ' following child rows are dropped, because the insert branch needs apTmpRow >
                    ' 0.
                    If apTmpRow = -1 Then
                        For j = ApRow To 19
                            ARow(j) = -1
                        Next
                    End If
                ElseIf apTmpRow <> -1 And i <> 1 And ApRow <> -1 And apTmpRow > 0 And Alevel = ApRow + 1 Then
                    ' apTmpRow is not adjusted after inserts. Each insert lands at the end of that
                    ' parent's subtree, which lies after the parent, so the parent's index does
                    ' not shift. Successive children also keep their snapshot order, because each
                    ' new one lands after the previous one.
                    InsertNewGridM(AGrid, 1, apTmpRow, i)
                End If
            Next
        End With

    End Function
    '导入管理节点
    Function ImportManageNode() As Boolean
        ' Uses the first management node of type 1. Its ID goes into row 1's column 1 tag, and row
        ' 1 is marked as a tender row in column 20.
        Dim strsql As String = "select * from td_ManageNode  where mano_Type=1"
         If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        With FXMQD.GridM
            ' A missing node shows a message and marks the update failed; the function still
            ' returns True.
            If RST.RecordCount > 0 Then
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            Else
                MsgBox("招标文件管理节点不正确！（缺少专业节点）")
                mysuccess = False
            End If
        End With
        
        RST.Close()
        Return True
    End Function
    '导入招标版本类型
    Function ImportTenderFile() As Boolean
        ' ZT_ZBVersion is set only when a TenderFile row exists. An empty table leaves the
        ' previous value.
        Dim strsql = "select * from TenderFile  "
          If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        '导入项目信息
        strsql = "select * from td_Project  "
         If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim Arow As Integer
        If RST.RecordCount > 0 Then
            ' ZT_PGuid is overwritten with the tender's project ID, and the project name goes into
            ' the FrmMAIN.Grid8 row found by GetPRowbyCode("GCMC"), when that row exists.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            Arow = GetPRowbyCode("GCMC")
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        '检查地方定额信息
        strsql = "select * from td_VerInfo"
         If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both area IDs are trimmed before comparing, so surrounding spaces do not cause a
            ' mismatch.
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
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        ' Returns the ID of the first management node with this specialty type, or an empty string
        ' when there is none, which Button_Click treats as a missing node.
        Dim strsql As String = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
         If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends two empty rows, both one level below ALevel.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        '增加一空行
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1

            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    '导入永久工程量清单表
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim ALevel As Integer
        ' A local recordset hides the class-level RST, so helpers called during this loop that
        ' reopen RST do not disturb this one.
        Dim RST As New ADODB.Recordset
        Dim strsql As String
        strsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        While (Not RST.EOF)
            With FXMQD.GridM
                ' Every three characters of the index code add one level: "001" gives Int(1)+1 = 2
                ' and "001002" gives 3. Int truncates the division, so a 4-character code also
                ' gives 2.
                ALevel = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" root row takes the management node ID as its GUID and records the
                ' specialty type in column 21, so SearchRowbyGuid can match it to the snapshot
                ' root.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Column 2's tag is .Rows after AddItem, which is one more than the new row's
                ' index (row 5 gets 6). SearchRowIDExist compares references against these values.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("buno_JobContent").Value.ToString
                If RST.Fields("buno_Type").Value.ToString = "2" Then   '结构中添加项目
                    ' The amount is shown only for type "2" rows. Val normalises it, so "12.50" is
                    ' shown as "12.5" and a null shows as empty.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("buno_Amount").Value), "", CStr(Val(RST.Fields("buno_Amount").Value)))
                End If

                ' For budget type "1" rows, column 23 gets the provisional marker, and the two
                ' provisional prices go to columns 15 and 16 only when they are non-null and
                ' non-zero.
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then      '添加暂定价项目，将单价，合价写入备注框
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

            End With
            RST.MoveNext()
        End While
        RST.Close()
        Return True
    End Function

    '导入施工临时工程量清单表
    Function ImportMeasuresNode() As Boolean
        Dim ALevel As Integer
        Dim RST As New ADODB.Recordset
        Dim strsql As String
        strsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        While (Not RST.EOF)

            With FXMQD.GridM
                ' The level rule is the same as for budget nodes: "001" is level 2.
                ALevel = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The root gets a fresh GUID on every import, so SearchRowbyGuid matches it to
                    ' the earlier grid's root by its column 21 tag "4".
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RST.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag holds two comma-joined values, and a zero side is left empty.
                ' Hyder 5 with under 0 gives "5,", hyder 0 with under 3 gives ",3", and both zero
                ' give ",".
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
                If RST.Fields("meno_Type").Value.ToString = "2" Then   '结构中添加项目
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("meno_Amount").Value), "", CStr(Val(RST.Fields("meno_Amount").Value)))
                End If
               
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString

            End With
            RST.MoveNext()
        End While
        RST.Close()
        Return True
    End Function

    '导入其他清单
    Function ImportOtherNode() As Boolean
        Dim ALevel As Integer
        Dim RST As New ADODB.Recordset
        Dim strsql As String
        strsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        While (Not RST.EOF)

            With FXMQD.GridM
                ' The "001" row is skipped. MoveNext must run before Continue While, or the loop
                ' would stop on the same record forever.
                If RST.Fields("otno_IdxCode").Value.ToString = "001" Then       '暂列金额
                    RST.MoveNext()
                    Continue While
                End If
                ' No +1 here, so "001001" gives level 2. That is one level shallower than the
                ' budget and measures rule.
                ALevel = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(RST.Fields("otno_Type").Value)    '表示人工费0，机械费7，材料费8
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("otno_Amount").Value), "", CStr(Val(RST.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString
                '此处添加取值..............2014.7.22
                Select Case Val(RST.Fields("otno_Type").Value)
                    Case "51"
                        ' Types 51 and 521 get an extra formula child row one level deeper. It has
                        ' no GUID and no column 20 tag, so UpdateZjInfo treats it as a non-tender
                        ' row.
                        .AddItem("", True)   '安全基金采用计算式
                        .Cell(.Rows - 1, 5).Tag = ALevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' AQSCCheckType 0 shows the rate as a percentage. Any other value shows
                        ' the raw figure with a different column 38 expression.
                        If Getxmxx("AQSCCheckType") = 0 Then
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Else
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate")
                            .Cell(.Rows - 1, 38).Text = "1┆2┊┊"
                        End If

                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = ALevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' YQXRate is divided by 10, so a stored 50 becomes "5%", the same figure
                        ' xmxx puts into GridZB row 3.
                        .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        ' With AssurePrice 2 and ZRXRate 3 this gives 2 × 10000 × 3 / 1000 = 60,
                        ' the same value xmxx computes for GridZB row 4 as 2 × 3 × 10.
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                End Select
            End With
            RST.MoveNext()
        End While
        RST.Close()
        Return True

    End Function
    '导入招标材料
    Function ImportBasicList() As Boolean
        Dim RST As New ADODB.Recordset
        Dim strsql As String
        Dim letexit As Boolean
        strsql = "select * from td_BasicList   "
       If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        Dim myGrid As FlexCell.Grid
        myGrid = FCLK.GRID1
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        ' Clears the provisional-material text and GUID columns on every existing material row
        ' before the tender's list is applied, so only materials the tender marks as state "2"
        ' stay provisional.
        For i = 1 To myGrid.Rows - 1
            myGrid.Cell(i, GRID_COL("暂定材料")).Text = ""     '清空暂定材料信息
            myGrid.Cell(i, GRID_COL("招标材料GUID")).Text = ""

            myGrid.Locked = False
        Next
        myGrid.AutoRedraw = True
        myGrid.Refresh()
        While (Not RST.EOF)
            letexit = False
            ' Every row whose code matches is updated and locked, not just the first. After the
            ' loop, i equals the old row count, which is the index of the row AddItem creates
            ' below, so the Cell(i, ...) and Row(i) calls in that branch write to the new row.
            For i = 1 To myGrid.Rows - 1
                If myGrid.Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString Then
                    myGrid.Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString
                    myGrid.Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString
                    myGrid.Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString
                    myGrid.Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString
                    ' A zero or empty PriceHyder leaves column 7 as it was.
                    If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        myGrid.Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    myGrid.Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                    If RST.Fields("bali_State").Value.ToString = "2" Then
                        myGrid.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                        myGrid.Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                        myGrid.Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    myGrid.Row(i).Locked = True
                    letexit = True
                End If
            Next
            ' A tender material that has no row in the grid is appended as a new locked row.
            If letexit = False Then
                myGrid.AddItem("", True)

                myGrid.Cell(myGrid.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString
                myGrid.Cell(myGrid.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString
                myGrid.Cell(myGrid.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString
                myGrid.Cell(myGrid.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString
                myGrid.Cell(myGrid.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString
                If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                    myGrid.Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                End If
                myGrid.Cell(myGrid.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                If RST.Fields("bali_State").Value.ToString = "2" Then
                    myGrid.Cell(myGrid.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                    myGrid.Cell(myGrid.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                    myGrid.Cell(i, GRID_COL("主材")).Text = 1
                End If
                myGrid.Row(i).Locked = True
            End If
            RST.MoveNext()
        End While
        myGrid.AutoRedraw = True
        myGrid.Refresh()
        myGrid = Nothing
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the aupa_ParaValue of the named td_AuditPara row. Errors are ignored, so a missing
    ''' parameter does not raise. Callers wrap the result in Val, compare it with 0 or use it in
    ''' arithmetic.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String  '取工程信息表设置值
        On Error Resume Next
        Dim rtstr As String
        rtstr = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(rtstr, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills column 3 of FrmMAIN.GridZB rows 1 to 4 from audit parameters: the upper limit, the
    ''' safety rate with a unit chosen by AQSCCheckType, YQXRate divided by 10 as a percentage, and
    ''' AssurePrice × ZRXRate × 10.
    ''' </summary>
    Sub xmxx()
        Dim Aval As Double
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")  '金额
            If Getxmxx("AQSCCheckType") = 0 Then   '计算方式  安全生产
                .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            Else
                .Cell(2, 3).Text = Getxmxx("AQSCRate") & "元"
            End If
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"    '缺陷责任期
            Aval = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
            .Cell(4, 3).Text = Aval

        End With
    End Sub

    Public Function Getzbbzsm() As String     '获取标准说明
        On Error Resume Next
        Dim rtstr As String
        Dim strsql As String
        ' Copies Proj_Memo from the first td_Project row into the main form's rich text box.
        strsql = "select * from td_Project "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strsql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' Errors are ignored, so a missing project row leaves the text box empty.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value
        Return rtstr
    End Function
End Class

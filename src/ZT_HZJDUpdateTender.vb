' Merges a tender invitation file into the open project. Button_Click checks the two paths on
' UpdateTenderfrm and copies the project XML to the output path. It snapshots FXMQD.Gridm into a
' scratch grid, copies the invitation file to ZT_TempPath and calls connectdatebase. After the
' project ID and area checks pass, it rebuilds Gridm from row 1 by appending rows from the budget,
' measures and other node tables in index-code order. It then fills cost, material and parameter
' data on other forms, and UpdateZjInfo re-inserts snapshot rows the invitation lacks. Every query
' runs on the shared CNN connection, and the single-row lookups share RST, so each closes RST
' first if it is open; the mysuccess field collects failures across all steps.
Imports ADODB
Imports FlexCell
Imports System.Xml
Public Class ZT_HZJDUpdateTender
    ''' <summary>
    ''' Set True at the start of Button_Click and cleared by any failing step. It is read right
    ''' after Savefile to abort early, and again at the end to choose between closing the form and
    ''' reporting failure.
    ''' </summary>
    Dim mysuccess As Boolean
    
    ''' <summary>
    ''' Copies the current project XML to AOutPath and points Stpath there before CLBCGC.baocun
    ''' runs, while Stpath1 keeps the old path. If the copy fails, Stpath is restored and mysuccess
    ''' is cleared, so the update stops.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        ' Errors from Load, Save or CLBCGC.baocun all land in SaveFailed, so a failure inside
        ' baocun also restores Stpath.
        On Error GoTo SaveFailed
        Dim doc As New XmlDocument()
        ' Captured before Stpath is overwritten, because both doc.Load and the error handler read
        ' it.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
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

    Public Sub Button_Click()
        Dim i, j As Integer
        ' Scratch copy of Gridm as it stood before the update; UpdateZjInfo reads it to restore
        ' user rows after the rebuild.
        Dim myGrid As New FlexCell.Grid
        ' Both checks return before any state, path or grid is changed.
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
        Dim sCondition As String
        Dim AZTfilename As String = UpdateTenderfrm.TextBox1.Text
        Dim AOutPath As String = UpdateTenderfrm.TextBox2.Text

        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(AOutPath)
        ' Savefile already restored Stpath and showed the error, so nothing else needs undoing
        ' here.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        myGrid.Rows = 1
        ' Fifty columns must cover every Gridm column that the loop below copies into the
        ' snapshot.
        myGrid.Cols = 50
        With FXMQD.Gridm
            ' myGrid starts with only its header row, so each AddItem creates row i, and Cell(i,
            ' j) lines up with Gridm row i. Tags are copied along with text because the merge
            ' matches rows by tag.
            For i = 1 To .Rows - 1
                myGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    myGrid.Cell(i, j).Text = .Cell(i, j).Text
                    myGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With
        ' The following queries run through CNN, which connectdatebase sets up.
        FileCopy(AZTfilename, ZT_TempPath)
        connectdatebase()
        Dim Aguid As String
        Aguid = GetTenderGuid()
        ' When td_Project is empty, GetTenderGuid returns "" after its own message, so this check
        ' also stops the update unless ZT_PGuid is empty too.
        If ZT_PGuid <> Aguid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        ' Reloads ZT_PGuid and ZT_ZBVersion and checks the area ID; on failure Gridm has still not
        ' been touched.
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.Gridm.AUTOREDRAW = False
        ' Keeps only the header and row 1 and drops all other rows. ImportManageNode re-tags row
        ' 1, and each import below appends after whatever is already present, so the call order
        ' fixes the row order.
        FXMQD.Gridm.Rows = 2
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        '导入项目划分表
        ImportManageNode()
        '导入永久工程量表-建设工程
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' A missing node for a spec type shows a message and clears mysuccess, but the remaining
        ' tables are still imported.
        sCondition = GetGuidByAtype(1)
        If sCondition <> "" Then
            ImportBudgetNode(sCondition, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        '导入永久工程量表-机电设备及安装工程
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        sCondition = GetGuidByAtype(2)
        If sCondition <> "" Then
            ImportBudgetNode(sCondition, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '导入永久工程量表-金属结构设备及安装工程
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        sCondition = GetGuidByAtype(11)
        If sCondition <> "" Then
            ImportBudgetNode(sCondition, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '导入临时工程量表
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标指定费用项表..."
        ' The Boolean results of these imports are not checked, so an empty td_OtherCost only
        ' shows a message and leaves mysuccess unchanged.
        ImportOtherCost()
        
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()
        
        ' Must run after every import, because SearchRowbyGuid scans the rebuilt Gridm for
        ' matches.
        UpdateZjInfo(myGrid)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.Gridm.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' Only on success are myAL and myhf cleared and the grid locked. On
        ' failure the form stays open.
        If mysuccess Then
            myAL.Clear()
            myhf.Clear()
            LockFXMQD_GridM()
            FXMQD.Gridm.AUTOREDRAW = True
            FXMQD.Gridm.Refresh()
            YNCX = True
            UpdateTenderfrm.Label2.Text = "更新成功！"
            MsgBox("更新成功！")
            UpdateTenderfrm.Close()
            UpdateTenderfrm.Dispose()
        Else
            FXMQD.Gridm.AUTOREDRAW = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If

        ' Both outcomes close the connection here; the earlier exits after connectdatebase close
        ' it themselves.
        Closeconnectdatebase()
    End Sub
    '获得招标文件项目PGUID
    Function GetTenderGuid() As String
        Dim sCondition As String
        sCondition = "select * from td_Project  "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        ' A static cursor is used so RecordCount holds the real count; an ADO forward-only cursor
        ' reports -1.
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString()
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Returns True when every row number in ARowID equals some Gridm column 2 tag, and True for a
    ''' blank ARowID or an Atype other than 0 or 1. Val reads only the leading number, so the entry
    ''' "5-8" is checked as 5. For Atype 1 with "3,7", the result is False if only 3 is present.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        'atype表示查找类型 0表示单行号搜寻 1表示范围搜寻
        Dim A(), arr(), arrChar() As String
        Dim i, j As Integer
        Dim bExist As Boolean
        Dim ANum As Integer
        If Trim(ARowID) = "" Then SearchRowIDExist = True : Exit Function
        If Atype = 0 Then
            ANum = Val(ARowID)
        ElseIf Atype = 1 Then
            A = Split(ARowID.Split(","c).GetValue(0), "-")
        End If
        arr = Split(ARowID, ",")
        With FXMQD.Gridm
            If Atype = 0 Then
                bExist = False
                ' The scan has no early exit; any matching row sets bExist, so duplicate tags do
                ' no harm.
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag()) = ANum Then
                        bExist = True
                    End If
                Next i
                If Not bExist Then SearchRowIDExist = False : Exit Function
            ElseIf Atype = 1 Then
                For j = 0 To arr.Length - 1
                    bExist = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag()) = Val(arr(j)) Then
                            bExist = True
                        End If
                    Next i
                    If Not bExist Then SearchRowIDExist = False : Exit Function
                Next j
            End If
        End With
        SearchRowIDExist = True
    End Function
    '查找guid
    Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        Dim t, k As Integer
        
        With FXMQD.Gridm
            For i = 1 To .Rows - 1
                ' VB's Or evaluates both sides. The column 21 rule is the only way the measures
                ' root can match, because its column 1 GUID is regenerated on every import.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    SearchRowbyGuid = i
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Values the invitation already wrote, such as the provisional prices
                    ' ImportBudgetNode puts in columns 15 and 16, win over the snapshot's.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    '导入价格信息
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' A price reference is carried over only if the row numbers it names still
                        ' exist among the rebuilt grid's column 2 tags. Mode 0 checks one number;
                        ' mode 1 checks each comma-separated entry.
                        If Not AGrid.Cell(ARow, 15).Tag = "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not AGrid.Cell(ARow, 15).Tag = "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Exit Function
                End If
            Next i
        End With
        SearchRowbyGuid = -1
    End Function
    '插入新的节点行
    Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, k As Integer
        Dim Arr(20) As String
        Dim tmplevel As Integer
        With FXMQD.Gridm
            tmplevel = .Cell(ANewRow, 5).Tag
            k = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= tmplevel Then
                    k = i
                    Exit For
                End If
            Next i
            If k = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(k, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(k, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(k, i).Tag = AGrid.Cell(ARow, i).Tag
            Next i
            ' Cleared so later SearchRowbyGuid calls cannot match the copied row by GUID or by the
            ' column 21 rule.
            .Cell(k, 1).Tag = ""
            .Cell(k, 20).Tag = ""
            .Cell(k, 21).Tag = ""
            .Cell(k, 22).Tag = ""
            ' The level is derived from the parent, not taken from the snapshot row, so the row
            ' nests under ANewRow even if the invitation changed the parent's depth.
            .Cell(k, 5).Tag = tmplevel + Alevel
        End With
    End Sub
    '工程文件与招标文件合并
    Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j, nLevel, tmpLevel As Integer
        Dim arr(20) As Integer
        Dim rowtmp(20) As Integer
        Dim Arrow As Integer
        ' tmpLevel -1 and Arrow 0 mean no anchor has been seen yet, so the insert branch cannot
        ' fire before the first tagged row.
        tmpLevel = -1
        Arrow = 0
        For i = 0 To 19
            arr(i) = -1
            rowtmp(i) = -1
        Next i
        With AGrid
            For i = 1 To .Rows - 1
                nLevel = .Cell(i, 5).Tag
                If Not .Cell(i, 1).Tag = "" And .Cell(i, 20).Tag = "1" Then
                    Arrow = SearchRowbyGuid(AGrid, i)
                    tmpLevel = .Cell(i, 5).Tag
                    ' Levels index a 21-entry array, so tags must stay within 0 to 20.
                    rowtmp(tmpLevel) = i
                    If Arrow = -1 Then
                        For j = tmpLevel To 19
                            arr(j) = -1
                        Next j
                    End If
                ElseIf Arrow <> -1 And i <> 1 And Not tmpLevel = -1 And Arrow > 0 And nLevel = tmpLevel + 1 Then
                    InsertNewGridM(AGrid, 1, Arrow, i)
                End If
            Next i
        End With
    End Function
    ''' <summary>
    ''' Tags grid row 1 with the type-1 management node. A missing node shows a message and fails
    ''' the update; the result is still True.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim sCondition As String
        sCondition = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.Gridm
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString()
                ' Tags 20 and 22 are set to 1, as on the other imported rows, so the merge treats
                ' row 1 as an imported node.
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        ' RST is closed on both paths, and the function returns True in either case.
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads three tables in order. The TenderFile version is optional; the td_Project record is
    ''' required and sets ZT_PGuid and the project name in FrmMAIN.Grid8. The td_VerInfo record is
    ''' required, and its area ID must match ZT_AreaID after trimming. Each missing required record
    ''' or area mismatch shows a message and returns False.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim sCondition As String
        Dim ARow As Integer
        sCondition = "select * from TenderFile  "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()
        End If
        RST.Close()
        sCondition = "select * from td_Project  "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString()
            ARow = GetPRowbyCode("GCMC")
            If ARow > -1 Then
                FrmMAIN.Grid8.Cell(ARow, 2).Text = RST.Fields("proj_Name").Value.ToString()
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            ' The early returns leave RST open; the next query closes it through the State check.
            Return False
        End If
        sCondition = "select * from td_VerInfo"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            If Not Trim(ZT_AreaID) = Trim(RST.Fields("vein_AreaID").Value.ToString()) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("vein_AreaID").Value.ToString() + "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function

    '获得制定专业的管理节点GUID
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sCondition As String
        sCondition = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString()
        Else
            GetGuidByAtype = ""
        End If

    End Function
    ''' <summary>
    ''' Appends two blank rows tagged one level below ALevel; with ALevel 2, both rows carry level
    ''' 3.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        Dim tmpGrid As FlexCell.Grid
        tmpGrid = FXMQD.Gridm
        tmpGrid.AddItem("", True)
        tmpGrid.Cell(tmpGrid.Rows - 1, 5).Tag = ALevel + 1
        tmpGrid.AddItem("", True)
        tmpGrid.Cell(tmpGrid.Rows - 1, 5).Tag = ALevel + 1
    End Sub
    ''' <summary>
    ''' Appends one Gridm row per budget node under AGuid, sorted by index code so parents come
    ''' before children. The level is Int(length / 3 + 1): "001" gives 2, "001002" gives 3. The root
    ''' "001" row takes the management node ID and AType as its column 21 tag; the other rows take
    ''' their own node ID.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean

        Dim Rs As New Recordset
        Dim sCondition As String
        Dim Alevel As Integer
        ' Single quotes in AGuid are doubled so the value stays one SQL string literal.
        sCondition = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        ' The default cursor is enough because the loop only moves forward until EOF and never
        ' reads RecordCount.
        Rs.Open(sCondition, CNN)
        Dim tmpGrid As FlexCell.Grid
        Do While Rs.EOF = False
            tmpGrid = FXMQD.Gridm
            Alevel = Int(Rs.Fields("buno_IdxCode").Value.ToString.Length / 3 + 1)
            tmpGrid.AddItem("", True)
            If Rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 1).Tag = Rs.Fields("buno_ManageNodeID").Value.ToString()
                tmpGrid.Cell(tmpGrid.Rows - 1, 21).Tag = AType
            Else
                tmpGrid.Cell(tmpGrid.Rows - 1, 1).Tag = Rs.Fields("buno_BudgetNodeID").Value.ToString()
            End If

            ' Set after AddItem, so the tag is the new row's index plus one; for example, row 5 of
            ' a 6-row grid gets 6. SearchRowIDExist compares references against these numbers.
            tmpGrid.Cell(tmpGrid.Rows - 1, 2).Tag = tmpGrid.Rows
            tmpGrid.Cell(tmpGrid.Rows - 1, 5).Tag = Alevel
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Tag = "True"
            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 22).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 3).Text = Rs.Fields("buno_Idx").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 5).Text = Rs.Fields("buno_Code").Value.ToString()
            
            tmpGrid.Cell(tmpGrid.Rows - 1, 6).Text = Rs.Fields("buno_Name").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 7).Text = Rs.Fields("buno_JobIdentity").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Text = Rs.Fields("buno_Unit").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 19).Text = Rs.Fields("buno_JobContent").Value.ToString()
            ' A quantity is written only for type "2" nodes; a null amount leaves the cell empty,
            ' and any other value is stored through Val.
            If Rs.Fields("buno_Type").Value.ToString() = "2" Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 12).Text = IIf(IsDBNull(Rs.Fields("buno_Amount").Value), "", Val(Rs.Fields("buno_Amount").Value.ToString))
            End If
            ' For provisional-price nodes, prices are copied only when non-null and non-zero.
            ' Blank cells can later be filled from the snapshot by SearchRowbyGuid.
            If Rs.Fields("buno_BudgetType").Value.ToString() = "1" Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 23).Text = "暂定价项目"
                If IsDBNull(Rs.Fields("buno_BidPriceHyder").Value) Then
                ElseIf Not Val(Rs.Fields("buno_BidPriceHyder").Value) = 0 Then
                    tmpGrid.Cell(tmpGrid.Rows - 1, 15).Text = Rs.Fields("buno_BidPriceHyder").Value.ToString()
                End If
                If IsDBNull(Rs.Fields("buno_EquPriceHyder").Value) Then
                ElseIf Not Val(Rs.Fields("buno_EquPriceHyder").Value) = 0 Then
                    tmpGrid.Cell(tmpGrid.Rows - 1, 16).Text = Rs.Fields("buno_EquPriceHyder").Value.ToString()
                End If
            End If
            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Text = Rs.Fields("buno_Memo").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 48).Text = Rs.Fields("buno_PonitBill").Value.ToString()
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Uses the same append pattern as ImportBudgetNode over the whole measures table. The root row
    ''' gets a new GUID, and the other rows get their own ID and budget type as the column 21 tag.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim Rs As New Recordset
        Dim sCondition As String
        Dim Alevel As Integer
        sCondition = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Rs.Open(sCondition, CNN)
        Dim tmpGrid As FlexCell.Grid
        Do While Rs.EOF = False
            tmpGrid = FXMQD.Gridm
            Alevel = Int(Rs.Fields("meno_IdxCode").Value.ToString.Length / 3 + 1)
            tmpGrid.AddItem("", True)
            If Rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                ' The root row has no ID in the invitation file, so it gets a fresh upper-case
                ' GUID; SearchRowbyGuid matches it by its column 21 tag "4" instead.
                tmpGrid.Cell(tmpGrid.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
                tmpGrid.Cell(tmpGrid.Rows - 1, 21).Tag = "4"  '临时工程字段：临时工程
            Else
                tmpGrid.Cell(tmpGrid.Rows - 1, 1).Tag = Rs.Fields("meno_MeasuresNodeID").Value.ToString()
                tmpGrid.Cell(tmpGrid.Rows - 1, 21).Tag = Rs.Fields("meno_BudgetType").Value.ToString()
            End If

            tmpGrid.Cell(tmpGrid.Rows - 1, 2).Tag = tmpGrid.Rows
            tmpGrid.Cell(tmpGrid.Rows - 1, 5).Tag = Alevel
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Tag = "True"
            ' The column 17 tag becomes an "upper,lower" pair, with zero sides left empty: upper
            ' 500 and lower 0 give "500,"; upper 0 and lower 200 give ",200"; both 0 give ",".
            If Val(Rs.Fields("meno_BidPriceHyder").Value.ToString()) <> 0 Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 17).Tag = Rs.Fields("meno_BidPriceHyder").Value.ToString()
            End If
            If Val(Rs.Fields("meno_BidPriceUnder").Value.ToString()) <> 0 Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 17).Tag = tmpGrid.Cell(tmpGrid.Rows - 1, 17).Tag & "," & Rs.Fields("meno_BidPriceUnder").Value.ToString()
            Else
                tmpGrid.Cell(tmpGrid.Rows - 1, 17).Tag = tmpGrid.Cell(tmpGrid.Rows - 1, 17).Tag & ","
            End If

            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 22).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 3).Text = Rs.Fields("meno_Idx").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 5).Text = Rs.Fields("meno_Code").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 6).Text = Rs.Fields("meno_Name").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 7).Text = Rs.Fields("meno_JobIdentity").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Text = Rs.Fields("meno_Unit").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 19).Text = Rs.Fields("meno_JobContent").Value.ToString()
            If Rs.Fields("meno_Type").Value.ToString() = "2" Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 12).Text = IIf(IsDBNull(Rs.Fields("meno_Amount").Value), "", Val(Rs.Fields("meno_Amount").Value.ToString))
                If Not IsNothing(Rs.Fields("meno_AmountExp")) Then
                    tmpGrid.Cell(tmpGrid.Rows - 1, 38).Text = Rs.Fields("meno_AmountExp").Value.ToString()
                End If
            End If
            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Text = Rs.Fields("meno_Memo").Value.ToString()
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends the other-node rows but skips the "001" root. The level is Int(length / 3) with no
    ''' +1, so "001002" gives level 2, one less than the budget formula would.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim Rs As New Recordset
        Dim sCondition As String
        Dim Alevel As Integer
        sCondition = "select * from td_OtherNode   order by otno_IdxCode asc"
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Rs.Open(sCondition, CNN)
        Dim tmpGrid As FlexCell.Grid
        Do While Rs.EOF = False
            If Rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                Rs.MoveNext()
                Continue Do
            End If
            tmpGrid = FXMQD.Gridm
            Alevel = Int(Rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
            tmpGrid.AddItem("", True)
            tmpGrid.Cell(tmpGrid.Rows - 1, 1).Tag = Rs.Fields("otno_OtherNodeID").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 21).Tag = Val(Rs.Fields("otno_Type").Value)
            tmpGrid.Cell(tmpGrid.Rows - 1, 2).Tag = tmpGrid.Rows
            tmpGrid.Cell(tmpGrid.Rows - 1, 5).Tag = Alevel
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Tag = "True"
            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 22).Tag = 1
            tmpGrid.Cell(tmpGrid.Rows - 1, 3).Text = Rs.Fields("otno_Idx").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 6).Text = Rs.Fields("otno_Name").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 10).Text = Rs.Fields("otno_Unit").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 12).Text = IIf(IsDBNull(Rs.Fields("otno_Amount").Value), "", Val(Rs.Fields("otno_Amount").Value.ToString))
            If Not IsNothing(Rs.Fields("otno_AmountExp")) Then
                tmpGrid.Cell(tmpGrid.Rows - 1, 38).Text = Rs.Fields("otno_AmountExp").Value.ToString()
            End If
            tmpGrid.Cell(tmpGrid.Rows - 1, 15).Text = Rs.Fields("otno_Price").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 17).Text = Rs.Fields("otno_Total").Value.ToString()
            tmpGrid.Cell(tmpGrid.Rows - 1, 20).Text = Rs.Fields("otno_Memo").Value.ToString()
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Copies the first record's formula into the Grid8 row found for "GCSJ" and locks that cell.
    ''' An empty table shows a message and returns False.
    ''' </summary>
    Public Function ImportOtherCost() As Boolean
        Dim Rs As New Recordset
        Dim sCondition As String
        Dim Arow As Integer
        sCondition = "select * from td_OtherCost "
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Rs.Open(sCondition, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Rs.RecordCount > 0 Then
            Arow = GetPRowbyCode("GCSJ")
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = Rs.Fields("otco_Formula").Value.ToString
                FrmMAIN.Grid8.Cell(Arow, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
            Rs.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            Rs.Close()
            Return False
        End If
    End Function


    ''' <summary>
    ''' Merges the invitation's material list into FCLK.GRID1, matching on the code in column 1.
    ''' First the provisional-material and GUID columns of every row are cleared. Each record then
    ''' overwrites and locks every row with the same code, or is appended when no row matches. A
    ''' state of "2" marks the material as provisional, stores its list ID and sets the
    ''' main-material column to 1.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim Rs As New Recordset
        Dim sCondition As String
        Dim k As Boolean
        sCondition = "select * from td_BasicList   "
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Dim myGrid As FlexCell.Grid
        myGrid = FCLK.GRID1
        Rs.Open(sCondition, CNN)
        For i = 1 To myGrid.Rows - 1
            myGrid.Cell(i, GRID_COL("暂定材料")).Text = ""
            myGrid.Cell(i, GRID_COL("招标材料GUID")).Text = ""
            ' The grid is unlocked so the cleared cells and later writes are not blocked by
            ' earlier locks.
            myGrid.Locked = False
        Next i
        Do While Rs.EOF = False
            k = False
            myGrid.AutoRedraw = True
            myGrid.Refresh()
            For i = 1 To myGrid.Rows - 1
                ' The scan does not stop at the first match, so duplicate codes are all updated
                ' and locked.
                If myGrid.Cell(i, 1).Text = Rs.Fields("bali_Code").Value.ToString() Then
                    
                    myGrid.Cell(i, 2).Text = Rs.Fields("bali_Name").Value.ToString()
                    myGrid.Cell(i, 3).Text = Rs.Fields("bali_Spec").Value.ToString()
                    myGrid.Cell(i, 4).Text = Rs.Fields("bali_Unit").Value.ToString()
                    myGrid.Cell(i, 8).Text = Rs.Fields("bali_Price").Value.ToString()
                    ' Column 7 is written only for a non-zero value; otherwise the existing cell
                    ' is kept.
                    If Not Val(Rs.Fields("bali_PriceHyder").Value.ToString) = 0 Then myGrid.Cell(i, 7).Text = Rs.Fields("bali_PriceHyder").Value.ToString()
                    myGrid.Cell(i, GRID_COL("备注")).Text = Rs.Fields("bali_Memo").Value.ToString()

                    If Rs.Fields("bali_State").Value.ToString() = "2" Then

                        myGrid.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                        myGrid.Cell(i, GRID_COL("招标材料GUID")).Text = Rs.Fields("bali_BasicListID").Value.ToString()
                        myGrid.Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    myGrid.Row(i).Locked = True
                    k = True
                End If
            Next i
            If Not k Then
                myGrid.AddItem("", True)
                myGrid.Cell(myGrid.Rows - 1, 1).Text = Rs.Fields("bali_Code").Value.ToString()
                myGrid.Cell(myGrid.Rows - 1, 2).Text = Rs.Fields("bali_Name").Value.ToString()
                myGrid.Cell(myGrid.Rows - 1, 3).Text = Rs.Fields("bali_Spec").Value.ToString()
                myGrid.Cell(myGrid.Rows - 1, 4).Text = Rs.Fields("bali_Unit").Value.ToString()
                myGrid.Cell(myGrid.Rows - 1, 8).Text = Rs.Fields("bali_Price").Value.ToString()
                If Not Val(Rs.Fields("bali_PriceHyder").Value.ToString) = 0 Then myGrid.Cell(i, 7).Text = Rs.Fields("bali_PriceHyder").Value.ToString()
                myGrid.Cell(myGrid.Rows - 1, GRID_COL("备注")).Text = Rs.Fields("bali_Memo").Value.ToString()
                
                If Rs.Fields("bali_State").Value.ToString() = "2" Then
                    myGrid.Cell(myGrid.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                    myGrid.Cell(myGrid.Rows - 1, GRID_COL("招标材料GUID")).Text = Rs.Fields("bali_BasicListID").Value.ToString()
                    myGrid.Cell(i, GRID_COL("主材")).Text = 1
                End If
                myGrid.Row(i).Locked = True
            End If
            Rs.MoveNext()
        Loop
        myGrid.AutoRedraw = True
        myGrid.Refresh()
        myGrid = Nothing

        Rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns the value of the first parameter row with the given name. Under On Error Resume
    ''' Next, a missing row leaves the default Nothing as result; the callers' Val turns that into
    ''' 0, and concatenation turns it into an empty string.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills column 3 of four GridZB rows. Row 3 divides by 10, so "25" shows as "2.5%". Row 4
    ''' multiplies two parameters by 10, so 1000 and 0.5 give 5000. A missing parameter yields 0 or
    ''' "%".
    ''' </summary>
    Sub xmxx()
        Dim M_Grid As FlexCell.Grid
        M_Grid = FrmMAIN.GridZB
        M_Grid.Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
        M_Grid.Cell(2, 3).Text = (Getxmxx("AQSCRate")) & "%" '安全生产费
        M_Grid.Cell(3, 3).Text = (Val(Getxmxx("YQXRate")) / 10) & "%" '养老险
        M_Grid.Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        M_Grid = Nothing
    End Sub
    ''' <summary>
    ''' Copies the first project's memo into the rich text box; errors are ignored, so a missing
    ''' record leaves the box unchanged.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_Project "
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

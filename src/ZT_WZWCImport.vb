' Imports a tender file into the bill-of-quantities grid FXMQD.GridM, the project grids on FrmMAIN
' and the material grid FCLK.GRID1. The file is read through the shared ADO connection CNN.
' Button_Click drives the run: it copies the file, opens the connection and checks the file with
' ImportTenderFile. It then appends grid rows in a fixed order: the root row, the budget nodes for
' specialty types 1, 2 and 11, the measures nodes and the other nodes. After that it fills costs,
' materials and parameters, and finally locks or reports failure depending on the shared mysuccess
' flag. Most helpers reuse the shared recordset RST, and each closes RST first if an earlier
' helper left it open.
Imports ADODB
Imports FlexCell
Public Class ZT_WZWCImport
    ''' <summary>
    ''' Set to True when a run starts and cleared by any step that finds a required node missing. At
    ''' the end it decides whether the grids are locked and success is shown, or only "导入失败！" is
    ''' shown.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Runs one whole import. Every grid row below is appended with AddItem, so the call order here
    ''' is the row order in GridM: root row, specialty 1, 2 and 11 budget nodes, measures, then
    ''' other nodes.
    ''' </summary>
    Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path stops the run before anything is copied or opened, so
        ' there is no temp file to delete.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim ZT_FilePath As String = Tenderfrm.TextBox1.Text
        Dim strGuid As String
        mysuccess = True
        ' initPath runs before the copy; the FileCopy below uses ZT_TempPath as its target.
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads from a copy of the tender file. The copy is deleted at the end of the
        ' run, and also when the tender file is refused.
        FileCopy(ZT_FilePath, ZT_TempPath)
        connectdatebase()
        ' These three flags are set to one set of values for the duration of the import and
        ' restored to the opposite values on both exit paths below.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        '导入招标方项目基本信息
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A refused tender file (missing project, missing version record or a different area ID)
        ' ends the run here, before any row is added to GridM.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        FXMQD.GridM.AutoRedraw = False
        ' Keeping two rows leaves the header plus row 1, which ImportManageNode tags as the root.
        ' Every later row is appended after it, and redraw stays off until all rows are in.
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        '导入招标方永久工程量清单表（建设工程）
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' GetGuidByAtype returns an empty string when no manage node has that specialty type. That
        ' case only clears mysuccess, so the remaining specialties are still imported.
        strGuid = GetGuidByAtype(1)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If


        '导入招标方永久工程量清单表（机电设备及安装工程）
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        strGuid = GetGuidByAtype(2)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If


        '导入招标方永久工程量清单表（金属结构设备及安装工程）
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        strGuid = GetGuidByAtype(11)
        If strGuid <> "" Then
            ImportBudgetNode(strGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        '导入施工临时工程清单表
        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' ImportMeasuresNode and ImportOtherNode take no key and read every row of their tables,
        ' unlike the per-specialty budget import above.
        ImportMeasuresNode()
        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        '导入其他项目清单表
        ImportOtherNode()

        '导入招标方指定分析费用费率表
        Tenderfrm.Label2.Text = "正在导入招标指定分析费用项表..."
        ' The Boolean result of ImportOtherCost is not read here. An empty cost table shows its
        ' own message but leaves mysuccess unchanged.
        ImportOtherCost()

        '导入招标方材料表
        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        '导入项目信息项目扫描工程属性

        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS is called once while the three flags still hold their import values and again
        ' after they are restored. Jllevel then runs with the restored values.
        Module_tree.XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        Module_tree.XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100

        ' Locking the grids and clearing myAL and myhf happen only on success. On failure the
        ' imported rows stay in the grids unlocked.
        If mysuccess = True Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        ' Both outcomes close the connection before deleting the copy, so the temp file is not
        ' held open when it is deleted.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    ''' <summary>
    ''' Tags row 1 of GridM as the root from the first manage node with mano_Type 1. That row keeps
    ''' its place because Button_Click trims the grid to two rows first.
    ''' </summary>
    Function ImportManageNode() As Boolean
        '导入招标方项目基本信息
        Dim ZT_strSql As String = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' A missing specialty root shows a message and marks the import failed. The function
        ' returns True in every case, so the import continues.
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Column 1's tag holds the node GUID for every imported row. Columns 20 and 22 get
                ' the value 1 here, as on every row the node imports add.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString()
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
    '    导入招标方文件信息
    Public Function ImportTenderFile() As Boolean
        ' Checks the copied file and copies project header fields into FrmMAIN.Grid8. False means
        ' the file is refused and Button_Click stops. The version and area ID read here decide
        ' acceptance.
        Dim ZT_strSql As String = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' The file version is read only if TenderFile has a row; otherwise ZT_ZBVersion keeps
            ' its previous value.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()
        End If
        RST.Close()
        '导入招标文件项目信息
        ZT_strSql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString()
            ' GetPRowbyCode gives -1 when Grid8 has no row for the code, and the field is then
            ' skipped. The project name is locked after it is written; the contract code is left
            ' editable.
            Dim lngRow As Integer = GetPRowbyCode("GCMC")
            If lngRow > -1 Then
                FrmMAIN.Grid8.Cell(lngRow, 2).Text = RST.Fields("proj_Name").Value.ToString()
                FrmMAIN.Grid8.Cell(lngRow, 2).Locked = True
            End If
            lngRow = GetPRowbyCode("HTBH")
            If lngRow > -1 Then
                FrmMAIN.Grid8.Cell(lngRow, 2).Text = RST.Fields("proj_Code").Value.ToString()
            End If

            FrmMAIN.Grid8.Refresh()

        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        ZT_strSql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so surrounding spaces alone do not refuse a
            ' file.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString()) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString() & "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function
    '    根据分部类型（专业分类） 取管理节点GUID
    '2、安装工程
    '11、金属结构
    Public Function GetGuidByAtype(ASpecType As Integer) As String

        ' Returns the GUID of the first manage node whose mano_SpecType equals ASpecType, or an
        ' empty string when none exists. The value is concatenated into the SQL unquoted, so it is
        ' compared as a number. RST is left open on return, and the next caller closes it.
        Dim ZT_strSql As String
        ZT_strSql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString()
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows, each tagged in column 5 with level ALevel + 1. Nothing else is set
    ''' on them.
    ''' </summary>
    Public Sub AddNullRow(ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ''' <summary>
    ''' Appends one GridM row per budget node of the manage node AGuid, in ascending buno_IdxCode
    ''' order. The code's length sets the tree level. A local recordset is used, so the shared RST
    ''' is not touched.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim tmp As Integer
        Dim ZT_strSql As String
        Dim ZT_RST As New ADODB.Recordset
        ' Single quotes in the GUID are doubled so the value cannot end the SQL string literal
        ' early.
        ZT_strSql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If ZT_RST.State = 1 Then ZT_RST.Close()
        ZT_RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not ZT_RST.EOF
            With FXMQD.GridM
                ' Each three characters of index code is one level, plus one. For example "001"
                ' gives Int(3/3)+1 = 2 and "001002" gives Int(6/3)+1 = 3.
                tmp = Int(ZT_RST.Fields("buno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                ' The two top codes carry the manage node GUID rather than a budget node GUID.
                ' "001" is tagged with the caller's specialty type in column 21, and "002" always
                ' with 6.
                If ZT_RST.Fields("buno_IdxCode").Value.ToString() = "001" Then
                    .Cell(.Rows - 1, 1).Tag = ZT_RST.Fields("buno_ManageNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf ZT_RST.Fields("buno_IdxCode").Value.ToString() = "002" Then
                    .Cell(.Rows - 1, 1).Tag = ZT_RST.Fields("buno_ManageNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = ZT_RST.Fields("buno_BudgetNodeID").Value.ToString()
                End If
                ' After AddItem, .Rows is the new row's index plus one. For example, a grid grown
                ' to 5 rows stores 5 on row 4.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = tmp
                .Cell(.Rows - 1, 10).Tag = True
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = ZT_RST.Fields("buno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = ZT_RST.Fields("buno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = ZT_RST.Fields("buno_Name").Value.ToString()
                .Cell(.Rows - 1, 7).Text = ZT_RST.Fields("buno_JobIdentity").Value.ToString()
                .Cell(.Rows - 1, 10).Text = ZT_RST.Fields("buno_Unit").Value.ToString()
                .Cell(.Rows - 1, 19).Text = ZT_RST.Fields("buno_JobContent").Value.ToString()
                If ZT_RST.Fields("buno_Type").Value.ToString() = "2" Then
                    ' Only nodes of buno_Type "2" get a quantity. Val normalises it, so "12.50"
                    ' shows as "12.5", and a DBNull amount leaves the cell empty.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(ZT_RST.Fields("buno_Amount").Value) = True, "", CStr(Val(ZT_RST.Fields("buno_Amount").Value)))
                End If
                ' Budget type "1" marks the row as a provisional-price item. Its bid and equipment
                ' prices are copied only when present and non-zero.
                If ZT_RST.Fields("buno_BudgetType").Value.ToString() = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(ZT_RST.Fields("buno_BidPriceHyder").Value) = True Then

                    Else
                        If Val(ZT_RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = ZT_RST.Fields("buno_BidPriceHyder").Value.ToString()
                        End If
                    End If
                    If IsDBNull(ZT_RST.Fields("buno_EquPriceHyder").Value) = True Then

                    Else
                        If Val(ZT_RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = ZT_RST.Fields("buno_EquPriceHyder").Value.ToString()
                        End If
                    End If

                End If
                .Cell(.Rows - 1, 20).Text = ZT_RST.Fields("buno_Memo").Value.ToString()
                .Cell(.Rows - 1, 48).Text = ZT_RST.Fields("buno_PonitBill").Value.ToString()
            End With
            ZT_RST.MoveNext()
        Loop
        ZT_RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the measures nodes in ascending meno_IdxCode order, using the same level rule as
    ''' ImportBudgetNode. Code "001" gets a fresh upper-case GUID and type "4" instead of the stored
    ''' node ID and budget type.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim tmp As Integer
        Dim ZT_strSql As String
        Dim ZT_RST As New ADODB.Recordset
        ZT_strSql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If ZT_RST.State = 1 Then ZT_RST.Close()
        ZT_RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not ZT_RST.EOF
            With FXMQD.GridM
                tmp = Int(ZT_RST.Fields("meno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                If ZT_RST.Fields("meno_IdxCode").Value.ToString() = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString().ToUpper()
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = ZT_RST.Fields("meno_MeasuresNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = ZT_RST.Fields("meno_BudgetType").Value.ToString()
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = tmp
                .Cell(.Rows - 1, 10).Tag = True

                ' Column 17's tag is a "bid,under" pair of the two non-zero prices. For example,
                ' 500 and 300 give "500,300", and 500 with an under price of 0 gives "500,".
                If Val(ZT_RST.Fields("meno_BidPriceHyder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = ZT_RST.Fields("meno_BidPriceHyder").Value.ToString()
                End If
                If Val(ZT_RST.Fields("meno_BidPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & ZT_RST.Fields("meno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1


                .Cell(.Rows - 1, 3).Text = ZT_RST.Fields("meno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = ZT_RST.Fields("meno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = ZT_RST.Fields("meno_Name").Value.ToString()
                .Cell(.Rows - 1, 7).Text = ZT_RST.Fields("meno_JobIdentity").Value.ToString()
                .Cell(.Rows - 1, 10).Text = ZT_RST.Fields("meno_Unit").Value.ToString()
                .Cell(.Rows - 1, 19).Text = ZT_RST.Fields("meno_JobContent").Value.ToString()
                If ZT_RST.Fields("meno_Type").Value.ToString() = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(ZT_RST.Fields("meno_Amount").Value) = True, "", CStr(Val(ZT_RST.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = ZT_RST.Fields("meno_Memo").Value.ToString()
            End With
            ZT_RST.MoveNext()
        Loop
        ZT_RST.Close()
        Return True
    End Function
    '导入其他项目清单表
    Function ImportOtherNode() As Boolean
        ' Appends the other-project nodes but skips code "001". The level here has no +1, so a
        ' six-character code gives level 2. Some node types also get a child formula row or a
        ' computed price.
        Dim tmp As Integer
        Dim ZT_strSql As String
        Dim ZT_RST As New ADODB.Recordset
        ZT_strSql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If ZT_RST.State = 1 Then ZT_RST.Close()
        ZT_RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        Do While Not ZT_RST.EOF
            ' Both branches call MoveNext, so the skipped "001" record still advances the loop.
            If ZT_RST.Fields("otno_IdxCode").Value.ToString() = "001" Then
                ZT_RST.MoveNext()
            Else
                With FXMQD.GridM
                    tmp = Int(ZT_RST.Fields("otno_IdxCode").Value.ToString().Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = ZT_RST.Fields("otno_OtherNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = Val(ZT_RST.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = tmp
                    .Cell(.Rows - 1, 10).Tag = True
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = ZT_RST.Fields("otno_Idx").Value.ToString()
                    .Cell(.Rows - 1, 5).Text = ZT_RST.Fields("otno_Code").Value.ToString()
                    .Cell(.Rows - 1, 6).Text = ZT_RST.Fields("otno_Name").Value.ToString()
                    .Cell(.Rows - 1, 10).Text = ZT_RST.Fields("otno_Unit").Value.ToString()
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(ZT_RST.Fields("otno_Amount").Value) = True, "", CStr(Val(ZT_RST.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = ZT_RST.Fields("otno_Price").Value.ToString()
                    .Cell(.Rows - 1, 17).Text = ZT_RST.Fields("otno_Total").Value.ToString()
                    .Cell(.Rows - 1, 20).Text = ZT_RST.Fields("otno_Memo").Value.ToString()
                    ' The type is read through Val, so the cases compare as numbers. Types 51 and
                    ' 521 each append a child "计算式" row one level deeper. That row holds a rate in
                    ' column 15 and a formula string in column 38.
                    Select Case Val(ZT_RST.Fields("otno_Type").Value)
                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = tmp + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"

                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = tmp + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' The parameter is divided by 10 before the percent sign is added. For
                            ' example, a stored "5" shows as "0.5%".
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' Type 522 gets no child row; the computed amount goes into its own
                            ' price column. For example, AssurePrice 2 and ZRXRate 3 give
                            ' 2*10000*3/1000 = 60.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select
                End With
                ZT_RST.MoveNext()
            End If
        Loop
        ZT_RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Only the first td_OtherCost row is used. Its formula goes into the Grid8 row coded "GCSJ"
    ''' and that cell is locked.
    ''' </summary>
    Function ImportOtherCost() As Boolean

        Dim lngRow As Integer
        Dim ZT_strSql As String
        Dim ZT_RST As New ADODB.Recordset
        ZT_strSql = "select * from td_OtherCost "
        If ZT_RST.State = 1 Then ZT_RST.Close()
        ZT_RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If ZT_RST.RecordCount > 0 Then
            lngRow = GetPRowbyCode("GCSJ")
            If lngRow > -1 Then
                FrmMAIN.Grid8.Cell(lngRow, 2).Text = ZT_RST.Fields("otco_Formula").Value.ToString()
                FrmMAIN.Grid8.Cell(lngRow, 2).Locked = True

            End If
            FrmMAIN.Grid8.Refresh()
            ZT_RST.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            ZT_RST.Close()
            Return False
        End If
    End Function
    '导入招标材料表
    Function ImportBasicList() As Boolean
        ' Merges the tender materials into FCLK.GRID1 by code. Every grid row whose column 1
        ' equals bali_Code is overwritten and locked, so duplicated codes are all updated. A code
        ' with no match is appended as a new row.
        Dim i As Integer
        Dim mychange As Boolean
        Dim ZT_strSql As String
        Dim ZT_RST As New ADODB.Recordset
        ZT_strSql = "select * from td_BasicList   "
        If ZT_RST.State = 1 Then ZT_RST.Close()
        ZT_RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)

        With FCLK.GRID1

            Do While Not ZT_RST.EOF
                mychange = False
                ' This is a full scan of the grid for each material record, so the cost grows with
                ' rows times records.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = ZT_RST.Fields("bali_Code").Value.ToString() Then
                        .Cell(i, 2).Text = ZT_RST.Fields("bali_Name").Value.ToString()
                        .Cell(i, 3).Text = ZT_RST.Fields("bali_Spec").Value.ToString()
                        .Cell(i, 4).Text = ZT_RST.Fields("bali_Unit").Value.ToString()
                        .Cell(i, 8).Text = ZT_RST.Fields("bali_Price").Value.ToString()
                        ' A zero or empty bid price leaves the existing value in column 7
                        ' unchanged.
                        If Val(ZT_RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = ZT_RST.Fields("bali_PriceHyder").Value.ToString()
                        End If
                        .Cell(i, GRID_COL("备注")).Text = ZT_RST.Fields("bali_Memo").Value.ToString()
                        ' State "2" marks a provisional-price material. It records the tender
                        ' material GUID and sets the main-material flag to 1, in columns found by
                        ' name through GRID_COL.
                        If ZT_RST.Fields("bali_State").Value.ToString() = "2" Then

                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = ZT_RST.Fields("bali_BasicListID").Value.ToString()
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        mychange = True
                    End If

                Next i
                If mychange = False Then
                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Text = ZT_RST.Fields("bali_Code").Value.ToString()
                    .Cell(.Rows - 1, 2).Text = ZT_RST.Fields("bali_Name").Value.ToString()
                    .Cell(.Rows - 1, 3).Text = ZT_RST.Fields("bali_Spec").Value.ToString()
                    .Cell(.Rows - 1, 4).Text = ZT_RST.Fields("bali_Unit").Value.ToString()
                    .Cell(.Rows - 1, 8).Text = ZT_RST.Fields("bali_Price").Value.ToString()
                    If Val(ZT_RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = ZT_RST.Fields("bali_PriceHyder").Value.ToString()
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = ZT_RST.Fields("bali_Memo").Value.ToString()
                    If ZT_RST.Fields("bali_State").Value.ToString() = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = ZT_RST.Fields("bali_BasicListID").Value.ToString()
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                ZT_RST.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        ZT_RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for the named audit parameter. With On Error Resume Next, a missing
    ''' parameter or failed query does not raise an error to the caller. RST stays open after the
    ''' call.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim ZT_strSql As String
        ZT_strSql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value


    End Function
    ''' <summary>
    ''' Fills column 3 of the first three GridZB rows from four parameter lookups, each a separate
    ''' query. Row 3 divides by 100 and then by 10. That equals the /1000 in ImportOtherNode's type
    ''' 522, so both give 60 for AssurePrice 2 and ZRXRate 3.
    ''' </summary>
    Sub xmxx()

        With FrmMAIN.GridZB

            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(3, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With

    End Sub
    ''' <summary>
    ''' Copies the first project's Proj_Memo into FrmMAIN.RichTextBoxPrintCtrl1. No value is
    ''' assigned to the function result.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim ZT_strSql As String

        ZT_strSql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(ZT_strSql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' Errors are suppressed, so a missing project or memo leaves the text box empty.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString


    End Function

End Class

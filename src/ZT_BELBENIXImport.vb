''' <summary>
''' Imports a tender database file into the open project's grids. Button_Click copies the chosen
''' file to ZT_TempPath, opens the shared connection and then calls the other methods in a fixed
''' order, moving a progress bar from 0 to 100. ImportTenderFile checks the project and region data
''' first. ImportManageNode lists the unit projects in a dialog, and the resulting DWGCGUID scopes
''' the GetGuidByAtype lookups. The Import*Node methods append rows to FXMQD.GridM, so the grid's
''' row order follows the order of these calls. The methods share the module-level connection CNN
''' and recordset RST, and the node importers open local recordsets of their own.
''' </summary>
Public Class ZT_BELBENIXImport
    ''' <summary>
    ''' Set True at the start of each run and set False when a spec-type management node is missing.
    ''' That value decides whether the result is locked and Tenderfrm closed at the end.
    ''' </summary>
    Dim mysuccess As Boolean

    ''' <summary>
    ''' Returns at once, with nothing changed, when the path box is blank. YNCX, cxjsing and YNsrdeh
    ''' are set to False, True and False while rows are written. They are restored to True, False
    ''' and True on every exit after the connection opens.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim strFile As String
        Dim CodeFile As String
        CodeFile = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The temporary copy is removed once the connection is closed, before this method returns.
        FileCopy(CodeFile, ZT_TempPath)
        connectdatebase() '连接数据库
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A failed check (no project row, no version row, or a region mismatch) ends the run
        ' before any grid row is touched. The flags are restored and the copy is deleted.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw stays off while rows are appended and is turned back on at each later exit. Rows
        ' = 2 leaves only rows 0 and 1, and ImportManageNode tags row 1.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ImportTenderFile()
        ' An empty DWGCGUID after the dialog ends the run here, with redraw restored and the
        ' temporary copy removed.
        If DWGCGUID = "" Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Spec types 1, 2 and 11 are imported in that order under the chosen unit project. A
        ' missing one shows a message and clears mysuccess, but the later steps still run and fill
        ' the grid.
        strFile = GetGuidByAtype(1)
        If strFile <> "" Then
            ImportBudgetNode(strFile, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        strFile = GetGuidByAtype(2)
        If strFile <> "" Then
            ImportBudgetNode(strFile, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        strFile = GetGuidByAtype(11)
        If strFile <> "" Then
            ImportBudgetNode(strFile, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()

        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        ' These steps read td_AuditPara and td_Project only after all grids are filled.
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs twice: first while the import flags are still set, then again after they
        ' are restored. Jllevel then runs before redraw is switched back on.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Only a fully successful run locks the grid and project info, clears myAL and myhf, and
        ' closes and disposes Tenderfrm. On failure the form stays open showing the failure text.
        If mysuccess Then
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
        ' Reached on both outcomes. On success Tenderfrm has already been disposed before this
        ' point.
        closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    ''' <summary>
    ''' Lists every management node with mano_Type 1 in a modal DWGCXZ dialog; nothing is shown when
    ''' there are none. If DWGCGUID is non-empty afterwards, it goes into row 1's column 1 tag, row
    ''' 1 gets the same 1 tags in columns 20 and 22 as imported rows, and True is returned.
    ''' Otherwise the function ends without a Return and yields False.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim MyStrSQL As String
        MyStrSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 with lock type 1 opens a static, read-only ADO cursor, which lets
        ' RecordCount report the real count.
        RST.Open(MyStrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Dim mySH As New DWGCXZ
            Do While Not RST.EOF
                ' Each item is the node name, a tab, then its ID, giving one grid column each.
                mySH.Grid1.AddItem(RST.Fields("mano_Name").Value.ToString & vbTab & RST.Fields("mano_ManageNodeID").Value.ToString, True)
                RST.MoveNext()
            Loop
            mySH.ShowDialog()
        End If
        RST.Close()
        If DWGCGUID = "" Then
        Else
            With FXMQD.GridM
                .Cell(1, 1).Tag = DWGCGUID
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the header tables in turn: the version into ZT_ZBVersion, the project into ZT_PGuid
    ''' and FrmMAIN.Grid8, then the region check. Returns False with a message when td_Project or
    ''' td_VerInfo is empty or the region differs, and the caller stops on False.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim MyStrSQL As String
        Dim cnrow As Integer
        MyStrSQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Only the first row's version is read; an empty TenderFile table leaves ZT_ZBVersion
            ' as it was.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        MyStrSQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode gives -1 when the code has no row, so each value is written only if
            ' its row exists. The name cell is locked; the code cell is not.
            cnrow = GetPRowbyCode("GCMC")
            If cnrow > -1 Then
                FrmMAIN.Grid8.Cell(cnrow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(cnrow, 2).Locked = True
            End If
            cnrow = GetPRowbyCode("HTBH")
            If cnrow > -1 Then
                FrmMAIN.Grid8.Cell(cnrow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        MyStrSQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)

        If RST.RecordCount > 0 Then
            ' Both sides are trimmed before comparing, so a template area "  12" and a file area
            ' "12" pass.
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
    ''' Returns the ID of the first child management node of DWGCGUID with the given spec type, or
    ''' "" when none exists. Button_Click treats "" as a missing section. Quotes in the ID are
    ''' doubled before it goes into the SQL text.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim MyStrSQL As String
        MyStrSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType &
        " and mano_ParentID= '" & Replace(DWGCGUID, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends two blank rows, each tagged with level ALevel + 1 in column 5; for example, ALevel 2
    ''' gives two rows at level 3.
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
    ''' Appends one FXMQD.GridM row per budget node of management node AGuid, in ascending
    ''' buno_IdxCode, so a code such as 001 comes before 001001. It uses its own recordset and
    ''' returns True once the loop ends.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim myLevel As Integer
        Dim RST1 As New ADODB.Recordset
        Dim MyStrSQL As String
        MyStrSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(MyStrSQL, CNN)
        Do While Not RST1.EOF
            With FXMQD.GridM
                ' Level comes from code length in three-character steps: "001" gives Int(3/3)+1 =
                ' 2, and "001002" gives Int(6/3)+1 = 3.
                myLevel = Int(RST1.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Nodes "001" and "002" carry the management node ID rather than their budget node
                ' ID. "001" gets the caller's spec type in column 21, and "002" gets 6.
                If RST1.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RST1.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, .Rows counts the new row, so this tag is the row index plus one;
                ' a row added at index 7 is tagged 8.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = myLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag collects BidPriceHyder, BidPriceUnder, EquPriceHyder and
                ' EquPriceUnder, comma-separated, with an empty slot for each zero or blank value.
                ' For example, 100, 0, 50, 0 gives "100,,50,". Val of a blank is 0, so blank and
                ' zero are treated alike.
                If Val(RST1.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST1.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(RST1.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST1.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST1.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST1.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST1.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST1.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST1.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST1.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST1.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST1.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST1.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST1.Fields("buno_JobContent").Value.ToString
                ' Quantity is shown only for type "2" nodes. IIf evaluates both branches, which
                ' raises nothing here because Val of a null field's text is 0, and a null amount
                ' leaves the cell blank.
                If RST1.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST1.Fields("buno_Amount").Value), "", Val(RST1.Fields("buno_Amount").Value.ToString))
                End If
                ' BudgetType "1" labels the row as a provisional-price item. It copies a non-null,
                ' nonzero BidPriceHyder to column 15 and EquPriceHyder to column 16.
                If RST1.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RST1.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RST1.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RST1.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RST1.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RST1.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RST1.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RST1.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RST1.Fields("buno_PonitBill").Value.ToString
                ' A non-empty amount expression also labels the row provisional and stores the
                ' expression in column 38 followed by "┊┊". BidPriceBudg then overwrites column
                ' 15, replacing anything the BudgetType branch put there.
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
    ''' Appends the temporary-works nodes of the file. Row "001" takes type "4";
    ''' every other row takes its own BudgetType.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim myLevel As Integer
        Dim RST1 As New ADODB.Recordset
        Dim MyStrSQL As String
        ' Reads every td_MeasuresNode row, not one management node's rows, in ascending index
        ' code. Levels follow ImportBudgetNode, but the column 17 tag has only the two bid slots;
        ' for example, 100 and 0 give "100,".
        MyStrSQL = "select * from td_MeasuresNode " & _
            " order by meno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(MyStrSQL, CNN)
        Do While Not RST1.EOF
            With FXMQD.GridM
                myLevel = Int(RST1.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST1.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("meno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = "4"                          '工程类型
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RST1.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = myLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(RST1.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST1.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST1.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST1.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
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
                ' A node of BudgetType "415" gets a child formula row one level deeper. That row
                ' holds the FloatRateB parameter as a percentage in column 15 and its expression
                ' in column 38; a parameter value of 3 shows "3%".
                Select Case RST1.Fields("meno_BudgetType").Value.ToString
                    Case "415"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = myLevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("FloatRateB") & "%"
                        .Cell(.Rows - 1, 38).Text = "江山其他临时工程┆2┊┊"
                End Select
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()

        Return True
    End Function

    ''' <summary>
    ''' Appends the other-items nodes and skips the "001" row. Level here is Int(length/3) without
    ''' the +1 used for budget and measures nodes, so "001002" gives 2. Column 21 receives otno_Type
    ''' as a number, and price and total are copied unchanged.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim myLevel As Integer
        Dim RST1 As New ADODB.Recordset
        Dim MyStrSQL As String
        MyStrSQL = "select * from td_OtherNode  " & _
            "order by otno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(MyStrSQL, CNN)
        Do While Not RST1.EOF
            ' Both branches advance the recordset, which the loop needs in order to reach EOF.
            If RST1.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST1.MoveNext()
            Else
                With FXMQD.GridM
                    myLevel = Int(RST1.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(RST1.Fields("otno_Type").Value)  '工程类型
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = myLevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1

                    .Cell(.Rows - 1, 3).Text = RST1.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = RST1.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RST1.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RST1.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST1.Fields("otno_Amount").Value), "", Val(RST1.Fields("otno_Amount").Value.ToString))
                    .Cell(.Rows - 1, 15).Text = RST1.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RST1.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RST1.Fields("otno_Memo").Value.ToString
                    ' Val returns a Double and the labels "51" and "52" are converted to numbers,
                    ' so "51" or "51.0" both match. Type 51 adds a formula row at AQSCRate percent
                    ' over YZSFBHJ. Type 52 adds one at a tenth of YQXRate over SBFHJ+YZSFBHJ, so
                    ' a stored 15 shows "1.5%".
                    Select Case Val(RST1.Fields("otno_Type").Value)
                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = myLevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"

                        Case "52"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = myLevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    End Select
                End With
                RST1.MoveNext()
            End If
        Loop

        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1, matching on the code in column 1. Every matching grid
    ''' row is overwritten and locked, not only the first match, and an unmatched code is appended.
    ''' Each material scans the whole grid, so the cost grows with materials times grid rows.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim RST1 As New ADODB.Recordset
        Dim MyStrSQL As String
        Dim i As Integer
        Dim TBI As Boolean
        MyStrSQL = "select * from td_BasicList   "
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(MyStrSQL, CNN)
        With FCLK.GRID1
            Do While Not RST1.EOF
                TBI = False
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST1.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST1.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST1.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST1.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST1.Fields("bali_Price").Value.ToString
                        ' A zero or blank bali_PriceHyder leaves column 7 as it was.
                        If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional material and keeps its tender ID. It
                        ' is also set as a main material.
                        If RST1.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        TBI = True
                    End If
                Next
                If TBI = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST1.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST1.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST1.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST1.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST1.Fields("bali_Price").Value.ToString
                    If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString
                    If RST1.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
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
    ''' Returns aupa_ParaValue of the td_AuditPara row named ASpecType, using the shared RST, which
    ''' is left open. Under On Error Resume Next, a missing row or null value raises nothing and the
    ''' function yields its default value.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next

        Dim MyStrSQL As String
        MyStrSQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills column 3 of rows 2 to 4 of FrmMAIN.GridZB with the three rates. YQXRate is divided by
    ''' 10 as in ImportOtherNode, so a stored 15 shows "1.5%".
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(4, 3).Text = Getxmxx("FloatRateB") & "%"
        End With
    End Sub

    ''' <summary>
    ''' Copies the first td_Project row's memo into FrmMAIN's rich text box. On Error Resume Next
    ''' suppresses errors such as an empty table.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next

        Dim MyStrSQL As String
        MyStrSQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(MyStrSQL, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function

End Class

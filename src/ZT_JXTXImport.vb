' Imports a tender file into the bid-pricing grids. The chosen file is copied to ZT_TempPath and
' opened through the connection CNN. Its tables are then read in a fixed order into rows of
' FXMQD.GridM, the material grid FCLK.GRID1, project-info cells and a memo box. Button_Click
' drives the run: ImportTenderFile must pass first, then each Import method appends rows to the
' end of GridM, so the call order fixes the row order. ImportTenderFile, ImportManageNode,
' GetGuidByAtype, Getxmxx and Getzbbzsm share the recordset RST, closing it first if it is still
' open. The importers that loop over rows use their own recordset.
Imports ADODB
Imports FlexCell

Public Class ZT_JXTXImport
    ''' <summary>
    ''' Decides the outcome of a click: True leads to locking the grids and closing the form, False
    ''' only reports failure and leaves the form open with the rows already appended.
    ''' </summary>
    Private mysuccess As Boolean

    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path puts focus back on the box and returns before any file copy or connection
        ' is made.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim ASource As String
        ASource = Tenderfrm.TextBox1.Text

        ' Reset on every click. Only a missing manage node (the type 1 root or spec type 1, 2 or
        ' 11) clears it. The importers always return True.
        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads a copy of the source file, never the original. The copy is deleted on
        ' both exits that follow: the early return when the tender file is rejected, and the
        ' normal end.
        FileCopy(ASource, ZT_TempPath)
        connectdatebase()
        ' These three flags are held in the opposite state while importing and are restored both
        ' on the early exit and before the second XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A rejected tender file stops the import before GridM is cleared, so the grid keeps its
        ' previous contents.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        'Clear
        FXMQD.GridM.AutoRedraw = False

        ' Two rows keep the header row 0 and row 1, which ImportManageNode tags as the root; every
        ' imported row is appended below them.
        FXMQD.GridM.Rows = 2

        ImportManageNode()


        Dim mNode As String
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this order, which fixes the order of the three
        ' permanent-works blocks in the grid; a missing node skips its block but the later ones
        ' still run.
        mNode = GetGuidByAtype(1)
        If mNode <> "" Then
            ImportBudgetNode(mNode, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        mNode = GetGuidByAtype(2)
        If mNode <> "" Then
            ImportBudgetNode(mNode, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        mNode = GetGuidByAtype(11)
        If mNode <> "" Then
            ImportBudgetNode(mNode, 11)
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
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flags still set and once after they are restored.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Call Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()

        Tenderfrm.ProgressBar1.Value = 100

        ' Locking, menu updates and closing the form happen only when no manage node was missing.
        If mysuccess = True Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            Call CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            Call CLstsx.Sxym()

            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If

        ' Reached on success and on failure alike, so the connection is always closed and the
        ' temporary copy removed once the tender file was accepted.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)

    End Sub
    Public Function ImportManageNode() As Boolean
        Dim Sqlstr As String


        Sqlstr = "select * from td_ManageNode  where mano_Type=1"


        If RST.State = 1 Then
            RST.Close()
        End If
        ' Cursor type 3 is the ADO static cursor and lock type 1 is read-only; a static cursor
        ' gives a usable RecordCount for the test below.
        RST.Open(Sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Only the first matching record is used; row 1 carries the root node ID in the
                ' column 1 tag.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            ' A missing root node warns and marks the import failed. The import continues.
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()

        ' The result is True on every path, so callers learn of a missing root only through
        ' mysuccess.
        Return True
    End Function
    Public Function ImportTenderFile() As Boolean
        Dim myrow As Integer
        Dim Sqlstr As String
        Sqlstr = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)
        ' With no TenderFile row, ZT_ZBVersion keeps whatever value it held before this import.
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        Sqlstr = "select * from td_Project"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)

        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString

            ' GetPRowbyCode yields -1 when the code has no row in the project-info grid; that
            ' field is then skipped, and the project name is locked against editing.
            myrow = GetPRowbyCode("GCMC")
            If myrow > -1 Then
                frmMAIN.Grid8.Cell(myrow, 2).Text = RST.Fields("proj_Name").Value.ToString
                frmMAIN.Grid8.Cell(myrow, 2).Locked = True
            End If

            myrow = GetPRowbyCode("HTBH")
            If myrow > -1 Then
                frmMAIN.Grid8.Cell(myrow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If

            frmMAIN.Grid8.Refresh()

        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        Sqlstr = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both area IDs are trimmed before comparing, so surrounding spaces do not cause a
            ' mismatch; any other difference rejects the file.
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
    ''' Returns the first manage node ID with the given spec type, or an empty string when none
    ''' exists, which Button_Click treats as a missing node. RST is left open for the next caller to
    ''' close.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String

        Dim Sqlstr As String

        Sqlstr = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""

        End If

    End Function
    ''' <summary>
    ''' Appends two blank rows one level below ALevel, with the level held in the column 5 tag as
    ''' the importers do.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With

    End Sub

    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim mylevel As Integer
        Dim mysql As String
        Dim myrst As New ADODB.Recordset

        ' Single quotes in the ID are doubled for the SQL literal. Ordering by the index code,
        ' built from three-character segments, puts each parent before its children.
        mysql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If myrst.State = 1 Then
            myrst.Close()
        End If
        myrst.Open(mysql, CNN)
        Do While Not myrst.EOF

            With FXMQD.GridM
                ' Level is one more than the number of three-character segments, e.g. "001" gives
                ' Int(3/3)+1 = 2 and "001002" gives Int(6/3)+1 = 3.
                mylevel = Int(myrst.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1

                .AddItem("", True)
                ' The "001" and "002" rows are tagged with the manage node ID rather than their
                ' own budget node ID. Column 21 gets the caller's spec type for "001" and the
                ' fixed type 6 for "002".
                If myrst.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType

                ElseIf myrst.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Rows is read after AddItem, so this tag is the new row's index plus one.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = mylevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = myrst.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myrst.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myrst.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myrst.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myrst.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myrst.Fields("buno_JobContent").Value.ToString

                ' The amount is shown only for type "2" rows; Null gives an empty cell, otherwise
                ' Val normalises the number, e.g. "12.50" becomes "12.5".
                If myrst.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("buno_Amount").Value), "", CStr(Val(myrst.Fields("buno_Amount").Value)))
                End If
                ' Provisional-price rows are labelled in column 23; their prices go to columns 15
                ' and 16 only when present and non-zero, so Null or 0 leaves the cell blank.
                If myrst.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(myrst.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(myrst.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = myrst.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(myrst.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(myrst.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = myrst.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = myrst.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = myrst.Fields("buno_PonitBill").Value.ToString

            End With

            myrst.MoveNext()
        Loop
        myrst.Close()

        Return True
    End Function
    Public Function ImportMeasuresNode() As Boolean
        Dim mylevel As Integer
        Dim mysql As String
        Dim myrst As New ADODB.Recordset

        mysql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If myrst.State = 1 Then
            myrst.Close()
        End If
        myrst.Open(mysql, CNN)
        Do While Not myrst.EOF

            With FXMQD.GridM
                mylevel = Int(myrst.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1

                .AddItem("", True)
                ' The measures root gets a freshly generated upper-case GUID and type "4", since
                ' its own record ID is not used.
                If myrst.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = myrst.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = mylevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' The column 17 tag is built as "upper,lower" with blank parts for zero values. On
                ' a fresh row, upper 100 and lower 0 give "100,", and upper 0 and lower 80 give
                ' ",80".
                If Val(myrst.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = myrst.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(myrst.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myrst.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","

                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = myrst.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myrst.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myrst.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myrst.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myrst.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myrst.Fields("meno_JobContent").Value.ToString
                If myrst.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("meno_Amount").Value), "", CStr(Val(myrst.Fields("meno_Amount").Value)))

                End If

                .Cell(.Rows - 1, 20).Text = myrst.Fields("meno_Memo").Value.ToString

            End With

            myrst.MoveNext()
        Loop
        myrst.Close()

        Return True
    End Function
    Public Function ImportOtherNode() As Boolean
        Dim mylevel As Integer
        Dim mysql As String
        Dim myrst As New ADODB.Recordset

        mysql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If myrst.State = 1 Then
            myrst.Close()
        End If
        myrst.Open(mysql, CNN)
        Do While Not myrst.EOF
            ' The "001" root record is skipped. Both branches call MoveNext, so each pass advances
            ' exactly one record.
            If myrst.Fields("otno_IdxCode").Value.ToString = "001" Then
                myrst.MoveNext()
            Else
                With FXMQD.GridM


                    ' No +1 here, so "001002" gets level 2, one level above what the budget and
                    ' measures importers would give the same code.
                    mylevel = Int(myrst.Fields("otno_IdxCode").Value.ToString.Length / 3)

                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Tag = myrst.Fields("otno_OtherNodeID").Value.ToString

                    .Cell(.Rows - 1, 21).Tag = Val(myrst.Fields("otno_Type").Value)


                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = mylevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = myrst.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = myrst.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = myrst.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = myrst.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(myrst.Fields("otno_Amount").Value), "", CStr(Val(myrst.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = myrst.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = myrst.Fields("otno_Total").Value.ToString

                    .Cell(.Rows - 1, 20).Text = myrst.Fields("otno_Memo").Value.ToString

                    ' Val returns a number and the cases are strings; Visual Basic converts them
                    ' for the comparison, so "51" matches a type of 51.
                    Select Case Val(myrst.Fields("otno_Type").Value)
                        Case "51"
                            ' Types 51 and 521 get an extra child row holding a rate in column 15
                            ' and an expression in column 38, one level below the item.
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' The stored rate is divided by 10 before the percent sign, e.g.
                            ' YQXRate 5 shows "0.5%".
                            .Cell(.Rows - 1, 15).Text = CDbl(Getxmxx("YQXRate")) / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' Type 522 gets its price directly rather than a child row, e.g.
                            ' AssurePrice 50 and ZRXRate 3 give 50*10000*3/1000 = 1500.
                            .Cell(.Rows - 1, 15).Text = CStr(CDbl(Getxmxx("AssurePrice")) * 10000 * CDbl(Getxmxx("ZRXRate")) / 1000)


                    End Select

                End With
                myrst.MoveNext()
            End If

        Loop
        myrst.Close()

        Return True
    End Function
    Public Function ImportBasicList() As Boolean
        Dim i As Integer
        Dim myexsit As Boolean

        Dim mysql As String
        Dim myrst As New ADODB.Recordset
        Dim FLXKS As Grid

        mysql = "select * from td_BasicList   "
        If myrst.State = 1 Then
            myrst.Close()
        End If
        myrst.Open(mysql, CNN)


        ' Material rows are matched by code in column 1; matched rows are overwritten and
        ' unmatched records are appended.
        FLXKS = FCLK.GRID1

        Do While Not myrst.EOF
            myexsit = False
            ' The loop does not stop at the first match, so every row with the same code is
            ' updated and locked.
            For i = 1 To FLXKS.Rows - 1
                If FLXKS.Cell(i, 1).Text = myrst.Fields("bali_Code").Value.ToString Then
                    FLXKS.Cell(i, 2).Text = myrst.Fields("bali_Name").Value.ToString
                    FLXKS.Cell(i, 3).Text = myrst.Fields("bali_Spec").Value.ToString
                    FLXKS.Cell(i, 4).Text = myrst.Fields("bali_Unit").Value.ToString
                    FLXKS.Cell(i, 8).Text = myrst.Fields("bali_Price").Value.ToString
                    If Val(myrst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        FLXKS.Cell(i, 7).Text = myrst.Fields("bali_PriceHyder").Value.ToString
                    End If
                    FLXKS.Cell(i, GRID_COL("备注")).Text = myrst.Fields("bali_Memo").Value.ToString
                    ' State "2" marks a provisional-price material: it is labelled, keeps the
                    ' tender material ID and is flagged as a main material.
                    If myrst.Fields("bali_State").Value.ToString = "2" Then
                        FLXKS.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                        FLXKS.Cell(i, GRID_COL("招标材料GUID")).Text = myrst.Fields("bali_BasicListID").Value.ToString
                        FLXKS.Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    FLXKS.Row(i).Locked = True
                    myexsit = True

                End If

            Next
            ' After the For loop, i equals the old row count, which is the index of the row
            ' AddItem appends; the writes that use i therefore hit the new row.
            If myexsit = False Then
                FLXKS.AddItem("", True)
                FLXKS.Cell(FLXKS.Rows - 1, 1).Text = myrst.Fields("bali_Code").Value.ToString
                FLXKS.Cell(FLXKS.Rows - 1, 2).Text = myrst.Fields("bali_Name").Value.ToString
                FLXKS.Cell(FLXKS.Rows - 1, 3).Text = myrst.Fields("bali_Spec").Value.ToString
                FLXKS.Cell(FLXKS.Rows - 1, 4).Text = myrst.Fields("bali_Unit").Value.ToString
                FLXKS.Cell(FLXKS.Rows - 1, 8).Text = myrst.Fields("bali_Price").Value.ToString
                If Val(myrst.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                    FLXKS.Cell(i, 7).Text = myrst.Fields("bali_PriceHyder").Value.ToString
                End If
                FLXKS.Cell(FLXKS.Rows - 1, GRID_COL("备注")).Text = myrst.Fields("bali_Memo").Value.ToString
                If myrst.Fields("bali_State").Value.ToString = "2" Then
                    FLXKS.Cell(FLXKS.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                    FLXKS.Cell(FLXKS.Rows - 1, GRID_COL("招标材料GUID")).Text = myrst.Fields("bali_BasicListID").Value.ToString
                    FLXKS.Cell(FLXKS.Rows - 1, GRID_COL("主材")).Text = 1
                End If

                FLXKS.Row(i).Locked = True
            End If
            myrst.MoveNext()
        Loop
        FLXKS.AutoRedraw = True
        FLXKS.Refresh()
        FLXKS = Nothing
        myrst.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of the first parameter row with the given name. On Error Resume Next
    ''' suppresses errors from the query or field read instead of raising them to the caller, and
    ''' RST is left open.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        Dim mysql As String
        On Error Resume Next
        mysql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(mysql, CNN, 3, 1)

        Return RST.Fields("aupa_ParaValue").Value

    End Function
    ''' <summary>
    ''' Fills rows 1 to 3 of column 3 in GridZB with the same three values ImportOtherNode computes
    ''' for types 51, 521 and 522.
    ''' </summary>
    Public Sub xmxx()
        With FRMMAIN.GridZB


            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = CDbl(Getxmxx("YQXRate")) / 10 & "%"
            ' Dividing by 100 and then 10 equals the divide by 1000 used for type 522, so both
            ' places show the same guarantee amount.
            .Cell(3, 3).Text = CDbl(Getxmxx("AssurePrice")) * 10000 * CDbl(Getxmxx("ZRXRate")) / 100 / 10

        End With
    End Sub

    Public Function Getzbbzsm() As String
        Dim Sqlstr As String
        On Error Resume Next


        ' The box is cleared first so any failure below leaves it blank instead of holding text
        ' from an earlier import.
        frmMAIN.RichTextBoxPrintCtrl1.Text = ""
        Sqlstr = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(Sqlstr, CNN, 3, 1)


        ' A missing project row is swallowed by On Error Resume Next; a Null memo gives an empty box.
        frmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function
End Class

' Imports a tender file into the open project. The chosen file is copied to a temporary path and
' opened through the shared ADODB connection, and its tables are read row by row into the project
' grids. Button_Click runs the whole sequence in a fixed order: area check, unit selection,
' budget, measures, other and material lists, then summary values. The import helpers share the
' module-level RST and CNN. The mysuccess field gathers failures along the way and decides whether
' the result is locked in or reported as failed.
Imports ADODB
Public Class ZT_HZTLImport
    ''' <summary>
    ''' Set True at the start of each run and set False when a spec-type management node is missing;
    ''' read once at the end to choose between locking the grids and closing the form, or showing
    ''' the failure message.
    ''' </summary>
    Dim mysuccess As Boolean

    Dim zyguid As String
    ''' <summary>
    ''' The flags YNCX, cxjsing and YNsrdeh are switched to their import values before any rows are
    ''' written. Once that has happened, every exit path restores them, closes the connection and
    ''' deletes the temporary copy.
    ''' </summary>
    Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path only returns focus to the text box, so no file is copied
        ' and no connection is opened.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim strp As String
        Dim sourceFileName As String
        sourceFileName = Tenderfrm.TextBox1.Text

        mysuccess = True

        Call initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' The copy at ZT_TempPath, set by initPath, is what connectdatebase and every later query
        ' work on, so the source file itself is never opened or changed here.
        FileCopy(sourceFileName, ZT_TempPath)
        connectdatebase()
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' An area mismatch or a missing project row stops the import here, before any grid rows
        ' are written.
        If ImportTender() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If

        FXMQD.GridM.AutoRedraw = False
        ' Leaving two rows keeps the header plus row 1, which ImportManageNode tags with the
        ' selected unit; every later import appends below it.
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ImportTenderFile()

        ' DWGCGUID is read after the selection dialog has closed; when it is empty nothing further
        ' is imported. ImportTenderFile has already written to FrmMAIN.Grid8 by this point.
        If DWGCGUID = "" Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If

        ' Spec types 1, 2 and 11 are looked up as children of the selected node. A missing one
        ' shows a message and marks the run failed, but the remaining sections are still imported.
        strp = GetGuidByAtype(1)
        If strp <> "" Then
            ImportBudgetNode(strp, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False

        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        strp = GetGuidByAtype(2)
        If strp <> "" Then
            ImportBudgetNode(strp, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        strp = GetGuidByAtype(11)
        If strp <> "" Then
            ImportBudgetNode(strp, 11)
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

        ' XMQDJLS runs once with the flags still in their import state and again after they are
        ' restored, so the flag changes must stay between the two calls.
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
        ' Only a run with no missing node locks the grids, clears myAL and myhf, updates the menu
        ' and closes the form. On failure the imported rows stay in the grids unlocked.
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


        ' Reached on both success and failure, so the connection and the temporary copy are
        ' released either way.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)

    End Sub
    ''' <summary>
    ''' Lists every node with mano_Type 1 in a DWGCXZ dialog, with name and id separated by a tab.
    ''' If DWGCGUID is non-empty afterwards, row 1 of GridM is tagged with it and True is returned.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim sql As String
        Dim arrTmp() As String
        sql = "select * from td_ManageNode  where mano_Type=1"

        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 and lock type 1 open a static, read-only recordset, which gives a real
        ' RecordCount. The plain Open calls elsewhere are only walked to EOF.
        RST.Open(sql, CNN, 3, 1, -1)
        If RST.RecordCount > 0 Then

            Dim f As DWGCXZ
            f = New DWGCXZ
            While Not RST.EOF
                f.Grid1.AddItem(RST.Fields("mano_Name").Value.ToString + vbTab + RST.Fields("mano_ManageNodeID").Value.ToString, True)

                RST.MoveNext()

            End While
            f.ShowDialog()
            f.Dispose()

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
    ''' Stores the first TenderFile row's FileVersion in ZT_ZBVersion. It then requires the first
    ''' td_Project row's proj_Area to equal ZT_AreaID after trimming both. It returns False, with a
    ''' message showing both ids, on a mismatch or when no project row exists.
    ''' </summary>
    Function ImportTender() As Boolean
        Dim sql As String
        sql = "select * from TenderFile  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString

        End If
        RST.Close()

        sql = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        If RST.RecordCount > 0 Then
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("proj_Area").Value.ToString + "）")
                Return False
            End If
        Else
            MsgBox("招标文件项目信息不存在！11")
            Return False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Uses the first project row. Its id goes to ZT_PGuid, "project name－DWGCNAME" goes into the
    ''' GCMC row of FrmMAIN.Grid8 and is locked, and proj_Code goes into the HTBH row. A row code
    ''' not found (-1) is simply skipped.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim sql As String
        Dim y As Integer

        sql = "select * from td_Project  "

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)

        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            y = GetPRowbyCode("GCMC")
            If y > -1 Then
                FrmMAIN.Grid8.Cell(y, 2).Text = RST.Fields("proj_Name").Value.ToString + "－" + DWGCNAME
                FrmMAIN.Grid8.Cell(y, 2).Locked = True
            End If

            y = GetPRowbyCode("HTBH")
            If y > -1 Then
                FrmMAIN.Grid8.Cell(y, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()

        Else
            MsgBox("招标文件项目信息不存在！22")
            Return False
        End If

        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the id of the first management node with the given spec type whose parent is
    ''' DWGCGUID, or an empty string when there is none.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strZYGUID As String

        Dim sql As String

        ' Quotes in DWGCGUID are doubled so the id stays a single SQL string literal.
        sql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType & " and mano_ParentID= '" & Replace(DWGCGUID, "'", "''") & "'"

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        If RST.RecordCount > 0 Then
            strZYGUID = RST.Fields("mano_ManageNodeID").Value.ToString
            Return strZYGUID
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Appends two blank rows, each tagged in column 5 one level below ALevel; for example, ALevel
    ''' 2 tags both rows with 3.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With

    End Sub
    ''' <summary>
    ''' Appends one GridM row per budget node of AGuid, in buno_IdxCode order so that each parent
    ''' code precedes its longer child codes. The local RST shadows the module-level one, so queries
    ''' made through the shared recordset cannot move this loop's cursor.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim lsc As Integer
        Dim myxh As Integer
        Dim RST As Recordset
        RST = New Recordset
        Dim sql As String

        sql = "select * from td_BudgetNode  where buno_ManageNodeID='" + Replace(AGuid, "'", "''") + "' order by buno_IdxCode asc"

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN)
        While Not RST.EOF
            With FXMQD.GridM
                ' Each three-character step of the index code is one level; for example, "001002"
                ' has length 6, giving 6/3 + 1 = 3, and a length of 4 gives Int(1.33) + 1 = 2.
                lsc = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Rows coded "001" and "002" carry the management node id instead of the budget
                ' node id. In column 21, "001" is tagged with AType and "002" with 6.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    If RST.Fields("buno_IdxCode").Value.ToString = "002" Then
                        .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                        .Cell(.Rows - 1, 21).Tag = 6
                    Else
                        .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                    End If
                End If

                ' After AddItem, Rows already counts the new row, so the tag is the row index plus
                ' one; for example, a grid of 2 rows grows to 3 and row 2 gets 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = lsc
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1




                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString
                ' The amount is filled only for type "2". A null amount leaves the cell empty;
                ' otherwise Val normalises it, so "12.50" becomes 12.5.
                If RST.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("buno_Amount").Value), "", Val(RST.Fields("buno_Amount").Value.ToString))
                End If

                ' Budget type "1" is labelled a provisional-price item and copies non-null,
                ' non-zero prices into columns 15 and 16, leaving null or zero prices blank; type
                ' "2" is labelled an alternative item.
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

                ElseIf RST.Fields("buno_BudgetType").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 23).Text = "备选项目"
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString

            End With


            RST.MoveNext()

        End While
        RST.Close()

        Return True
    End Function
    ''' <summary>
    ''' Follows the same row layout as ImportBudgetNode for measure nodes; only the "001" row
    ''' carries the management node id, and its column-21 tag is the string "4".
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim lsc As Integer
        Dim myxh As Integer
        Dim RST As Recordset

        RST = New Recordset
        Dim sql As String
        sql = "select * from td_MeasuresNode order by meno_IdxCode asc"

        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN)
        While Not RST.EOF

            With FXMQD.GridM
                lsc = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1


                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = "4"

                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = lsc
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag joins the two prices with a comma, with a zero price leaving its
                ' side empty; for example, 500 and 300 give "500,300", 500 and 0 give "500,", and
                ' both zero give ",".
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = CType(.Cell(.Rows - 1, 17).Tag, String) + "," + RST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = CType(.Cell(.Rows - 1, 17).Tag, String) + ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1


                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString
                If RST.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("meno_Amount").Value), "", Val(RST.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString

            End With
            RST.MoveNext()

        End While
        RST.Close()

        Return True
    End Function

    ''' <summary>
    ''' The "001" row is skipped, and levels here omit the +1, so "001002" gives level 2 rather than
    ''' the 3 the other imports would assign. Getxmxx, called inside the loop, uses the shared RST,
    ''' which leaves this local cursor in place.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim lsc As Integer

        Dim myxh As Integer

        Dim RST As Recordset
        RST = New Recordset

        Dim sql As String
        sql = "select * from td_OtherNode  order by otno_IdxCode asc"


        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN)
        While Not RST.EOF
            If RST.Fields("otno_IdxCode").Value.ToString = "001" Then

                ' Both branches advance the cursor, so the loop ends even when the first row is
                ' skipped.
                RST.MoveNext()

            Else
                With FXMQD.GridM
                    lsc = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)

                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                    ' Val turns a non-numeric or empty type into 0, which matches no Case below.
                    .Cell(.Rows - 1, 21).Tag = Val(RST.Fields("otno_Type").Value)


                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = lsc
                    .Cell(.Rows - 1, 10).Tag = "True"

                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1


                    .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("otno_Amount").Value), "", Val(RST.Fields("otno_Amount").Value.ToString))
                    ' For type 2 the price is normalised through Val; for other types the stored
                    ' text is copied unchanged.
                    If Val(RST.Fields("otno_Type").Value) = 2 Then

                        .Cell(.Rows - 1, 15).Text = Val(RST.Fields("otno_Price").Value.ToString)

                    Else
                        .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                    End If
                    .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString
                    ' Type 51 appends a formula row showing AQSCRate%, and type 521 appends one
                    ' showing YQXRate/10%, both one level below. Type 522 instead prices the row
                    ' as AssurePrice × 10000 × ZRXRate / 1000; for example, 2 and 3 give 60.
                    Select Case Val(RST.Fields("otno_Type").Value)
                        Case "51"

                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = lsc + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") + "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"

                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = lsc + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000

                    End Select

                End With
                RST.MoveNext()

            End If
        End While
        RST.Close()

        Return True
    End Function
    ''' <summary>
    ''' For each material row, every row of FCLK.GRID1 whose column 1 equals bali_Code is
    ''' overwritten and locked, so duplicate codes in the grid are all updated. A material matching
    ''' no row is appended as a new row instead.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim i As Integer
        Dim RST As Recordset

        RST = New Recordset

        Dim sql As String

        sql = "select * from td_BasicList   "

        Dim Bfind As Boolean
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN)
        With FCLK.GRID1

            While Not RST.EOF
                Bfind = False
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
                        ' State "2" marks the row as a provisional-price material, stores the
                        ' material id and sets the main-material column to 1.
                        If RST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        Bfind = True
                    End If
                Next
                If Bfind = False Then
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
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1

                    End If
                    .Row(i).Locked = True
                End If
                RST.MoveNext()
            End While
            .AutoRedraw = True
            .Refresh()
        End With

        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue of the first td_AuditPara row with that name. On Error Resume Next
    ''' keeps a failed query or a missing row from raising an error in callers, and the shared RST
    ''' is left open afterwards.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim sql As String


        sql = "select * from td_AuditPara  where aupa_ParaName= '" + Replace(ASpecType, "'", "''") + "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        Return RST.Fields("aupa_ParaValue").Value

    End Function

    ''' <summary>
    ''' ID names the field to return, not the row. The row is always the first td_managecost record
    ''' for DWGCGUID.
    ''' </summary>
    Public Function Getdwgc(ByVal ID As String) As String
        On Error Resume Next
        Dim sql As String


        sql = "select * from td_managecost  where maco_managenodeid= '" + Replace(DWGCGUID, "'", "''") + "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        Return RST.Fields(ID).Value

    End Function

    ''' <summary>
    ''' Fills column 3 of rows 1–5 in GridZB. Row 4 divides YQXRate by 10, so 5 shows "0.5%". Row 5
    ''' is AssurePrice × ZRXRate × 10, the same value as the 522 case in ImportOtherNode; for
    ''' example, 2 and 3 give 60.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getdwgc("maco_totalhyper")
            .Cell(2, 3).Text = Getdwgc("maco_totalunder")

            .Cell(3, 3).Text = Getxmxx("AQSCRate") + "%"
            .Cell(4, 3).Text = Getxmxx("YQXRate") / 10 & "%"

            .Cell(5, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10

        End With
    End Sub

    ''' <summary>
    ''' Copies the first project row's Proj_Memo into RichTextBoxPrintCtrl1. Errors are suppressed
    ''' and no return value is set.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim sql As String


        sql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1, -1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class

' Imports a tender package database into the bill-of-quantities grid and related forms.
' Button_Click copies the chosen file to ZT_TempPath and opens the connection. It then validates
' project and area data through ImportTenderFile. After that it fills FXMQD.GridM in a fixed
' order: the management root row, three budget sections, measures items and other items. Material
' rows go to FCLK.GRID1 and parameter values go to FrmMAIN.GridZB. The single-row lookups share
' the RST recordset and close it first if an earlier call left it open, while the list importers
' open their own recordset on CNN.
Imports System.Windows.Forms

Public Class ZT_LSSCImport
    ''' <summary>
    ''' Set to True at the start of each import. Problems the import can continue past clear it, and
    ''' at the end it decides whether the grids are locked and the form closed, or only a failure
    ''' message is shown.
    ''' </summary>
    Dim mysuccess As Boolean
    Public Sub Button_Click()
        Dim avalue As String
        Dim Stemp As String
        Dim lname, lcode, ATEXT As String
        Dim icount As Integer
        Dim lrate As Single
        ' Resets the progress display before the path is checked, so an empty path leaves the bar
        ' at zero with no status text.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path puts focus back on the box and stops before any file,
        ' connection or flag is touched.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Stemp = Tenderfrm.TextBox1.Text

        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' The import reads a copy at ZT_TempPath, not the selected file. Both exit paths delete
        ' this copy after closing the connection.
        FileCopy(Stemp, ZT_TempPath)

        connectdatebase()

        ' These three flags stay in their import-time state until the first XMQDJLS call. The
        ' early-exit path sets them back to the values used after import, so an aborted import
        ' does not leave them changed.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' A False result means project info, version info or the area check failed. Nothing has
        ' been written to GridM yet, so only the flags, the connection and the temp copy are
        ' restored.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If

        ' Redraw is off while rows are appended one at a time. It is turned back on after Jllevel,
        ' before the grid is refreshed.
        FXMQD.GridM.AutoRedraw = False

        ' Truncating to two rows keeps the header and a single data row. ImportManageNode then
        ' tags that row, so every appended section follows it starting at index 2.
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 select the three permanent-works sections. A missing section
        ' shows a message and clears mysuccess, but the remaining sections are still imported.
        avalue = GetGuidByAtype(1)
        If avalue <> "" Then
            ImportBudgetNode(avalue, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30

        avalue = GetGuidByAtype(2)
        If avalue <> "" Then
            ImportBudgetNode(avalue, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40

        avalue = GetGuidByAtype(11)
        If avalue <> "" Then
            ImportBudgetNode(avalue, 11)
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
        '将项目信息转换为可用信息
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once under the import-time flag values and again after they are set back,
        ' before Jllevel and the grid redraw.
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
        ' Locking, clearing myAL and myhf, the menu update and closing the form happen only when
        ' no step cleared mysuccess. On failure the rows already added are left in the grids.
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

        ' Reached on both success and failure, so the connection is closed and the temp copy
        ' removed either way. Only the early exit in ImportTenderFile's failure path skips this
        ' point.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    Function ImportManageNode() As Boolean
        Dim stsql As String
        ' Type 1 selects the root management node. Its ID goes into row 1, the single data row
        ' left after Button_Click truncated the grid.
        stsql = "select * from td_ManageNode  where mano_Type=1"
        ' State 1 is the open state. RST is shared, and GetGuidByAtype returns while it is still
        ' open, so each user closes it before reopening.
        If RST.State = 1 Then
            RST.Close()
        End If
        ' Cursor type 3 (static) with lock type 1 (read-only) is what lets RecordCount report the
        ' real row count, not -1.
        RST.Open(stsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            FXMQD.GridM.Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
            FXMQD.GridM.Cell(1, 20).Tag = 1
            FXMQD.GridM.Cell(1, 22).Tag = 1
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ' Returns True even when no node is found. That failure is reported only through
        ' mysuccess.
        Return True
    End Function
    ''' <summary>
    ''' '导入TenderFile中数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ImportTenderFile() As Boolean
        Dim stsql As String
        Dim iRow As Integer
        stsql = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        ' The file version is optional: with no TenderFile row, ZT_ZBVersion keeps whatever value
        ' it already had.
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        stsql = "select * from td_Project"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode yields -1 when the code is not in the project info grid, and that row
            ' is then skipped. The project name is locked after it is written, but the contract
            ' number is not.
            iRow = GetPRowbyCode("GCMC")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(iRow, 2).Locked = True

            End If
            iRow = GetPRowbyCode("HTBH")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        stsql = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both area IDs are trimmed before comparing, so padding differences do not count as a
            ' mismatch. A mismatch or missing version row aborts the whole import.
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
        Dim stsql As String
        ' The integer is concatenated directly into the query. Only the first matching node's ID
        ' is returned, and RST stays open for the next caller to close.
        stsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows, each tagged one level deeper than ALevel in column 5.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ' AType 1 建设工程
    ''' <summary>
    ''' '导入BudgetNode
    ''' </summary>
    ''' <param name="AGuid"></param>
    ''' <param name="AType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim stsql As String
        Dim RSTsoure As New ADODB.Recordset
        Dim ACount As Integer
        ' Doubling single quotes keeps the GUID inside the SQL literal. Ordering by IdxCode yields
        ' parents before children, because each level adds three characters to the code.
        stsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RSTsoure.State = 1 Then
            RSTsoure.Close()
        End If
        ' Opened with the default cursor, so the loop relies on EOF rather than RecordCount.
        RSTsoure.Open(stsql, CNN)
        While Not RSTsoure.EOF
            With FXMQD.GridM
                ' Level comes from code length: "001" gives 1+1=2 and "001002" gives 2+1=3,
                ' keeping these rows one level below the root at level 1.
                ACount = Int(Len(RSTsoure.Fields("buno_IdxCode").Value.ToString) / 3) + 1 ' 确定级数
                .AddItem("", True)
                ' Code "001" marks the section head and carries the management node ID plus the
                ' section's spec type in column 21. Code "002" also carries the management node ID
                ' but is tagged 6. All other rows carry their own budget node ID.
                If RSTsoure.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTsoure.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RSTsoure.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RSTsoure.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTsoure.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Rows already counts the new row, so this tag is one more than the row's index.
                ' For example, a grid of 2 rows gains row 2 tagged 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ACount
                .Cell(.Rows - 1, 10).Tag = "True"

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTsoure.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTsoure.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTsoure.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTsoure.Fields("buno_JobIdentity").Value.ToString

                .Cell(.Rows - 1, 10).Text = RSTsoure.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTsoure.Fields("buno_JobContent").Value.ToString
                ' Quantity is shown only for type "2" rows. Val then CStr normalises the number,
                ' so "12.50" becomes "12.5", and a database null leaves the cell blank.
                If RSTsoure.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTsoure.Fields("buno_Amount").Value), "", CStr(Val(RSTsoure.Fields("buno_Amount").Value)))
                End If
                ' For budget type "1" the row is labelled as a provisional-price item. Each
                ' provisional price is copied only when it is neither null nor zero, so a zero
                ' keeps the cell empty.
                If RSTsoure.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RSTsoure.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RSTsoure.Fields("buno_BidPriceHyder").Value) = 0 Then
                        Else
                            .Cell(.Rows - 1, 15).Text = RSTsoure.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RSTsoure.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RSTsoure.Fields("buno_EquPriceHyder").Value) = 0 Then
                        Else
                            .Cell(.Rows - 1, 16).Text = RSTsoure.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If

                End If

                .Cell(.Rows - 1, 20).Text = RSTsoure.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RSTsoure.Fields("buno_PonitBill").Value.ToString
            End With
            RSTsoure.MoveNext()
        End While
        RSTsoure.Close()
        Return True
    End Function

    Function ImportMeasuresNode() As Boolean
        Dim stsql As String
        Dim RSTsoure As New ADODB.Recordset
        Dim ACount As Integer
        ' Measures rows are appended after the three budget sections and use the same level rule
        ' as budget nodes.
        stsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RSTsoure.State = 1 Then
            RSTsoure.Close()
        End If
        RSTsoure.Open(stsql, CNN)
        While Not RSTsoure.EOF
            With FXMQD.GridM
                ACount = Int(Len(RSTsoure.Fields("meno_IdxCode").Value.ToString) / 3) + 1 ' 确定级数
                .AddItem("", True)
                ' The "001" head row has no usable source ID here, so it gets a fresh upper-case
                ' GUID and a fixed type "4". Other rows keep their own ID and budget type.
                If RSTsoure.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTsoure.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RSTsoure.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ACount
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag stores the two price limits as "upper,lower". Upper 500 with
                ' lower 300 gives "500,300". A zero lower value appends only the comma, so the
                ' separator is always present.
                If Val(RSTsoure.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTsoure.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTsoure.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTsoure.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RSTsoure.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTsoure.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTsoure.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTsoure.Fields("meno_JobIdentity").Value.ToString

                .Cell(.Rows - 1, 10).Text = RSTsoure.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTsoure.Fields("meno_JobContent").Value.ToString
                If RSTsoure.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTsoure.Fields("meno_Amount").Value), "", CStr(Val(RSTsoure.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RSTsoure.Fields("meno_Memo").Value.ToString
            End With
            RSTsoure.MoveNext()
        End While
        RSTsoure.Close()
        Return True
    End Function

    Function ImportOtherNode() As Boolean
        Dim stsql As String
        Dim RSTsoure As New ADODB.Recordset
        Dim ACount As Integer
        stsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RSTsoure.State = 1 Then
            RSTsoure.Close()
        End If
        RSTsoure.Open(stsql, CNN)
        While Not RSTsoure.EOF

            ' The "001" root of the other-items table is skipped, so these rows start directly
            ' under the grid's existing sections.
            If RSTsoure.Fields("otno_IdxCode").Value.ToString = "001" Then
                RSTsoure.MoveNext()
                Continue While

            End If
            With FXMQD.GridM
                ' Without the +1 used by the other importers, "001002" maps to level 2, the same
                ' level as the other sections' head rows.
                ACount = Int(Len(RSTsoure.Fields("otno_IdxCode").Value.ToString) / 3) ' 确定级数
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RSTsoure.Fields("otno_OtherNodeID").Value.ToString

                .Cell(.Rows - 1, 21).Tag = Val(RSTsoure.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ACount
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTsoure.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTsoure.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTsoure.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTsoure.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTsoure.Fields("otno_Amount").Value), "", CStr(Val(RSTsoure.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RSTsoure.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RSTsoure.Fields("otno_Total").Value.ToString

                .Cell(.Rows - 1, 20).Text = RSTsoure.Fields("otno_Memo").Value.ToString
                ' Val turns the type into a number, and each Case string is converted for
                ' comparison, so 51, 521 and 522 are matched numerically.
                Select Case Val(RSTsoure.Fields("otno_Type").Value)
                    ' Type 51 gets an extra child row, one level deeper, holding a formula. When
                    ' AQSCCheckType is 0 the rate is shown as a percentage with a percentage-based
                    ' formula, otherwise as a fixed amount with a different formula.
                    Case "51"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = ACount + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        If Getxmxx("AQSCCheckType") = 0 Then '按百分比计算
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Else '按金额计算
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate")
                            .Cell(.Rows - 1, 38).Text = "1┆2┊┊"
                        End If

                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = ACount + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' The stored rate is divided by ten before the percent sign is added: a
                        ' YQXRate of 25 is shown as "2.5%".
                        .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        ' Type 522 adds no child row and sets its own price instead: AssurePrice 2
                        ' and ZRXRate 5 give 2×10000×5/1000 = 100.
                        .Cell(.Rows - 1, 15).text = (Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate")) / 1000
                End Select
            End With
            RSTsoure.MoveNext()
        End While
        RSTsoure.Close()
        Return True
    End Function

    Function ImportBasicList() As Boolean
        Dim stsql As String
        Dim RSTsoure As New ADODB.Recordset
        Dim lexist As Boolean ' 判断是否存在
        Dim i As Integer

        stsql = "select * from td_BasicList   "
        If RSTsoure.State = 1 Then
            RSTsoure.Close()
        End If
        RSTsoure.Open(stsql, CNN)
        With FCLK.GRID1
            While Not RSTsoure.EOF
                lexist = False
                ' Each source material is compared against every grid row with no early exit, so
                ' every row sharing the code is updated and locked. The unit price in column 8 is
                ' always overwritten, while column 7 is written only for a nonzero value.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RSTsoure.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RSTsoure.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RSTsoure.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RSTsoure.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RSTsoure.Fields("bali_Price").Value.ToString
                        If Val(RSTsoure.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RSTsoure.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = RSTsoure.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material, stores its source id and
                        ' flags it as main material, here and in appended rows.
                        If RSTsoure.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RSTsoure.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1

                        End If
                        .Row(i).Locked = True
                        lexist = True
                    End If
                Next
                ' A code not found in any row is appended as a new material row with the same
                ' fields and state handling.
                If Not lexist Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTsoure.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTsoure.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTsoure.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTsoure.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTsoure.Fields("bali_Price").Value.ToString
                    If Val(RSTsoure.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RSTsoure.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTsoure.Fields("bali_Memo").Value.ToString

                    If RSTsoure.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTsoure.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1

                    End If
                    .Row(i).Locked = True
                End If
                RSTsoure.MoveNext()
            End While
            ' Redraw is re-enabled here because the material grid is refreshed independently of
            ' GridM.
            .AutoRedraw = True
            .Refresh()
        End With
        RSTsoure.Close()
        Return True
    End Function

    Function Getxmxx(ByVal ASpecType As String) As String
        ' Errors are ignored. If the query fails or no row matches, the Return is skipped and the
        ' caller receives the function's default value rather than an exception.
        On Error Resume Next
        Dim avalue As String
        Dim stsql As String
        stsql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        ' The value is returned as stored. Callers rely on implicit conversion to compare it with
        ' 0 or use it in arithmetic.
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills column 3 of rows 1 to 4 of the tender parameter grid from the audit parameters, in the
    ''' same formats the other-items formula rows use.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            ' A check type of 0 means the rate is shown as a percentage. Any other value shows it
            ' as a yuan amount.
            If Getxmxx("AQSCCheckType") = 0 Then
                .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            Else
                .Cell(2, 3).Text = Getxmxx("AQSCRate") & "元"
            End If
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' Dividing by 100 and then 10 equals dividing by 1000, so this row shows the same
            ' figure as a type 522 price: AssurePrice 2 with ZRXRate 5 gives 100.
            .Cell(4, 3).Text = (Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate")) / 100 / 10
        End With
    End Sub
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim avalue As String
        Dim stsql As String
        stsql = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(stsql, CNN, 3, 1)
        ' The project memo fills the description box. If no project row exists, the error is
        ' ignored and the box is left empty.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

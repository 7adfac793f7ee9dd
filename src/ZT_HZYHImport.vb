''' <summary>
''' Imports a zipped tender file into the application's grids and forms. Button_Click drives the
''' whole run: it unzips to ZT_TempPath, opens the shared connection, and checks project and area
''' through ImportTenderFile. It then appends rows to FXMQD.GridM in a fixed order: the manage node,
''' the three spec-type budget sections, measures, and other items. Material rows go to FCLK.GRID1,
''' and the parameter and memo values go to FrmMAIN. Most helpers share the global RST and CNN, so
''' each one closes RST before it reopens it. The field mysuccess collects failures across steps,
''' and it decides whether the grid is locked and the form is closed.
''' </summary>
Public Class ZT_HZYHImport
    ''' <summary>
    ''' Read by Button_Click after all sections run; ImportManageNode can clear it as well as the
    ''' spec-type lookups, so any one missing node turns the whole import into a failure while later
    ''' sections still load.
    ''' </summary>
    Private mysuccess As Boolean
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' A blank or whitespace-only path stops here before any state is touched, so nothing needs
        ' restoring.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        Else
            Dim ZTFileName As String
            ZTFileName = Tenderfrm.TextBox1.Text

            ' Only a missing manage node sets this to False. The import still goes on for the
            ' remaining sections, and the grid is locked and the form closed only when it stays
            ' True.
            mysuccess = True

            ' Runs before the unzip, which reads ZT_TempPath.
            Call initPath()

            Tenderfrm.Label2.Text = "正在准备导出数据..."
            Tenderfrm.ProgressBar1.Value = 10

            ' On unzip failure no connection has been opened yet, so returning without
            ' Closeconnectdatebase is consistent.
            If Not UnzipZTFile(ZTFileName, ZT_TempPath) Then
                MsgBox("解压失败！")
                Exit Sub
            End If
            Call connectdatebase()

            ' These three globals are held False for the whole import and put back to True both on
            ' the early ImportTenderFile failure path and after the first XMQDJLS call; any new
            ' exit added between here and there must restore them too.
            YNCX = False
            cxjsing = True
            YNsrdeh = False

            Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
            Tenderfrm.ProgressBar1.Value = 20

            ' ImportTenderFile may already have written the project name and code into
            ' FrmMAIN.Grid8 before it fails the area check, so those cells can stay filled after
            ' this early exit.
            If Not ImportTenderFile() Then
                YNCX = True
                cxjsing = False
                YNsrdeh = True
                Call Closeconnectdatebase()
                My.Computer.FileSystem.DeleteFile(ZT_TempPath)
                Exit Sub
            End If

            ' Redraw is suspended while hundreds of AddItem calls run and is turned back on after
            ' XMQDJLS. Setting Rows to 2 drops earlier rows and keeps header row 0 plus row 1,
            ' which ImportManageNode tags.
            With FXMQD.GridM
                .AutoRedraw = False
                .Rows = 2
            End With

            ' The return value is ignored; a failure here shows only through mysuccess.
            Call ImportManageNode()

            Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

            Dim AGuid As String
            Dim iType As Integer

            ' Sections are appended in spec-type order 1, 2, 11, so their rows follow one another
            ' in the grid in that order; a missing type is skipped with a message and the rest
            ' still load.
            AGuid = GetGuidByAtype(1)
            If AGuid <> "" Then
                iType = 1
                Call ImportBudgetNode(AGuid, iType)
            Else
                MsgBox("建设工程管理节点不存在！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
            Tenderfrm.ProgressBar1.Value = 30
            AGuid = GetGuidByAtype(2)
            If AGuid <> "" Then
                iType = 2
                Call ImportBudgetNode(AGuid, iType)
            Else
                MsgBox("机电设备及安装工程管理节点不存在！")
                mysuccess = False

            End If

            Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
            Tenderfrm.ProgressBar1.Value = 40
            AGuid = GetGuidByAtype(11)
            If AGuid <> "" Then
                iType = 11
                Call ImportBudgetNode(AGuid, iType)
            Else
                MsgBox("金属结构设备及安装工程管理节点不存在！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
            Tenderfrm.ProgressBar1.Value = 50
            Call ImportMeasuresNode()

            Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
            Tenderfrm.ProgressBar1.Value = 60
            Call ImportOtherNode()

            Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
            Tenderfrm.ProgressBar1.Value = 70
            Call ImportBasicList()
            Call xmxx()
            Call Getzbbzsm()

            Tenderfrm.ProgressBar1.Value = 80

            ' Per the inline notes, the first call runs while the flags are still False and the
            ' second after they are restored, so the order of these lines matters.
            XMQDJLS()     '保留导出表形状
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            XMQDJLS()    '改为模板样式
            Jllevel()    '计量设置计量级别
            Tenderfrm.ProgressBar1.Value = 90

            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()

            Call freshAmount()

            Tenderfrm.ProgressBar1.Value = 100

            ' Locking, clearing myAL and myhf, and the recalculation run only on success; on
            ' failure the imported rows stay in the grid unlocked and the form stays open.
            If mysuccess = True Then
                Call LockFXMQD_GridM()
                Call LockProjectInfo()

                myAL.Clear()
                myhf.Clear()

                Call UpdateZTMenuItem()

                CLCXJS.Jsdjhejzj()

                FXMQD.GridM.AutoRedraw = True
                FXMQD.GridM.Refresh()

                CLstsx.Sxym()  '刷新右下角标定数
                Tenderfrm.Label2.Text = "导入成功！"
                MsgBox("导入成功！")
                Tenderfrm.Close()
                Tenderfrm.Dispose()
            Else
                Tenderfrm.Label2.Text = "导入失败！"
                MsgBox("导入失败！")
            End If

            ' Reached on both outcomes, so the connection is closed whether or not the import
            ' succeeded.
            Call Closeconnectdatebase()
            ' The unzipped file is deleted on both outcomes. The unzip-failure return earlier in
            ' this sub skips the delete.
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
        End If
    End Sub
    Public Function ImportManageNode() As Boolean
        Dim strSQL As String
        ' Only the first record with mano_Type 1 is used; its ID becomes the key tag of grid row
        ' 1, the row Button_Click keeps when it resets Rows to 2.
        strSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 is a static cursor, so RecordCount holds the real count and the zero test
        ' is reliable.
        RST.Open(strSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1

            End With
        Else

            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()

        ' Always returns True, even when the node is missing; callers must check mysuccess
        ' instead.
        Return True
    End Function
    Public Function ImportTenderFile() As Boolean
        Dim strSQL As String
        Dim iRow As Integer
        strSQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        ' ZT_ZBVersion is set only when TenderFile has a row; otherwise it keeps its previous
        ' value.
        RST.Open(strSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        'proj_Name   proj_Code proj_Area
        strSQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode is treated as returning -1 when the code has no row, so a template
            ' without a GCMC or HTBH row simply skips that field.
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
            ' Both sides are trimmed, so "12 " and "12" match. A mismatch returns False before
            ' RST.Close, and the next caller's State check closes the recordset.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
                Return False
            End If
        Else

            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strSQL As String

        ' Builds the filter by concatenating the integer, which is safe only because ASpecType is
        ' typed Integer. RST is left open on return, and the next helper's State check closes it.
        strSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows one level deeper than ALevel, setting only the level tag in column 5
    ''' and no key or text.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM


            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1

        End With
    End Sub


    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Int32) As Boolean
        Dim Rs As New ADODB.Recordset
        Dim strSQL As String, ALevel As Integer
        Dim Cmd As New ADODB.Command

        ' Ordering by buno_IdxCode keeps each parent ahead of its children, since codes grow by
        ' three-character segments.
        strSQL = "select * from td_BudgetNode  where buno_ManageNodeID=? order by buno_IdxCode asc"
        Cmd.ActiveConnection = CNN
        Cmd.CommandText = strSQL
        Cmd.Parameters.Append(Cmd.CreateParameter("AGuid", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, AGuid))
        If Rs.State = 1 Then Rs.Close()
        ' Opens through the parameterized Command with an unspecified cursor, so the loop only
        ' walks forward to EOF.
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While Not Rs.EOF()
            With FXMQD.GridM
                ' Level comes from code length: "001" gives Int(1)+1 = 2 and "001002" gives 3,
                ' which places these rows one level below the manage node on row 1.
                ALevel = Int(Rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Root "001" and "002" rows take the manage node ID as their key. "001" carries
                ' the section's spec type (1, 2 or 11) in column 21 and "002" carries 6; deeper
                ' rows use their own budget node ID.
                If Rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf Rs.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = Rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6

                Else
                    .Cell(.Rows - 1, 1).Tag = Rs.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, .Rows already counts the new row, so the tag is its index plus
                ' one; for example the first row added after the reset to 2 rows sits at index 2
                ' and gets 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Both buno_IsPriceAnalysis = 1 and buno_BudgetType "1" write the same
                ' provisional-price label into column 23, so either flag is enough.
                If Val(Rs.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                If Rs.Fields("buno_Idx").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 3).Text = Rs.Fields("buno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 3).Text = "*"
                End If
                .Cell(.Rows - 1, 5).Text = Rs.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = Rs.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = Rs.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = Rs.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = Rs.Fields("buno_JobContent").Value.ToString
                If Rs.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantity is shown only for type "2" rows. A null gives an empty cell, and
                    ' Val normalizes the text, so "12.50" shows as "12.5".
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(Rs.Fields("buno_Amount").Value), "", CStr(Val(Rs.Fields("buno_Amount").Value)))
                End If


                If Rs.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' Prices are copied only when they are non-null and non-zero, so a stored 0
                    ' leaves columns 15 and 16 blank rather than showing "0".
                    If IsDBNull(Rs.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(Rs.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = Rs.Fields("buno_BidPriceHyder").Value.ToString
                    End If

                    If IsDBNull(Rs.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(Rs.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = Rs.Fields("buno_EquPriceHyder").Value.ToString
                    End If

                End If
                .Cell(.Rows - 1, 20).Text = Rs.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = Rs.Fields("buno_PonitBill").Value.ToString
            End With
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function
    Public Function ImportMeasuresNode() As Boolean
        Dim Rs As New ADODB.Recordset
        Dim strSQL As String, ALevel As Integer

        strSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If Rs.State = 1 Then Rs.Close()
        Rs.Open(strSQL, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While Not Rs.EOF()
            With FXMQD.GridM
                ' Same level rule as the budget rows: "001" is level 2 and "001001" is level 3.
                ALevel = Int(Rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The measures root has no stored ID to reuse, so it gets a fresh upper-case GUID
                ' on every import, with section type 4 in column 21.
                If Rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = Rs.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag packs the two limits as "high,low". With 100 and 80 it becomes
                ' "100,80"; with a zero low it becomes "100,". A zero high leaves the first part
                ' to whatever the tag already held.
                If Val(Rs.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = Rs.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(Rs.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & Rs.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                If Rs.Fields("meno_Idx").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 3).Text = Rs.Fields("meno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 3).Text = "*"
                End If
                .Cell(.Rows - 1, 5).Text = Rs.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = Rs.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = Rs.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = Rs.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = Rs.Fields("meno_JobContent").Value.ToString
                If Rs.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(Rs.Fields("meno_Amount").Value), "", CStr(Val(Rs.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = Rs.Fields("meno_Memo").Value.ToString
            End With
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function
    Public Function ImportOtherNode() As Boolean
        Dim Rs As New ADODB.Recordset
        Dim strSQL As String, ALevel As Integer

        strSQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If Rs.State = 1 Then Rs.Close()
        Rs.Open(strSQL, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While Not Rs.EOF()
            ' The "001" root is not added here, so other items hang directly under earlier rows.
            If Rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                Rs.MoveNext()
                Continue Do
            End If
            With FXMQD.GridM
                ' There is no +1 here, so after skipping the root, "001001" lands on level 2, the
                ' same depth as the other sections' roots' children.
                ALevel = Int(Rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = Rs.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(Rs.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                If Rs.Fields("otno_Idx").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 3).Text = Rs.Fields("otno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 3).Text = "*"
                End If
                .Cell(.Rows - 1, 5).Text = Rs.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = Rs.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = Rs.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(Rs.Fields("otno_Amount").Value), "", CStr(Val(Rs.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = Rs.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = Rs.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = Rs.Fields("otno_Memo").Value.ToString

                ' The string case labels are compared with the numeric Val result, so a stored
                ' type of 51 or "51" both match.
                Select Case Val(Rs.Fields("otno_Type").Value)
                    ' Types 51 and 521 get an extra child row right below, one level deeper,
                    ' holding a rate in column 15 and a formula string in column 38.
                    Case "51"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = ALevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                        .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = ALevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' The stored value is divided by 10 before the percent sign; for example a
                        ' YQXRate of 5 shows as 0.5%.
                        .Cell(.Rows - 1, 15).Text = (CDbl(Getxmxx("YQXRate")) / 10) & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        ' Type 522 gets its price directly. For example, AssurePrice 2 and ZRXRate
                        ' 3 give 2 × 10000 × 3 / 1000 = 60, the same figure xmxx writes into
                        ' GridZB.
                        .Cell(.Rows - 1, 15).Text = (CDbl(Getxmxx("AssurePrice"))) * 10000 * (CDbl(Getxmxx("ZRXRate"))) / 1000

                End Select

            End With
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return True
    End Function
    Public Function ImportBasicList() As Boolean
        Dim Rs As New ADODB.Recordset
        Dim strSQL As String
        Dim fexit As Boolean
        Dim i As Int32
        strSQL = "select * from td_BasicList   "
        If Rs.State = 1 Then Rs.Close()
        Rs.Open(strSQL, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        With FCLK.GRID1
            Do While Not Rs.EOF()
                fexit = False
                ' Starts at row 1 to skip the header. The loop does not stop at the first match,
                ' so every template row sharing the code is overwritten and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = Rs.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = Rs.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = Rs.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = Rs.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = Rs.Fields("bali_Price").Value.ToString
                        ' A zero or blank high price leaves the template's column 7 untouched.
                        If Val(Rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = Rs.Fields("bali_PriceHyder").Value.ToString
                        .Cell(i, GRID_COL("备注")).Text = Rs.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional material: it gets the label, its source ID
                        ' in the GUID column, and the main-material flag 1.
                        If Rs.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = Rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        fexit = True
                    End If

                Next i
                ' Codes not found in the template are appended at the bottom, so the grid keeps
                ' template order first and then file order for new codes.
                If fexit = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = Rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = Rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = Rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = Rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = Rs.Fields("bali_Price").Value.ToString
                    If Val(Rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = Rs.Fields("bali_PriceHyder").Value.ToString
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = Rs.Fields("bali_Memo").Value.ToString
                    If Rs.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = Rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If

                Rs.MoveNext()
            Loop
            ' Only this grid's redraw is switched on here; FXMQD.GridM is handled by Button_Click.
            .AutoRedraw = True
            .Refresh()
        End With

        Rs.Close()
        Return True
    End Function
    Public Function Getxmxx(ByVal ASpecType As String) As String
        ' Errors are swallowed, so a missing parameter row leaves the result unset. Callers then
        ' get nothing back instead of an exception, and RST may stay open.
        On Error Resume Next
        Dim strSQL As String

        ' The parameter name is concatenated into the SQL; every call in this class passes a fixed
        ' literal.
        strSQL = "select * from td_AuditPara  where aupa_ParaName= '" & ASpecType & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value

    End Function

    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(1, 4).Text = "非竞争性费用：" & Getxmxx("NOCompPriceM1")
            ' Rates are shown the same way ImportOtherNode computes them, with YQXRate divided by
            ' 10.
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = (Val(Getxmxx("YQXRate")) / 10) & "%"
            ' Val turns a missing parameter into 0. For example, 2 × 3 × 10 = 60 matches the type
            ' 522 price, because 10000 / 1000 = 10.
            .Cell(4, 3).Text = (Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate"))) * 10
        End With
    End Sub
    ''' <summary>
    ''' Fills the tender memo text box from the first project row. Errors such as a missing project row are
    ''' swallowed, and no value is returned.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim strSQL As String
        strSQL = "select * from td_Project "

        If RST.State = 1 Then RST.Close()

        RST.Open(strSQL, CNN, 3, 1)

        ' Reads only the first project row; RST stays open for the next caller's State check.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class

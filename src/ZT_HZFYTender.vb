' Exports the tender data held in the grids FXMQD.GridM and FCLK.GRID1 into a copy of a template
' database, then copies that database to the path typed in Tenderfrm.TextBox1. Button_Click drives
' each run: it copies ZT_MbPath to ZT_TempPath, opens the connection, and calls the Out* functions
' in a fixed order, each building INSERT statements row by row and running them through
' CNN.Execute. OutManageNode writes GUIDs into the column 1 tags of the grid, and OutBudgetNode
' and OutCostSum later read them, so it must run first. The three tree exporters share one
' pattern: a per-level counter array turns each row's level tag in column 5 into an index code and
' a parent GUID. The shared flag mysuccess records missing sections or data and decides whether
' the export is reported as a success.
Imports ADODB
Public Class ZT_HZFYTender

    ''' <summary>
    ''' Set True at the start of each run and cleared by OutProject or Button_Click when required
    ''' data or a section is missing; the remaining exports still run, and only the final message,
    ''' the temp-file deletion and the form closing depend on it.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer, intCurrentCol As Integer

    ''' <summary>
    ''' Runs one full export. Nothing happens when the target path is blank. ZT_PGuid is only
    ''' generated when it is empty, so repeated runs in the same session reuse the same project GUID
    ''' in every table. Progress advances in steps of 10 as each table is written.
    ''' </summary>
    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim strP As String

        Dim AValue As String
        AValue = Tenderfrm.TextBox1.Text
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If

        If My.Computer.FileSystem.FileExists(AValue) Then
            My.Computer.FileSystem.DeleteFile(AValue)
        End If

        mysuccess = True

        '连接数据库
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' Each run inserts into a new copy of the template at ZT_TempPath rather than into the
        ' previous run's output.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' If any export throws, Finally still closes the connection, but the exception leaves the
        ' Sub, so the temp file is not copied to the target and no message is shown.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutVerInfo()
        ' OutManageNode must run before OutBudgetNode and OutCostSum, because it assigns the
        ' column 1 GUIDs of row 1 and of each section row tagged 1, 2 or 11, which those functions
        ' read without creating.
        OutManageNode()
        Dim Aposition As Integer
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is located by its column 21 tag; the status texts pair 1, 2 and 11 with the
        ' three permanent-works tables, 4 with temporary works and 5 with other items. The integer
        ' argument becomes the string compared in GetPositionBySign. A missing section shows a
        ' message and clears mysuccess, but the later sections are still exported.
        Aposition = GetPositionBySign(1)
        If Aposition <> -1 Then
            OutBudgetNode(Aposition)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Aposition = GetPositionBySign(2)
        If Aposition <> -1 Then
            OutBudgetNode(Aposition)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Aposition = GetPositionBySign(11)
        If Aposition <> -1 Then
            OutBudgetNode(Aposition)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        Aposition = GetPositionBySign(4)
        If Aposition <> -1 Then
            OutMeasuresNode(Aposition)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Aposition = GetPositionBySign(5)
        If Aposition <> -1 Then
            OutOtherNode(Aposition)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' UpdateTenderFile runs last inside the Try, so it is skipped if any earlier export
        ' throws.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Finally
        Closeconnectdatebase()
        End Try
        ' The temp database is copied to the target even when mysuccess is False, so a partial
        ' export still reaches the chosen path. The temp copy is deleted and the form closed and
        ' disposed only on success.
        FileCopy(ZT_TempPath, AValue)
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")

        End If
    End Sub

    ''' <summary>
    ''' Writes the single td_Project row. GetValueList6 is called with eight local strings. The
    ''' insert maps them by position: myPP to proj_Code, Sheetname to proj_Name, MyProvider to
    ''' Proj_WriteUnit, filepath to Proj_Writer, strWriteDate to proj_WriteDate and strDelete to
    ''' proj_Investor. proj_Type is the constant 2, and ZT_AreaID is concatenated unquoted, so it
    ''' must format as a number.
    ''' </summary>
    Function OutProject() As Boolean
        Dim strsql As String = ""
        Dim FileName As String = ""
        Dim myName As String = ""
        Dim MyProvider As String = ""
        Dim strWriteDate As String = ""
        Dim filepath As String = ""
        Dim Sheetname As String = ""
        Dim myPP As String = ""
        Dim strDelete As String = ""

        GetValueList6(strWriteDate, myName, FileName, filepath, Sheetname, myPP, strDelete, MyProvider)
        ' An empty write date clears mysuccess and skips the insert, returning the default False.
        ' Button_Click ignores the return value and keeps exporting.
        If strWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Exit Function
        End If
        strsql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        strsql = strsql & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        strsql = strsql & ",'" & SqlText(myPP) & "','" & SqlText(Sheetname) & "','" & SqlText(MyProvider) & "'"
        strsql = strsql & ",'" & SqlText(filepath) & "','" & SqlText(strWriteDate) & "','" & SqlText(strDelete) & "')"
        CNN.Execute(strsql)
        OutProject = True
    End Function

    ''' <summary>
    ''' Writes one td_VerInfo row for the project, with the fixed values 3 and 1 for vein_Budget and
    ''' vein_Struct.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim strsql As String = ""
        strsql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        strsql = strsql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(strsql)
        OutVerInfo = True
    End Function

    ''' <summary>
    ''' The update has no WHERE clause, so every row of TenderFile receives ZT_AreaID and the
    ''' EncryptStr result for ZT_PGuid joined to a fixed suffix after a semicolon.
    ''' </summary>
    Public Function UpdateTenderFile() As Boolean
        Dim strsql As String = ""

        strsql = "update TenderFile set Area=" & ZT_AreaID _
        & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";SALT_PLACEHOLDER") & "'"
        CNN.Execute(strsql)
        UpdateTenderFile = True
    End Function

    ''' <summary>
    ''' Builds the td_ManageNode tree. It has a root with the all-zero GUID and index code 001, and
    ''' one unit node under it with index code 001001. It then adds one child of the unit node for
    ''' each grid row from row 2 whose column 21 tag is 1, 2 or 11. GUIDs are stored back into
    ''' column 1 tags, so later exports in the same run reuse the same IDs.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim sequencynumber As Integer
        Dim strsql As String
        Dim Aguid As String = ""
        Dim Pguid As String = ""

        ' Row 1 of the grid supplies the unit node's GUID, which is created here if it is missing.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = Guid.NewGuid.ToString.ToUpper
        End If
        Pguid = FXMQD.GridM.Cell(1, 1).Tag

        If CNN.State = 0 Then
            connectdatebase()
        End If
        strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',"
        strsql = strsql & "'','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(strsql)

        strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(Pguid) & "',"
        strsql = strsql & "'00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(strsql)
        ' Children are numbered in grid order. For example, qualifying rows 3, 7 and 9 get
        ' sequence numbers 1, 2 and 3. Each number is passed to GetTreedxIndex with the unit code
        ' 001001 and also written as mano_Code. The row's tag goes unquoted into mano_SpecType.
        sequencynumber = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" _
                Or .Cell(i, 21).Tag = "2" _
                Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    Aguid = .Cell(i, 1).Tag
                    strsql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(Aguid) & "','" & SqlText(Pguid) & "','" & GetTreedxIndex("001001", sequencynumber) & "'," & sequencynumber
                    strsql = strsql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(strsql)
                    sequencynumber = sequencynumber + 1
                End If
            Next
        End With
        OutManageNode = True
    End Function
    ''' <summary>
    ''' Returns the first row index, scanning from row 0, whose column 21 tag equals Asign, or -1
    ''' when none matches. With duplicate tags, only the first row is ever exported.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            For i As Integer = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return (i)
                End If
            Next
        End With
        Return (-1)
    End Function

    ''' <summary>
    ''' Exports the section whose header is at row AIndex, with the rows below it, to td_BudgetNode.
    ''' The header becomes the root, with the all-zero GUID and index code 001. Every row carries
    ''' the header's column 1 GUID as buno_ManageNodeID, which OutManageNode must already have
    ''' assigned. A column 48 value of 1 sets buno_PonitBill to 1.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim j As Integer, k As Integer, strsql As String, MGuid As String
        Dim deq As Double, BudgettType As Integer
        Dim sguid(20) As String, dxindex(20) As String, BIDX(20) As Integer
        Dim i As Integer, DA As Integer '单位工程GUID
        Dim sequencynumber As Integer
        Dim BRC As Integer   '标注中标工程
        Dim PGuid As String

        ' BIDX(level) holds the next sequence number for that level. sguid(level) and
        ' dxindex(level) hold the GUID and index code of the latest row seen at that level, so a
        ' row at level j takes sguid(j - 1) and dxindex(j - 1) as its parent. Child levels must
        ' therefore lie between 1 and 20.
        For i = 0 To 19
            BIDX(i) = 1
        Next

        With FXMQD.GridM
            PGuid = FXMQD.GridM.Cell(1, 1).Tag
            MGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then  '是否中标项目
                BRC = 1
            Else
                BRC = 0
            End If
            strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            strsql = strsql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(MGuid) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            strsql = strsql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"

            strsql = strsql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & BRC & ")"
            CNN.Execute(strsql)
            ' The header's level, read from its column 5 tag, seeds the root entries, so children
            ' one level deeper point to the all-zero GUID and build on code 001.
            j = CInt(Int(.Cell(AIndex, 5).Tag))
            sguid(j) = "00000000-0000-0000-0000-000000000000"
            dxindex(j) = "001"

            ' Walks the rows directly below the header; their count comes from
            ' m_Root.FindNode(AIndex + 1).ChildrenCount, not from the grid.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                BudgettType = -1
                k = CInt(Int(.Cell(i + AIndex, 5).Tag))
                ' Moving up the tree restarts numbering for all deeper levels. Example with header
                ' level 1 and child levels 2, 3, 3, 2, 3, all exported: the sequence numbers are
                ' 1, 1, 2, 2, 1. The second level-2 row resets BIDX(3) to 1, while BIDX(2) has
                ' already advanced to 2.
                If j > k Then
                    For x As Integer = k + 1 To 19
                        BIDX(x) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then '标识预算中标的工程
                    BRC = 1
                Else
                    BRC = 0
                End If
                j = CInt(Int(.Cell(i + AIndex, 5).Tag))
                sequencynumber = BIDX(j)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                ' The GUID and index code are recorded even when the row is then skipped, so
                ' deeper rows that follow a skipped row use it as their parent. A skipped row does
                ' not advance BIDX, so the next row at its level reuses its sequence number.
                sguid(j) = .Cell(i + AIndex, 1).Tag
                dxindex(j) = GetTreedxIndex(dxindex(j - 1), sequencynumber)
                ' BudgettType 1 is a row with a code and name but an empty column 12 quantity.
                ' BudgettType 2 is a row with a quantity for which DEMC on column 23 returns
                ' False. Any other row stays at -1 and is not inserted.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    BudgettType = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    BudgettType = 2
                End If
                If BudgettType <> -1 Then
                    BIDX(j) = sequencynumber + 1
                    ' A quantity whose DoubleValue is 0 is exported as 1. The value is written
                    ' inside quotes as the text of the Double.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        deq = 1
                    Else
                        deq = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    ' Provisional-price rows get buno_BudgetType 1 and also carry the column 15
                    ' and 16 prices. Other rows get buno_BudgetType 0 and leave those two columns
                    ' out of the insert.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        DA = 1
                        strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        strsql = strsql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(MGuid) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & BudgettType
                        '-----网上电子标---
                        '电子标金额，如果为空添加一个NULL
                        If .Cell(i + AIndex, 15).Text = Nothing Then
                            strsql = strsql & ",null"
                        Else
                            strsql = strsql & "," & .Cell(i + AIndex, 15).DoubleValue
                        End If
                        If .Cell(i + AIndex, 16).Text = Nothing Then
                            strsql = strsql & ",null"
                        Else
                            strsql = strsql & "," & .Cell(i + AIndex, 16).DoubleValue
                        End If
                        '-----网上电子标---
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & DA & ",'"
                        strsql = strsql & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & BRC & ")"
                    Else
                        DA = 0
                        strsql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        strsql = strsql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(MGuid) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & BudgettType
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & DA & ",'"
                        strsql = strsql & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "'," & BRC & ")"
                    End If
                    CNN.Execute(strsql)
                End If
            Next
        End With
        OutBudgetNode = True
    End Function

    ''' <summary>
    ''' Exports the temporary-works section at row AIndex to td_MeasuresNode, using the same level
    ''' walk, numbering and row filter as OutBudgetNode. Every row uses the all-zero GUID as
    ''' meno_ManageNodeID instead of a section GUID, and no column 48 flag is written.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim j As Integer, k As Integer, PGuid As String, strsql As String, SBidPriceHyder As String, deq As Double, BudgettType As Integer
        Dim sguid(20) As String, dxindex(20) As String, BIDX(20) As Integer
        Dim i As Integer, DA As Short '单位工程GUID
        Dim sequencynumber As Integer
        For i = 0 To 19
            BIDX(i) = 1
        Next

        With FXMQD.GridM
            PGuid = "00000000-0000-0000-0000-000000000000"
            strsql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            strsql = strsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            strsql = strsql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(strsql)
            j = CInt(Int(.Cell(AIndex, 5).Tag))
            sguid(j) = "00000000-0000-0000-0000-000000000000"
            dxindex(j) = "001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                BudgettType = -1
                k = CInt(Int(.Cell(i + AIndex, 5).Tag))
                If j > k Then
                    For x As Integer = k + 1 To 19
                        BIDX(x) = 1
                    Next
                End If

                j = CInt(Int(.Cell(i + AIndex, 5).Tag))
                sequencynumber = BIDX(j)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                sguid(j) = .Cell(i + AIndex, 1).Tag
                dxindex(j) = GetTreedxIndex(dxindex(j - 1), sequencynumber)


                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    BudgettType = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    BudgettType = 2
                End If

                If BudgettType <> -1 Then
                    BIDX(j) = sequencynumber + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        deq = 1
                    Else
                        deq = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    ' In both branches BudgettType goes to meno_Type. Provisional-price rows write
                    ' '1' into meno_BudgetType and the column 15 text into meno_BidPriceHyder.
                    ' Other rows write their column 21 tag into meno_BudgetType.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        DA = 1
                        strsql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                        strsql = strsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType,meno_BidPriceHyder) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & BudgettType
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','"
                        strsql = strsql & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','1','" & SqlText(.Cell(i + AIndex, 15).Text) & "')"

                    Else
                        strsql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                        strsql = strsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & BudgettType
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','"
                        strsql = strsql & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & SqlText(.Cell(i + AIndex, 21).Tag) & "')"
                    End If

                    CNN.Execute(strsql)
                End If
            Next
        End With
        OutMeasuresNode = True
    End Function

    ''' <summary>
    ''' Exports the other-items section at row AIndex to td_OtherNode under two fixed nodes. The
    ''' first is a root with the all-zero GUID and index code 001. The second is the header row as
    ''' its child, with index code 001001, otno_Type 5 and otno_PaySign 2. Because dxindex starts at
    ''' 001001 at the header's level and sguid holds the header's GUID, the header's direct children
    ''' are numbered beneath it and point to it as their parent.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim j As Integer, k As Integer, PGuid As String, strsql As String, deq As Double
        Dim sguid(20) As String, dxindex(20) As String, BIDX(20) As Integer
        Dim i As Integer, DA As Integer, SBidPriceHyder As Double '单位工程GUID
        Dim sequencynumber As Integer
        For i = 0 To 19
            BIDX(i) = 1
        Next
        Dim IsPrice As Integer
        With FXMQD.GridM
            PGuid = "00000000-0000-0000-0000-000000000000"
            strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strsql = strsql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            strsql = strsql & ",'根','1'"
            strsql = strsql & ",'',0,0)"
            CNN.Execute(strsql)
            ' The header's GUID is not assigned by OutManageNode for this section, so it is
            ' created here if it is missing.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strsql = strsql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strsql = strsql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            strsql = strsql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(strsql)
            j = CInt(Int(.Cell(AIndex, 5).Tag))
            sguid(j) = .Cell(AIndex, 1).Tag
            dxindex(j) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                k = CInt(Int(.Cell(i + AIndex, 5).Tag))
                If j > k Then
                    For x As Integer = k + 1 To 19
                        BIDX(x) = 1
                    Next
                End If
                j = CInt(Int(.Cell(i + AIndex, 5).Tag))
                sequencynumber = BIDX(j)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If
                sguid(j) = .Cell(i + AIndex, 1).Tag
                dxindex(j) = GetTreedxIndex(dxindex(j - 1), sequencynumber)
                ' A row needs only a code, a name and a False result from DEMC on column 23.
                ' Unlike the other sections, the quantity column does not decide inclusion.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    BIDX(j) = sequencynumber + 1
                    ' With a zero quantity, the amount becomes 1 and the price comes from column
                    ' 17; otherwise the price is column 15. For example, quantity 0 and a column
                    ' 17 value of 500 give amount 1 and price 500.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        deq = 1
                        SBidPriceHyder = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        deq = .Cell(i + AIndex, 12).DoubleValue
                        SBidPriceHyder = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    IsPrice = .Cell(i + AIndex, 21).Tag
                    ' Provisional-price rows, and rows whose column 21 tag equals 53, carry a
                    ' price and otno_PaySign 1; the 53 rows also store column 17 as otno_Total.
                    ' All other rows get a null price and otno_PaySign 2. In every branch the
                    ' column 21 tag becomes otno_Type.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strsql = strsql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & SBidPriceHyder
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & IsPrice & ",1)"
                    ElseIf .Cell(i + AIndex, 21).Tag = 53 Then
                        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strsql = strsql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "'," & SBidPriceHyder
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & IsPrice & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        strsql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strsql = strsql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & PGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(sguid(j - 1)) & "','" & dxindex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                        strsql = strsql & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & deq & "',null"
                        strsql = strsql & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & IsPrice & ",2)"
                    End If

                    CNN.Execute(strsql)
                End If
            Next
        End With
        OutOtherNode = True
    End Function

    ''' <summary>
    ''' Writes one td_BasicList row for each FCLK.GRID1 row from row 1 whose 暂定材料 column reads
    ''' 暂定价材料; all other rows are ignored. Named columns are found through GRID_COL, while columns 1
    ''' to 4, 7 and 8 are read by position.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer, strsql As String, ZDPType As Integer
        Dim PriceType As Integer = 2
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' The new GUID is stored back into the grid, so a later export keeps the same
                    ' bali_BasicListID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = Guid.NewGuid.ToString.ToUpper
                    End If
                    ZDPType = GetBasictypeByCode(.Cell(i, 1).Text)
                    strsql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    strsql = strsql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    strsql = strsql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ' bali_State is always PriceType (2) and bali_IsBudget is always 0. bali_Type
                    ' comes from GetBasictypeByCode on the column 1 code. Column 8 goes to
                    ' bali_Price and column 7 to bali_PriceHyder.
                    strsql = strsql & "," & ZDPType & "," & PriceType & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(strsql)
                End If
            Next

        End With
        OutBasicList = True
    End Function

    ''' <summary>
    ''' Writes td_CostSum totals, each being column 17 plus column 18 of one row. Rows tagged 1, 2
    ''' or 11 give CostType 1 entries keyed by their column 1 GUID and are summed into Totalcost.
    ''' Rows tagged 4 and 5 give CostType 2 and 3 entries under the all-zero GUID and are not
    ''' summed.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer, strsql As String, Totalconst As Double, Totalcost As Double

        Totalcost = 0
        Totalconst = 0

        With FXMQD.GridM

            ' The loop starts at row 1, so row 1 itself is included if its column 21 tag matches
            ' one of these values.
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" _
                Or .Cell(i, 21).Tag = "2" _
                Or .Cell(i, 21).Tag = "11" Then
                    Totalconst = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Totalcost = Totalcost + Totalconst

                    strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Totalconst & ")"
                    CNN.Execute(strsql)
                End If

                If .Cell(i, 21).Tag = "4" Then
                    Totalconst = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Totalconst & ")"
                    CNN.Execute(strsql)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    Totalconst = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Totalconst & ")"
                    CNN.Execute(strsql)
                End If
            Next

            ' For example, section rows with totals of 100, 40 and 10 give a unit entry of 150,
            ' keyed by row 1's GUID. The whole-project entry that follows is read directly from
            ' row 1's columns 17 and 18, not from Totalcost.
            strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & Totalcost & ")"
            CNN.Execute(strsql)

            Totalconst = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            strsql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & Totalconst & ")"
            CNN.Execute(strsql)

        End With

        OutCostSum = True

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example, A'B
    ''' becomes A''B. It is applied to text and GUID values, while numbers, ZT_PGuid and index codes
    ''' are concatenated directly.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

End Class

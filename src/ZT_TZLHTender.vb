Imports System.Data.OleDb
Public Class ZT_TZLHTender
    ''' <summary>
    ''' Run-wide success flag. Button_Click sets it to True before the export steps, and any step
    ''' that cannot find its data sets it to False. The export keeps running after that, but the
    ''' flag decides the final message and whether the temporary database is deleted.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer
    ''' <summary>
    ''' Doubles each single quote so text can sit inside a quoted SQL literal. For example, O'Neil
    ''' becomes O''Neil. Every free-text grid value written below passes through here, while GUIDs,
    ''' numbers and tags are concatenated as they are.
    ''' </summary>
    Private Function SqlText(ByVal AText As String) As String
        Return Replace(AText, "'", "''")
    End Function
    ''' <summary>
    ''' Builds the output database by copying a template to a temporary path and filling it through
    ''' the Out* methods. The temporary file is then copied to the file named in TextBox1.
    ''' </summary>
    Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only target path returns focus to the text box and does nothing
        ' else, so no file is touched.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim AFilename As String
        Dim modulepostion As Integer
        AFilename = Tenderfrm.TextBox1.Text
        ' The project GUID is created only when none exists yet, so repeated exports reuse it.
        ' Every row inserted below carries it as its ProjectID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid().ToString.ToUpper
        End If
        ' An existing target file is removed up front, so the final FileCopy writes a fresh file.
        If My.Computer.FileSystem.FileExists(AFilename) Then
            My.Computer.FileSystem.DeleteFile(AFilename)
        End If
        mysuccess = True
        ' initPath runs before the copy because the copy reads ZT_MbPath and ZT_TempPath.
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        FileCopy(ZT_MbPath, ZT_TempPath)

        ' All Out* methods write through CNN, which must point at the freshly copied temporary
        ' database.
        connectdatebase()
        ' Order matters here. OutManageNode assigns GUIDs into column 1 tags of the section rows.
        ' OutBudgetNode and OutCostSum later read those same tags as ManageNodeIDs, so the node
        ' rows and cost rows link up.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutVerInfo()
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sections are located by their column 21 tag: 1, 2 and 11 are budget sections, 4 is the
        ' measures section and 5 is the other-items section. A missing one is reported, and the
        ' remaining steps still run.
        modulepostion = GetPositionBySign(CStr(1))
        If modulepostion <> -1 Then
            OutBudgetNode(modulepostion)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        modulepostion = GetPositionBySign(CStr(2))
        If modulepostion <> -1 Then
            OutBudgetNode(modulepostion)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."

        Tenderfrm.ProgressBar1.Value = 40
        modulepostion = GetPositionBySign(CStr(11))
        If modulepostion <> -1 Then
            OutBudgetNode(modulepostion)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        modulepostion = GetPositionBySign(CStr(4))
        If modulepostion <> -1 Then
            OutMeasuresNode(modulepostion)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        modulepostion = GetPositionBySign(CStr(5))
        If modulepostion <> -1 Then
            OutOtherNode(modulepostion)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' OutBasicList reads the material grid FCLK.GRID1 instead of FXMQD.GridM.
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' UpdateTenderFile runs last inside the Try, so the TenderFile stamp is written only after
        ' every insert has succeeded without an exception.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90
        Catch
            ' On any exception the connection is closed and the half-filled temporary database is
            ' deleted before the exception is rethrown. The target file has already been deleted,
            ' so nothing is left behind.
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Throw
        End Try
        ' The connection is closed before the temporary file is copied to the target path.
        Closeconnectdatebase()
        ' The copy happens even when mysuccess is False. In that case the temporary file is also
        ' kept, because it is deleted only in the success branch.
        FileCopy(ZT_TempPath, AFilename)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the form is closed and disposed, so it is not used again afterwards.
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
    ''' Writes the single td_Project row from the eight values that GetValueList6 fills by
    ''' reference. It returns False, and clears mysuccess, when the first value (the compile date)
    ''' is empty. Button_Click ignores the return value and carries on.
    ''' </summary>
    Function OutProject() As Boolean
        Dim itemvalue As String = ""
        Dim itemvalue1 As String = ""
        Dim itemvalue2 As String = ""
        Dim itemvalue3 As String = ""
        Dim itemvalue4 As String = ""
        Dim itemvalue5 As String = ""
        Dim itemvalue6 As String = ""
        Dim itemvalue7 As String = ""
        Dim sql As String
        GetValueList6(itemvalue,
        itemvalue1,
        itemvalue2,
        itemvalue3,
        itemvalue4,
        itemvalue5,
        itemvalue6,
        itemvalue7)
        ' An empty compile date stops only this insert. No td_Project row is written, but the
        ' later steps still run.
        If itemvalue = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' The columns are filled as follows. proj_Code comes from itemvalue5, proj_Name from
        ' itemvalue4, Proj_WriteUnit from itemvalue7, Proj_Writer from itemvalue3, proj_WriteDate
        ' from itemvalue and proj_Investor from itemvalue6. itemvalue1 and itemvalue2 are not
        ' written. proj_Type is fixed at 2.
        sql = "INSERT INTO  td_Project " & _
        " (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' ZT_AreaID is concatenated unquoted, so it is inserted as a numeric literal.
        sql = sql & "'" & ZT_PGuid & "'," & ZT_AreaID
        sql = sql & ",2"
        sql = sql & ",'" & SqlText(itemvalue5) & "','" & SqlText(itemvalue4) & "','" & SqlText(itemvalue7) & "'"
        sql = sql & ",'" & SqlText(itemvalue3) & "','" & SqlText(itemvalue) & "','" & SqlText(itemvalue6) & "')"

        CNN.Execute(sql)

        Return True
    End Function
    ''' <summary>
    ''' Writes one td_VerInfo row for the project, using the area and the fixed values 3 and 1 for
    ''' vein_Budget and vein_Struct.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim sql As String

        sql = "INSERT INTO  td_VerInfo " & _
        " (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        sql = sql & "'" & ZT_PGuid & "'," & ZT_AreaID
        sql = sql & "," & 3
        sql = sql & "," & 1 & ")"

        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every TenderFile row gets the area and the encrypted
    ''' stamp. The stamp is EncryptStr applied to ZT_PGuid joined to a fixed suffix with a
    ''' semicolon.
    ''' </summary>
    Function UpdateTenderFile() As Boolean
        Dim sql As String
        sql = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid + ";SOURCE_SIGNATURE_PLACEHOLDER") & "'"
        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' Writes the management tree. First comes a root with the all-zero GUID and IdxCode 001
    ''' (整体工程). Under it goes a unit node (IdxCode 001001) whose ID is the row 1 GUID. Under the
    ''' unit node goes one node for each budget section row tagged 1, 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim sort As Integer
        Dim qdCode As String
        Dim sql As String
        Dim ProjectID As String
        ' The unit-project GUID lives in the tag of row 1, column 1. It is created once here and
        ' read again by OutBudgetNode and OutCostSum.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
        End If
        ProjectID = FXMQD.GridM.Cell(1, 1).Tag

        ' Reopens CNN if it was closed, so this method can also run outside Button_Click.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        sql = sql + "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(sql)
        sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','00000000-0000-0000-0000-000000000000'" & ",'001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(sql)
        sort = 1
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        ' The scan starts at row 2 because row 1 is the unit project itself.
        For i = 2 To CShort(FXMGridM.Rows - 1)
            ' Only the budget sections (tags 1, 2 and 11) become child management nodes. Their
            ' column 1 GUID is created here if missing and reused by OutBudgetNode as
            ' buno_ManageNodeID.
            If (FXMGridM.Cell(i, 21).Tag = "1" Or FXMGridM.Cell(i, 21).Tag = "2" Or FXMGridM.Cell(i, 21).Tag = "11") Then
                If FXMGridM.Cell(i, 1).Tag = "" Then
                    FXMGridM.Cell(i, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
                End If
                qdCode = FXMGridM.Cell(i, 1).Tag
                sql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                sql = sql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                ' sort numbers the sections 1, 2, 3 in grid order. It serves both as mano_Code and
                ' as the sibling position passed to GetTreedxIndex under 001001. mano_SpecType
                ' stores the section's tag.
                sql = sql & "('" & ZT_PGuid & "','" & qdCode & "','" & ProjectID & "','" & GetTreedxIndex("001001", sort) & "'," & sort
                sql = sql & ",'" & SqlText(FXMGridM.Cell(i, 6).Text) & "',2,0," & FXMGridM.Cell(i, 21).Tag & ",1,0,0)"
                CNN.Execute(sql)
                sort = sort + 1
            End If
        Next i
        FXMGridM = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Returns the first grid row, scanning from row 0, whose column 21 tag equals the sign, or -1
    ''' if none matches. Later rows with the same sign are ignored.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        For i = 0 To FXMGridM.Rows - 1
            If FXMGridM.Cell(i, 21).Tag = Asign Then
                Return i
            End If
        Next
        FXMGridM = Nothing
        Return -1
    End Function
    ''' <summary>
    ''' Writes one budget section and the grid rows below it as a td_BudgetNode tree. The section
    ''' row becomes the root, with BudgetNodeID set to the all-zero GUID and IdxCode 001. Every row
    ''' carries the section's GUID as buno_ManageNodeID.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k As Integer
        Dim prevcode As Double
        Dim sql As String
        Dim ProjectID As String
        Dim Budgettype As Integer
        Dim nodeid As String
        Dim IsGS As Integer
        ' These three arrays are indexed by tree level, taken from the column 5 tag. Nodecodes
        ' holds the GUID of the latest row at each level, which becomes the parent for the next
        ' level down. Nodeindexs holds that row's index code, and Nodesorts holds the next sibling
        ' position at each level.
        Dim Nodecodes(20) As String
        Dim Nodeindexs(20) As String
        Dim Nodesorts(20) As Integer
        For i = 0 To 19
            Nodesorts(i) = 1
        Next
        Dim isMX As Integer
        ProjectID = FXMQD.GridM.Cell(1, 1).Tag '工程Guid
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        ' This GUID must already have been set by OutManageNode. Otherwise buno_ManageNodeID will
        ' not match a td_ManageNode row.
        nodeid = FXMQD.GridM.Cell(AIndex, 1).Tag
        ' A trimmed "1" in column 48 becomes buno_PonitBill 1, and anything else becomes 0. The
        ' same rule is applied again to each child row.
        If Trim(FXMGridM.Cell(AIndex, 48).Text) = "1" Then
            IsGS = 1
        Else
            IsGS = 0
        End If
        sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        sql = sql + "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
        sql = sql & "('" & ZT_PGuid & "','" & nodeid & "','" & "00000000-0000-0000-0000-000000000000" & "','','001'"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 6).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 10).Text) & "','" & "1" & "',0"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 20).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 19).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 7).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 5).Text) & "'," & IsGS & ")"

        CNN.Execute(sql)
        ' The section's own level seeds the arrays. Its children at level j+1 then take the
        ' all-zero GUID as parent and build their index codes from 001.
        j = Int(FXMGridM.Cell(AIndex, 5).Tag)
        Nodecodes(j) = "00000000-0000-0000-0000-000000000000"
        Nodeindexs(j) = "001"
        Dim depth As Integer
        Dim jj As Integer
        ' The count comes from m_Root.FindNode(AIndex + 1).ChildrenCount, and that many rows
        ' directly below the section row are read. The section's rows must therefore be contiguous
        ' and immediately follow it in the grid.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            isMX = -1
            k = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            ' When the level goes back up (the previous level j is deeper than the new level k),
            ' positions for all deeper levels reset to 1. For example, moving from a level-4 row
            ' to a level-3 row resets levels 4 to 19, so the next level-4 row under the new parent
            ' is numbered 1 again.
            If j > k Then
                For jj = k + 1 To 19
                    Nodesorts(jj) = 1
                Next
            End If
            If Trim(FXMGridM.Cell(i + AIndex, 48).Text) = "1" Then
                IsGS = 1
            Else
                IsGS = 0
            End If
            j = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            ' depth here is this row's position among its siblings, not its level.
            depth = Nodesorts(j)
            If FXMGridM.Cell(i + AIndex, 1).Tag = "" Then
                FXMGridM.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
            End If
            ' Level and index are recorded even for rows that are skipped below. Only Nodesorts is
            ' left unchanged for a skipped row, so the next written sibling gets the same
            ' position.
            Nodecodes(j) = FXMGridM.Cell(i + AIndex, 1).Tag
            ' The index code extends the parent's code (level j-1) by this row's sibling position.
            ' This requires the level to be at least 1.
            Nodeindexs(j) = GetTreedxIndex(Nodeindexs(j - 1), depth)
            ' isMX becomes buno_Type. It is 1 when the row has columns 3 and 6 but an empty
            ' quantity in column 12. It is 2 when the quantity is present and DEMC rejects column
            ' 23. Every other row is left out of the export.
            If (FXMGridM.Cell(i + AIndex, 3).Text <> "" And FXMGridM.Cell(i + AIndex, 6).Text <> "" And FXMGridM.Cell(i + AIndex, 12).Text = "") Then
                isMX = 1
            ElseIf (FXMGridM.Cell(i + AIndex, 3).Text <> "" And FXMGridM.Cell(i + AIndex, 6).Text <> "" And FXMGridM.Cell(i + AIndex, 12).Text <> "" _
            And DEMC(FXMGridM.Cell(i + AIndex, 23).Text) = False) Then
                isMX = 2
            End If
            If isMX <> -1 Then
                Nodesorts(j) = depth + 1
                ' A zero or empty quantity is written as amount 1. For example, an empty column 12
                ' gives DoubleValue 0, so the amount is '1', while 25.5 gives '25.5'.
                If FXMGridM.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    prevcode = 1
                Else
                    prevcode = FXMGridM.Cell(i + AIndex, 12).DoubleValue
                End If
                ' Provisional-price rows get buno_BudgetType 1 and two extra price columns. All
                ' other rows get 0 and no price columns.
                If FXMGridM.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    Budgettype = 1
                    sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    sql = sql + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    sql = sql & "('" & ZT_PGuid & "','" & nodeid & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                    Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & _
                    SqlText(FXMGridM.Cell(i + AIndex, 6).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" _
                    & prevcode & "'," & isMX
                    ' In VB, a string compared with Nothing equals an empty string. An empty cell
                    ' in column 15 or 16 is therefore written as SQL null rather than 0.
                    If FXMGridM.Cell(i + AIndex, 15).Text = Nothing Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & FXMGridM.Cell(i + AIndex, 15).DoubleValue
                    End If
                    If FXMGridM.Cell(i + AIndex, 16).Text = Nothing Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & FXMGridM.Cell(i + AIndex, 16).DoubleValue
                    End If
                    sql = sql & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "'," & Budgettype & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 19).Text) _
                    & "','" & SqlText(FXMGridM.Cell(i + AIndex, 7).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 5).Text) & "'," & IsGS & ")"

                Else
                    Budgettype = 0
                    sql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    sql = sql + "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                    sql = sql & "('" & ZT_PGuid & "','" & nodeid & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                                        Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & _
                                        SqlText(FXMGridM.Cell(i + AIndex, 6).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" _
                                        & prevcode & "'," & isMX _
                                       & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "'," & Budgettype & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 19).Text) _
                                        & "','" & SqlText(FXMGridM.Cell(i + AIndex, 7).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 5).Text) & "'," & IsGS & ")"


                End If
                ' One insert per exported row. Parent GUIDs come from Nodecodes(j - 1), so parents
                ' are always written before their children, in grid order.
                CNN.Execute(sql)
            End If
        Next i
        FXMGridM = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes the measures section as a td_MeasuresNode tree. The level tracking and the row filter
    ''' match OutBudgetNode, but every row uses the all-zero GUID as meno_ManageNodeID, and column
    ''' 48 is not read.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k As Integer
        Dim prevcode As Double
        Dim sql As String
        Dim ProjectID As String
        Dim Nodecodes(20) As String
        Dim Nodeindexs(20) As String
        Dim Nodesorts(20) As Integer
        For i = 0 To 19
            Nodesorts(i) = 1
        Next
        Dim isMX As Integer
        ' In this method ProjectID is reused for the all-zero GUID that fills meno_ManageNodeID.
        ' It does not hold the unit-project GUID.
        ProjectID = "00000000-0000-0000-0000-000000000000"
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        ' The root row takes its text from the section row, but its own ID is the all-zero GUID,
        ' which is also the parent of its level j+1 children.
        sql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        sql = sql + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
        sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & "00000000-0000-0000-0000-000000000000" & "','','001'"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 6).Text) & "'"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 10).Text) & "','" & "1" & "',0" _
         & ",'" & SqlText(FXMGridM.Cell(AIndex, 20).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 19).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 7).Text) _
         & "','" & SqlText(FXMGridM.Cell(AIndex, 5).Text) & "')"

        CNN.Execute(sql)
        ' The section's level seeds the level arrays, exactly as in OutBudgetNode.
        j = Int(FXMGridM.Cell(AIndex, 5).Tag)
        Nodecodes(j) = "00000000-0000-0000-0000-000000000000"
        Nodeindexs(j) = "001"
        Dim depth As Integer
        Dim jj As Integer
        ' As in OutBudgetNode, the child count comes from FindNode(AIndex + 1), and the rows
        ' directly below the section are read.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            isMX = -1
            ' A climb back up the tree resets sibling positions for all deeper levels, so
            ' numbering restarts under the new parent.
            k = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            If j > k Then
                For jj = k + 1 To 19
                    Nodesorts(jj) = 1
                Next
            End If
            j = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            depth = Nodesorts(j)
            If FXMGridM.Cell(i + AIndex, 1).Tag = "" Then
                FXMGridM.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
            End If
            Nodecodes(j) = FXMGridM.Cell(i + AIndex, 1).Tag
            Nodeindexs(j) = GetTreedxIndex(Nodeindexs(j - 1), depth)
            ' The same type rule as the budget tree: 1 means no quantity, and 2 means a quantity
            ' present with DEMC false. Rows that fit neither rule are skipped.
            If (FXMGridM.Cell(i + AIndex, 3).Text <> "" And FXMGridM.Cell(i + AIndex, 6).Text <> "" And FXMGridM.Cell(i + AIndex, 12).Text = "") Then
                isMX = 1
            ElseIf (FXMGridM.Cell(i + AIndex, 3).Text <> "" And FXMGridM.Cell(i + AIndex, 6).Text <> "" And FXMGridM.Cell(i + AIndex, 12).Text <> "" And DEMC(FXMGridM.Cell(i + AIndex, 23).Text) = False) Then
                isMX = 2
            End If
            If isMX <> -1 Then
                ' The sibling position advances only for written rows.
                Nodesorts(j) = depth + 1
                If FXMGridM.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    prevcode = 1
                Else
                    prevcode = FXMGridM.Cell(i + AIndex, 12).DoubleValue
                End If
                ' Unlike the budget tree, each written child also stores its column 21 tag,
                ' quoted, as meno_BudgetType.
                sql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                sql = sql + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 6).Text) & "'"
                sql = sql & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" & prevcode & "'," & isMX _
                 & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 19).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 7).Text) _
                 & "','" & SqlText(FXMGridM.Cell(i + AIndex, 5).Text) & "','" & FXMGridM.Cell(i + AIndex, 21).Tag & "')"

                CNN.Execute(sql)
            End If
        Next i
        FXMGridM = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes the other-items section as a td_OtherNode tree with two fixed top rows. The first is
    ''' a root named 根 with the all-zero GUID and IdxCode 001. The second is the section row itself
    ''' at 001001, with type 5 and PaySign 2. The section's children hang below it.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, j, k As Integer
        Dim prevcode As Double
        Dim sql As String
        Dim ProjectID As String
        Dim Nodecodes(20) As String
        Dim Nodeindexs(20) As String
        Dim Nodesorts(20) As Integer
        For i = 0 To 19
            Nodesorts(i) = 1
        Next
        ProjectID = "00000000-0000-0000-0000-000000000000"
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        ' The fixed root has no grid row behind it. Its name, unit and amount are literal values,
        ' and its memo is empty.
        sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        sql = sql + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & "00000000-0000-0000-0000-000000000000" & "','','001'"
        sql = sql & ",'根','qt'"
        sql = sql & ",'根','1'" _
         & ",'',0,0)"

        CNN.Execute(sql)

        ' The section row needs its own GUID because, unlike the other two trees, its children use
        ' it as their parent.
        If FXMGridM.Cell(AIndex, 1).Tag = "" Then
            FXMGridM.Cell(AIndex, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
        End If

        sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        sql = sql + "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
        sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & FXMGridM.Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001'"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(AIndex, 6).Text) & "'"
        sql = sql & ",'" & SqlText(FXMGridM.Cell(AIndex, 10).Text) & "','" & "1" & "'" _
         & ",'" & SqlText(FXMGridM.Cell(AIndex, 20).Text) & "',5,2)"

        CNN.Execute(sql)
        ' Children are numbered under 001001 and parented to the section GUID, one tree level
        ' deeper than in the budget and measures exports.
        j = Int(FXMGridM.Cell(AIndex, 5).Tag)
        Nodecodes(j) = FXMGridM.Cell(AIndex, 1).Tag
        Nodeindexs(j) = "001001"
        Dim depth As Integer
        Dim jj As Integer
        Dim price As Double
        ' Children are read from the rows directly below the section, with the count taken from
        ' m_Root.FindNode(AIndex + 1).
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            k = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            If j > k Then
                For jj = k + 1 To 19
                    Nodesorts(jj) = 1
                Next
            End If
            j = Int(FXMGridM.Cell(i + AIndex, 5).Tag)
            depth = Nodesorts(j)
            If FXMGridM.Cell(i + AIndex, 1).Tag = "" Then
                FXMGridM.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString.ToUpper
            End If
            Nodecodes(j) = FXMGridM.Cell(i + AIndex, 1).Tag
            Nodeindexs(j) = GetTreedxIndex(Nodeindexs(j - 1), depth)
            ' Unlike the budget and measures trees, the quantity column plays no part in the
            ' filter. A row is written whenever it has columns 3 and 6 and DEMC rejects column 23.
            If (FXMGridM.Cell(i + AIndex, 3).Text <> "" And FXMGridM.Cell(i + AIndex, 6).Text <> "" And DEMC(FXMGridM.Cell(i + AIndex, 23).Text) = False) Then
                Nodesorts(j) = depth + 1
                ' The price source follows the quantity. With no quantity, the amount is 1 and the
                ' price is the column 17 total. With a quantity, the price is column 15. For
                ' example, an empty quantity with a column 17 value of 500 is written as amount 1
                ' at price 500.
                If FXMGridM.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    prevcode = 1
                    price = FXMGridM.Cell(i + AIndex, 17).DoubleValue
                Else
                    prevcode = FXMGridM.Cell(i + AIndex, 12).DoubleValue
                    price = FXMGridM.Cell(i + AIndex, 15).DoubleValue
                End If
                Dim XMType As Integer '项目类型
                ' The tag is converted to an Integer here. A non-numeric tag raises an exception,
                ' and Button_Click then deletes the temporary file.
                XMType = FXMGridM.Cell(i + AIndex, 21).Tag
                ' Three row forms are used. Provisional-price rows get a price and PaySign 1. Rows
                ' tagged 53 also store column 17 in otno_Total with PaySign 1. All other rows get
                ' a null price and PaySign 2.
                If FXMGridM.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    sql = sql + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                    sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                    Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 6).Text) _
                    & "','" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" & prevcode & "'," & price
                    sql = sql & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "'," & XMType & ",1)"
                ElseIf FXMGridM.Cell(i + AIndex, 21).Tag = 53 Then '临时设施费改成摊销进度计算
                    ' This branch differs from the provisional form only by the extra otno_Total
                    ' column.
                    sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    sql = sql + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                    sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                    Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 6).Text) _
                    & "','" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" & prevcode & "'," & price
                    sql = sql & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "'," & XMType & ",1,"
                    sql = sql & FXMGridM.Cell(i + AIndex, 17).DoubleValue & ")"
                Else
                    ' Rows in this branch write otno_Price as null even though price has been
                    ' computed above.
                    sql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    sql = sql + "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                    sql = sql & "('" & ZT_PGuid & "','" & ProjectID & "','" & FXMGridM.Cell(i + AIndex, 1).Tag & "','" & _
                    Nodecodes(j - 1) & "','" & Nodeindexs(j) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 3).Text) & "','" & SqlText(FXMGridM.Cell(i + AIndex, 6).Text) _
                    & "','" & SqlText(FXMGridM.Cell(i + AIndex, 10).Text) & "','" & prevcode & "',null"
                    sql = sql & ",'" & SqlText(FXMGridM.Cell(i + AIndex, 20).Text) & "'," & XMType & ",2)"
                End If
                CNN.Execute(sql)
            End If
        Next i
        FXMGridM = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Exports only the provisional materials from FCLK.GRID1 into td_BasicList. Any missing
    ''' material GUID is created and written back into the grid cell text, so later exports reuse
    ''' it.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim itemtype As Integer
        Dim sql As String
        Dim sort As Integer
        Dim FCGridM As FlexCell.Grid
        FCGridM = FCLK.GRID1
        ' sort is never changed, so bali_State is 2 on every row.
        sort = 2
        ' The scan starts at row 1, skipping row 0.
        For i = 1 To FCGridM.Rows - 1
            If FCGridM.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                If FCGridM.Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                    FCGridM.Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid().ToString.ToUpper
                End If
                ' bali_Type comes from the material code in column 1 by way of GetBasictypeByCode.
                itemtype = GetBasictypeByCode(FCGridM.Cell(i, 1).Text)
                ' The amount from the 用量 column is inserted as a quoted string. Price comes from
                ' column 8 and PriceHyder from column 7, both unquoted. bali_IsBudget is fixed at
                ' 0.
                sql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                sql = sql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                sql = sql & "('" & ZT_PGuid & "','" & SqlText(FCGridM.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(FCGridM.Cell(i, 1).Text) & "','" & SqlText(FCGridM.Cell(i, 2).Text) _
                & "'"
                sql = sql & ",'" & SqlText(FCGridM.Cell(i, 3).Text) & "','" & SqlText(FCGridM.Cell(i, 4).Text) & "', '" & FCGridM.Cell(i, GRID_COL("用量")).DoubleValue & "'," & FCGridM.Cell(i, 8).DoubleValue _
                & "," & itemtype & "," & sort & ",0," & FCGridM.Cell(i, 7).DoubleValue _
                & ",'" & SqlText(FCGridM.Cell(i, GRID_COL("备注")).Text) & "')"
                CNN.Execute(sql)
            End If
        Next i
        FCGridM = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes td_CostSum rows. Each entry's value is column 17 plus column 18. Budget sections
    ''' (tags 1, 2 and 11) are type 1 and keyed by their section GUID. The measures and other-items
    ''' sections (tags 4 and 5) are types 2 and 3 with the all-zero GUID. Two summary rows follow at
    ''' the end.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer
        Dim value As Double
        Dim sql As String
        Dim total As Double
        total = 0
        value = 0
        Dim FXMGridM As FlexCell.Grid
        FXMGridM = FXMQD.GridM
        For i = 1 To FXMGridM.Rows - 1
            ' Only the budget sections add to total. For example, sections with 100+0, 50+10 and
            ' 30+5 give a total of 195, which becomes the 单位工程 row.
            If (FXMGridM.Cell(i, 21).Tag = "1" Or FXMGridM.Cell(i, 21).Tag = "2" Or FXMGridM.Cell(i, 21).Tag = "11") Then
                value = FXMGridM.Cell(i, 17).DoubleValue + FXMGridM.Cell(i, 18).DoubleValue
                total = total + value
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','" & FXMGridM.Cell(i, 1).Tag & "',1,'" & SqlText(FXMGridM.Cell(i, 6).Text) _
                & "'," & value & ")"
                CNN.Execute(sql)
            End If
            ' Measures and other items get their own rows but do not add to total.
            If FXMGridM.Cell(i, 21).Tag = "4" Then
                value = FXMGridM.Cell(i, 17).DoubleValue + FXMGridM.Cell(i, 18).DoubleValue
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000'" _
                & ",2,'" & SqlText(FXMGridM.Cell(i, 6).Text) & "'," & value & ")"
                CNN.Execute(sql)
            End If
            If FXMGridM.Cell(i, 21).Tag = "5" Then
                value = FXMGridM.Cell(i, 17).DoubleValue + FXMGridM.Cell(i, 18).DoubleValue
                sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000'" _
                & ",3,'" & SqlText(FXMGridM.Cell(i, 6).Text) & "'," & value & ")"
                CNN.Execute(sql)
            End If
        Next
        ' The unit-project row is keyed by the row 1 GUID set in OutManageNode, and its value is
        ' the budget-section sum accumulated above.
        sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        sql = sql & "('" & ZT_PGuid & "','" & FXMGridM.Cell(1, 1).Tag _
                & "',1,'单位工程'," & total & ")"
        CNN.Execute(sql)
        ' The overall 整体工程 row takes row 1's own columns 17 and 18 instead of a computed sum. It
        ' can therefore differ from total plus the measures and other rows.
        value = FXMGridM.Cell(1, 17).DoubleValue + FXMGridM.Cell(1, 18).DoubleValue
        sql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000'" _
                & ",1,'整体工程'," & value & ")"
        CNN.Execute(sql)
        FXMGridM = Nothing
        Return True
    End Function

End Class

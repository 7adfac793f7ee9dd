' Exports the current tender estimate from the FXMQD.GridM bill grid and the FCLK.GRID1 material
' grid into a copy of a template database. It then copies that file to the path typed into
' Tenderfrm. Button_Click drives the run: it copies the template to a temporary file, opens CNN,
' and calls the Out* routines in a fixed order, each building INSERT statements by string
' concatenation. OutManageNode must run before OutBudgetNode and OutCostSum, because it stamps
' GUIDs into column-1 Tags of the grid that those routines read back as node IDs. Sections are
' found by the sign in column 21's Tag, and ZT_PGuid keys every inserted row to one project.
Imports System.Data.OleDb

Public Class ZT_JXHNTender
    ''' <summary>
    ''' Set True at the start of each export. It is cleared by any section that cannot be found or
    ''' by OutProject's empty check. It only decides the final message and whether the temporary
    ''' file is removed; it never stops the export.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    Public Sub Button_Click()
        ' Progress and status text are reset so a second run starts from zero. A blank path stops
        ' here with focus returned to the box.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim strpath As String = Tenderfrm.TextBox1.Text

        ' Only an empty ZT_PGuid gets a new upper-case GUID; an existing one is reused, and every
        ' INSERT below keys its rows by it.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If


        ' Any existing file at the target is deleted up front, so if the export later throws, no
        ' older file is left at that path.
        If My.Computer.FileSystem.FileExists(strpath) Then
            My.Computer.FileSystem.DeleteFile(strpath)
        End If

        Dim i, R, C As Short
        mysuccess = True

        Dim INTX As Integer
        ' initPath runs before ZT_MbPath and ZT_TempPath are used in the copy below.
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template is copied to ZT_TempPath; after the database work, this same temporary file
        ' is what gets copied to the user's path.
        FileCopy(ZT_MbPath, ZT_TempPath)


        connectdatebase()

        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' OutProject's Boolean result is ignored. An empty value there only clears mysuccess, and
        ' the remaining sections are still exported.
        OutProject()

        OutVerInfo()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Signs 1, 2 and 11 locate the three permanent-works sections, 4 the temporary works and 5
        ' the other items. Each missing section shows a message and clears mysuccess, but the next
        ' one is still tried.
        INTX = GetPositionBySign(1)
        If INTX <> -1 Then
            OutBudgetNode(INTX)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        INTX = GetPositionBySign(2)
        If INTX <> -1 Then
            OutBudgetNode(INTX)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        INTX = GetPositionBySign(11)
        If INTX <> -1 Then
            OutBudgetNode(INTX)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        INTX = GetPositionBySign(4)
        If INTX <> -1 Then
            OutMeasuresNode(INTX)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        INTX = GetPositionBySign(5)
        If INTX <> -1 Then
            OutOtherNode(INTX)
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
        UpdateTenderFile()
        Catch
            Closeconnectdatebase()
            If My.Computer.FileSystem.FileExists(ZT_TempPath) Then
                My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            End If
            Throw
        End Try
        Tenderfrm.ProgressBar1.Value = 90
        Closeconnectdatebase()
        ' The temporary file is copied to the target even when mysuccess is False. Only on success
        ' is the temporary file deleted and the form closed; otherwise both files remain and the
        ' form stays open.
        FileCopy(ZT_TempPath, strpath)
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
    ''' Fills the header locals through GetValueList6 and writes one td_Project row. Values go to
    ''' columns by position, not by name: ProAddress lands in proj_Code, ProPhone in proj_Name,
    ''' ProCode in Proj_WriteUnit, tmpName in Proj_Writer, ProName in proj_WriteDate and ProWriter
    ''' in proj_Investor. The empty check on ProName therefore guards the write date, which matches
    ''' its message.
    ''' </summary>
    Function OutProject() As Boolean
        Dim ProName As String = ""
        Dim ProCode As String
        Dim ProTender As String = ""
        Dim ProWrite As String = ""
        Dim ProWriter As String = ""
        Dim tmpName As String = ""
        Dim ProPhone As String = ""
        Dim ProAddress As String = ""
        Dim ProNumber As String
        Dim SqlRecord As String
        Dim Tmpint As Double
        ProCode = ""
        GetValueList6(ProName, ProTender, ProWrite, tmpName, ProPhone, ProAddress, ProWriter, ProCode)
        ' On an empty ProName no row is inserted and False is returned.
        If ProName = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        SqlRecord = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name," & _
        "Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' proj_Area comes from ZT_AreaID and proj_Type is fixed at 2.
        SqlRecord = SqlRecord & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        SqlRecord = SqlRecord & ",'" & SqlText(ProAddress) & "','" & SqlText(ProPhone) & "','" & SqlText(ProCode) & "'"
        SqlRecord = SqlRecord & ",'" & SqlText(tmpName) & "','" & SqlText(ProName) & "','" & SqlText(ProWriter) & "')"
        CNN.Execute(SqlRecord)
        Return True
    End Function
    ''' <summary>
    ''' Writes a single td_VerInfo row for the project, with vein_Budget fixed at 3 and vein_Struct
    ''' at 1.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim SqlRecord As String
        Dim Tmpint As Double
        SqlRecord = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        SqlRecord = SqlRecord & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(SqlRecord)
        Return True
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every TenderFile row gets the area ID and an EncryptStr
    ''' value built from the project GUID plus a fixed suffix.
    ''' </summary>
    Function UpdateTenderFile() As Boolean
        Dim SqlRecord As String
        Dim tmpstr As String
        SqlRecord = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";YOUR_FILE_SIGNATURE_SALT") & "'"
        CNN.Execute(SqlRecord)
        Return True
    End Function

    ''' <summary>
    ''' Builds the management tree. A fixed whole-project root uses the all-zero GUID and index code
    ''' 001. One unit node sits under it with code 001001, and its ID is row 1's column-1 Tag. Each
    ''' permanent-works section row (sign 1, 2 or 11) becomes a child of the unit node.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim tmpkj As Integer
        Dim ManageNodeID As String
        Dim PManageNodeID As String
        Dim SqlRecord As String
        ' Row 1's Tag is the unit node's ID. Once assigned it stays on the grid, so OutBudgetNode
        ' and OutCostSum read the same value later.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If
        PManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
        ' Reconnects if the connection was closed.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        SqlRecord = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SqlRecord = SqlRecord & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(SqlRecord)
        ' The unit node has the all-zero parent, mano_Type 1 and mano_Count 1. The root has
        ' mano_Measures and mano_Other set to 1, and the unit and section rows have 0.
        SqlRecord = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SqlRecord = SqlRecord & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & PManageNodeID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(SqlRecord)
        tmpkj = 1
        With FXMQD.GridM
            ' Child index codes come from GetTreedxIndex("001001", tmpkj), with tmpkj counting
            ' sections in grid order; the same number is written as mano_Code. Example: the first,
            ' second and third matching rows get 1, 2 and 3, and rows with other signs consume no
            ' number.
            For i = 2 To .Rows - 1
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' The GUID stamped here on the section row is what OutBudgetNode writes as
                    ' buno_ManageNodeID for that section, so this routine must run first.
                    ManageNodeID = .Cell(i, 1).Tag

                    SqlRecord = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SqlRecord = SqlRecord & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & PManageNodeID & "','" & GetTreedxIndex("001001", tmpkj) & "'," & tmpkj
                    ' Sections are written with mano_Type 2 and mano_Budget 1, and mano_SpecType
                    ' carries the section's sign from column 21.
                    SqlRecord = SqlRecord & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(SqlRecord)

                    tmpkj = tmpkj + 1
                End If
            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Scans column 21's Tag linearly from row 0 and returns the first matching row, or -1. Asign
    ''' is a String, so integer arguments such as 11 arrive as the text "11".
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        '获取分部工程所在行号
        With FXMQD.GridM
            For SVMR0 As Integer = 0 To .Rows - 1 'SVMR0循环变量
                If .Cell(SVMR0, 21).Tag = Asign Then
                    GetPositionBySign = SVMR0
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function
    ''' <summary>
    ''' Exports one permanent-works section and its following rows into td_BudgetNode. The section
    ''' row becomes the root with IdxCode 001 and the all-zero node ID. Its column-1 Tag, stamped by
    ''' OutManageNode, is written as buno_ManageNodeID on every row.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        '建设工程
        Dim i, j As Integer
        Dim tmpkj, tmp1, tmp2, PonitBill As Integer
        Dim UnitPrice As Double
        Dim moneyint As Double
        Dim tmpnum(20), tmpstring(20) As String
        Dim tmpcount(20) As Integer
        Dim ManageNodeID As String
        Dim BudgetNodeID, IdxCode, PBudgetNodeID, Idxname, unit, SqlRecord, tmpMemo As String
        Dim Tmpint, nn As Integer
        ' Three per-level arrays are indexed by the level in column 5's Tag. tmpcount holds the
        ' next sibling number, tmpstring the ID of the last row seen at that level, and tmpnum its
        ' index code. Every counter starts at 1.
        For i = 0 To 19
            tmpcount(i) = 1
        Next
        With FXMQD.GridM
            ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
            BudgetNodeID = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' Column 48 holding "1" becomes buno_PonitBill 1, and anything else 0; child rows use
            ' the same rule.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                nn = 1
            Else
                nn = 0
            End If
            SqlRecord = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            SqlRecord = SqlRecord & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & BudgetNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & nn & ")"
            CNN.Execute(SqlRecord)
            ' The section's level seeds the walk: its slot holds the all-zero ID and code 001, so
            ' first-level rows take that ID as parent and derive their codes from 001.
            Tmpint = Int(.Cell(AIndex, 5).Tag)
            tmpstring(Tmpint) = "00000000-0000-0000-0000-000000000000" '循环用变量
            tmpnum(Tmpint) = "001" '循环用变量

            ' The count from m_Root.FindNode(AIndex + 1).ChildrenCount decides how many rows are
            ' read, namely rows AIndex + 1 through AIndex plus that count, in order.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount '遍历所有分部工程
                tmp2 = -1
                tmpkj = Int(.Cell(AIndex + i, 5).Tag)
                ' Moving back up to a shallower level resets the counters of all deeper levels to
                ' 1, so the next subtree numbers its children from 1 again. Example: after rows at
                ' levels 2, 3, 3, 3, a new level-2 row resets level 3's counter from 4 to 1.
                If Tmpint > tmpkj Then
                    For j = tmpkj + 1 To 19
                        tmpcount(j) = 1
                    Next
                End If

                If Trim(.Cell(AIndex + i, 48).Text) = "1" Then
                    nn = 1
                Else
                    nn = 0
                End If
                ' A row's level must be at least 1, and its parent level's slot must already be
                ' filled by the section row or an earlier row, since the parent ID and code are
                ' read at Tmpint - 1.
                Tmpint = Int(.Cell(AIndex + i, 5).Tag)
                tmp1 = tmpcount(Tmpint)

                If .Cell(AIndex + i, 1).Tag = "" Then
                    .Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                tmpstring(Tmpint) = .Cell(AIndex + i, 1).Tag
                ' ID and code are recorded before the export test. A skipped row therefore still
                ' becomes the parent for deeper rows after it, while its counter is not advanced
                ' and the next exported sibling reuses the same number.
                tmpnum(Tmpint) = GetTreedxIndex(tmpnum(Tmpint - 1), tmp1)

                ' Type 1 is a row with columns 3 and 6 (buno_Idx and buno_Name) filled and column
                ' 12 empty. Type 2 has column 12 filled and DEMC of column 23 returning False. Any
                ' other row is left out.
                If .Cell(AIndex + i, 3).Text <> "" And .Cell(AIndex + i, 6).Text <> "" And .Cell(AIndex + i, 12).Text = "" Then
                    tmp2 = 1
                ElseIf .Cell(AIndex + i, 3).Text <> "" And .Cell(AIndex + i, 6).Text <> "" And .Cell(AIndex + i, 12).Text <> "" And DEMC(.Cell(AIndex + i, 23).Text) = False Then
                    tmp2 = 2
                End If
                If tmp2 <> -1 Then
                    tmpcount(Tmpint) = tmp1 + 1
                    ' A column-12 value of 0 is written as amount 1; any other value is written as
                    ' is, inside quotes.
                    If .Cell(AIndex + i, 12).DoubleValue = 0 Then
                        moneyint = 1
                    Else
                        moneyint = .Cell(AIndex + i, 12).DoubleValue
                    End If
                    ' A row whose column 23 reads 暂定价项目 gets buno_BudgetType 1 plus price columns
                    ' 15 and 16, each NULL when its text is empty. All other rows get BudgetType 0
                    ' without those columns. tmpkj is reused here as that value and reloaded with
                    ' the level on the next pass.
                    If .Cell(AIndex + i, 23).Text = "暂定价项目" Then
                        tmpkj = 1
                        SqlRecord = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        SqlRecord = SqlRecord & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & BudgetNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "'," & tmp2
                        If .Cell(AIndex + i, 15).Text = vbNullString Then
                            SqlRecord = SqlRecord & ",null"
                        Else
                            SqlRecord = SqlRecord & "," & .Cell(AIndex + i, 15).DoubleValue
                        End If
                        If .Cell(AIndex + i, 16).Text = vbNullString Then
                            SqlRecord = SqlRecord & ",null"
                        Else
                            SqlRecord = SqlRecord & "," & .Cell(AIndex + i, 16).DoubleValue
                        End If
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "'," & tmpkj & ",'" & SqlText(.Cell(AIndex + i, 19).Text) & "','" & SqlText(.Cell(AIndex + i, 7).Text) & "','" & SqlText(.Cell(AIndex + i, 5).Text) & "'," & nn & ")"
                    Else
                        tmpkj = 0
                        SqlRecord = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        SqlRecord = SqlRecord & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & BudgetNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "'," & tmp2
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "'," & tmpkj & ",'" & SqlText(.Cell(AIndex + i, 19).Text) & "','" & SqlText(.Cell(AIndex + i, 7).Text) & "','" & SqlText(.Cell(AIndex + i, 5).Text) & "'," & nn & ")"
                    End If
                    CNN.Execute(SqlRecord)
                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Exports the temporary-works section into td_MeasuresNode with the same level walk as
    ''' OutBudgetNode. Every row uses the all-zero management node ID, and there is no
    ''' provisional-price split or PonitBill. Each exported row's meno_BudgetType is its column-21
    ''' Tag.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, j As Integer
        Dim tmpkj, tmp1, tmp2 As Integer
        Dim UnitPrice As Double
        Dim moneyint As Double
        Dim tmpnum(20), tmpstring(20) As String
        Dim tmpcount(20) As Integer
        Dim ManageNodeID As String
        Dim BudgetNodeID, IdxCode, PBudgetNodeID, Idxname, unit, SqlRecord As String
        Dim Tmpint As Integer
        For i = 0 To 19
            tmpcount(i) = 1
        Next
        With FXMQD.GridM
            ' The all-zero ID is both the management node of every row and the root's own ID, so
            ' first-level rows get it as their parent.
            ManageNodeID = "00000000-0000-0000-0000-000000000000"
            SqlRecord = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            SqlRecord = SqlRecord & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(SqlRecord)
            Tmpint = Int(.Cell(AIndex, 5).Tag)
            tmpstring(Tmpint) = "00000000-0000-0000-0000-000000000000" '循环用变量
            tmpnum(Tmpint) = "001" '循环用变量

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount '遍历所有分部工程
                tmp2 = -1
                tmpkj = Int(.Cell(AIndex + i, 5).Tag)
                ' Same level reset as in OutBudgetNode: returning to a shallower level restarts
                ' numbering below it.
                If Tmpint > tmpkj Then
                    For j = tmpkj + 1 To 19
                        tmpcount(j) = 1
                    Next
                End If
                Tmpint = Int(.Cell(AIndex + i, 5).Tag)
                tmp1 = tmpcount(Tmpint)

                If .Cell(AIndex + i, 1).Tag = "" Then
                    .Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                tmpstring(Tmpint) = .Cell(AIndex + i, 1).Tag
                ' Parent ID and code come from slot Tmpint - 1, so each row's level must be at
                ' least 1 and its parent level already seen.
                tmpnum(Tmpint) = GetTreedxIndex(tmpnum(Tmpint - 1), tmp1)

                ' Same type 1 / type 2 rule as OutBudgetNode; rows matching neither are skipped
                ' without advancing the counter.
                If .Cell(AIndex + i, 3).Text <> "" And .Cell(AIndex + i, 6).Text <> "" And .Cell(AIndex + i, 12).Text = "" Then
                    tmp2 = 1
                ElseIf .Cell(AIndex + i, 3).Text <> "" And .Cell(AIndex + i, 6).Text <> "" And .Cell(AIndex + i, 12).Text <> "" And DEMC(.Cell(AIndex + i, 23).Text) = False Then
                    tmp2 = 2
                End If
                If tmp2 <> -1 Then
                    tmpcount(Tmpint) = tmp1 + 1
                    If .Cell(AIndex + i, 12).DoubleValue = 0 Then
                        moneyint = 1
                    Else
                        moneyint = .Cell(AIndex + i, 12).DoubleValue
                    End If
                    SqlRecord = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    SqlRecord = SqlRecord & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                    SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "'," & tmp2 & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "','" & SqlText(.Cell(AIndex + i, 19).Text)
                    SqlRecord = SqlRecord & "','" & SqlText(.Cell(AIndex + i, 7).Text) & "','" & SqlText(.Cell(AIndex + i, 5).Text) & "','" & .Cell(AIndex + i, 21).Tag & "')"
                    CNN.Execute(SqlRecord)
                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Other items hang under a fixed root 根 (code 001) and then the section row (code 001001, Type
    ''' 5, PaySign 2). Child index codes therefore start from 001001. The section row's parent is
    ''' the all-zero root ID.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, j As Integer
        Dim tmpkj, tmp1, tmp2 As Integer
        Dim UnitPrice As Double, UnitAdjustPrice As Double
        Dim moneyint As Double
        Dim tmpnum(20), tmpstring(20) As String
        Dim tmpcount(20) As Integer
        Dim ManageNodeID As String
        Dim BudgetNodeID, IdxCode, PBudgetNodeID, Idxname, unit, SqlRecord As String
        Dim Tmpint, TIdx As Integer
        For i = 0 To 19
            tmpcount(i) = 1
        Next
        With FXMQD.GridM
            ManageNodeID = "00000000-0000-0000-0000-000000000000"
            SqlRecord = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SqlRecord = SqlRecord & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' The fixed root gets the all-zero ID, an empty parent, type 0 and PaySign 0.
            SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            SqlRecord = SqlRecord & ",'根','1'"
            SqlRecord = SqlRecord & ",'',0,0)"
            CNN.Execute(SqlRecord)
            '其他费用
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            SqlRecord = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SqlRecord = SqlRecord & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(SqlRecord)
            Tmpint = Int(.Cell(AIndex, 5).Tag)
            ' Unlike the other walks, the section slot is seeded with the section row's own ID and
            ' code 001001, so first-level rows hang under the section node rather than the root.
            tmpstring(Tmpint) = .Cell(AIndex, 1).Tag '循环用变量
            tmpnum(Tmpint) = "001001" '循环用变量
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount '遍历所有分部工程
                tmpkj = Int(.Cell(AIndex + i, 5).Tag)
                If Tmpint > tmpkj Then
                    For j = tmpkj + 1 To 19
                        tmpcount(j) = 1
                    Next
                End If

                Tmpint = Int(.Cell(AIndex + i, 5).Tag)
                tmp1 = tmpcount(Tmpint)

                If .Cell(AIndex + i, 1).Tag = "" Then
                    .Cell(AIndex + i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                tmpstring(Tmpint) = .Cell(AIndex + i, 1).Tag
                tmpnum(Tmpint) = GetTreedxIndex(tmpnum(Tmpint - 1), tmp1)

                ' A row needs only columns 3 and 6 filled and DEMC of column 23 False. Column 12
                ' is not tested, so there is no type 1/2 split.
                If .Cell(AIndex + i, 3).Text <> "" And .Cell(AIndex + i, 6).Text <> "" And DEMC(.Cell(AIndex + i, 23).Text) = False Then
                    tmpcount(Tmpint) = tmp1 + 1
                    ' With column 12 at 0, the amount is 1 and the price comes from column 17;
                    ' otherwise the amount is column 12 and the price column 15. Example: column
                    ' 12 = 0 and column 17 = 5000 write amount 1 and price 5000.
                    If .Cell(AIndex + i, 12).DoubleValue = 0 Then
                        moneyint = 1
                        UnitAdjustPrice = .Cell(AIndex + i, 17).DoubleValue
                    Else
                        moneyint = .Cell(AIndex + i, 12).DoubleValue
                        UnitAdjustPrice = .Cell(AIndex + i, 15).DoubleValue
                    End If
                    ' TIdx takes column 21's Tag as an integer and is written as otno_Type.
                    TIdx = .Cell(AIndex + i, 21).Tag
                    ' Rows marked 暂定价项目 write the price with PaySign 1. Rows whose column-21 Tag
                    ' is 53 also write price and PaySign 1, plus column 17 as otno_Total. Every
                    ' other row writes a NULL price and PaySign 2. The provisional check comes
                    ' first, so a tag-53 provisional row gets no total.
                    If .Cell(AIndex + i, 23).Text = "暂定价项目" Then
                        SqlRecord = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        SqlRecord = SqlRecord & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "'," & UnitAdjustPrice
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "'," & TIdx & ",1)"
                    ElseIf .Cell(AIndex + i, 21).Tag = 53 Then
                        SqlRecord = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        SqlRecord = SqlRecord & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "'," & UnitAdjustPrice
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "'," & TIdx & ",1," & .Cell(AIndex + i, 17).DoubleValue & ")"
                    Else
                        SqlRecord = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        SqlRecord = SqlRecord & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & ManageNodeID & "','" & .Cell(AIndex + i, 1).Tag & "','" & tmpstring(Tmpint - 1) & "','" & tmpnum(Tmpint) & "','" & SqlText(.Cell(AIndex + i, 3).Text) & "','" & SqlText(.Cell(AIndex + i, 6).Text) & "'"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 10).Text) & "','" & moneyint & "',null"
                        SqlRecord = SqlRecord & ",'" & SqlText(.Cell(AIndex + i, 20).Text) & "'," & TIdx & ",2)"
                    End If
                    CNN.Execute(SqlRecord)
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes one td_BasicList row for each FCLK.GRID1 row, from row 1, whose 暂定材料 column reads
    ''' 暂定价材料. Named columns are found through GRID_COL; the rest are fixed indexes.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim tmp2 As Integer
        Dim SqlRecord, IdxCode, unit As String
        Dim Tmpint As Integer
        With FCLK.GRID1
            tmp2 = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing material GUID is generated into the grid cell's text, so it stays
                    ' there and later exports reuse it.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' bali_Type comes from GetBasictypeByCode on the code in column 1. bali_State
                    ' is always 2 and bali_IsBudget always 0.
                    Tmpint = GetBasictypeByCode(.Cell(i, 1).Text)
                    SqlRecord = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    SqlRecord = SqlRecord & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The amount comes from the 用量 column, the price from column 8, and
                    ' bali_PriceHyder from column 7.
                    SqlRecord = SqlRecord & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    SqlRecord = SqlRecord & "," & Tmpint & "," & tmp2 & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(SqlRecord)
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes td_CostSum rows from the bill grid, totalling each section row as column 17 plus
    ''' column 18. Sign 1, 2 and 11 rows become CostType 1 under their own row ID and are summed
    ''' into AllmoneyC2. Sign 4 rows become CostType 2 and sign 5 rows CostType 3, both under the
    ''' all-zero ID.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim i As Integer
        Dim AllmoneyC2 As Double
        Dim moneytotle As Double
        Dim SqlRecord As String
        AllmoneyC2 = 0
        moneytotle = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then
                    moneytotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ' Example: a sign-1 row with 800 and 200 and a sign-2 row with 500 and 0 leave
                    ' AllmoneyC2 at 1500.
                    AllmoneyC2 = AllmoneyC2 + moneytotle
                    SqlRecord = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ' The ID is the Tag stamped by OutManageNode, so each cost row lines up with
                    ' its td_ManageNode row.
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & moneytotle & ")"

                    CNN.Execute(SqlRecord)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    moneytotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SqlRecord = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & moneytotle & ")"

                    CNN.Execute(SqlRecord)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    moneytotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SqlRecord = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SqlRecord = SqlRecord & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & moneytotle & ")"

                    CNN.Execute(SqlRecord)
                End If
            Next

        End With
        ' The unit node receives the permanent-works sum only; the whole-project row takes row 1's total.
        SqlRecord = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','" & FXMQD.GridM.Cell(1, 1).Tag & "',1,'单位工程'," & AllmoneyC2 & ")"
        CNN.Execute(SqlRecord)
        ' The whole-project total comes from row 1's columns 17 and 18, independent of the section
        ' sums above.
        moneytotle = FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue
        SqlRecord = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        SqlRecord = SqlRecord & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & moneytotle & ")"
        CNN.Execute(SqlRecord)

        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so text can sit inside a quoted SQL literal, turning a'b into
    ''' a''b. Numeric values elsewhere are concatenated without passing through here.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function
End Class

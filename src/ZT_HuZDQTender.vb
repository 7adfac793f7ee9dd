' Exports a tender project from the on-screen grids into a copy of a template database file, then
' copies that file to the path typed in Tenderfrm.TextBox1. Button_Click drives the run: it copies
' the template to a temp path, opens the connection and calls the Out* methods in a fixed order.
' Each of those methods builds INSERT statements by string concatenation and runs them through
' CNN. Every row is keyed by the shared project GUID ZT_PGuid. GUIDs generated for grid rows are
' written back into cell tags, so later methods link their rows to the same manage nodes. A
' missing section clears the mysuccess field but the run goes on, while an exception stops the run
' and removes the temp file.
Imports System
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB.DataTypeEnum
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web

Public Class ZT_HuZDQTender
    ''' <summary>
    ''' Cleared by any step that cannot find its data; Button_Click reads it at the end to decide
    ''' whether to delete the temp file and close the form, and the later export steps still run
    ''' after it is cleared.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow, intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal, e.g. it's becomes
    ''' it''s. Numbers and tags concatenated without this call rely on holding numeric text.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Entry point for one export; a blank path in TextBox1 only returns focus to the box, before
    ''' any file is touched.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim FilePath As String = Tenderfrm.TextBox1.Text

        ' The project GUID is created once and kept; every row inserted below is keyed by it, and
        ' a second export in the same session reuses the same value.
        If ZT_PGuid = "" Then ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        ' The old target is removed up front, so if the export later throws, no file remains at
        ' that path.
        If My.Computer.FileSystem.FileExists(FilePath) Then My.Computer.FileSystem.DeleteFile(FilePath)
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template at ZT_MbPath is copied to ZT_TempPath on each run, so every export starts
        ' from the template's contents rather than from a previous result.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' Order matters: OutManageNode writes GUIDs into the column-1 tags of the section rows,
        ' and OutBudgetNode and OutCostSum later read those tags as manage node IDs.
        OutProject()
        OutVerInfo()
        OutManageNode()
        Dim intRow As Integer
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is located by its column-21 tag; sections 1, 2 and 11 all go to
        ' td_BudgetNode. A missing section shows a message and clears mysuccess, but the remaining
        ' sections are still exported.
        intRow = GetPositionBySign("1")
        If intRow <> -1 Then OutBudgetNode(intRow) Else MsgBox("建筑工程，没有找到！") : mysuccess = False
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        intRow = GetPositionBySign("2")
        If intRow <> -1 Then OutBudgetNode(intRow) Else MsgBox("机电设备及安装工程，没有找到！") : mysuccess = False
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        intRow = GetPositionBySign("11")
        If intRow <> -1 Then OutBudgetNode(intRow) Else MsgBox("金属结构设备及安装工程，没有找到！") : mysuccess = False

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        intRow = GetPositionBySign("4")
        ' Section 4 goes to td_MeasuresNode and section 5 below goes to td_OtherNode, each
        ' starting from the first row that carries its tag.
        If intRow <> -1 Then OutMeasuresNode(intRow) Else MsgBox("施工临时工程，没有找到！") : mysuccess = False

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        intRow = GetPositionBySign("5")
        If intRow <> -1 Then OutOtherNode(intRow) Else MsgBox("其他项目，没有找到！") : mysuccess = False

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' Runs last inside the Try, after every data table has been filled.
        UpdateTenderFile()
        Catch
            Closeconnectdatebase()
            If My.Computer.FileSystem.FileExists(ZT_TempPath) Then My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Throw
        End Try
        Tenderfrm.ProgressBar1.Value = 90
        Closeconnectdatebase()

        ' This copy runs whether or not mysuccess is set. The temp file is deleted only on
        ' success, or when an exception stops the export.
        FileCopy(ZT_TempPath, FilePath)
        Tenderfrm.ProgressBar1.Value = 100
        ' Only a run with mysuccess still set deletes the temp file and closes and disposes the
        ' form; otherwise the form stays open and the temp copy remains at ZT_TempPath.
        If mysuccess = True Then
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
    ''' The eight strings start empty and are handed to GetValueList6; if BudgetTime is still empty
    ''' afterwards, the method clears mysuccess, shows a message and writes no project row.
    ''' Button_Click does not read the return value.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim BudgetTime, proj_Area, proj_Type, proj_Code, proj_Name, Proj_WriteUnit As String
        Dim Proj_Writer, proj_WriteDate, strSQL As String
        BudgetTime = ""
        Proj_WriteUnit = ""
        Proj_Writer = ""
        proj_WriteDate = ""
        proj_Area = ""
        proj_Type = ""
        proj_Code = ""
        proj_Name = ""
        GetValueList6(BudgetTime, Proj_WriteUnit, Proj_Writer, proj_WriteDate, proj_Area, proj_Type, proj_Code, proj_Name)
        If BudgetTime = "" Then mysuccess = False : MsgBox("编制时间为空！") : Return False
        ' Values bind to the column list by position, so changing the order on either side changes
        ' which column each value lands in; ZT_AreaID is concatenated unquoted, and the value
        ' after it is the constant 2.
        strSQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        strSQL = strSQL & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"
        strSQL = strSQL & ",'" & SqlText(proj_Type) & "','" & SqlText(proj_Area) & "','" & SqlText(proj_Name) & "'"
        strSQL = strSQL & ",'" & SqlText(proj_WriteDate) & "','" & SqlText(BudgetTime) & "','" & SqlText(proj_Code) & "')"
        CNN.Execute(strSQL)
        Return True
    End Function
    ''' <summary>
    ''' Writes a single version row for the project with the fixed values 3 and 1; it makes no
    ''' checks and always returns True.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim strSQL As String
        strSQL = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        strSQL = strSQL & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(strSQL)
        Return True
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every row of TenderFile gets the area ID and the
    ''' encrypted value. The value is the project GUID joined to a fixed suffix by a semicolon and
    ''' passed through Module_qzzip.EncryptStr; ZT_AreaID goes in unquoted.
    ''' </summary>
    Public Function UpdateTenderFile() As Boolean
        Dim strSQL As String
        strSQL = "update TenderFile set Area=" + ZT_AreaID + ",FileSourceDJ='" + Module_qzzip.EncryptStr(ZT_PGuid & ";YOUR_SIGNATURE_KEY") + "'"
        CNN.Execute(strSQL)
        Return True
    End Function
    ''' <summary>
    ''' Builds the project tree in td_ManageNode: a whole-project root with the all-zero GUID, one
    ''' unit-project node under it keyed by row 1's column-1 tag, and one child under that node for
    ''' each grid row tagged 1, 2 or 11.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim strSQL, BG2GUID As String
        Dim intRow As Integer
        Dim G_Guid As Guid
        ' A missing tag gets a new upper-case GUID that is stored back in the grid, so
        ' OutBudgetNode and OutCostSum read the same ID later.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then G_Guid = Guid.NewGuid : FXMQD.GridM.Cell(1, 1).Tag = G_Guid.ToString.ToUpper
        BG2GUID = FXMQD.GridM.Cell(1, 1).Tag
        ' Reopens the connection when its State is 0 (closed), so this method can also run when no
        ' connection has been opened yet.
        If CNN.State = 0 Then connectdatebase()
        strSQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strSQL += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' The root row has no parent, index code 001 and flags of 1 for the measures and other
        ' columns; the unit-project row below hangs from it with index code 001001.
        strSQL += "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(strSQL)


        strSQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strSQL += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        strSQL += "('" & ZT_PGuid & "','" & BG2GUID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(strSQL)
        ' Numbers the section children in grid order: the first matching row gets code 1 and index
        ' GetTreedxIndex("001001", 1), the second gets code 2, and so on.
        Dim intMaxIdx As Integer = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' The loop starts at row 2, so rows 0 and 1 are never exported here. The tag
                ' itself is written unquoted as mano_SpecType, and only the numeric tags 1, 2 and
                ' 11 pass this test.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then G_Guid = Guid.NewGuid : .Cell(i, 1).Tag = G_Guid.ToString.ToUpper
                    BG2GUID = .Cell(i, 1).Tag
                    strSQL = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strSQL += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & FXMQD.GridM.Cell(1, 1).Tag & "','" & GetTreedxIndex("001001", intMaxIdx) & "'," & intMaxIdx
                    strSQL = strSQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(strSQL)
                    intMaxIdx = intMaxIdx + 1
                End If

            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Scans from row 0 and returns the first row whose column-21 tag equals Asign, or -1 if none
    ''' does; a later row with the same tag is never returned.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Exports one budget section that starts at grid row AIndex. The section header becomes a top
    ''' row with index 001. The rows after it are walked in order and rebuilt as a tree, using the
    ''' level held in each row's column-5 tag. Each row's manage node ID is the header's column-1
    ''' tag, which OutManageNode must already have filled.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim strSQL, strLine1Guid, BG2GUID As String
        Dim intRow, intCellType, intType, Level, ParentLevel, OldLevel, strProject As Integer
        Dim pon2Bill2 As Double
        ' idx holds, per level, the GUID of the last row seen at that level, which becomes the
        ' parent of the next deeper row; upidx holds that row's index code; sw holds the next
        ' sibling number at each level.
        Dim idx(20), upidx(20) As String
        Dim sw(20) As Integer
        ' Counters 0 to 19 start at 1, so the first child at any level gets ordinal 1.
        For i As Integer = 0 To 19
            sw(i) = 1
        Next
        With FXMQD.GridM
            BG2GUID = .Cell(1, 1).Tag
            strLine1Guid = .Cell(AIndex, 1).Tag
            ' A column-48 text of 1 sets the PonitBill flag to 1 and anything else sets 0; the
            ' same test is repeated for each child row.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                intType = 1
            Else
                intType = 0
            End If
            strSQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            strSQL += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','" & strLine1Guid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strSQL = strSQL & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            strSQL = strSQL & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text)
            strSQL = strSQL & "'," & intType & ")"
            CNN.Execute(strSQL)

            ' Seeds the header's level, so children one level deeper get the all-zero GUID as
            ' their parent and 001 as the base of their index code.
            Level = Int(.Cell(AIndex, 5).Tag)
            idx(Level) = "00000000-0000-0000-0000-000000000000"
            upidx(Level) = "001"
            ' The child count of the tree node at AIndex + 1 sets how many rows are read; rows
            ' AIndex + 1 through AIndex + count are taken in grid order.
            For j As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                intCellType = -1
                ' ParentLevel holds the current row's level here. When that level is shallower
                ' than the previous row's level, all deeper counters reset to 1, so numbering
                ' restarts under the new branch.
                ParentLevel = Int(.Cell(j + AIndex, 5).Tag)
                If Level > ParentLevel Then
                    For k As Integer = ParentLevel + 1 To 19
                        sw(k) = 1
                    Next
                End If
                If Trim(.Cell(j + AIndex, 48).Text) = "1" Then
                    intType = 1
                Else
                    intType = 0
                End If
                Level = Int(.Cell(j + AIndex, 5).Tag)
                ' Trace with the header at level 1: a level-2 row gets ordinal 1 under 001; a
                ' level-3 row then gets ordinal 1 under that row's code; a following level-2 row
                ' resets level 3 and deeper and gets ordinal 2 under 001. Child levels must be at
                ' least 1, since Level - 1 indexes the arrays.
                OldLevel = sw(Level)
                If .Cell(j + AIndex, 1).Tag = "" Then .Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                ' idx and upidx are updated for every row, including rows skipped below, while sw
                ' advances only when a row is written.
                idx(Level) = .Cell(j + AIndex, 1).Tag
                upidx(Level) = GetTreedxIndex(upidx(Level - 1), OldLevel)
                ' A row with a number and a name but no quantity is written as type 1; a row that
                ' also has a quantity, and for which DEMC on column 23 is false, is written as
                ' type 2; any other row is skipped.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    intCellType = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    intCellType = 2
                End If
                If intCellType <> -1 Then
                    sw(Level) = OldLevel + 1
                    ' A zero quantity is written as amount 1, e.g. a type-1 row whose quantity
                    ' cell is blank.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        pon2Bill2 = 1
                    Else
                        pon2Bill2 = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    ' Provisional-price rows set BudgetType to 1 and also carry columns 15 and 16
                    ' as price fields. A cell whose text equals Nothing, which in VB string
                    ' comparison includes an empty string, is written as SQL null.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        strProject = 1
                        strSQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        strSQL += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        strSQL = strSQL & "('" & ZT_PGuid & "','" & strLine1Guid & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                        strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pon2Bill2 & "'," & intCellType
                        If .Cell(j + AIndex, 15).Text = Nothing Then strSQL = strSQL & ",null" Else strSQL = strSQL & "," & .Cell(j + AIndex, 15).DoubleValue
                        If .Cell(j + AIndex, 16).Text = Nothing Then strSQL = strSQL & ",null" Else strSQL = strSQL & "," & .Cell(j + AIndex, 16).DoubleValue
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & strProject
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text) & "','" & SqlText(.Cell(j + AIndex, 5).Text)
                        strSQL = strSQL & "'," & intType & ")"
                    Else
                        ' All other rows use BudgetType 0 and leave the two price columns out of
                        ' the INSERT.
                        strProject = 0
                        strSQL = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        strSQL += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        strSQL = strSQL & "('" & ZT_PGuid & "','" & strLine1Guid & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                        strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pon2Bill2 & "'," & intCellType
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & strProject
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text) & "','" & SqlText(.Cell(j + AIndex, 5).Text)
                        strSQL = strSQL & "'," & intType & ")"
                    End If

                    CNN.Execute(strSQL)
                End If

            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Runs the same tree walk as OutBudgetNode for the temporary-works section, with four
    ''' differences: every row is tied to the all-zero manage node, there is no provisional-price
    ''' branch, there is no PonitBill flag, and each child row also stores its column-21 tag as text
    ''' in meno_BudgetType.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim strSQL, strLine1Guid, BG2GUID As String
        Dim intRow, intCellType, intType, Level, ParentLevel, OldLevel As Integer
        Dim pon2Bill2 As Double
        Dim idx(20), upidx(20) As String
        Dim sw(20) As Integer
        For i As Integer = 0 To 19
            sw(i) = 1
        Next
        With FXMQD.GridM
            BG2GUID = "00000000-0000-0000-0000-000000000000"
            strSQL = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            strSQL += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' The header row is inserted with the all-zero GUID as its own ID, so first-level
            ' children below use that GUID as their parent.
            strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strSQL = strSQL & "'"
            strSQL = strSQL & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text)
            strSQL = strSQL & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text)
            strSQL = strSQL & "')"
            CNN.Execute(strSQL)

            Level = Int(.Cell(AIndex, 5).Tag)
            idx(Level) = "00000000-0000-0000-0000-000000000000"
            upidx(Level) = "001"
            ' Child rows are read, numbered and classified exactly as in OutBudgetNode, including
            ' the counter reset and the zero-quantity rule.
            For j As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                intCellType = -1
                ParentLevel = Int(.Cell(j + AIndex, 5).Tag)
                If Level > ParentLevel Then
                    For k As Integer = ParentLevel + 1 To 19
                        sw(k) = 1
                    Next
                End If
                Level = Int(.Cell(j + AIndex, 5).Tag)
                OldLevel = sw(Level)
                If .Cell(j + AIndex, 1).Tag = "" Then .Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                idx(Level) = .Cell(j + AIndex, 1).Tag
                upidx(Level) = GetTreedxIndex(upidx(Level - 1), OldLevel)
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    intCellType = 1
                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    intCellType = 2
                End If
                If intCellType <> -1 Then
                    sw(Level) = OldLevel + 1
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        pon2Bill2 = 1
                    Else
                        pon2Bill2 = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    strSQL = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    strSQL += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                    strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pon2Bill2 & "'," & intCellType
                    strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "','" & SqlText(.Cell(j + AIndex, 19).Text)
                    strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 7).Text) & "','" & SqlText(.Cell(j + AIndex, 5).Text)
                    strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 21).Tag)
                    strSQL = strSQL & "')"
                    CNN.Execute(strSQL)
                End If

            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the other-items section under an extra synthetic root. The root row has the all-zero
    ''' GUID and index 001. The section header row sits under it with index 001001, type 5 and
    ''' PaySign 2, and the child rows hang from the header.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim strSQL, strLine1Guid, BG2GUID As String
        Dim intRow, intCellType, intType, Level, ParentLevel, OldLevel As Integer
        Dim pcUnit As Double
        Dim pcFee As Double
        Dim PlanMinPrice As Integer
        Dim idx(20), upidx(20) As String
        Dim sw(20) As Integer
        For i As Integer = 0 To 19
            sw(i) = 1
        Next
        With FXMQD.GridM
            BG2GUID = "00000000-0000-0000-0000-000000000000"
            strSQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strSQL += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','001','根','qt'"
            strSQL = strSQL & ",'根','1'"
            strSQL = strSQL & ",'',0,0)"
            CNN.Execute(strSQL)

            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            strSQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strSQL += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & .Cell(AIndex, 1).Tag & "','" & "00000000-0000-0000-0000-000000000000" & "','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            strSQL = strSQL & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            strSQL = strSQL & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(strSQL)

            Level = Int(.Cell(AIndex, 5).Tag)
            ' Unlike the other sections, the header's own GUID seeds idx, so first-level children
            ' point to the header row rather than to the all-zero root.
            idx(Level) = .Cell(AIndex, 1).Tag
            upidx(Level) = "001001"
            For j As Integer = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                ParentLevel = Int(.Cell(j + AIndex, 5).Tag)
                If Level > ParentLevel Then
                    For k As Integer = ParentLevel + 1 To 19
                        sw(k) = 1
                    Next
                End If
                Level = Int(.Cell(j + AIndex, 5).Tag)
                OldLevel = sw(Level)
                If .Cell(j + AIndex, 1).Tag = "" Then .Cell(j + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                idx(Level) = .Cell(j + AIndex, 1).Tag
                upidx(Level) = GetTreedxIndex(upidx(Level - 1), OldLevel)
                ' No quantity is required here: any row with a number and a name, for which DEMC
                ' on column 23 is false, is written.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    sw(Level) = OldLevel + 1
                    ' With a zero quantity the amount is 1 and the price is the column-17 value;
                    ' otherwise the amount is the quantity and the price is column 15. E.g. a lump
                    ' sum of 5000 with no quantity becomes amount 1 and price 5000.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        pcUnit = 1
                        pcFee = .Cell(j + AIndex, 17).DoubleValue
                    Else
                        pcUnit = .Cell(j + AIndex, 12).DoubleValue
                        pcFee = .Cell(j + AIndex, 15).DoubleValue
                    End If
                    ' The column-21 tag must convert to Integer; it is written as otno_Type, and a
                    ' failed conversion throws and ends the whole export through Button_Click's
                    ' Catch.
                    PlanMinPrice = .Cell(j + AIndex, 21).Tag
                    ' Provisional-price rows and rows tagged 53 are written with a price and
                    ' PaySign 1, and tag-53 rows also store column 17 as otno_Total; all other
                    ' rows get a null price and PaySign 2.
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        strSQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strSQL += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                        strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pcUnit & "'," & pcFee
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & PlanMinPrice & ",1)"
                    ElseIf .Cell(j + AIndex, 21).Tag = 53 Then
                        strSQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strSQL += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                        strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pcUnit & "'," & pcFee
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & PlanMinPrice & ",1," & .Cell(j + AIndex, 17).DoubleValue & ")"
                    Else
                        strSQL = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        strSQL += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        strSQL = strSQL & "('" & ZT_PGuid & "','" & BG2GUID & "','" & .Cell(j + AIndex, 1).Tag & "','" & idx(Level - 1) & "','" & upidx(Level) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text)
                        strSQL = strSQL & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & pcUnit & "',null"
                        strSQL = strSQL & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & PlanMinPrice & ",2)"
                    End If

                    CNN.Execute(strSQL)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes each material row of FCLK.GRID1 that is marked as a provisional-price material into
    ''' td_BasicList. Some columns are found by header name through GRID_COL, while code, name, spec
    ''' and unit come from fixed columns 1 to 4.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim strSQL As String
        Dim intFee, intType, i As Integer
        Dim D_Guid As Guid
        intFee = 2
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A new GUID is stored in the material's GUID column, so repeated exports keep
                    ' the same material ID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then D_Guid = Guid.NewGuid : .Cell(i, GRID_COL("招标材料GUID")).Text = D_Guid.ToString.ToUpper
                    intType = GetBasictypeByCode(.Cell(i, 1).Text)
                    strSQL = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    strSQL += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    strSQL = strSQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ' Every exported material gets State 2 from intFee and IsBudget 0; column 7
                    ' goes to PriceHyder and column 8 to Price, while the type comes from
                    ' GetBasictypeByCode applied to the material code.
                    strSQL = strSQL & "," & intType & "," & intFee & ",0," & .Cell(i, 7).DoubleValue
                    strSQL = strSQL & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(strSQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes fee totals into td_CostSum, each entry being column 17 plus column 18 of its grid
    ''' row. Rows tagged 1, 2 or 11 use cost type 1 and their own manage node GUID. Tag-4 rows use
    ''' type 2 and tag-5 rows use type 3, both with the all-zero GUID.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim TotalPG, Price As Double
        Dim strSQL As String
        Dim GUID As Guid
        Price = 0
        TotalPG = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    Price = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ' Only the budget sections feed TotalPG; e.g. a row tagged 1 with 100 + 20 and
                    ' a row tagged 2 with 50 + 0 give entries of 120 and 50 and a TotalPG of 170.
                    TotalPG = TotalPG + Price
                    strSQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Price & ")"
                    CNN.Execute(strSQL)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    Price = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strSQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Price & ")"
                    CNN.Execute(strSQL)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    Price = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    strSQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Price & ")"
                    CNN.Execute(strSQL)
                End If
            Next
            strSQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit-project row receives TotalPG; the whole-project row below takes the row 1 sum.
            strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'" & "单位工程" & "'," & TotalPG & ")"
            CNN.Execute(strSQL)

            ' Row 1's own columns 17 and 18 are read directly rather than summed from the rows, so
            ' this figure equals TotalPG only when row 1 already agrees with the section rows.
            Price = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            strSQL = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'" & "整体工程" & "'," & Price & ")"
            CNN.Execute(strSQL)
        End With
        Return True
    End Function

End Class

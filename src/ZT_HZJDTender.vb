' Exports the open estimate as a tender file. Button_Click copies a template to a temporary path,
' opens CNN and runs the Out* methods in a fixed order. They read the FXMQD.GridM bill grid and
' the FCLK.GRID1 material grid and insert rows tagged with the shared project GUID ZT_PGuid.
' OutManageNode writes GUIDs into the Tag of column 1 of each row. Later steps read those Tags as
' node IDs and parent IDs, so OutManageNode must run before OutBudgetNode and OutCostSum. The
' class field mysuccess gathers failures from every step, and Button_Click uses it to decide how
' the export ends.
Imports ADODB
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports FlexCell.Grid
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Printing.PrintingPermission
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.DBNull
Imports System.Timers
Imports System.Security.Cryptography


Public Class ZT_HZJDTender

    ''' <summary>
    ''' Button_Click sets this to True before the first step. A missing section or an empty write
    ''' date sets it to False. It is never reset within a run, so one failure marks the whole export
    ''' as failed.
    ''' </summary>
    Private mysuccess As Boolean

    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As System.Data.DataSet

    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Scratch value shared by OutBudgetNode, OutMeasuresNode and OutOtherNode. Each of them sets
    ''' it for a row just before writing that row, so no value carries over between rows that are
    ''' used.
    ''' </summary>
    Private jsbds As String

    ''' <summary>
    ''' Runs the whole export. It ignores the Boolean results of the Out* calls and relies only on
    ''' mysuccess. A section that is not found shows a message and marks failure, but the later
    ''' sections are still exported.
    ''' </summary>
    Public Sub Button_Click()
        Dim intID As Integer
        Dim bpath As String


        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""


        ' An empty target path only puts focus back on the box. Nothing is deleted or written.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        bpath = Tenderfrm.TextBox1.Text

        '检测到  ZT_PGuid 为空  这个动态生成一个
        If ZT_PGuid = "" Then
            ' Once generated, ZT_PGuid stays set. Later exports in the same session reuse the same
            ' project ID unless other code clears it.
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If


        ' Any existing file at the target path is deleted before the export starts. It is gone
        ' even if the export later fails.
        If My.Computer.FileSystem.FileExists(bpath) Then
            My.Computer.FileSystem.DeleteFile(bpath)
        End If
        '变量初值设置

        mysuccess = True       '传输是否成功

        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."

        Tenderfrm.ProgressBar1.Value = 10

        ' The template at ZT_MbPath is copied to ZT_TempPath. The inserts below run over CNN, and
        ' the temporary file is what gets copied to the target path at the end.
        FileCopy(ZT_MbPath, ZT_TempPath)

        connectdatebase()
        Try

        'EXPORT项目划分
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        OutProject()
        OutVerInfo()
        OutManageNode()

        '输出工程预算表节点
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."


        ' GetPositionBySign converts 1 to the string "1" and returns only the first matching row.
        ' If several rows carry the same sign, only the first one gets a budget tree here.
        ' OutManageNode and OutCostSum still handle every matching row.
        intID = GetPositionBySign(1)
        If intID <> -1 Then
            OutBudgetNode(intID)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        intID = GetPositionBySign(2)
        If intID <> -1 Then
            OutBudgetNode(intID)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        intID = GetPositionBySign(11)
        If intID <> -1 Then
            OutBudgetNode(intID)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        intID = GetPositionBySign(4)
        If intID <> -1 Then
            OutMeasuresNode(intID)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        intID = GetPositionBySign(5)
        If intID <> -1 Then
            OutOtherNode(intID)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表..."
        OutOtherCost()

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()


        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' Runs last among the database steps. It writes only ZT_AreaID and the encrypted ZT_PGuid,
        ' so it does not depend on the grid Tags set earlier.
        UpdateTenderFile()

        Tenderfrm.ProgressBar1.Value = 90

        Finally
            ' The connection is closed whether or not a step throws. An exception still propagates
            ' out of this method, so the copy below and the result message are skipped and the
            ' temporary file stays on disk.
            Closeconnectdatebase()
        End Try

        ' The temporary file is copied to the chosen path even when mysuccess is False. Only
        ' deleting the temporary file and closing the form depend on success.
        FileCopy(ZT_TempPath, bpath)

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
        Exit Sub

    End Sub


    ''' <summary>
    ''' Writes the single td_Project row. Values bind to the column list by position: proj_Desc
    ''' fills proj_Code, proj_Design fills proj_Name, proj_Investor fills Proj_WriteUnit,
    ''' proj_Monetary fills Proj_Writer, proj_WriteDate fills proj_WriteDate and proj_DesignexPlain
    ''' fills proj_Investor.
    ''' </summary>
    Public Function OutProject() As Boolean
        '造价审查程序所需表

        Dim proj_Monetary As String
        Dim proj_Design, proj_DesignexPlain As String
        Dim proj_Desc As String
        Dim proj_WriteUnit, proj_Writer, proj_WriteDate, proj_Investor As String
        Dim Sqlstr As String

        proj_WriteDate = ""
        proj_WriteUnit = ""
        proj_Writer = ""
        proj_Monetary = ""
        proj_Design = ""
        proj_Desc = ""
        proj_DesignexPlain = ""
        proj_Investor = ""


        '获取工程信息
        GetValueList6(proj_WriteDate, proj_WriteUnit, proj_Writer, proj_Monetary, proj_Design, proj_Desc, proj_DesignexPlain, proj_Investor)

        ' The only value that is checked is the write date, as left by GetValueList6. When it is
        ' empty, no row is inserted and the export is marked as failed, but Button_Click still
        ' goes on to the next steps.
        If proj_WriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If


        '设置SQL
        Sqlstr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("

        ' ZT_AreaID is concatenated without quotes, so it must be numeric text. proj_Type is the
        ' constant 1.
        Sqlstr = Sqlstr & "'" & ZT_PGuid & "'," & ZT_AreaID & ",1"

        Sqlstr = Sqlstr & ",'" & EscapeSql(proj_Desc) & "','" & EscapeSql(proj_Design) & "','" & EscapeSql(proj_Investor) & "'"

        Sqlstr = Sqlstr & ",'" & EscapeSql(proj_Monetary) & "','" & EscapeSql(proj_WriteDate) & "','" & EscapeSql(proj_DesignexPlain) & "')"


        CNN.Execute(Sqlstr)


        Return True
    End Function

    Public Function OutVerInfo() As Boolean
        '造价审查程序所需表
        Dim Sqlstr As String

        '设置SQL
        Sqlstr = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values (" & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"

        CNN.Execute(Sqlstr)


        Return True
    End Function

    ''' <summary>
    ''' Has no WHERE clause, so every row in the TenderFile table receives the area and the
    ''' encrypted value.
    ''' </summary>
    Public Function UpdateTenderFile() As Boolean
        Dim Sqlstr As String


        ' FileSourceDJ stores the project GUID joined to a fixed suffix with ";" and then passed
        ' through EncryptStr.
        Sqlstr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid + ";SALT_PLACEHOLDER") & "'"

        CNN.Execute(Sqlstr)
        Return True

    End Function

    ''' <summary>
    ''' Builds a three-level management tree. The fixed "整体工程" root has the all-zero GUID and index
    ''' 001. The unit node takes its ID from row 1 and has index 001001. Below it there is one node
    ''' for each grid row whose sign in column 21 is 1, 2 or 11.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        '造价审查程序所需表
        Dim mano_ManageNodeID, mano_NodeID, mano_IdxCode As String
        Dim strChild As Integer
        Dim m_NewGid As System.Guid
        Dim Sqlstr As String


        ' The unit node ID is stored in the Tag of row 1, column 1. OutBudgetNode and OutCostSum
        ' read the same Tag later, so the value created here must persist in the grid.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = Guid.NewGuid.ToString.ToUpper
        End If
        mano_ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag

        ' Reopens CNN if an earlier step or caller left it closed, so this method can also run
        ' without Button_Click having connected first.
        If CNN.State = ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If


        Sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"

        Sqlstr = Sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "

        ' The root's parent is an empty string, and index 001 is the root of the numbering. The
        ' unit node below uses the all-zero GUID as its parent.
        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"

        CNN.Execute(Sqlstr)

        Sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"

        Sqlstr = Sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "

        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & mano_ManageNodeID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"

        CNN.Execute(Sqlstr)

        strChild = 1
        With FXMQD.GridM
            ' The loop starts at row 2 because row 1 is already written as the unit node.
            For i = 2 To .Rows - 1

                ' Only signs "1", "2" and "11" become child nodes. Rows signed "4" and "5" are
                ' exported by OutMeasuresNode and OutOtherNode instead, with the all-zero manage
                ' node.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        m_NewGid = Guid.NewGuid()
                        .Cell(i, 1).Tag = m_NewGid.ToString.ToUpper
                    End If
                    mano_NodeID = .Cell(i, 1).Tag

                    Sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"

                    Sqlstr = Sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "

                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & mano_NodeID & "','"
                    Sqlstr = Sqlstr & mano_ManageNodeID & "','"

                    ' strChild counts only the rows that were exported. For example, if the
                    ' matching rows are found at grid rows 3, 9 and 15, they get counters 1, 2 and
                    ' 3, each under parent index 001001.
                    mano_IdxCode = GetTreedxIndex("001001", strChild)

                    Sqlstr = Sqlstr & mano_IdxCode & "',"

                    Sqlstr = Sqlstr & strChild

                    Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i, 6).Text) & "',2,0,"

                    ' The sign tag fills mano_SpecType without quotes. mano_Code receives the
                    ' counter strChild, also unquoted, and mano_Type is the constant 2.
                    Sqlstr = Sqlstr & .Cell(i, 21).Tag & ",1,0,0)"

                    CNN.Execute(Sqlstr)

                    strChild = strChild + 1
                End If
            Next

        End With

        Return True
    End Function


    ''' <summary>
    ''' Linear scan that starts at row 0 and returns the first row whose column 21 Tag equals Asign
    ''' exactly, so "1" does not match "11". Returns -1 when no row matches.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        '造价审查程序所需表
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
    ''' Exports one section row and its descendant rows into td_BudgetNode under the manage node
    ''' whose GUID is in the section row's Tag. strArrayID and strArrayIndex hold the most recent
    ''' node ID and index code at each level, indexed by the level in column 5's Tag. strSerial
    ''' holds the next sibling number at each level.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        '建安工程工程预算表
        Dim i, m As Integer
        Dim k As Double
        Dim Abudno_Type As Integer
        Dim strArrayID(20) As String
        Dim strArrayIndex(20) As String
        Dim strSerial(20) As Integer, lintMax As Integer
        Dim intBudgetType As Integer
        Dim Sqlstr As String
        Dim strUnitSql As String
        Dim ls_YouHd As Integer
        Dim strBegin As String
        Dim intLevel1, intLevel2 As Integer

        ''清空
        For i = 0 To 19
            ' Sibling counters start at 1 for levels 0 to 19. Levels above 19 fall outside this
            ' reset.
            strSerial(i) = 1
        Next

        With FXMQD.GridM

            strBegin = FXMQD.GridM.Cell(1, 1).Tag

            ' This is the Tag that OutManageNode assigned to the section row, which ties every
            ' budget node written here to that manage node.
            strUnitSql = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' A "1" in column 48 sets buno_PonitBill to 1, and any other text sets it to 0. The
            ' same rule is applied to each child row below.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                ls_YouHd = 1
            Else
                ls_YouHd = 0
            End If
            Sqlstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"

            Sqlstr = Sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "

            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','"

            Sqlstr = Sqlstr & strUnitSql & "','00000000-0000-0000-0000-000000000000','','001','"

            Sqlstr = Sqlstr & EscapeSql(.Cell(AIndex, 3).Text) & "','" & EscapeSql(.Cell(AIndex, 6).Text) & "','" & EscapeSql(.Cell(AIndex, 10).Text) & "','1',0"

            Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(AIndex, 20).Text) & "','" & EscapeSql(.Cell(AIndex, 19).Text) & "','" & EscapeSql(.Cell(AIndex, 7).Text) & "','" & EscapeSql(.Cell(AIndex, 5).Text)

            Sqlstr = Sqlstr & "'," & ls_YouHd & ")"

            CNN.Execute(Sqlstr)

            ' The section's level seeds the parent arrays. A child exactly one level deeper gets
            ' the all-zero GUID as its parent, which matches the section's own BudgetNodeID, and
            ' an index code built from "001".
            intLevel1 = Int(.Cell(AIndex, 5).Tag)

            strArrayID(intLevel1) = "00000000-0000-0000-0000-000000000000"
            strArrayIndex(intLevel1) = "001"

            ' Visits rows AIndex+1 to AIndex+n in grid order, where n is the ChildrenCount
            ' reported for m_Root.FindNode(AIndex + 1). A level in column 5 below 1 would index
            ' position -1 of the parent arrays.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Abudno_Type = -1

                intLevel2 = Int(.Cell(i + AIndex, 5).Tag)

                ' When the level moves up, the counters of every deeper level restart at 1. For
                ' example, with levels 2,3,3,2,3 the level-3 rows are numbered 1, 2 and then 1
                ' again under the second level-2 row.
                If intLevel1 > intLevel2 Then
                    For m = intLevel2 + 1 To 19
                        strSerial(m) = 1
                    Next
                End If

                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    ls_YouHd = 1
                Else
                    ls_YouHd = 0
                End If


                intLevel1 = Int(.Cell(i + AIndex, 5).Tag)

                ' The serial number is read here but advanced only when the row is exported. A
                ' skipped row still takes this number and becomes the parent for deeper rows, and
                ' the next exported sibling reuses the same number.
                lintMax = strSerial(intLevel1)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
                End If


                ' Rows without a GUID get one, written back to the grid. This keeps node IDs
                ' stable across repeated exports of the same grid.
                strArrayID(intLevel1) = .Cell(i + AIndex, 1).Tag

                ' The index code is built from the parent level's code and this row's serial
                ' number. Its parent ID comes from strArrayID at the level above.
                strArrayIndex(intLevel1) = GetTreedxIndex(strArrayIndex(intLevel1 - 1), lintMax)
                ' Type 1 is a heading: name columns 3 and 6 are filled and quantity column 12 is
                ' empty. Type 2 is an item: quantity is also filled and DEMC rejects column 23.
                ' Any other row stays -1 and is not written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then ''节
                    Abudno_Type = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    Abudno_Type = 2
                End If

                If Abudno_Type <> -1 Then

                    '条目计数增加
                    strSerial(intLevel1) = lintMax + 1

                    ' An amount of 1 is used only when the quantity is zero and the unit is empty,
                    ' for example on a heading. A row with unit "m3" and a quantity of 0 is
                    ' written with amount 0.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 And .Cell(i + AIndex, 10).Text = "" Then
                        k = 1
                    Else
                        k = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        intBudgetType = 1
                    Else
                        intBudgetType = 0
                    End If

                    ' Takes the text before the first "┊", and from that the text before the first
                    ' "┆". For example, "A┆B┊C┊D" gives "A". The exact value "┊┊" and empty text
                    ' both give "".
                    If .Cell(i + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(i + AIndex, 38).Text.Split("┊").GetValue(0).Split("┆").GetValue(0)
                    Else
                        jsbds = ""
                    End If

                    Sqlstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"

                    Sqlstr = Sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill,buno_BidPriceBudg,buno_EquPriceBudg,buno_AmountExp) values "

                    ' Values follow the column list by position. Column 15 goes to
                    ' buno_BidPriceBudg, column 16 to buno_EquPriceBudg and the jsbds text to
                    ' buno_AmountExp.
                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1)

                    Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)
                    Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & k & "'," & Abudno_Type

                    Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "'," & intBudgetType & ",'" & EscapeSql(.Cell(i + AIndex, 19).Text) & "','" & EscapeSql(.Cell(i + AIndex, 7).Text) & "','" & EscapeSql(.Cell(i + AIndex, 5).Text)

                    Sqlstr = Sqlstr & "'," & ls_YouHd & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & ",'" & EscapeSql(jsbds) & "')"

                    CNN.Execute(Sqlstr)

                End If
            Next

        End With

        Return True
    End Function

    ''' <summary>
    ''' Mirrors OutBudgetNode for the temporary-works section, writing to td_MeasuresNode. Every row
    ''' uses the all-zero GUID as its manage node instead of a unit node's GUID. There is no
    ''' PonitBill column, and the row level, serial numbering and type rules are the same.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, m As Integer
        Dim k As Double
        Dim Abudno_Type As Integer
        Dim strArrayID(20) As String
        Dim strArrayIndex(20) As String
        Dim strSerial(20) As Integer, lintMax As Integer
        Dim intBudgetType As Short
        Dim Sqlstr As String
        Dim strUnitSql As String
        Dim intLevel1, intLevel2 As Integer


        ''清空
        For i = 0 To 19
            strSerial(i) = 1
        Next

        With FXMQD.GridM

            ' Measures rows are not linked to any td_ManageNode row created by OutManageNode. They
            ' use the all-zero ID, which is also the whole-project root's ID.
            strUnitSql = "00000000-0000-0000-0000-000000000000"

            Sqlstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"

            Sqlstr = Sqlstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "

            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','"

            Sqlstr = Sqlstr & strUnitSql & "','00000000-0000-0000-0000-000000000000','','001','"

            Sqlstr = Sqlstr & EscapeSql(.Cell(AIndex, 3).Text) & "','" & EscapeSql(.Cell(AIndex, 6).Text) & "'"

            ''添加单价补充起始
            Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(AIndex, 10).Text) & "','1',0,'" & EscapeSql(.Cell(AIndex, 20).Text) & "','" & EscapeSql(.Cell(AIndex, 19).Text) & "','" & EscapeSql(.Cell(AIndex, 7).Text) & "','" & EscapeSql(.Cell(AIndex, 5).Text)

            Sqlstr = Sqlstr & "')"

            CNN.Execute(Sqlstr)

            intLevel1 = Int(.Cell(AIndex, 5).Tag)

            strArrayID(intLevel1) = "00000000-0000-0000-0000-000000000000"
            strArrayIndex(intLevel1) = "001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Abudno_Type = -1

                intLevel2 = Int(.Cell(i + AIndex, 5).Tag)

                If intLevel1 > intLevel2 Then
                    For m = intLevel2 + 1 To 19
                        strSerial(m) = 1
                    Next
                End If

                intLevel1 = Int(.Cell(i + AIndex, 5).Tag)

                lintMax = strSerial(intLevel1)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid().ToString.ToUpper
                End If


                strArrayID(intLevel1) = .Cell(i + AIndex, 1).Tag

                strArrayIndex(intLevel1) = GetTreedxIndex(strArrayIndex(intLevel1 - 1), lintMax)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then ''节
                    Abudno_Type = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    Abudno_Type = 2
                End If

                If Abudno_Type <> -1 Then

                    '条目计数增加
                    strSerial(intLevel1) = lintMax + 1

                    ' Unlike OutBudgetNode, a zero quantity always gives an amount of 1, whatever
                    ' the unit.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        k = 1
                    Else
                        k = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    If .Cell(i + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(i + AIndex, 38).Text.Split("┊").GetValue(0).Split("┆").GetValue(0)
                    Else
                        jsbds = ""
                    End If


                    ' Provisional-price rows write meno_BudgetType as '1' with column 15 as
                    ' meno_BidPriceBudg and no meno_AmountExp. The other rows below write their
                    ' column 21 sign into meno_BudgetType and jsbds into meno_AmountExp.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        intBudgetType = 1


                        Sqlstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"

                        Sqlstr = Sqlstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType,meno_BidPriceBudg) values "

                        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1)

                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)
                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & k & "'," & Abudno_Type

                        Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "','" & EscapeSql(.Cell(i + AIndex, 19).Text) & "','" & EscapeSql(.Cell(i + AIndex, 7).Text) & "','" & EscapeSql(.Cell(i + AIndex, 5).Text)

                        Sqlstr = Sqlstr & "','1','" & .Cell(i + AIndex, 15).DoubleValue & "')"

                    Else
                        Sqlstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"

                        Sqlstr = Sqlstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType,meno_BidPriceBudg,meno_AmountExp) values "

                        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1)

                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)
                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & k & "'," & Abudno_Type

                        Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "','" & EscapeSql(.Cell(i + AIndex, 19).Text) & "','" & EscapeSql(.Cell(i + AIndex, 7).Text) & "','" & EscapeSql(.Cell(i + AIndex, 5).Text)

                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 21).Tag) & "','" & .Cell(i + AIndex, 15).DoubleValue & "','" & EscapeSql(jsbds) & "')"

                    End If

                    CNN.Execute(Sqlstr)

                End If
            Next

        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes a fixed root "根" (001). The section row at AIndex is written as 001001, with the
    ''' all-zero ParentID and type 5. The following rows are numbered under 001001.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, m As Integer
        Dim j As Double
        Dim strArrayID(20) As String
        Dim strArrayIndex(20) As String
        Dim strSerial(20) As Integer, lintMax As Integer
        Dim Sqlstr As String
        Dim strUnitSql, strTotal As String
        Dim intValue As Integer
        Dim intLevel1, intLevel2 As Integer

        ''清空
        For i = 0 To 19
            strSerial(i) = 1
        Next


        With FXMQD.GridM

            strUnitSql = "00000000-0000-0000-0000-000000000000"

            Sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"

            Sqlstr = Sqlstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "

            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            Sqlstr = Sqlstr & ",'根','1'"

            Sqlstr = Sqlstr & ",'',0,0)"

            CNN.Execute(Sqlstr)

            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If

            ''-----------根下面的子节点-----------
            Sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Sqlstr = Sqlstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & EscapeSql(.Cell(AIndex, 3).Text) & "','" & EscapeSql(.Cell(AIndex, 6).Text)
            Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(AIndex, 10).Text) & "','1'"

            Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(AIndex, 20).Text) & "',5,2)"

            CNN.Execute(Sqlstr)

            intLevel1 = Int(.Cell(AIndex, 5).Tag)

            ' The section's own GUID and index "001001" seed the arrays. Rows one level deeper
            ' become its children, with index codes built from 001001.
            strArrayID(intLevel1) = .Cell(AIndex, 1).Tag
            strArrayIndex(intLevel1) = "001001"


            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                intLevel2 = Int(.Cell(i + AIndex, 5).Tag)

                If intLevel1 > intLevel2 Then
                    For m = intLevel2 + 1 To 19
                        strSerial(m) = 1
                    Next
                End If

                intLevel1 = Int(.Cell(i + AIndex, 5).Tag)

                lintMax = strSerial(intLevel1)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If


                strArrayID(intLevel1) = .Cell(i + AIndex, 1).Tag

                strArrayIndex(intLevel1) = GetTreedxIndex(strArrayIndex(intLevel1 - 1), lintMax)

                ' Unlike the other tree exports, column 12 is not part of the test. Any named row
                ' that DEMC does not reject is written, and it advances its level's serial.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then  ''节
                    strSerial(intLevel1) = lintMax + 1

                    ' With no quantity, the amount is 1 and the total comes from column 17.
                    ' Otherwise the amount is the quantity and the total comes from column 15.
                    ' strTotal is a String holding that number.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        j = 1
                        strTotal = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        j = .Cell(i + AIndex, 12).DoubleValue
                        strTotal = .Cell(i + AIndex, 15).DoubleValue
                    End If

                    ' Val turns a non-numeric or empty sign into 0, so such rows are written with
                    ' otno_Type 0.
                    intValue = Val(.Cell(i + AIndex, 21).Tag)

                    If .Cell(i + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(i + AIndex, 38).Text.Split("┊").GetValue(0).Split("┆").GetValue(0)
                    Else
                        jsbds = ""
                    End If

                    ' Three forms of insert. Provisional-price rows are checked first, so a
                    ' provisional row whose sign is 53 also takes this branch. Sign 53 rows add
                    ' otno_Total from column 17. All other rows put column 15 in otno_Content, set
                    ' otno_PaySign to 2 and add jsbds.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then

                        Sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Sqlstr = Sqlstr & "otno_Unit,otno_Amount,otno_Content,otno_Memo,otno_Type,otno_PaySign) values "
                        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1) & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)

                        ' strTotal is placed into the SQL without quotes, so it holds the cell's
                        ' numeric value.
                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & j & "'," & strTotal

                        Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "'," & intValue & ",1)"
                    ElseIf Val(.Cell(i + AIndex, 21).Tag) = 53 Then
                        Sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Sqlstr = Sqlstr & "otno_Unit,otno_Amount,otno_Content,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1) & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)

                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & j & "'," & strTotal

                        Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "'," & intValue & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                    Else
                        Sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        Sqlstr = Sqlstr & "otno_Unit,otno_Amount,otno_Content,otno_Memo,otno_Type,otno_PaySign,otno_AmountExp) values "
                        Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & strUnitSql & "','" & .Cell(i + AIndex, 1).Tag & "','" & strArrayID(intLevel1 - 1) & "','" & strArrayIndex(intLevel1) & "','" & EscapeSql(.Cell(i + AIndex, 3).Text) & "','" & EscapeSql(.Cell(i + AIndex, 6).Text)

                        Sqlstr = Sqlstr & "','" & EscapeSql(.Cell(i + AIndex, 10).Text) & "','" & j & "','" & .Cell(i + AIndex, 15).DoubleValue & "'"

                        Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(i + AIndex, 20).Text) & "'," & intValue & ",2,'" & EscapeSql(jsbds) & "')"
                    End If

                    CNN.Execute(Sqlstr)
                    ' The 暂列金额 insert leaves otno_Price at 0, while the bid side's import takes 单价 from it.
                    If intValue = 53 Then
                        Dim cmd As New ADODB.Command
                        cmd.ActiveConnection = CNN
                        cmd.CommandText = "UPDATE td_OtherNode SET otno_Price=? WHERE otno_OtherNodeID=?"
                        cmd.Parameters.Append(cmd.CreateParameter("otno_Price", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 8, .Cell(i + AIndex, 15).DoubleValue))
                        ' The parameter size is kept at least 1 so that an empty Tag still gives a
                        ' positive length for the variable-length parameter. The update runs for
                        ' every sign-53 row, whichever insert branch wrote it.
                        cmd.Parameters.Append(cmd.CreateParameter("otno_OtherNodeID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(.Cell(i + AIndex, 1).Tag), 1), .Cell(i + AIndex, 1).Tag))
                        cmd.Execute()
                    End If

                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Exports each material row in FCLK.GRID1 marked "暂定价材料" into td_BasicList. Missing material
    ''' GUIDs are created in the row's 招标材料GUID column, which uses the cell's Text, not its Tag. The
    ''' material type comes from GetBasictypeByCode applied to the code in column 1.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim j, intRowIndex, m As Integer
        Dim Sqlstr As String

        With FCLK.GRID1
            ' intRowIndex is never changed, so bali_State is 2 for every row exported.
            intRowIndex = 2
            For j = 1 To .Rows - 1
                ' Rows are scanned from 1, and only rows with this exact marker text are exported.
                If .Cell(j, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    If .Cell(j, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(j, GRID_COL("招标材料GUID")).Text = Guid.NewGuid().ToString.ToUpper
                    End If

                    m = GetBasictypeByCode(.Cell(j, 1).Text)

                    Sqlstr = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Sqlstr = Sqlstr & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & EscapeSql(.Cell(j, GRID_COL("招标材料GUID")).Text) & "','" & EscapeSql(.Cell(j, 1).Text) & "','" & EscapeSql(.Cell(j, 2).Text) & "'"
                    Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(j, 3).Text) & "','" & EscapeSql(.Cell(j, 4).Text) & "', '" & .Cell(j, GRID_COL("用量")).DoubleValue & "'," & .Cell(j, 8).DoubleValue
                    ' bali_IsBudget is fixed at 0. Column 7 fills bali_PriceHyder and column 8
                    ' fills bali_Price. Amount is the 用量 column, written in quotes.
                    Sqlstr = Sqlstr & "," & m & "," & intRowIndex & ",0," & .Cell(j, 7).DoubleValue
                    Sqlstr = Sqlstr & ",'" & EscapeSql(.Cell(j, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(Sqlstr)
                End If
            Next
        End With

        Return True

    End Function
    ''' <summary>
    ''' Writes cost summary rows to td_CostSum. Each cost is column 17 plus column 18 of its row.
    ''' Rows signed 1, 2 or 11 use cost type 1 and point to their own manage node's GUID. Rows
    ''' signed 4 and 5 use cost types 2 and 3 with the all-zero node. Then the unit and
    ''' whole-project totals are written.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim intYs As Double
        Dim Sqlstr As String
        Dim intSum As Double = 0

        intYs = 0

        With FXMQD.GridM
            For i = 1 To .Rows - 1

                ' These rows' Tags are the GUIDs created by OutManageNode, so each cost row links
                ' to the matching td_ManageNode row.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    intYs = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue


                    ' Adds up only the 1, 2 and 11 rows. For example, rows with 100+50, 200+0 and
                    ' 30+0 give a unit total of 380.
                    intSum = intSum + intYs

                    Sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'"

                    Sqlstr = Sqlstr & EscapeSql(.Cell(i, 6).Text) & "'," & intYs & ")"

                    CNN.Execute(Sqlstr)

                End If

                If .Cell(i, 21).Tag = "4" Then
                    intYs = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    Sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'"

                    Sqlstr = Sqlstr & EscapeSql(.Cell(i, 6).Text) & "'," & intYs & ")"

                    CNN.Execute(Sqlstr)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    intYs = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    Sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    Sqlstr = Sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'"

                    Sqlstr = Sqlstr & EscapeSql(.Cell(i, 6).Text) & "'," & intYs & ")"

                    CNN.Execute(Sqlstr)
                End If
            Next

            ''单位工程
            Sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

            ' The unit total is intSum, which counts only the rows tagged 1, 2
            ' or 11.
            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'" & "单位工程" & "'," & intSum & ")"

            CNN.Execute(Sqlstr)

            ''整体
            intYs = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue

            ' The whole-project total comes straight from row 1's columns 17 and 18. It is not
            ' summed from the rows above.
            Sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

            Sqlstr = Sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'" & "整体工程" & "'," & intYs & ")"

            CNN.Execute(Sqlstr)

        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes one fixed 税金 row into td_OtherCost, with index code " 005", cost type '5' and the
    ''' all-zero GUID for both the manage node and the cost ID.
    ''' </summary>
    Public Function OutOtherCost() As Boolean
        Dim Sqlstr As String
        Dim proj_Execute, proj_Demo, proj_Monetary As String
        Dim proj_Design As String
        Dim proj_Tzgm As String

        proj_Execute = ""

        proj_Demo = ""

        proj_Monetary = ""

        proj_Design = ""

        proj_Tzgm = "0"

        ' Of the five values GetValueListEx can fill, only proj_Tzgm is used. It becomes
        ' otco_Formula and stays "0" if nothing is assigned to it.
        GetValueListEx(proj_Execute, proj_Demo, proj_Monetary, proj_Design, proj_Tzgm)

        Dim tempguid As String = "00000000-0000-0000-0000-000000000000"

        Sqlstr = "INSERT INTO  td_OtherCost (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula) values ("
        Sqlstr = Sqlstr & "'" & ZT_PGuid & "','" & tempguid & "','" & tempguid & "'"

        Sqlstr = Sqlstr & ",' 005', 1,'税金'"

        Sqlstr = Sqlstr & ",'5','" & EscapeSql(proj_Tzgm) & "')"

        CNN.Execute(Sqlstr)

        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so text stays inside the '...' literals of the concatenated SQL.
    ''' For example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class

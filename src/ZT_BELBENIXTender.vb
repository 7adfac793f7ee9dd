' Exports the tender held in the FXMQD.GridM and FCLK.GRID1 grids by running SQL INSERT statements
' through the shared connection CNN. The target is a file copied from ZT_MbPath to ZT_TempPath,
' which is then copied to the path the user chose. Button_Click drives a fixed sequence: project,
' version, management nodes, three permanent-works budget sections, temporary works, other items,
' provisional materials, cost summary, and finally the TenderFile stamp. Every row is keyed by
' ZT_PGuid. GUIDs written into each grid row's column 1 Tag tie sections together, so
' OutManageNode must run before OutBudgetNode and OutCostSum. Any missing part clears mysuccess.
Imports ADODB
Imports System.Data.OleDb

Public Class ZT_BELBENIXTender
    Dim mysuccess As Boolean '文件处理是否成功
    Dim myDataAdapter As OleDbDataAdapter '数据适配器
    Dim myDataSet As DataSet '数据集
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
    ''' <summary>
    ''' Set per exported row in OutBudgetNode. It holds "JDJS" when column 38 starts with that
    ''' marker and is an empty string otherwise, then goes into buno_AmountExp.
    ''' </summary>
    Dim jsbds As String

    ''' <summary>
    ''' Doubles every single quote so the text stays one SQL literal inside the surrounding quotes.
    ''' For example, a'b becomes a''b. Each grid text placed between quotes below passes through
    ''' here.
    ''' </summary>
    Private Function SqlStr(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the whole export and reports progress through Tenderfrm's ProgressBar1 and Label2.
    ''' mysuccess collects failures: a missing section shows a message and is skipped, and the
    ''' remaining sections are still exported.
    ''' </summary>
    Public Sub Button_Click()

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty or blank target path returns focus to the box and stops before anything is
        ' deleted or copied.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then Tenderfrm.TextBox1.Focus() : Exit Sub

        Dim Sign_ As Integer
        Dim ZT_Path As String
        ZT_Path = Tenderfrm.TextBox1.Text

        ' A project id that is already set is kept, so repeated exports reuse the same ZT_PGuid.
        ' Every row inserted below carries this id.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If

        ' The old output file is removed before any work starts. If the export then throws, no
        ' output file is left at this path.
        If My.Computer.FileSystem.FileExists(ZT_Path) Then
            My.Computer.FileSystem.DeleteFile(ZT_Path)
        End If

        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template is copied to the temp path before connectdatebase is called. The temp file
        ' is what ends up copied to ZT_Path.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' There is no Catch. An exception closes the connection in Finally and then propagates, so
        ' the copy to ZT_Path and the result messages below are skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutVerInfo()
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' The integer sign converts to the string "1" for the Tag comparison. The result is the
        ' first grid row with that sign, or -1.
        Sign_ = GetPositionBySign(1)
        If Sign_ <> -1 Then
            OutBudgetNode(Sign_)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Sign_ = GetPositionBySign(2)
        If Sign_ <> -1 Then
            OutBudgetNode(Sign_)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Sign_ = GetPositionBySign(11)
        If Sign_ <> -1 Then
            OutBudgetNode(Sign_)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        Sign_ = GetPositionBySign(4)
        If Sign_ <> -1 Then
            OutMeasuresNode(Sign_)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Sign_ = GetPositionBySign(5)
        If Sign_ <> -1 Then
            OutOtherNode(Sign_)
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
        ' Runs after all section inserts, stamping TenderFile with the area and the value
        ' EncryptStr returns for the project id.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90

        Finally
        ' Closes the connection on both the normal and the exception path, before the temp file is
        ' copied.
        Closeconnectdatebase()
        End Try
        ' The temp file is copied even when mysuccess is False. Only a successful run deletes the
        ' temp file and closes the form.
        FileCopy(ZT_TempPath, ZT_Path)

        Tenderfrm.ProgressBar1.Value = 100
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
    ''' Writes the single td_Project row. The eight text fields are passed to GetValueList6 and then
    ''' checked, so an empty ProjName clears mysuccess and skips the insert. Button_Click ignores
    ''' the False result and goes on with the other sections.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim SQLCommandText As String
        Dim ProjName As String = ""
        Dim ProjArea As String = ""
        Dim ProjCode As String = ""
        Dim WriteDate As String = ""
        Dim Investor As String = ""
        Dim WUnit As String = ""
        Dim Writer As String = ""
        Dim ProjUnit As String = ""
        GetValueList6(ProjName, ProjArea, ProjCode, WUnit, Writer, WriteDate, Investor, ProjUnit)
        If ProjName = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        ' ZT_AreaID is concatenated without quotes, so it must read as a number in SQL. proj_Type
        ' is fixed at 2, and the remaining values are matched to the column list by position.
        SQLCommandText = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        SQLCommandText += "'" & ZT_PGuid & "',"
        SQLCommandText += ZT_AreaID
        SQLCommandText += ",2"
        SQLCommandText += "," & "'" & SqlStr(WriteDate) & "','" & SqlStr(Writer) & "','" & SqlStr(ProjUnit) & "'"

        SQLCommandText += "," & "'" & SqlStr(WUnit) & "','" & SqlStr(ProjName) & "','" & SqlStr(Investor) & "')"

        CNN.Execute(SQLCommandText)
        Return True
    End Function

    ''' <summary>
    ''' Inserts one td_VerInfo row for the project with vein_Budget fixed at 3 and vein_Struct at 1.
    ''' The integers become text through string concatenation.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim SQLCommandText As String
        SQLCommandText = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        SQLCommandText += "'" & ZT_PGuid & "',"
        SQLCommandText += ZT_AreaID & ","
        SQLCommandText += 3 & ","
        SQLCommandText += 1 & ")"

        CNN.Execute(SQLCommandText)
        Return True
    End Function
    Public Function UpdateTenderFile() As Boolean
        Dim SQLCommandText As String
        ' The statement has no WHERE clause, so every row in TenderFile receives this area and
        ' FileSourceDJ value.
        SQLCommandText = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'" & ""
        CNN.Execute(SQLCommandText)
        Return True
    End Function
    ''' <summary>
    ''' Builds the management tree: a fixed root, one unit-project node, and one child per grid row
    ''' signed 1, 2 or 11. Ids written into the grid Tags here are later read back as
    ''' buno_ManageNodeID and cosu_ManageNodeID.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim SNum As Integer
        Dim SQLCommandText As String
        Dim AMCode, ASign As String
        Dim gu As System.Guid
        ' Row 1's column 1 Tag becomes the unit-project id. It is generated only when empty, so a
        ' second export reuses it.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            gu = System.Guid.NewGuid
            FXMQD.GridM.Cell(1, 1).Tag = gu.ToString.ToUpper
        End If

        AMCode = FXMQD.GridM.Cell(1, 1).Tag

        ' Opens the shared connection through connectdatebase when it is closed, so the inserts
        ' below always have an open connection.
        If CNN.State = ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If

        ' Root node: id is the all-zero GUID, with no parent and index code "001". The trailing
        ' flags set mano_Measures and mano_Other to 1.
        SQLCommandText = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQLCommandText += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        SQLCommandText += "(" & "'" & ZT_PGuid & "',"
        SQLCommandText += "'00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(SQLCommandText)

        ' Unit-project node under the root, with index code "001001". It is the parent of every
        ' section node inserted in the loop.
        SQLCommandText = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQLCommandText += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        SQLCommandText += "(" & "'" & ZT_PGuid & "','" & AMCode & "',"
        SQLCommandText += "'00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(SQLCommandText)


        ' Running ordinal of exported sections. It starts at 1 and goes up only for matching rows,
        ' so three matching rows get mano_Code 1, 2 and 3.
        SNum = 1

        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Column 21's Tag holds the section sign. Only rows signed 1, 2 or 11 become
                ' management nodes, which are the same three signs Button_Click exports as budget
                ' sections.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then

                    If .Cell(i, 1).Tag = "" Then
                        gu = System.Guid.NewGuid
                        .Cell(i, 1).Tag = gu.ToString.ToUpper
                    End If
                    ASign = .Cell(i, 1).Tag

                    SQLCommandText = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SQLCommandText += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    ' The index code is built by GetTreedxIndex from "001001" and the ordinal.
                    ' mano_SpecType receives the row's sign value unquoted.
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','" & ASign & "','" & AMCode & "','" & GetTreedxIndex("001001", SNum) & "'," & SNum
                    SQLCommandText += "," & "'" & SqlStr(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"

                    CNN.Execute(SQLCommandText)
                    SNum += 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Scans every grid row from row 0 and returns the first row whose column 21 Tag equals Asign,
    ''' or -1 when none matches.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer 'ASign表示标志值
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
    ''' Writes one budget section: the heading row at AIndex, then the rows that follow it. Each
    ''' row's level comes from its column 5 Tag. Each written row's parent is the last row seen one
    ''' level up.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim BudgetP As Double
        Dim IsTemp As Integer
        Dim K As Integer

        Dim SNum As Integer
        Dim AMCode As String
        Dim SQLCommandText As String
        Dim pid As String
        ' Per level, bpid keeps the id and bidx the index code of the most recent row at that
        ' level. tempdxs keeps the next sibling ordinal, and every level starts at 1. Levels must
        ' stay between 1 and 20, because SNum - 1 indexes these arrays.
        Dim bpid(20) As String
        Dim bidx(20) As String
        Dim tempdxs(20) As Integer
        Dim I_index As Integer
        For i = 0 To 19
            tempdxs(i) = 1
        Next
        With FXMQD.GridM
            AMCode = FXMQD.GridM.Cell(1, 1).Tag
            pid = .Cell(AIndex, 1).Tag
            Dim BudgetType As Integer
            ' A column 48 text of "1" sets buno_PonitBill to 1. The same test is repeated for each
            ' child row.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                BudgetType = 1
            Else
                BudgetType = 0
            End If
            SQLCommandText = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            SQLCommandText += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "','" & SqlStr(.Cell(AIndex, 10).Text) & "','1',0"
            SQLCommandText += ",'" & SqlStr(.Cell(AIndex, 20).Text) & "','" & SqlStr(.Cell(AIndex, 19).Text) & "','" & SqlStr(.Cell(AIndex, 7).Text) & "','" & SqlStr(.Cell(AIndex, 5).Text) & "'," & BudgetType & ")"

            CNN.Execute(SQLCommandText)

            ' The heading's level seeds the arrays: children one level deeper get the all-zero
            ' GUID as parent and derive their index codes from "001".
            SNum = Int(.Cell(AIndex, 5).Tag)
            bpid(SNum) = "00000000-0000-0000-0000-000000000000"
            bidx(SNum) = "001"
            ' Visits the ChildrenCount rows directly after AIndex, where ChildrenCount is read
            ' from the node that m_Root.FindNode returns for AIndex + 1.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                IsTemp = -1

                Dim TempSNum As Integer
                TempSNum = Int(.Cell(i + AIndex, 5).Tag)
                ' When the level rises back toward the root, the deeper counters reset to 1. For
                ' example, rows at levels 2, 3, 3, 2, 3 get ordinals 1, 1, 2, 2, 1.
                If SNum > TempSNum Then
                    For K = TempSNum + 1 To 19
                        tempdxs(K) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    BudgetType = 1
                Else
                    BudgetType = 0
                End If
                ' bpid and bidx are updated even for a row that is skipped below. The counter
                ' advances only for written rows, so a skipped row's ordinal is reused by the next
                ' written sibling.
                SNum = Int(.Cell(i + AIndex, 5).Tag)
                I_index = tempdxs(SNum)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                bpid(SNum) = .Cell(i + AIndex, 1).Tag
                bidx(SNum) = GetTreedxIndex(bidx(SNum - 1), I_index)
                ' IsTemp is 1 when code and name are present and column 12 is empty. It is 2 when
                ' column 12 has text and DEMC rejects column 23. Otherwise it stays -1 and the row
                ' is not written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    IsTemp = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    IsTemp = 2

                End If

                If IsTemp <> -1 Then
                    tempdxs(SNum) = I_index + 1
                    ' A zero quantity with no unit is exported as amount 1. With a unit, a zero
                    ' quantity stays 0.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 And .Cell(i + AIndex, 10).Text = "" Then
                        BudgetP = 1.0#
                    Else
                        BudgetP = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    Dim IsTenderMark As Integer
                    ' A row marked "暂定价项目" in column 23 is written with buno_BudgetType 1.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        IsTenderMark = 1
                    Else
                        IsTenderMark = 0
                    End If

                    ' Takes the text before the first "┊", and within that the text before the
                    ' first "┆". Only "JDJS" is kept, so "JDJS┆x┊y" gives "JDJS" and anything else
                    ' gives an empty string.
                    If .Cell(i + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(i + AIndex, 38).Text.Split("┊")(0).Split("┆").GetValue(0)
                        If jsbds = "JDJS" Then

                        Else
                            jsbds = ""
                        End If
                    Else
                        jsbds = ""
                    End If
                    ' Columns 15 and 16 are inserted as unquoted numbers, while the amount is
                    ' inserted as quoted text.
                    SQLCommandText = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    SQLCommandText += "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill,buno_BidPriceBudg,buno_EquPriceBudg,buno_AmountExp) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','" & .Cell(i + AIndex, 1).Tag & "','" & bpid(SNum - 1) & "','" & bidx(SNum) & "','" & SqlStr(.Cell(i + AIndex, 3).Text) & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "','" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & BudgetP & "'," & IsTemp
                    SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & IsTenderMark & ",'" & SqlStr(.Cell(i + AIndex, 19).Text) & "','" & SqlStr(.Cell(i + AIndex, 7).Text) & "','" & SqlStr(.Cell(i + AIndex, 5).Text) & "'," & BudgetType & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & ",'" & jsbds & "')"

                    CNN.Execute(SQLCommandText)
                End If

            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Same level walk as OutBudgetNode, but every row is attached to the all-zero management id. A
    ''' zero quantity becomes amount 1 whether or not a unit is set.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim BudgetP As Double
        Dim IsTemp As Integer

        Dim K As Integer
        Dim SNum As Integer
        Dim AMCode As String
        Dim SQLCommandText As String
        Dim bpid(20) As String
        Dim bidx(20) As String
        Dim tempdxs(20) As Integer
        Dim I_index As Integer
        For i = 0 To 19
            tempdxs(i) = 1
        Next

        With FXMQD.GridM
            ' Temporary-works nodes hang off no management node, so this all-zero GUID is used for
            ' both the heading and every child.
            AMCode = "00000000-0000-0000-0000-000000000000"
            SQLCommandText = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            SQLCommandText += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & AMCode & "','00000000-0000-0000-0000-000000000000','','001','" & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "'"
            SQLCommandText += ",'" & SqlStr(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlStr(.Cell(AIndex, 20).Text) & "','" & SqlStr(.Cell(AIndex, 19).Text) & "','" & SqlStr(.Cell(AIndex, 7).Text) & "','" & SqlStr(.Cell(AIndex, 5).Text) & "','4')"

            CNN.Execute(SQLCommandText)
            SNum = Int(.Cell(AIndex, 5).Tag)
            bpid(SNum) = "00000000-0000-0000-0000-000000000000"
            bidx(SNum) = "001"
            ' The loop shares OutBudgetNode's counter-reset and parent-lookup rules, so the level
            ' walk must stay the same in both.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                IsTemp = -1
                Dim TempSNum As Integer
                TempSNum = Int(.Cell(i + AIndex, 5).Tag)
                If SNum > TempSNum Then
                    For K = TempSNum + 1 To 19
                        tempdxs(K) = 1
                    Next
                End If
                SNum = Int(.Cell(i + AIndex, 5).Tag)
                I_index = tempdxs(SNum)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                bpid(SNum) = .Cell(i + AIndex, 1).Tag
                bidx(SNum) = GetTreedxIndex(bidx(SNum - 1), I_index)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    IsTemp = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    IsTemp = 2
                End If

                If IsTemp <> -1 Then
                    tempdxs(SNum) = I_index + 1
                    ' Unlike OutBudgetNode, the unit column is not checked here: every zero
                    ' quantity is written as 1.
                    If .Cell(i + AIndex, 12).DoubleValue = 0.0# Then
                        BudgetP = 1.0#
                    Else
                        BudgetP = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    SQLCommandText = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    SQLCommandText += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','" & AMCode & "','" & .Cell(i + AIndex, 1).Tag & "','" & bpid(SNum - 1) & "','" & bidx(SNum) & "','" & SqlStr(.Cell(i + AIndex, 3).Text) & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "'"
                    ' The child's meno_BudgetType is its own column 21 sign. The heading row is
                    ' always written with '4'.
                    SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & BudgetP & "'," & IsTemp & ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "','" & SqlStr(.Cell(i + AIndex, 19).Text) & "'" & ",'" & SqlStr(.Cell(i + AIndex, 7).Text) & "','" & SqlStr(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 21).Tag & "')"

                    CNN.Execute(SQLCommandText)
                End If

            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items tree under a fixed root named "根" with index "001". The heading row
    ''' becomes "001001", and the heading's grid Tag id is the parent of its first-level children.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        Dim BudgetP As Double
        Dim BudgetMoney As Double
        Dim TSMode As Integer

        Dim K As Integer
        Dim SNum As Integer
        Dim SQLCommandText As String
        Dim pid As String
        Dim bpid(20) As String
        Dim bidx(20) As String
        Dim tempdxs(20) As Integer
        Dim I_index As Integer
        For i = 0 To 19
            tempdxs(i) = 1
        Next

        With FXMQD.GridM
            ' td_OtherNode rows are not linked to a management node, so this all-zero GUID is
            ' their otno_ManageNodeID.
            pid = "00000000-0000-0000-0000-000000000000"
            SQLCommandText = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SQLCommandText += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            SQLCommandText += ",'根','1'"
            SQLCommandText += ",'',0,0)"
            CNN.Execute(SQLCommandText)

            ' The heading id is generated when empty and stored back in the grid, so repeated
            ' exports keep the same id.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            SQLCommandText = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SQLCommandText += "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "

            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlStr(.Cell(AIndex, 3).Text) & "','" & SqlStr(.Cell(AIndex, 6).Text) & "'"
            SQLCommandText += ",'" & SqlStr(.Cell(AIndex, 10).Text) & "','1'"
            SQLCommandText += ",'" & SqlStr(.Cell(AIndex, 20).Text) & "',5,2)"

            CNN.Execute(SQLCommandText)
            ' Unlike the other sections, the level walk starts from "001001". Children one level
            ' below the heading get index codes derived from it.
            SNum = Int(.Cell(AIndex, 5).Tag)
            bpid(SNum) = .Cell(AIndex, 1).Tag
            bidx(SNum) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Dim TempSNum As Integer
                TempSNum = Int(.Cell(i + AIndex, 5).Tag)
                If SNum > TempSNum Then
                    For K = TempSNum + 1 To 19
                        tempdxs(K) = 1
                    Next
                End If
                SNum = Int(.Cell(i + AIndex, 5).Tag)
                I_index = tempdxs(SNum)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                bpid(SNum) = .Cell(i + AIndex, 1).Tag
                bidx(SNum) = GetTreedxIndex(bidx(SNum - 1), I_index)

                ' Rows are written only when code and name are present and DEMC rejects column 23.
                ' Column 12 does not affect this choice.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    tempdxs(SNum) = I_index + 1
                    ' A zero quantity gives amount 1 and takes its price from column 17. Otherwise
                    ' the quantity is column 12 and the price comes from column 15.
                    If .Cell(i + AIndex, 12).DoubleValue = 0.0# Then
                        BudgetP = 1.0#
                        BudgetMoney = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        BudgetP = .Cell(i + AIndex, 12).DoubleValue
                        BudgetMoney = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' The column 21 Tag is converted to Integer here, so it must hold numeric
                    ' text.
                    TSMode = .Cell(i + AIndex, 21).Tag

                    ' Provisional-price rows are written with a price and otno_PaySign 1.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        SQLCommandText = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        SQLCommandText += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','" & .Cell(i + AIndex, 1).Tag & "','" & bpid(SNum - 1) & "','" & bidx(SNum) & "','" & SqlStr(.Cell(i + AIndex, 3).Text) & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "'"
                        SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & BudgetP & "'," & BudgetMoney
                        SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & TSMode & ",1)"
                    Else
                        ' Rows signed 53 also carry column 17 as otno_Total and use pay sign 1.
                        If .Cell(i + AIndex, 21).Tag = 53 Then
                            SQLCommandText = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            SQLCommandText += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','" & .Cell(i + AIndex, 1).Tag & "','" & bpid(SNum - 1) & "','" & bidx(SNum) & "','" & SqlStr(.Cell(i + AIndex, 3).Text) & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "'"
                            SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & BudgetP & "'," & BudgetMoney
                            SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & TSMode & ",1," & .Cell(i + AIndex, 17).DoubleValue & ")"
                        Else
                            ' All other rows are written with a null price and otno_PaySign 2.
                            SQLCommandText = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                            SQLCommandText += "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & pid & "','" & .Cell(i + AIndex, 1).Tag & "','" & bpid(SNum - 1) & "','" & bidx(SNum) & "','" & SqlStr(.Cell(i + AIndex, 3).Text) & "','" & SqlStr(.Cell(i + AIndex, 6).Text) & "'"
                            SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 10).Text) & "','" & BudgetP & "',null"
                            SQLCommandText += ",'" & SqlStr(.Cell(i + AIndex, 20).Text) & "'," & TSMode & ",2)"
                        End If
                    End If
                    CNN.Execute(SQLCommandText)
                End If
            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Exports every row of FCLK.GRID1 from row 1 whose provisional column reads "暂定价材料". Columns
    ''' are chosen through GRID_COL. bali_State is always 2 and bali_IsBudget always 0.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i, S_idx, BasicType As Integer
        Dim SQLCommandText As String
        With FCLK.GRID1
            S_idx = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' The material GUID is stored in the grid cell's text, so a later export
                    ' writes the same bali_BasicListID.
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If

                    BasicType = GetBasictypeByCode(.Cell(i, 1).Text)
                    SQLCommandText = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    SQLCommandText += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','" & SqlStr(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlStr(.Cell(i, 1).Text) & "','" & SqlStr(.Cell(i, 2).Text) & "'"
                    ' 用量 is inserted as quoted text, while column 8 is written unquoted as
                    ' bali_Price and column 7 as bali_PriceHyder.
                    SQLCommandText += ",'" & SqlStr(.Cell(i, 3).Text) & "','" & SqlStr(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    SQLCommandText += "," & BasicType & "," & S_idx & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlStr(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(SQLCommandText)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_CostSum row per section row plus two totals. Each row's total is column 17
    ''' plus column 18.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim SQLCommandText As String
        Dim TcbPrice As Double = 0 '投标合价
        Dim BudgetMoney As Double = 0 '标底合价
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Signs 1, 2 and 11 use cost type 1 and the row's own management id from
                ' OutManageNode. Their totals add up into TcbPrice.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    BudgetMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    TcbPrice += BudgetMoney
                    SQLCommandText = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlStr(.Cell(i, 6).Text) & "'," & BudgetMoney & ")"

                    CNN.Execute(SQLCommandText)
                End If
                ' Sign 4 rows are cost type 2 and sign 5 rows are cost type 3. Both use the
                ' all-zero id, matching their node tables.
                If .Cell(i, 21).Tag = "4" Then
                    BudgetMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SQLCommandText = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlStr(.Cell(i, 6).Text) & "'," & BudgetMoney & ")"
                    CNN.Execute(SQLCommandText)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    BudgetMoney = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    SQLCommandText = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    SQLCommandText += "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlStr(.Cell(i, 6).Text) & "'," & BudgetMoney & ")"
                    CNN.Execute(SQLCommandText)
                End If
            Next
            ' The unit-project total is the sum collected above. For example, sections totalling
            ' 100, 50 and 25 give 175.
            SQLCommandText = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SQLCommandText += "(" & "'" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & TcbPrice & ")"

            CNN.Execute(SQLCommandText)

            ' The whole-project total is not a sum: it is read directly from grid row 1's columns
            ' 17 and 18.
            BudgetMoney = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            SQLCommandText = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            SQLCommandText += "(" & "'" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & BudgetMoney & ")"
            CNN.Execute(SQLCommandText)

        End With
        Return True
    End Function

End Class

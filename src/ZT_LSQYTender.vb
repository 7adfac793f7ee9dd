' Exports the project open in the FXMQD and FCLK grids as a tender file. Button_Click copies a
' template to a temporary path and opens CNN, then calls the Out* methods in a fixed order, each
' of which builds INSERT statements from grid cells and runs them through CNN. Every row is keyed
' by ZT_PGuid. GUIDs written back into column-1 cell tags by earlier steps are read as manage-node
' IDs by later ones. Any step that cannot find its data clears mysuccess, and that flag decides
' whether the temporary file is deleted and the form closed.
Imports System.Data.OleDb

''' <summary>
''' 招标文件导出器
''' </summary>
Public Class ZT_LSQYTender

    ''' <summary>
    ''' Set to True at the start of each export; any Out* step or missing section clears it, and
    ''' Button_Click reads it only after every step has run.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Int32
    Private intCurrentCol As Int32
    ''' <summary>
    ''' Holds the formula tag found in column 38 of the current budget row; OutBudgetNode sets it
    ''' before each export and writes it to buno_AmountExp.
    ''' </summary>
    Private jsbds As String

    ''' <summary>
    ''' Doubles each single quote so user text can sit inside a '...' SQL literal, e.g. a'b becomes
    ''' a''b; every grid text that goes into a quoted value passes through here.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the whole export against the path typed in TextBox1, updating Label2 and ProgressBar1
    ''' as each section is written.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' An empty or blank path stops the export before any file is touched, and focus returns to
        ' the box.
        If Trim$(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim i As Int32
        Dim myPath As String = Tenderfrm.TextBox1.Text

        ' The project GUID is generated only once and then reused, so repeated exports in one
        ' session write the same project ID.
        If ZT_PGuid = "" Then ZT_PGuid = Guid.NewGuid.ToString.ToUpper

        ' An existing file at the target path is deleted first, so the later FileCopy to that path
        ' does not collide with an old file.
        If My.Computer.FileSystem.FileExists(myPath) Then
            My.Computer.FileSystem.DeleteFile(myPath)
        End If

        mysuccess = True

        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' Each export starts from a fresh copy of the template at ZT_MbPath, so rows from an
        ' earlier export are not carried over.
        FileCopy(ZT_MbPath, ZT_TempPath)

        connectdatebase()
        ' There is no Catch: an exception closes the connection in Finally and then propagates, so
        ' the copy to myPath and the result message below are skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20


        ' The Boolean result is ignored; a failed OutProject only clears mysuccess, and the
        ' remaining sections are still exported.
        OutProject()

        OutVerInfo()
        ' Must run before the section exports and OutCostSum, because it stores GUIDs in the
        ' column-1 tags that those methods read as manage-node IDs.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Finds the first grid row whose column-21 tag is "1", which is the building-works
        ' section; signs 2 and 11 below are looked up the same way.
        i = GetPositionBySign(1)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        i = GetPositionBySign(2)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        i = GetPositionBySign(11)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        i = GetPositionBySign(4)
        If i <> -1 Then
            OutMeasuresNode(i)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        i = GetPositionBySign(5)
        If i <> -1 Then
            OutOtherNode(i)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Materials come from the FCLK grid, not FXMQD, so this step needs no section row.
        OutBasicList()


        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()
        ' Runs after all inserts, while CNN is still open, to stamp the tender file with the area
        ' and the encoded project GUID.
        UpdateTenderFile()

        Tenderfrm.ProgressBar1.Value = 90

        Finally
            ' Closes the connection whether or not a step threw an exception.
            Closeconnectdatebase()
        End Try

        ' The temporary file is copied to the chosen path even when mysuccess is False, so a
        ' partial export still reaches the user's path.
        FileCopy(ZT_TempPath, myPath)

        Tenderfrm.ProgressBar1.Value = 100

        ' Only on success is the temporary file removed and the form closed and disposed; on
        ' failure both stay for another attempt.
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
    ''' Writes the single td_Project row from the values GetValueList6 returns, with proj_Type fixed
    ''' at 2 and the area taken from ZT_AreaID.
    ''' </summary>
    Function OutProject() As Boolean
        Dim myProjName, myProjCode, myWriteUnit, myWriter, myWriteDate, myInvestor As String
        Dim myValue2, myValue3 As String
        Dim mySql As String
        '先只有写一个工程文件下面才可以执行，否则不行。

        myProjName = ""
        myProjCode = ""
        myWriteUnit = ""
        myWriter = ""
        myWriteDate = ""
        myInvestor = ""
        myValue2 = ""
        myValue3 = ""

        ' Every variable is cleared to "" first, so a value GetValueList6 leaves unset is written
        ' as an empty string rather than left unassigned.
        GetValueList6(myWriteDate, myValue2, myValue3, myWriter, myProjName, myProjCode, myInvestor, myWriteUnit)
        ' The compile date is the only required field: without it no project row is written and
        ' the whole export is reported as failed.
        If myWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        ' ZT_AreaID is concatenated without quotes and must therefore be numeric text; every
        ' user-entered field is quoted through SqlText.
        mySql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values (" & _
               "'" & ZT_PGuid & "'," & ZT_AreaID & ",2" & _
               ",'" & SqlText(myProjCode) & "','" & SqlText(myProjName) & "','" & SqlText(myWriteUnit) & "'" & _
               ",'" & SqlText(myWriter) & "','" & SqlText(myWriteDate) & "','" & _
               SqlText(myInvestor) & "')"

        CNN.Execute(mySql)

        Return True
    End Function

    ''' <summary>
    ''' Adds the version row for this project, with vein_Budget fixed at 3 and vein_Struct fixed at
    ''' 1.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim mySql As String

        '2018.1.18永久置为1

        mySql = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values (" & _
            "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"


        CNN.Execute(mySql)

        Return True

    End Function

    ''' <summary>
    ''' Stamps the TenderFile table with the area and an EncryptStr value built from the project
    ''' GUID.
    ''' </summary>
    Function UpdateTenderFile() As Boolean

        Dim SQL As String

        ' The UPDATE has no WHERE clause, so it changes every row the template's TenderFile table
        ' holds.
        SQL = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";YOUR_FILE_SOURCE_SALT") & "'"
        CNN.Execute(SQL)

        Return True

    End Function

    ''' <summary>
    ''' Builds the td_ManageNode tree: a fixed all-zero root, one unit-project node keyed by grid
    ''' row 1, and one child per section row tagged 1, 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim myPosition As String
        Dim mySql As String
        Dim rootTdManagenodeID, ParentID As String
        Dim myGuid As System.Guid

        ' Row 1's tag becomes the unit-project node ID, and OutCostSum reuses it for the unit
        ' total, so it is created here if still empty.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            myGuid = Guid.NewGuid
            FXMQD.GridM.Cell(1, 1).Tag = myGuid.ToString.ToUpper
        End If
        ParentID = FXMQD.GridM.Cell(1, 1).Tag
        ' A closed connection (state 0) is reopened so the inserts below can run even if this
        ' method is called on its own.
        If CNN.State = 0 Then
            Call connectdatebase()
        End If
        '增加根节点
        '对应于临时的“全部工程文件”，不再和工程文件对应，对应于00000000-0000-0000-0000-000000000000
        rootTdManagenodeID = "00000000-0000-0000-0000-000000000000"
        ' Root node: IdxCode 001, empty parent, with the budget, measures and other flags set to
        ' 0, 1 and 1.
        mySql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mySql = mySql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        mySql = mySql & "('" & ZT_PGuid & "','" & rootTdManagenodeID & "','','001','','整体工程',0,0,0,0,1,1)"
        CNN.Execute(mySql)

        mySql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mySql = mySql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
        ' Unit-project node under the all-zero root, with IdxCode 001001 and type 1.
        mySql = mySql & "('" & ZT_PGuid & "','" & ParentID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0)"
        CNN.Execute(mySql)

        Dim mySn As Int32

        ' Sequence number for the section nodes; it rises only for qualifying rows, so the first
        ' three sections get 1, 2 and 3 whatever rows lie between them.
        mySn = 1 '序号，标准加三位

        With FXMQD.GridM
            ' Starts at row 2 because row 1 is the unit-project row already written above.
            For i = 2 To .Rows - 1
                '2018.1.15 添加列的选中建设工程，全部工程
                If (.Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11") Then

                    '21列为tag 1建筑工程2安装工程11建筑和安装工程4临时工程5其他费用

                    If .Cell(i, 1).Tag = "" Then
                        myGuid = Guid.NewGuid
                        .Cell(i, 1).Tag = myGuid.ToString.ToUpper
                    End If

                    myPosition = .Cell(i, 1).Tag '定位到一级节点的主键
                    mySql = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    mySql = mySql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other) values "
                    ' The IdxCode comes from GetTreedxIndex with the parent code 001001 and the
                    ' serial, and the serial itself goes to mano_Code.
                    mySql = mySql & "('" & ZT_PGuid & "','" & myPosition & "','" & ParentID & "','" & GetTreedxIndex("001001", mySn) & "'," & mySn
                    ' The section's sign (1, 2 or 11) is stored as mano_SpecType; the type is
                    ' fixed at 2 and the budget flag at 1.
                    mySql = mySql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0)"
                    CNN.Execute(mySql)
                    mySn = mySn + 1
                End If
            Next i
        End With

        Return True
    End Function

    ''' <summary>
    ''' Returns the index of the first row whose column-21 tag equals Asign, or -1 when no row
    ''' matches; integer arguments are compared as their string form.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Int32
        Dim inti As Int32
        With FXMQD.GridM
            ' The scan starts at row 0, and the first match wins, so a duplicate section sign
            ' later in the grid is never exported.
            For inti = 0 To .Rows - 1
                If .Cell(inti, 21).Tag = Asign Then
                    Return inti
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Exports one bill-of-quantities section: first the section row as the root of td_BudgetNode,
    ''' then its child rows as a tree whose parent IDs and index codes are rebuilt from each row's
    ''' level.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Int32) As Boolean
        Dim inti, i3 As Int32 '计数
        Dim myValue As Double '工程量
        Dim myParentLevel, nParentLevel, myLevel As Int32 '父级级别，节点级别
        ' The three arrays are indexed by level. For each level they hold the GUID of the last row
        ' seen at that level, its index code, and the next sequence number for that level.
        Dim LevelParentID(20) As String '上级父ID，数组
        Dim LevelParentDxCode(20) As String '上级父代小段序列号，数组
        Dim LevelChildDefaultMax(20) As Int32 '下级最大idx
        ' Only levels 0 to 19 start at 1, and child levels are read at level minus 1, so level
        ' tags must lie between 1 and 19.
        For inti = 0 To 19
            LevelChildDefaultMax(inti) = 1
        Next
        Dim MySql As String 'SQL语句串
        Dim IsPriceFlag As Int32 '暂定项目
        Dim ItemLeafFlag As Int32 '得到节点属性
        Dim MyGuid As String
        Dim myBuno_Type As Int32
        With FXMQD.GridM
            ' The section row's tag, set in OutManageNode, links every budget node of this section
            ' to its manage node.
            MyGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            '2018.05.17 星期四 添加暂定价标志
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                myBuno_Type = 1
            Else
                myBuno_Type = 0
            End If
            '写入永久工程量的父级节点
            MySql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            MySql = MySql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            ' The section row becomes the node with the all-zero ID, IdxCode 001, amount 1 and
            ' type 0, and its children hang beneath it.
            MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            MySql = MySql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0"
            MySql = MySql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & myBuno_Type & ")"
            CNN.Execute(MySql)

            ' The section's own level is the base, so its direct children read the all-zero ID and
            ' code 001 from this slot.
            myParentLevel = Int(.Cell(AIndex, 5).Tag)
            LevelParentID(myParentLevel) = "00000000-0000-0000-0000-000000000000"
            LevelParentDxCode(myParentLevel) = "001"   '小段序列号为下级对应父文件夹的小段
            ' Visits the rows directly after AIndex, as many as m_Root.FindNode(AIndex +
            ' 1).ChildrenCount reports, in grid order.
            For nParentLevel = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ItemLeafFlag = -1 '局部变量，在内部初始化
                myLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                ' myParentLevel still holds the previous row's level here. Moving up resets every
                ' deeper counter, so a new subtree numbers its children from 1 again.
                If myParentLevel > myLevel Then
                    For i3 = myLevel + 1 To 19
                        LevelChildDefaultMax(i3) = 1 '对于下级的最大idx，初始化为1
                    Next
                End If
                '2018.05.17 星期四 添加暂定价标志
                If Trim(.Cell(nParentLevel + AIndex, 48).Text) = "1" Then
                    myBuno_Type = 1
                Else
                    myBuno_Type = 0
                End If
                ' From here myParentLevel is this row's own level; it serves as the previous level
                ' on the next pass.
                myParentLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                ' Example: a section at level 1 with child rows at levels 2, 3, 3 and 2 gives
                ' sequence numbers 1, 1, 2 and 2. The reset before the last row puts level 3 back
                ' to 1.
                myValue = LevelChildDefaultMax(myParentLevel)
                If .Cell(nParentLevel + AIndex, 1).Tag = "" Then
                    .Cell(nParentLevel + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                LevelParentID(myParentLevel) = .Cell(nParentLevel + AIndex, 1).Tag '记录父级层次的ID 
                ' The index code is built from the code recorded one level up, so a row's code
                ' always extends its nearest shallower ancestor's code.
                LevelParentDxCode(myParentLevel) = GetTreedxIndex(LevelParentDxCode(myParentLevel - 1), myValue)
                ' A row with an index and a name but no quantity is exported with type 1. A row
                ' with a quantity is exported with type 2 unless DEMC accepts column 23. Any other
                ' row is skipped.
                If (.Cell(nParentLevel + AIndex, 3).Text <> "") And (.Cell(nParentLevel + AIndex, 6).Text <> "") And (.Cell(nParentLevel + AIndex, 12).Text = "") Then
                    ItemLeafFlag = 1
                ElseIf (.Cell(nParentLevel + AIndex, 3).Text <> "") And (.Cell(nParentLevel + AIndex, 6).Text <> "") And (.Cell(nParentLevel + AIndex, 12).Text <> "") And (Not DEMC(.Cell(nParentLevel + AIndex, 23).Text)) Then
                    '满足导出需求，且不是用基价形式输入、则也导出
                    ItemLeafFlag = 2
                End If

                ' The level counter advances only for exported rows, so skipped rows do not use up
                ' a sequence number.
                If ItemLeafFlag <> -1 Then
                    LevelChildDefaultMax(myParentLevel) = myValue + 1

                    ' A row with a zero quantity and no unit is written with amount 1; otherwise
                    ' the quantity in column 12 is used.
                    If (.Cell(nParentLevel + AIndex, 12).DoubleValue = 0) And (.Cell(nParentLevel + AIndex, 10).Text = "") Then
                        myValue = 1
                    Else
                        myValue = .Cell(nParentLevel + AIndex, 12).DoubleValue
                    End If

                    If .Cell(nParentLevel + AIndex, 23).Text = "暂定价项目" Then
                        IsPriceFlag = 1
                    Else
                        IsPriceFlag = 0
                    End If

                    ' Only the first piece of column 38, split at ┊ and then at ┆, is kept. It is
                    ' written only when it equals JDJS, so for example JDJS┆x┊y gives JDJS and any
                    ' other piece gives an empty string.
                    If .Cell(nParentLevel + AIndex, 38).Text <> "┊┊" Then
                        jsbds = .Cell(nParentLevel + AIndex, 38).Text.Split("┊").GetValue(0).Split("┆").GetValue(0)
                        Select Case jsbds
                            Case "JDJS"
                            Case Else
                                jsbds = ""
                        End Select
                    Else
                        jsbds = ""
                    End If


                    MySql = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    MySql = MySql & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill,buno_BidPriceBudg,buno_EquPriceBudg,buno_AmountExp) values "
                    ' The parent ID is the GUID recorded for the level just above, so the insert
                    ' depends on the rows having been visited in grid order.
                    MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(nParentLevel + AIndex, 1).Tag & "','" & LevelParentID(myParentLevel - 1) & "','" & LevelParentDxCode(myParentLevel) & "','" & SqlText(.Cell(nParentLevel + AIndex, 3).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 6).Text)
                    MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 10).Text) & "','" & myValue & "'," & ItemLeafFlag
                    MySql = MySql & ",'" & SqlText(.Cell(nParentLevel + AIndex, 20).Text) & "'," & IsPriceFlag & ",'" & SqlText(.Cell(nParentLevel + AIndex, 19).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 7).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 5).Text)
                    MySql = MySql & "'," & myBuno_Type & "," & .Cell(nParentLevel + AIndex, 15).DoubleValue & "," & .Cell(nParentLevel + AIndex, 16).DoubleValue & ",'" & jsbds & "'" & ")"
                    CNN.Execute(MySql)
                End If
            Next nParentLevel
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the temporary-works section into td_MeasuresNode, using the same level walk and
    ''' numbering as OutBudgetNode.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Int32) As Boolean
        Dim i As Int32                  '计数
        Dim myValue As Double               '工程量
        Dim myParentLevel, nParentLevel, myLevel As Int32 '父级级别，节点级别
        Dim LevelParentID(20) As String
        Dim LevelParentDxCode(20) As String '上级父代小段序列号，数组
        Dim LevelChildDefaultMax(20) As Int32  '下级最大idx
        For i = 0 To 19
            LevelChildDefaultMax(i) = 1
        Next
        Dim MySql As String
        Dim ItemLeafFlag As Int32 '得到节点属性

        Dim MyGuid As String
        With FXMQD.GridM
            '第一步，在工程量表里面加根节点
            MyGuid = "00000000-0000-0000-0000-000000000000"
            ' All measures rows share the all-zero manage-node ID. The root takes its text from
            ' the section row and has budget type 4.
            MySql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            MySql = MySql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
            MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            MySql = MySql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "','4')"

            CNN.Execute(MySql)

            '第二步，开始导入具体的工程量
            myParentLevel = Int(.Cell(AIndex, 5).Tag)
            LevelParentID(myParentLevel) = "00000000-0000-0000-0000-000000000000"
            LevelParentDxCode(myParentLevel) = "001"   '小段序列号为下级对应父文件夹的小段
            ' Same walk as in OutBudgetNode: deeper counters reset when the level rises, and only
            ' exported rows advance the counter.
            For nParentLevel = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ItemLeafFlag = -1
                myLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                If myParentLevel > myLevel Then
                    For i = myLevel + 1 To 19
                        LevelChildDefaultMax(i) = 1 '对于下级的最大idx，初始化为1
                    Next
                End If
                myParentLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                myValue = LevelChildDefaultMax(myParentLevel)
                If .Cell(nParentLevel + AIndex, 1).Tag = "" Then
                    .Cell(nParentLevel + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                LevelParentID(myParentLevel) = .Cell(nParentLevel + AIndex, 1).Tag
                LevelParentDxCode(myParentLevel) = GetTreedxIndex(LevelParentDxCode(myParentLevel - 1), myValue)
                If (.Cell(nParentLevel + AIndex, 3).Text <> "") And (.Cell(nParentLevel + AIndex, 6).Text <> "") And (.Cell(nParentLevel + AIndex, 12).Text = "") Then
                    ItemLeafFlag = 1
                ElseIf (.Cell(nParentLevel + AIndex, 3).Text <> "") And (.Cell(nParentLevel + AIndex, 6).Text <> "") And (.Cell(nParentLevel + AIndex, 12).Text <> "") And (Not DEMC(.Cell(nParentLevel + AIndex, 23).Text)) Then
                    ItemLeafFlag = 2
                End If
                If ItemLeafFlag <> -1 Then
                    LevelChildDefaultMax(myParentLevel) = myValue + 1
                    ' Unlike the budget export, any zero quantity becomes amount 1, whether or not
                    ' a unit is given.
                    If .Cell(nParentLevel + AIndex, 12).DoubleValue = 0 Then
                        myValue = 1
                    Else
                        myValue = .Cell(nParentLevel + AIndex, 12).DoubleValue
                    End If

                    MySql = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    MySql = MySql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code,meno_BudgetType) values "
                    MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(nParentLevel + AIndex, 1).Tag & "','" & LevelParentID(myParentLevel - 1) & "','" & LevelParentDxCode(myParentLevel) & "','" & SqlText(.Cell(nParentLevel + AIndex, 3).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 6).Text)
                    MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 10).Text) & "','" & myValue & "'," & ItemLeafFlag
                    MySql = MySql & ",'" & SqlText(.Cell(nParentLevel + AIndex, 20).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 19).Text)
                    MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 7).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 5).Text)
                    ' Each row's column-21 tag is stored as meno_BudgetType.
                    MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 21).Tag) & "')"
                    CNN.Execute(MySql)
                End If
            Next nParentLevel
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the other-items section into td_OtherNode under a fixed root, with the section row
    ''' as the only level-one node and its child rows nested beneath it.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Int32) As Boolean
        Dim i As Int32                  '计数
        Dim myValue As Double               '工程量
        Dim myParentLevel, nParentLevel, myLevel As Int32 '父级级别，节点级别
        Dim LevelParentID(20) As String
        Dim LevelParentDxCode(20) As String '上级父代小段序列号，数组
        Dim LevelChildDefaultMax(20) As Int32  '下级最大idx
        For i = 0 To 19
            LevelChildDefaultMax(i) = 1
        Next
        Dim MySql As String
        Dim myPrice As Double   '其他费用工程量单价
        Dim myPaysign As Int32 '其他费用划分---相应的节点类型

        With FXMQD.GridM
            '第一步：在投标书的工程量表加根节点
            Dim MyGuid As String
            MyGuid = "00000000-0000-0000-0000-000000000000"
            ' The fixed root has code 001 and the all-zero ID, with both type and pay sign set to
            ' 0.
            MySql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            MySql = MySql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            MySql = MySql & ",'根','1'"
            MySql = MySql & ",'',0,0)"
            CNN.Execute(MySql)

            '第二步：其他项目费用表
            If .Cell(AIndex, 1).Tag = "" Then
                ' The section row needs a GUID here because it becomes the parent of every direct
                ' child.
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If

            ' The section row is written under the root with IdxCode 001001, type 5 and pay sign
            ' 2.
            MySql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            MySql = MySql & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            MySql = MySql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"
            MySql = MySql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(MySql)

            '第三步：开始导入其他项目具体

            '定位根节点
            '接下来层次归零
            myParentLevel = Int(.Cell(AIndex, 5).Tag)
            ' Children start from the section's ID and from code 001001 rather than from the root,
            ' so their codes extend 001001.
            LevelParentID(myParentLevel) = .Cell(AIndex, 1).Tag
            LevelParentDxCode(myParentLevel) = "001001"
            '本节点子节点
            For nParentLevel = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                myLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                If myParentLevel > myLevel Then
                    For i = myLevel + 1 To 19
                        LevelChildDefaultMax(i) = 1 '对于下级的最大idx，初始化为1
                    Next
                End If
                myParentLevel = Int(.Cell(nParentLevel + AIndex, 5).Tag)
                myValue = LevelChildDefaultMax(myParentLevel)
                If .Cell(nParentLevel + AIndex, 1).Tag = "" Then
                    .Cell(nParentLevel + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                LevelParentID(myParentLevel) = .Cell(nParentLevel + AIndex, 1).Tag
                LevelParentDxCode(myParentLevel) = GetTreedxIndex(LevelParentDxCode(myParentLevel - 1), myValue)
                ' A row is exported when it has an index and a name and DEMC does not accept
                ' column 23; a row with no quantity is not skipped.
                If (.Cell(nParentLevel + AIndex, 3).Text <> "") And (.Cell(nParentLevel + AIndex, 6).Text <> "") And (Not DEMC(.Cell(nParentLevel + AIndex, 23).Text)) Then

                    LevelChildDefaultMax(myParentLevel) = myValue + 1
                    ' Example: a row with no quantity gets amount 1 and takes its price from
                    ' column 17. A row with quantity 3 takes its price from column 15.
                    If .Cell(nParentLevel + AIndex, 12).DoubleValue = 0 Then
                        myValue = 1
                        myPrice = .Cell(nParentLevel + AIndex, 17).DoubleValue
                    Else
                        myValue = .Cell(nParentLevel + AIndex, 12).DoubleValue
                        myPrice = .Cell(nParentLevel + AIndex, 15).DoubleValue
                    End If
                    ' The column-21 tag is converted to Int32, so every exported row must have a
                    ' numeric tag here.
                    myPaysign = .Cell(nParentLevel + AIndex, 21).Tag
                    If .Cell(nParentLevel + AIndex, 23).Text = "暂定价项目" Then
                        ' Provisional-price rows store the tag as otno_Type with pay sign 1.
                        MySql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        MySql = MySql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(nParentLevel + AIndex, 1).Tag & "','" & LevelParentID(myParentLevel - 1) & "','" & LevelParentDxCode(myParentLevel) & "','" & SqlText(.Cell(nParentLevel + AIndex, 3).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 6).Text)
                        MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 10).Text) & "','" & myValue & "'," & myPrice
                        MySql = MySql & ",'" & SqlText(.Cell(nParentLevel + AIndex, 20).Text) & "'," & myPaysign & ",1)"

                    ' Rows tagged 53 also get pay sign 1 and in addition store column 17 as
                    ' otno_Total.
                    ElseIf .Cell(nParentLevel + AIndex, 21).Tag = 53 Then
                        MySql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        MySql = MySql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(nParentLevel + AIndex, 1).Tag & "','" & LevelParentID(myParentLevel - 1) & "','" & LevelParentDxCode(myParentLevel) & "','" & SqlText(.Cell(nParentLevel + AIndex, 3).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 6).Text)
                        MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 10).Text) & "','" & myValue & "'," & myPrice
                        MySql = MySql & ",'" & SqlText(.Cell(nParentLevel + AIndex, 20).Text) & "'," & myPaysign & ",1," & .Cell(nParentLevel + AIndex, 17).DoubleValue & ")"
                    Else
                        ' All other rows are written with a null price and pay sign 2.
                        MySql = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        MySql = MySql & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        MySql = MySql & "('" & ZT_PGuid & "','" & MyGuid & "','" & .Cell(nParentLevel + AIndex, 1).Tag & "','" & LevelParentID(myParentLevel - 1) & "','" & LevelParentDxCode(myParentLevel) & "','" & SqlText(.Cell(nParentLevel + AIndex, 3).Text) & "','" & SqlText(.Cell(nParentLevel + AIndex, 6).Text)
                        MySql = MySql & "','" & SqlText(.Cell(nParentLevel + AIndex, 10).Text) & "','" & myValue & "',null"
                        MySql = MySql & ",'" & SqlText(.Cell(nParentLevel + AIndex, 20).Text) & "'," & myPaysign & ",2)"
                    End If
                    CNN.Execute(MySql)
                End If
            Next nParentLevel
        End With
        Return True
    End Function

    '导出招标需要的材料价格
    Function OutBasicList() As Boolean
        ' Writes to td_BasicList each material row in FCLK.GRID1 that is marked as a
        ' provisional-price material; columns are found through GRID_COL by header text.
        Dim inti As Int32, myBalaType As Int32
        Dim MySql As String


        With FCLK.GRID1
            myBalaType = 2 ' 一般材料
            For inti = 1 To .Rows - 1
                ' Row 0 is skipped, and only rows whose provisional-material column reads 暂定价材料
                ' are exported.
                If .Cell(inti, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' A missing GUID is generated and written back into the grid, so repeated
                    ' exports reuse the same material ID.
                    If .Cell(inti, GRID_COL("招标材料GUID")).Text = "" Then
                        Dim myGuid As Guid
                        myGuid = Guid.NewGuid
                        .Cell(inti, GRID_COL("招标材料GUID")).Text = myGuid.ToString.ToUpper
                    End If
                    ' The material type comes from GetBasictypeByCode on the code in column 1, so
                    ' the initial value of 2 set above never reaches the insert.
                    myBalaType = GetBasictypeByCode(.Cell(inti, 1).Text)
                    MySql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    MySql = MySql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ' The amount is quoted as text while the price (column 8) and price-hyder
                    ' (column 7) values are numeric; the state is fixed at 2 and the budget flag
                    ' at 0.
                    MySql = MySql & "('" & ZT_PGuid & "','" & SqlText(.Cell(inti, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(inti, 1).Text) & "','" & SqlText(.Cell(inti, 2).Text) & "'"
                    MySql = MySql & ",'" & SqlText(.Cell(inti, 3).Text) & "','" & SqlText(.Cell(inti, 4).Text) & "', '" & .Cell(inti, GRID_COL("用量")).DoubleValue & "'," & .Cell(inti, 8).DoubleValue
                    MySql = MySql & "," & myBalaType & "," & 2 & ",0," & .Cell(inti, 7).DoubleValue & ",'" & SqlText(.Cell(inti, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(MySql)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes td_CostSum: one line per section row with its column 17 plus column 18 total, then a
    ''' unit-project line and a whole-project line.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim inti As Int32
        Dim myTotal As Double
        Dim MySql As String
        '建立导出的汇总直接费合计
        Dim myTotalDirect As Double = 0
        myTotal = 0
        With FXMQD.GridM
            For inti = 1 To .Rows - 1
                ' Sections tagged 1, 2 or 11 are written as cost type 1 under their own
                ' manage-node GUID, and they are the only rows that feed myTotalDirect.
                If (.Cell(inti, 21).Tag = "1") Or (.Cell(inti, 21).Tag = "2") Or (.Cell(inti, 21).Tag = "11") Then

                    myTotal = .Cell(inti, 17).DoubleValue + .Cell(inti, 18).DoubleValue
                    myTotalDirect = myTotalDirect + myTotal    '累加节点合价
                    MySql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    MySql = MySql & "('" & ZT_PGuid & "','" & .Cell(inti, 1).Tag & "',1,'" & SqlText(.Cell(inti, 6).Text)
                    MySql = MySql & "'," & myTotal & ")"

                    CNN.Execute(MySql)

                End If

                '如果是措施项目，则也加入合计数组，进入直接费
                If (.Cell(inti, 21).Tag = "4") Then
                    ' A temporary-works row is written as cost type 2 under the all-zero ID; its
                    ' total is not added to myTotalDirect.
                    myTotal = .Cell(inti, 17).DoubleValue + .Cell(inti, 18).DoubleValue

                    MySql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    MySql = MySql & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(inti, 6).Text)
                    MySql = MySql & "'," & myTotal & ")"
                    CNN.Execute(MySql)

                End If


                ' An other-items row is written as cost type 3 under the all-zero ID.
                If (.Cell(inti, 21).Tag = "5") Then
                    '其他项目费
                    myTotal = .Cell(inti, 17).DoubleValue + .Cell(inti, 18).DoubleValue

                    MySql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    MySql = MySql & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(inti, 6).Text)
                    MySql = MySql & "'," & myTotal & ")"
                    CNN.Execute(MySql)

                End If
            Next inti
            ' The unit-project line sums only the section rows, e.g. sections totalling 100 + 20
            ' and 50 + 0 give 170, and uses row 1's GUID from OutManageNode.
            MySql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            MySql = MySql & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & myTotalDirect
            MySql = MySql & ")"
            CNN.Execute(MySql)

            ' The whole-project total is read directly from row 1's columns 17 and 18, not summed
            ' from the lines above.
            myTotal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue

            MySql = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            MySql = MySql & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'整体工程'," & myTotal
            MySql = MySql & ")"
            CNN.Execute(MySql)
        End With

        Return True
    End Function

End Class

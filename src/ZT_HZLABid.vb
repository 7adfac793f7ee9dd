' Exports the current bid estimate into a copy of a template database. Button_Click copies the
' template to a temporary path, opens the shared connection CNN and calls the Out* writers in a
' fixed order. Each writer reads the FlexCell grids of FXMQD, FCLK, FJXK or FHNTK and issues one
' INSERT per exported row, and every INSERT carries the project GUID ZT_PGuid. Section rows of
' FXMQD.GridM are recognised by the sign in the tag of column 21: 1, 2 and 11 go to OutBudgetNode,
' 4 to OutMeasuresNode and 5 to OutOtherNode. Tree nodes come from m_Root.FindNode, whose index is
' the grid row plus one. Several writers give a row a GUID in the tag of column 1 when it is
' empty, and later writers read those tags, so the call order in Button_Click matters.
Imports FlexCell
Imports ADODB

Public Class ZT_HZLABid
    ''' <summary>
    ''' Set True at the start of each export and set False only by OutBidInfo when the edit date is
    ''' blank; Button_Click reads it after all steps to choose between the success path and the
    ''' failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Scans every row of FXMQD.GridM from row 0 and returns the first row whose column 21 tag
    ''' equals Asign, or -1 when none does. Callers pass integers such as 1, which convert to the
    ''' string "1" for the comparison, so a sign found at rows 5 and 9 yields 5.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim IGridM As FlexCell.Grid = FXMQD.GridM
        Dim i As Integer
        For i = 0 To IGridM.Rows - 1
            If IGridM.Cell(i, 21).Tag = Asign Then
                Return i
            End If
        Next
        IGridM = Nothing
        Return -1
    End Function

    ''' <summary>
    ''' Runs the whole export to the path typed in TextBox1. A blank or whitespace-only path only
    ''' moves focus back to the box. Otherwise any file already at the target path is deleted before
    ''' any work starts, and the target is written only by the final copy, so a run that stops part
    ''' way leaves no file there.
    ''' </summary>
    Public Sub Button_Click()
        Dim Atext As String
        Dim i As Integer
        Dim Atemp As String
        Atext = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(Atext) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' The project GUID is created only when empty and then reused, so every row written in
        ' this run carries the same project id, as do rows of later runs while ZT_PGuid stays set.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper
        End If
        If My.Computer.FileSystem.FileExists(Atext) Then
            My.Computer.FileSystem.DeleteFile(Atext)

        End If
        ' Reset before the steps run; OutBidInfo is the only step shown here that clears it.
        mysuccess = True
        '打开模板文件
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template is copied to the temporary path before the connection is opened, and the
        ' same temporary file is copied to the target path once all steps have run.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' A failing step closes the connection and is rethrown, so this method is left before
        ' the temporary copy is removed.
        OutProject()
        OutVerInfo()

        ' These three calls, together with CLSJCL.qddjfxb below, run before any section is
        ' written, so the writers read the grid values present after they return.
        CLCXJS.Jsdjhejzj()
        CompelseBasic()

        CLSJCL.qddjfxb()
        '########################################
        ' 项目划分表
        '########################################
        OutManageNode()

        '########################################
        ' 永久工程量清单表-建设工程
        '########################################
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' OutManageNode, called just above, gives each section row of sign 1, 2 or 11 a GUID in
        ' its column 1 tag, which OutBudgetNode, OutCostSum and the analysis writers then read as
        ' the manage-node id. Each section is found by its sign and skipped when absent; a sign
        ' that appears on several rows is exported only for its first row.
        i = GetPositionBySign(1)
        If i <> -1 Then
            OutBudgetNode(i)
        End If

        '########################################
        ' 永久工程量清单表-机电设备及安装工程
        '########################################
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        i = GetPositionBySign(2)
        If i <> -1 Then
            OutBudgetNode(i)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        i = GetPositionBySign(11)
        If i <> -1 Then
            OutBudgetNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' Sign 4 goes to OutMeasuresNode and sign 5 to OutOtherNode, which write their own tables
        ' and build parents differently from OutBudgetNode.
        i = GetPositionBySign(4)
        If i <> -1 Then
            OutMeasuresNode(i)
        End If

        '########################################
        ' 其他项目清单表
        '########################################
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        i = GetPositionBySign(5)
        If i <> -1 Then
            OutOtherNode(i)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo may return False after clearing mysuccess; its return value is not checked
        ' here, so the remaining steps still run and the outcome is decided only after they
        ' finish.
        OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' This writer gives GUIDs to the column 1 tags of the material, machine and concrete
        ' grids. The concrete and machinery analyses later write those same tags as their row ids,
        ' so the ids agree across tables only when they run after it.
        OutBasicListFX_Bid()
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()
        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()
        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()
        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()
        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()
        ' Runs last inside the Try, after every INSERT has been issued.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            Throw
        End Try

        Closeconnectdatebase()
        ' The temporary file is copied to the target even when mysuccess is False. Only the
        ' success path deletes the temporary copy and closes the form, so after a failure both
        ' files remain and the form stays open.
        FileCopy(ZT_TempPath, Atext)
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
    ''' Inserts the single project row keyed by ZT_PGuid, with type 2 and the project name read
    ''' through GetPValuebyCode("GCMC"); the name goes through SqlText because it sits inside
    ''' quotes.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim ASQL As String

        ASQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        ASQL = ASQL & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(ASQL)
        Return True
    End Function
    ''' <summary>
    ''' Inserts the version row. ZT_AreaID is concatenated without quotes, so it must hold a numeric
    ''' value; budget 3 and struct 1 are constants.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim ASQL As String

        ASQL = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        ASQL = ASQL & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(ASQL)
        Return True
    End Function
    ''' <summary>
    ''' Rewrites the bid-info fields with the four strings handed to GetValueList. The UPDATE has no
    ''' WHERE clause, so it sets these values, the project id included, on every row of td_BidInfo.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim edittime As String
        Dim name As String
        Dim corporate As String
        Dim writer As String
        Dim Aunit As String
        Dim ASQL As String
        edittime = ""
        name = ""
        corporate = ""
        writer = ""
        GetValueList(edittime, name, corporate, writer)
        ASQL = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(name) & "'"
        ASQL = ASQL & ",biin_Corporate='" & SqlText(corporate) & "',biin_Writer='" & SqlText(writer) & "'"
        ASQL = ASQL & ",biin_WriteDate='" & SqlText(edittime) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(ASQL)
        Return True
    End Function
    ''' <summary>
    ''' Stores the project name, passed through EncryptStr, in FileSource; with no WHERE clause
    ''' every row of BidFile receives it.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim ASQL As String
        Dim name As String
        name = GetPValuebyCode("GCMC")
        ASQL = "update BidFile set FileSource='" & EncryptStr(name) & "'"
        CNN.Execute(ASQL)
        Return True
    End Function
    ''' <summary>
    ''' Writes the manage-node tree. A whole-project root has the all-zero id and code 001, one unit
    ''' row under it has the tag of row 1 column 1 as id and code 001001, and each section of sign
    ''' 1, 2 or 11 becomes a child of the unit row. Each row's total is column 17 plus column 18 of
    ''' its grid row, so the root and the unit row both carry row 1's total.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim ASQL As String
        Dim Aunit As String
        Dim l As Integer
        Dim aLevel As Integer
        Dim AGuid As String
        Dim ParentGuid As String
        Dim ParentID As String
        Dim ANode As Node

        ' ParentID is the unit row's id and the parent of every section row written in the loop
        ' below.
        ParentID = FXMQD.GridM.Cell(1, 1).Tag
        ' The shared connection is reopened here only when it is closed.
        If CNN.State = ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If
        ASQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ASQL = ASQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ASQL)

        ASQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ASQL = ASQL & "('" & ZT_PGuid & "','" & ParentID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(ASQL)
        Dim index As Integer
        index = 1
        With FXMQD.GridM
            ' Rows start at 2 because row 1 is the unit row written above. Sections of sign 4 and
            ' 5 are left out of this tree.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A section without an id receives a new upper-case GUID here, and that tag is
                    ' the manage-node id that the section writers and OutCostSum read later.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    AGuid = .Cell(i, 1).Tag
                    ASQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    ASQL = ASQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ' index counts only the exported sections, so it gives both the sibling
                    ' position handed to GetTreedxIndex under 001001 and the mano_Code. Sections
                    ' at rows 2, 7 and 12 receive 1, 2 and 3 whatever rows lie between. The sign
                    ' itself is stored as mano_SpecType.
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & AGuid & "','" & ParentID & "','" & GetTreedxIndex("001001", index) & "'," & index
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(ASQL)
                    index = index + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one bill-of-quantities section and the rows beneath it to td_BudgetNode_Bid. The
    ''' section row at AIndex becomes the tree root with the all-zero id and code 001, and every
    ''' exported child carries the section's column 1 tag as manage-node id. The children are the
    ''' rows from AIndex + 1 on, as many as the ChildrenCount of tree node AIndex + 1. Each child's
    ''' parent and index code are rebuilt from its level in the tag of column 5.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        Dim l As Integer
        Dim i As Integer
        Dim ALevel As Integer
        Dim AGuid As String
        ' Per-level state indexed by level: ALstGuid holds the id of the last row seen at that
        ' level, ParentGuid its index code, and ALstLevel the next sibling number for that level.
        ' With 21 slots, and ALevel - 1 also read, levels must lie between 1 and 20.
        Dim ALstGuid As String() = New String(20) {}
        Dim ParentGuid As String() = New String(20) {}
        Dim ALstLevel As Integer() = New Integer(20) {}
        Dim IVery As Integer
        Dim AIdx As Integer
        Dim ATemp As Integer
        Dim ACoeff As Double
        Dim ABidHyder As Double
        Dim AEquHyder As Double
        Dim IDemc As Integer
        Dim APeiHe As Integer
        For i = 0 To 19
            ALstLevel(i) = 1
        Next
        With FXMQD.GridM
            Dim Afx_ManageNodeID As String
            Afx_ManageNodeID = FXMQD.GridM.Cell(1, 1).Tag
            AGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                APeiHe = 1
            Else
                APeiHe = 0
            End If

            ASQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            ASQL = ASQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            ASQL = ASQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section row gets the all-zero id, an empty parent, amount '1', type 0 and zero
            ' hyder prices, and its prices and totals come from columns 15 to 18 of the section
            ' row.
            ASQL = ASQL & "('" & ZT_PGuid & "','" & AGuid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            ASQL = ASQL & "','" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1" & "',0,0,0"
            ASQL = ASQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            ASQL = ASQL & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "'"
            ASQL = ASQL & ",'" & SqlText(.Cell(AIndex, 5).Text) & "','" & .Cell(AIndex, 33).Tag & "')"
            CNN.Execute(ASQL)
            ' The section's own level is seeded with the all-zero id and code 001, so a child one
            ' level deeper gets the section as parent and a code derived from 001.
            ALevel = Int(.Cell(AIndex, 5).Tag)
            ALstGuid(ALevel) = "00000000-0000-0000-0000-000000000000"
            ParentGuid(ALevel) = "001"
            ' FindNode takes the grid row plus one, so node AIndex + 1 is the section's own node.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                IVery = -1
                ATemp = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving up to a shallower level resets the sibling counters of every deeper level
                ' to 1, so a new branch numbers its children from 1 again. Example, with all rows
                ' exported: after rows at levels 2, 3 and 3 the level 3 counter is 3; a following
                ' level 2 row resets it, and the next level 3 row gets 1.
                If ALevel > ATemp Then
                    For l = ATemp + 1 To 19
                        ALstLevel(l) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    APeiHe = 1
                Else
                    APeiHe = 0
                End If
                ALevel = Int(.Cell(i + AIndex, 5).Tag)
                ' AIdx is read before it is known whether the row is exported, and ALstGuid and
                ' ParentGuid are updated for skipped rows too, so a skipped row still becomes the
                ' parent of the rows below it. The counter advances only when the row is exported.
                AIdx = ALstLevel(ALevel)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                End If
                ALstGuid(ALevel) = .Cell(i + AIndex, 1).Tag
                ParentGuid(ALevel) = GetTreedxIndex(ParentGuid(ALevel - 1), AIdx)
                ' IVery becomes buno_Type. It is 1 for a row with an index in column 3 and a name
                ' in column 6 but no quantity in column 12, and 2 for such a row with a quantity
                ' when DEMC returns False for column 23. Any other row stays at -1 and is not
                ' written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    IVery = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    IVery = 2
                End If
                If IVery <> -1 Then
                    ABidHyder = 0
                    AEquHyder = 0
                    ALstLevel(ALevel) = AIdx + 1
                    ' An empty or zero quantity is written as amount 1, while a quantity of 2.5 is
                    ' written as 2.5; the amount is concatenated inside quotes.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        ACoeff = 1
                    Else
                        ACoeff = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        IDemc = 1
                    Else
                        IDemc = 0
                    End If
                    ' The column 17 tag holds comma-separated values. With at least two parts the
                    ' first becomes the bid hyder price, and with at least four the third becomes
                    ' the equipment hyder price. Example: "12.5,a,3.2,b" gives 12.5 and 3.2, while
                    ' "12.5,a" gives 12.5 and 0.
                    If .Cell(i + AIndex, 17).Tag.Split(","c).Length > 1 Then
                        ABidHyder = Val(.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(0))
                    End If
                    If .Cell(i + AIndex, 17).Tag.Split(","c).Length > 3 Then
                        AEquHyder = Val(.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(2))
                    End If
                    ASQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ASQL = ASQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    ASQL = ASQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & AGuid & "','" & .Cell(i + AIndex, 1).Tag
                    ASQL = ASQL & "','" & ALstGuid(ALevel - 1) & "','" & ParentGuid(ALevel) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                    ASQL = ASQL & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & ACoeff & "'," & IVery
                    ASQL = ASQL & "," & ABidHyder & "," & AEquHyder
                    ' For a provisional-price item (暂定价项目) whose cell is empty, SQL null is
                    ' written instead of 0; comparing Text with Nothing is also true for an empty
                    ' string. The same rule is applied to each of the four price and total
                    ' columns.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & .Cell(i + AIndex, 15).DoubleValue
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & .Cell(i + AIndex, 16).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & .Cell(i + AIndex, 17).DoubleValue
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASQL = ASQL & ",null"
                    Else
                        ASQL = ASQL & "," & .Cell(i + AIndex, 18).DoubleValue
                    End If
                    ' Source is 1 here as in the section row; memo, job content, job identity and
                    ' code come from columns 20, 19, 7 and 5, and the price tag from the tag of
                    ' column 33, the same mapping the section row uses.
                    ASQL = ASQL & ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "'"
                    ASQL = ASQL & ",'" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 33).Tag & "')"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the measures section to td_MeasuresNode_Bid with the same level bookkeeping as
    ''' OutBudgetNode. Every row, the section included, carries the all-zero manage-node id, and a
    ''' child is written only when the tag of its column 20 is "1".
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        Dim Aunit As String
        Dim l As Integer
        Dim i As Integer
        Dim Ilvl As Integer
        Dim ALevel As Integer
        Dim ParentGuid As String() = New String(20) {}
        Dim ALstLevel As Integer() = New Integer(20) {}
        Dim IMearify As Integer
        Dim AIdx As Integer
        Dim ATemp As Double
        Dim ACoeff As Double
        Dim AFXMQD As FlexCell.Grid = FXMQD.GridM
        Dim AMeasureGuid As String
        Dim AMeasuresMemo As String
        Dim ALstGUID As String() = New String(20) {}

        For i = 0 To 19
            ALstLevel(i) = 1
        Next
        Dim APeiHe As Integer
        AMeasureGuid = "00000000-0000-0000-0000-000000000000"
        ' The section row has the all-zero id, an empty parent, code 001, amount '1' and type 1,
        ' with price from column 15, total from column 17 and hyder price 0.
        AMeasuresMemo = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        AMeasuresMemo = AMeasuresMemo & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
        AMeasuresMemo = AMeasuresMemo & "('" & ZT_PGuid & "','" & AMeasureGuid & "','" & "00000000-0000-0000-0000-000000000000" & "','" & "" & "','001','" & SqlText(AFXMQD.Cell(AIndex, 3).Text) & "','" & SqlText(AFXMQD.Cell(AIndex, 6).Text) & "'"
        AMeasuresMemo = AMeasuresMemo & ",'" & SqlText(AFXMQD.Cell(AIndex, 10).Text) & "','" & "1" & "',1,'" & SqlText(AFXMQD.Cell(AIndex, 20).Text)
        AMeasuresMemo = AMeasuresMemo & "'," & AFXMQD.Cell(AIndex, 15).DoubleValue & "," & AFXMQD.Cell(AIndex, 17).DoubleValue
        AMeasuresMemo = AMeasuresMemo & ",0,1,'" & SqlText(AFXMQD.Cell(AIndex, 19).Text) & "','" & SqlText(AFXMQD.Cell(AIndex, 7).Text) & "','" & SqlText(AFXMQD.Cell(AIndex, 5).Text) & "')"
        CNN.Execute(AMeasuresMemo)
        ALevel = Int(AFXMQD.Cell(AIndex, 5).Tag)
        ALstGUID(ALevel) = "00000000-0000-0000-0000-000000000000"
        ParentGuid(ALevel) = "001"
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            l = Int(AFXMQD.Cell(i + AIndex, 5).Tag)
            ' Same reset as in OutBudgetNode: going up a level restarts numbering at 1 for all
            ' deeper levels.
            If ALevel > l Then
                For Ilvl = l + 1 To 19
                    ALstLevel(Ilvl) = 1
                Next
            End If
            ALevel = Int(AFXMQD.Cell(i + AIndex, 5).Tag)
            AIdx = ALstLevel(ALevel)
            If AFXMQD.Cell(i + AIndex, 1).Tag = "" Then
                AFXMQD.Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
            End If
            ALstGUID(ALevel) = AFXMQD.Cell(i + AIndex, 1).Tag
            ParentGuid(ALevel) = GetTreedxIndex(ParentGuid(ALevel - 1), AIdx)
            ' IMearify is declared outside the loop, so a row matching neither case keeps the
            ' value from the last matching row, or 0 before any match. Unlike IVery in
            ' OutBudgetNode, it does not decide whether the row is written.
            If AFXMQD.Cell(i + AIndex, 3).Text <> "" And AFXMQD.Cell(i + AIndex, 6).Text <> "" And AFXMQD.Cell(i + AIndex, 12).Text = "" Then
                IMearify = 1
            ElseIf AFXMQD.Cell(i + AIndex, 3).Text <> "" And AFXMQD.Cell(i + AIndex, 6).Text <> "" And AFXMQD.Cell(i + AIndex, 12).Text <> "" And DEMC(AFXMQD.Cell(i + AIndex, 23).Text) = False Then
                IMearify = 2
            End If
            ' Here the export test is the trimmed tag of column 20 equal to "1", and only such
            ' rows advance the sibling counter.
            If Trim(AFXMQD.Cell(i + AIndex, 20).Tag) = "1" Then
                ATemp = 0
                ALstLevel(ALevel) = AIdx + 1
                If AFXMQD.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    ACoeff = 1
                Else
                    ACoeff = AFXMQD.Cell(i + AIndex, 12).DoubleValue
                End If
                ' Only the first part of the comma-separated column 17 tag is used, as the bid
                ' hyder price, and only when the tag has at least two parts; otherwise 0 is
                ' written.
                If AFXMQD.Cell(i + AIndex, 17).Tag.Split(","c).Length > 1 Then
                    ATemp = Val(AFXMQD.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(0))
                End If
                AMeasuresMemo = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                AMeasuresMemo = AMeasuresMemo & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                AMeasuresMemo = AMeasuresMemo & "('" & ZT_PGuid & "','" & AMeasureGuid & "','" & AFXMQD.Cell(i + AIndex, 1).Tag & "','" & ALstGUID(ALevel - 1) & "','" & ParentGuid(ALevel) & "','" & SqlText(AFXMQD.Cell(i + AIndex, 3).Text) & "','" & SqlText(AFXMQD.Cell(i + AIndex, 6).Text) & "'"
                AMeasuresMemo = AMeasuresMemo & ",'" & SqlText(AFXMQD.Cell(i + AIndex, 10).Text) & "','" & ACoeff & "'," & IMearify & ",'" & SqlText(AFXMQD.Cell(i + AIndex, 20).Text) & "'"
                AMeasuresMemo = AMeasuresMemo & "," & AFXMQD.Cell(i + AIndex, 15).DoubleValue & "," & AFXMQD.Cell(i + AIndex, 17).DoubleValue & "," & ATemp & ",1,'" & SqlText(AFXMQD.Cell(i + AIndex, 19).Text) & "','" & SqlText(AFXMQD.Cell(i + AIndex, 7).Text) & "','" & SqlText(AFXMQD.Cell(i + AIndex, 5).Text) & "')"
                CNN.Execute(AMeasuresMemo)
            End If
        Next
        AFXMQD = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes the other-items section. The section row is written first with index code 001001 and
    ''' the all-zero parent, then its children under it, and last a root row named 根 with the
    ''' all-zero id and code 001.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim ASQL As String
        Dim Aunit As String
        Dim l As Integer
        Dim i As Integer
        Dim ALevel As Integer
        Dim ParentGuid As String() = New String(20) {}
        Dim ALstLevel As Integer() = New Integer(20) {}
        Dim IMearify As Integer
        Dim AIdx As Integer
        Dim ATemp As Double
        Dim Asign As Integer
        Dim ACoeff As Double
        Dim aprice As Double
        Dim ATotal As Double
        Dim ALstGuid As String() = New String(20) {}

        For i = 0 To 19
            ALstLevel(i) = 1
        Next
        With FXMQD.GridM
            Dim Guid2 As String
            Dim Agird As Integer
            Guid2 = "00000000-0000-0000-0000-000000000000"
            ' The section row's id is made before it is written because it is also stored as its
            ' level's last id, so it becomes the parent of the first-level children.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
            End If
            ' The section's column 17 total is kept for the closing root row, which uses it as
            ' both price and total.
            ATotal = .Cell(AIndex, 17).DoubleValue
            ASQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ASQL = ASQL & "('" & ZT_PGuid & "','" & Guid2 & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','" & "001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            ASQL = ASQL & "','" & SqlText(.Cell(AIndex, 10).Text) & "','" & "1'," & .Cell(AIndex, 15).DoubleValue
            ASQL = ASQL & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(ASQL)
            ALevel = Int(.Cell(AIndex, 5).Tag)
            ALstGuid(ALevel) = .Cell(AIndex, 1).Tag
            ' Children's codes are derived from 001001, the section's own code, rather than from
            ' 001 as in the other section writers.
            ParentGuid(ALevel) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Asign = Int(.Cell(i + AIndex, 5).Tag)
                If ALevel > Asign Then
                    For IMearify = Asign + 1 To 19
                        ALstLevel(IMearify) = 1
                    Next
                End If
                ALevel = Int(.Cell(i + AIndex, 5).Tag)
                AIdx = ALstLevel(ALevel)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                End If
                ALstGuid(ALevel) = .Cell(i + AIndex, 1).Tag
                ParentGuid(ALevel) = GetTreedxIndex(ParentGuid(ALevel - 1), AIdx)
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    ALstLevel(ALevel) = AIdx + 1
                    ' With no quantity a row is written as amount 1, with its total as the price;
                    ' otherwise amount and price come from columns 12 and 15. Example: empty
                    ' quantity and total 5000 give amount 1, price 5000, total 5000, while
                    ' quantity 4 at unit price 250 gives 4 and 250.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        ACoeff = 1
                        aprice = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        ACoeff = .Cell(i + AIndex, 12).DoubleValue
                        aprice = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' Agird is an Integer, so the column 21 tag must convert to a number; it
                    ' becomes otno_Type of the child row.
                    Agird = .Cell(i + AIndex, 21).Tag
                    ASQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & Guid2 & "','" & .Cell(i + AIndex, 1).Tag & "','" & ALstGuid(ALevel - 1) & "','" & ParentGuid(ALevel) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text)
                    ASQL = ASQL & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & ACoeff & "'," & aprice
                    ASQL = ASQL & "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & Agird & ",2,1)"
                    CNN.Execute(ASQL)
                End If
            Next
            ' Written after the loop. Its Idx and Unit receive 根 and its Name receives qt, with
            ' type 0, source 1 and pay sign 0, while the section row written first has type 5,
            ' source 1 and pay sign 2.
            ASQL = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ASQL = ASQL & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ASQL = ASQL & "('" & ZT_PGuid & "','" & Guid2 & "','00000000-0000-0000-0000-000000000000','" & "" & "','001','根','qt'"
            ASQL = ASQL & ",'根','" & "1'," & ATotal & "," & ATotal
            ASQL = ASQL & ",''" & ",0,1,0)"
            CNN.Execute(ASQL)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes to td_BasicList_Bid only the material rows of FCLK.GRID1 marked 暂定价材料 in the 暂定材料
    ''' column, with that row's 招标材料GUID column as the list id. Columns reached through GRID_COL are
    ''' found by header text; the rest are fixed positions, with price from column 8 and hyder price
    ''' from column 7.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim ASQL As String
        Dim i As Integer
        Dim l As Integer
        Dim AMType As Integer
        With FCLK.GRID1
            ' l stays 2 and is written as bali_State for every row, and bali_IsBudget is 0 for
            ' every row.
            l = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    AMType = GetBasictypeByCode(.Cell(i, 1).Text)
                    ASQL = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    ASQL = ASQL & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Usage is written inside quotes, while the two price values are bare numbers.
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    ASQL = ASQL & "," & AMType & "," & l & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Inserts the single bid-info row for the project. A blank edit date clears mysuccess, shows a
    ''' message and returns before the insert, so that run has no td_BidInfo row while Button_Click
    ''' goes on with the later steps.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim ASQL As String
        Dim t As String
        Dim Atemp As String
        Dim edittime As String
        Dim name As String
        Dim corporate As String
        Dim writer As String
        edittime = ""
        name = ""
        corporate = ""
        writer = ""
        GetValueList(edittime, name, corporate, writer)
        If edittime = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Atemp is written as biin_bugdtdogid with whatever value it holds after the Dog.f26 call,
        ' without going through SqlText.
        Dog.f26(4, Atemp)
        ASQL = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        ASQL = ASQL & "'" & ZT_PGuid & "','" & SqlText(name) & "','" & SqlText(corporate) & "','" & SqlText(writer) & "','"
        ' biin_Total is row 1's column 17 plus column 18, the same figure OutManageNode writes for
        ' the whole project.
        ASQL = ASQL & SqlText(edittime) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & Atemp & "')"
        CNN.Execute(ASQL)
        Return True
    End Function

    ''' <summary>
    ''' Writes the cost summary. Each section of sign 1, 2 or 11 gives a type 1 row under its own
    ''' id, each sign 4 section a type 2 row and each sign 5 section a type 3 row under the all-zero
    ''' id. A unit row and a whole-project row follow, and each row's figure is column 17 plus
    ''' column 18.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim l As Integer
        Dim t As String
        Dim Cost As Double
        Dim Cost2 As Double
        Cost2 = 0
        Cost = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Example: sections of sign 1 and 2 with 100 + 20 and 50 + 0 give rows of 120
                    ' and 50, and Cost2 reaches 170 for the unit row.
                    Cost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Cost2 = Cost2 + Cost
                    t = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    t = t & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Cost & ")"
                    CNN.Execute(t)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    Cost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    t = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    t = t & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Cost & ")"
                    CNN.Execute(t)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    Cost = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    t = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    t = t & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Cost & ")"
                    CNN.Execute(t)
                End If
            Next
            ' The unit row carries Cost2, which sums the sign 1, 2 and 11 sections only.
            t = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            t = t & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & Cost2 & ")"
            CNN.Execute(t)
            ' The whole-project figure is read from row 1 rather than summed from the section
            ' rows.
            Cost = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            t = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            t = t & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000" & "',1,'整体工程'," & Cost & ")"
            CNN.Execute(t)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the analysed resource list to td_BasicListFX_Bid from three grids in turn: materials
    ''' typed by GetBasictypeByCode, machines with type 3 and concrete mixes with type 2. Each
    ''' written row's id is the tag of its column 1, given a new GUID when empty;
    ''' OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid later write the same tags.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim ASQL As String

        Dim i As Integer
        Dim APriceTag As Integer
        Dim AMType As Integer
        Dim Major As Integer
        Dim AMCJ As Double
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is written when its usage is nonzero, when its code is one of the
                ' listed C codes or when it is marked as a provisional-price material, so the
                ' listed codes appear even with zero usage.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    AMType = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    ' Any text in the 主材 column sets blfx_Major to 1, and any text in the 基础材料标识
                    ' column sets blfx_BasePriceTag to 1.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        Major = 1
                    Else
                        Major = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        APriceTag = 1
                    Else
                        APriceTag = 0
                    End If
                    ASQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ASQL = ASQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue
                    ASQL = ASQL & "," & AMType & "," & Major & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & APriceTag & ")"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' A machine is kept when column 15 is nonzero or its code is J0005 or J0009;
                ' machine rows have an empty list id and Major 0.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    AMType = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    ' The hyder price is column 5 only when column 6 is nonzero, otherwise 0.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        AMCJ = .Cell(i, 5).DoubleValue
                    Else
                        AMCJ = 0
                    End If
                    ASQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ASQL = ASQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & "" & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue
                    ASQL = ASQL & "," & AMType & ",0," & AMCJ & ",'')"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 Then
                    AMType = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    ' Concrete follows the same rule with columns 9 and 10. Name, spec and unit
                    ' come from columns 3, 4 and 8, and the price from column 11.
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        AMCJ = .Cell(i, 9).DoubleValue
                    Else
                        AMCJ = 0
                    End If
                    ASQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ASQL = ASQL & ",blfx_Major,blfx_PriceHyder) values "
                    ASQL = ASQL & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & "" & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    ASQL = ASQL & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue
                    ASQL = ASQL & "," & AMType & ",0," & AMCJ & ")"
                    CNN.Execute(ASQL)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Looks in the scratch grid for the row keyed by section id in column 1, bill id in column 2
    ''' and resource code in column 4. The scan does not stop at a hit, so it returns the last match
    ''' or -1. OutBudgetBasicList_Bid adds a row only when this returns -1, so each key occurs at
    ''' most once there.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i As Integer
        Dim Ireturn As Integer
        Ireturn = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    Ireturn = i
                End If
            Next
        End With

        Return Ireturn
    End Function

    ''' <summary>
    ''' Totals resource usage per section, bill and resource code in an off-screen grid, then writes
    ''' one td_BudgetBasicList_Bid row per key. Both loops over the scratch grid start at row 1, so
    ''' its initial row 0 is never read.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim AGridTemp As New FlexCell.Grid
        AGridTemp.Cols = 6
        AGridTemp.Rows = 1
        Dim Asign As Integer
        Dim i As Integer
        Dim s() As String
        Dim ABGuid As String
        Dim ACost As String
        Dim t As Integer
        Dim AMGuid As String
        AMGuid = ""
        ACost = ""
        Dim ASql As String
        With FXMQD.GridM
            For Asign = 1 To .Rows - 1
                ' Any section row of sign 1, 2, 11, 4 or 5 sets AMGuid, so bills under the
                ' measures and other-items sections are counted too, unlike in OutBudgetCalc_Bid.
                If .Cell(Asign, 21).Tag = "1" Or .Cell(Asign, 21).Tag = "2" Or .Cell(Asign, 21).Tag = "11" Or .Cell(Asign, 21).Tag = "4" Or .Cell(Asign, 21).Tag = "5" Then
                    AMGuid = .Cell(Asign, 1).Tag
                ElseIf .Cell(Asign, 3).Text <> "" And .Cell(Asign, 12).Text <> "" And DEMC(.Cell(Asign, 23).Text) = False Then
                    ABGuid = .Cell(Asign, 1).Tag
                    ' Column 31 holds code,amount pairs. Example: "C1,2.5,C2,1,C1,0.5" yields C1
                    ' with 3 and C2 with 1 for this bill, because a repeated code adds to the
                    ' existing row.
                    s = Split(.Cell(Asign, 31).Text, ",")
                    For i = 0 To s.Length / 2 - 1
                        If s(i * 2) <> "" Then
                            t = FindBasicformGrudTemp(AMGuid, ABGuid, s(i * 2), AGridTemp)
                            If t = -1 Then
                                AGridTemp.AddItem("", True)
                                t = AGridTemp.Rows - 1
                                AGridTemp.Cell(t, 5).Text = Val(s(i * 2 + 1))
                            Else
                                AGridTemp.Cell(t, 5).Text = AGridTemp.Cell(t, 5).DoubleValue + Val(s(i * 2 + 1))
                            End If
                            AGridTemp.Cell(t, 1).Text = AMGuid
                            AGridTemp.Cell(t, 2).Text = ABGuid
                            ACost = GetTenderBasicInfo(s(i * 2), 0)
                            ' Column 3 receives the first |-separated field of GetTenderBasicInfo
                            ' for the code.
                            AGridTemp.Cell(t, 3).Text = ACost.Split("|"c).GetValue(0)
                            AGridTemp.Cell(t, 4).Text = s(i * 2)
                        End If
                    Next
                End If
            Next
        End With
        With AGridTemp
            For Asign = 1 To .Rows - 1
                ASql = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The accumulated amount is written inside quotes, and bubl_BasicListID comes from
                ' column 3, not from the resource code in column 4.
                ASql = ASql & "('" & ZT_PGuid & "','" & .Cell(Asign, 1).Text & "','" & .Cell(Asign, 2).Text & "','" & .Cell(Asign, 3).Text & "','" & .Cell(Asign, 5).DoubleValue & "')"
                CNN.Execute(ASql)
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes quota rows for a bill that borrows another bill's unit price. Each direct child of
    ''' ANode that has a name becomes a row under the borrowing bill's ids, scaled by the ratio of
    ''' the two bills' quantities. ANode.AbsIndex - 1 is the grid row of the referenced bill.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim Asign As Integer
        Dim i As Integer
        Dim APriceData As Double
        Dim ANodeTemp As Node
        Dim ASql As String

        With FXMQD.GridM
            APriceData = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            ' Nodes.Item is indexed from 1, and only the direct children of ANode are visited.
            For i = 1 To ANode.Nodes.Count
                ANodeTemp = ANode.Nodes.Item(i)
                If ANodeTemp IsNot Nothing Then
                    Asign = ANodeTemp.AbsIndex - 1
                    If .Cell(Asign, 6).Text <> "" Then  '该判断确保用户必须先完善数据，这样在进入工作界面后就必须完善数据
                        ' The child's own column 1 tag is its quota id, so every bill referencing
                        ' the same node writes rows with that same quota id.
                        If .Cell(Asign, 1).Tag = "" Then
                            .Cell(Asign, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                        End If
                        ASql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        ASql = ASql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag & "'"
                        ' Amount is child quantity times ABillAmount divided by the referenced
                        ' quantity, and the total is the formatted amount times the child's price.
                        ' Example: referenced quantity 10, child quantity 4, this bill 25 and
                        ' price 30 give 4 × 25 ÷ 10 = 10 and 10 × 30 = 300, each passed through
                        ' Formatprice.
                        ASql = ASql & ",'" & .Cell(Asign, 43).Tag & "','" & SqlText(.Cell(Asign, 5).Text) & "', '" & SqlText(.Cell(Asign, 6).Text) & "', '" & SqlText(.Cell(Asign, 10).Text) & "','" & Formatprice(.Cell(Asign, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ASql = ASql & "," & .Cell(Asign, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(Asign, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(Asign, 15).DoubleValue) & ",'" & SqlText(.Cell(Asign, 20).Text) & "')"
                        CNN.Execute(ASql)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, the quota rows beneath each bill of sections 1, 2 and 11. Walking
    ''' the grid from row 2, a section row sets AMGuid, and signs 4 and 5 clear it so their bills
    ''' are skipped. A bill row sets ABGuid, and each quota row is written under the latest AMGuid
    ''' and ABGuid, so the grid's row order is what links them.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim Asign As Integer
        Dim ABGuid As String
        Dim AMGuid As String
        AMGuid = ""
        ABGuid = ""
        Dim ASql As String
        Dim ANode As Node
        Dim ANodeTemp As Node

        With FXMQD.GridM
            For Asign = 2 To .Rows - 1
                ' FindNode(Asign + 1) is the tree node of this grid row; its Nodes.Count tells
                ' whether the row has rows below it.
                ANodeTemp = m_Root.FindNode(Asign + 1)
                If .Cell(Asign, 21).Tag = "1" Or .Cell(Asign, 21).Tag = "2" Or .Cell(Asign, 21).Tag = "11" Then
                    AMGuid = .Cell(Asign, 1).Tag
                ElseIf .Cell(Asign, 21).Tag = "4" Or .Cell(Asign, 21).Tag = "5" Then
                    AMGuid = ""
                Else
                    ' A bill is a row with an index in column 3 and a quantity in column 12 for
                    ' which DEMC returns False on column 23.
                    If .Cell(Asign, 3).Text <> "" And .Cell(Asign, 12).Text <> "" And DEMC(.Cell(Asign, 23).Text) = False Then
                        ABGuid = .Cell(Asign, 1).Tag
                        ' A bill marked 引用单价 copies the quota rows of the bill found by
                        ' GetBillyyPostion from its column 15 tag; when none is found nothing is
                        ' written for it.
                        If .Cell(Asign, 23).Text = "引用单价" And AMGuid <> "" Then
                            ANode = GetBillyyPostion(.Cell(Asign, 15).Tag)
                            If ANode IsNot Nothing Then
                                OutBudgetCalc_Bidyyqd(.Cell(Asign, 12).DoubleValue, AMGuid, ABGuid, ANode)
                            End If
                        ElseIf ANodeTemp.Nodes.Count = 0 And .Cell(Asign, 23).Text <> "暂定价项目" And AMGuid <> "" Then
                            ' A bill with no child nodes that is not a provisional-price item is
                            ' written as its own single quota row. Its quota id is kept in the tag
                            ' of column 29, apart from the bill's own id in column 1.
                            If .Cell(Asign, 29).Tag = "" Then
                                .Cell(Asign, 29).Tag = System.Guid.NewGuid().ToString().ToUpper
                            End If
                            ASql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            ASql = ASql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 29).Tag & "'"
                            ASql = ASql & ",'" & .Cell(Asign, 43).Tag & "','" & SqlText(.Cell(Asign, 5).Text) & "', '" & SqlText(.Cell(Asign, 6).Text) & "', '" & SqlText(.Cell(Asign, 10).Text) & "','" & SqlText(.Cell(Asign, 12).Text) & "'"
                            ASql = ASql & "," & .Cell(Asign, 15).DoubleValue & "," & .Cell(Asign, 17).DoubleValue & ",'" & SqlText(.Cell(Asign, 20).Text) & "')"
                            CNN.Execute(ASql)
                        End If
                    ' A non-bill row counts as a quota when its parent row passes the bill test
                    ' and it has its own quantity; the parent is found through the tree node, not
                    ' by searching upward in the grid.
                    ElseIf .Cell(ANodeTemp.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(ANodeTemp.Parent.AbsIndex - 1, 12).Text <> "" And DEMC(.Cell(ANodeTemp.Parent.AbsIndex - 1, 23).Text) = False And .Cell(Asign, 12).Text <> "" Then
                        If AMGuid <> "" Then
                            If .Cell(Asign, 1).Tag = "" Then
                                .Cell(Asign, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                            End If
                            ASql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            ASql = ASql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag & "'"
                            ' The amount is the column 12 text inside quotes, and price and total
                            ' are columns 15 and 17.
                            ASql = ASql & ",'" & .Cell(Asign, 43).Tag & "','" & SqlText(.Cell(Asign, 5).Text) & "', '" & SqlText(.Cell(Asign, 6).Text) & "', '" & SqlText(.Cell(Asign, 10).Text) & "','" & SqlText(.Cell(Asign, 12).Text) & "'"
                            ASql = ASql & "," & .Cell(Asign, 15).DoubleValue & "," & .Cell(Asign, 17).DoubleValue & ",'" & SqlText(.Cell(Asign, 20).Text) & "')"
                            CNN.Execute(ASql)
                        End If
                    End If
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column 3 texts from Anode upward, outermost ancestor first,
    ''' stopping at the first node whose column 5 level tag is 1 or less. Example: a level 3 node
    ''' with index 2 under a level 2 node with index 1 under a level 1 node gives "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim Adata As Node
        Adata = Anode
        GetIdx = ""
        Do While Not Adata Is Nothing And Val(FXMQD.GridM.Cell(Adata.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(Adata.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(Adata.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            Adata = Adata.Parent
        Loop
    End Function

    ''' <summary>
    ''' Shows one message box per direct child of ANode with the child's grid row, its column 6 text
    ''' and its parent's column 6 text joined by |; it writes nothing to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim t As String
        Dim i As Integer
        Dim Asign As Integer
        Dim ANodeTemp As Node
        For i = 1 To ANode.Nodes.Count
            ANodeTemp = ANode.Nodes.Item(i)
            If ANodeTemp IsNot Nothing Then
                Asign = ANodeTemp.AbsIndex - 1
                t = Asign & "|" & FXMQD.GridM.Cell(Asign, 6).Text & "|" & FXMQD.GridM.Cell(ANodeTemp.Parent.AbsIndex - 1, 6).Text
                MsgBox(t)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the unit-price analysis to td_PriceAnalysis_Bid for each row under a section of sign
    ''' 1, 2 or 11 for which DEMC returns True on column 23. Such a row first gets one detail line
    ''' per resource listed in column 41, then nine summary lines whose figures come from fixed
    ''' positions in column 27 and whose rates come from column 25. Lines are numbered through
    ''' GetTreedxIndex with an index that restarts at 1 for each row.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim ACL As Double
        Dim ASql As String
        Dim AMGuid As String
        Dim ACost As String
        Dim ABGuid As String
        Dim BGuid As String
        Dim index As Integer
        Dim StrTemp As String
        Dim AryTemp() As String
        Dim AryTempMemo() As String
        Dim ATcrz As Integer
        AMGuid = ""
        ABGuid = ""
        ACost = ""
        Dim TValue As Double
        TValue = GetPValuebyCode("JDXS")
        Dim ANode As Node
        Dim ADown As String
        Dim AUp As Double
        Dim AAmount As Double

        With FXMQD.GridM
            Dim Asign As Integer
            For Asign = 1 To .Rows - 1
                AryTemp = Split(.Cell(Asign, 26).Text, ",")
                ANode = m_Root.FindNode(Asign + 1)
                If .Cell(Asign, 21).Tag = "1" Or .Cell(Asign, 21).Tag = "2" Or .Cell(Asign, 21).Tag = "11" Then
                    AMGuid = .Cell(Asign, 1).Tag
                ElseIf .Cell(Asign, 21).Tag = "4" Or .Cell(Asign, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf DEMC(.Cell(Asign, 23).Text) = True And AMGuid <> "" Then
                    index = 1
                    ' The row's column 1 tag is written both as the budget-node id and as the
                    ' quota id of every line for this row.
                    ABGuid = .Cell(Asign, 1).Tag
                    BGuid = .Cell(Asign, 41).Text
                    If .Cell(Asign, 12).DoubleValue = 0 Then
                        ADown = 1
                    Else
                        ADown = .Cell(Asign, 12).DoubleValue
                    End If
                    AryTemp = Split(.Cell(Asign, 25).Text, ",")
                    If BGuid <> "" Then
                        Dim index2 As Integer
                        ' Column 41 holds code,amount,factor triples. Triples with an empty code
                        ' or a zero amount are skipped, and only written lines advance index.
                        For index2 = 0 To BGuid.Split(","c).Length / 3 - 1
                            If BGuid.Split(","c).GetValue(index2 * 3) <> "" And Val(BGuid.Split(","c).GetValue(index2 * 3 + 1)) <> 0 Then
                                ' The |-separated fields of GetTenderBasicInfo(code, 1) are used
                                ' as follows: 0 is the resource list id, 2 the name, 3 the unit
                                ' and 4 the unit price.
                                ACost = GetTenderBasicInfo(BGuid.Split(","c).GetValue(index2 * 3), 1)
                                ' ACL is price × amount × factor. When DM.gljfl gives one of the
                                ' listed groups, ACL is divided by 100, the factor is written as
                                ' the price and the amount alone as the quantity; otherwise the
                                ' price and amount × factor are written. Example: price 50, amount
                                ' 2 and factor 1.1 give total 110, quantity 2.2 and price 50, or
                                ' in a listed group total 1.1, quantity 2 and price 1.1.
                                ACL = Val(ACost.Split("|"c).GetValue(4)) * Val(BGuid.Split(","c).GetValue(index2 * 3 + 1)) * Val(BGuid.Split(","c).GetValue(index2 * 3 + 2))
                                ATcrz = DM.gljfl(BGuid.Split(","c).GetValue(index2 * 3))
                                Select Case ATcrz
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        ACL = ACL / 100
                                        AUp = Val(BGuid.Split(","c).GetValue(index2 * 3 + 2))
                                        AAmount = Val(BGuid.Split(","c).GetValue(index2 * 3 + 1))
                                    Case Else
                                        AUp = ACost.Split("|"c).GetValue(4)
                                        AAmount = Val(BGuid.Split(","c).GetValue(index2 * 3 + 1)) * Val(BGuid.Split(","c).GetValue(index2 * 3 + 2))
                                End Select
                                StrTemp = ACL

                                ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag & "'"
                                ASql = ASql & ",'" & ACost.Split("|"c).GetValue(0) & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                                ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','" & SqlText(ACost.Split("|"c).GetValue(2)) & "','" & SqlText(ACost.Split("|"c).GetValue(3)) & "','" & AAmount & "'"
                                ASql = ASql & ",'" & AUp & "'," & StrTemp & ""
                                ' A detail line's pran_CostType is GetBasictypeByCode of the
                                ' resource code, while the summary lines below use the fixed types
                                ' 4, 5, 7, 8, 12, 9, 10, 999 and 13.
                                ASql = ASql & ",2," & GetBasictypeByCode(BGuid.Split(","c).GetValue(index2 * 3)) & " ,'" & SqlText(.Cell(Asign, 20).Text) & "')"
                                CNN.Execute(ASql)
                                index = index + 1
                            End If
                        Next
                    End If
                    '输出人工、机械、材料、直接工程费小计
                    AryTempMemo = Split(.Cell(Asign, 27).Text, ",")

                    ' Direct cost subtotal, with its total from position 3 of column 27. Column 27
                    ' must hold at least 33 comma-separated fields since position 32 is read, and
                    ' column 25 at least 4. Positions 10 and 29 are inserted as raw text rather
                    ' than through Val.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ' Summary lines have no resource, so each one gets a fresh GUID as its
                    ' resource-list id.
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','直接工程费小计','元',''"
                    ASql = ASql & ",''," & Val(AryTempMemo(3))
                    ASql = ASql & ",2,4 ,'')"
                    CNN.Execute(ASql)

                    index = index + 1
                    ' Measures line: rate from position 0 of column 25 shown with %, base from
                    ' position 3 and total from position 5 of column 27.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','措施费','元','" & AryTemp(0) & "%'"
                    ASql = ASql & ",'" & Val(AryTempMemo(3)) & "'," & Val(AryTempMemo(5))
                    ASql = ASql & ",2,5 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1

                    ' Indirect cost: rate from position 1 of column 25, base from position 6 and
                    ' total from position 7 of column 27.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','间接费','元','" & AryTemp(1) & "%'"
                    ASql = ASql & ",'" & Val(AryTempMemo(6)) & "'," & Val(AryTempMemo(7))
                    ASql = ASql & ",2,7 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1

                    ' Profit: rate from position 2 of column 25, base from position 8 and total
                    ' from position 9 of column 27.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','利润','元','" & AryTemp(2) & "%'"
                    ASql = ASql & ",'" & Val(AryTempMemo(8)) & "'," & Val(AryTempMemo(9))
                    ASql = ASql & ",2,8 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1


                    ' Labour difference takes its total from position 29; the material difference
                    ' line that follows takes position 10.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','人工补差','元',''"
                    ASql = ASql & ",''," & AryTempMemo(29)
                    ASql = ASql & ",2,12 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1


                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','材料补差','元',''"
                    ASql = ASql & ",''," & AryTempMemo(10)
                    ASql = ASql & ",2,9 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1

                    ' Tax: rate from position 3 of column 25, base from position 11 and total from
                    ' position 12 of column 27.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','税金','元','" & AryTemp(3) & "%'"
                    ASql = ASql & ",'" & Val(AryTempMemo(11)) & "'," & Val(AryTempMemo(12))
                    ASql = ASql & ",2,10 ,'')"
                    CNN.Execute(ASql)
                    index = index + 1

                    ' The 合计 line takes position 19 with cost type 999, and the unit price line
                    ' after it takes position 32 with cost type 13.
                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','合计','元',''"
                    ASql = ASql & ",''," & Val(AryTempMemo(19))
                    ASql = ASql & ",2,999,'')"
                    CNN.Execute(ASql)
                    index = index + 1

                    ASql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    ASql = ASql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Asign, 1).Tag
                    ASql = ASql & "','" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", index) & "', '" & .Cell(Asign, 43).Tag & "', '" & SqlText(.Cell(Asign, 5).Text) & "','" & SqlText(.Cell(Asign, 30).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(Asign, 28).Text) & SqlText(.Cell(Asign, 10).Text) & "','单价','元',''"
                    ASql = ASql & ",''," & Val(AryTempMemo(32))
                    ASql = ASql & ",2,13,'')"
                    CNN.Execute(ASql)
                    index = index + 1
                End If
            Next


        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns price|category|column 6 for the first material in FCLK.GRID1 whose code matches, or
    ''' "|" when none does. Splitting "|" gives only two empty fields, so a caller that reads field
    ''' 2 depends on first checking the category.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    Return .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                End If
            Next
        End With
        Return "|"
    End Function
    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per concrete mix with a nonzero amount in column 15
    ''' and a mix list in column 12. The mix's ingredients are spread into six fixed groups of
    ''' amount, price, total and the material's column 6 value. Written rows are numbered from 1
    ''' through index, so skipped mixes leave no gap.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean

        Dim i As Integer
        Dim Asign As Integer
        Dim Temp(24) As String
        Dim ATemp() As String
        Dim index As Integer = 1
        Dim ALstGuid As String()
        Dim ABasicPrice As String()
        Dim ASql As String
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    ' Every slot restarts at "0" for each mix, so a missing ingredient is written
                    ' as zero.
                    For Asign = 0 To 23
                        Temp(Asign) = "0"
                    Next
                    ATemp = Split(.Cell(i, 12).Text, ",")
                    For Asign = 0 To ATemp.Length / 3 - 1
                        If ATemp(Asign * 3) <> "" Then
                            ABasicPrice = Split(GetBasicPrice(ATemp(Asign * 3)), "|")
                            ' Column 12 holds code,quantity,factor triples. An ingredient's group
                            ' is chosen by the material category from GetBasicPrice, not by its
                            ' code, and an unknown or missing category is ignored; a second
                            ' ingredient in the same category overwrites the first.
                            Select Case ABasicPrice(1)
                                Case "水泥"
                                    ' Example: quantity 300, factor 1.05 and price 0.5 give amount
                                    ' FormatAmount(315) and total Formatprice(0.5 × that amount).
                                    Temp(0) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(1) = Val(ABasicPrice(0))
                                    Temp(2) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(0)))
                                    Temp(3) = Val(ABasicPrice(2))
                                Case "砂"
                                    Temp(4) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(5) = Val(ABasicPrice(0))
                                    Temp(6) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(4)))
                                    Temp(7) = Val(ABasicPrice(2))
                                Case "碎石", "卵石", "石子"
                                    Temp(8) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(9) = Val(ABasicPrice(0))
                                    Temp(10) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(8)))
                                    Temp(11) = Val(ABasicPrice(2))
                                Case "水"
                                    Temp(12) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(13) = Val(ABasicPrice(0))
                                    Temp(14) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(12)))
                                    Temp(15) = Val(ABasicPrice(2))
                                Case "粉煤灰"
                                    Temp(16) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(17) = Val(ABasicPrice(0))
                                    Temp(18) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(16)))
                                    Temp(19) = Val(ABasicPrice(2))
                                Case "外加剂"
                                    Temp(20) = FormatAmount(ATemp(Asign * 3 + 1) * Val(ATemp(Asign * 3 + 2)))
                                    Temp(21) = Val(ABasicPrice(0))
                                    Temp(22) = Formatprice(Val(ABasicPrice(0)) * Val(Temp(20)))
                                    Temp(23) = Val(ABasicPrice(2))
                            End Select
                        End If
                    Next
                    ' The id may already have been set by OutBasicListFX_Bid; it is created here
                    ' only when empty, so both tables carry the same id.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    ASql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    ASql = ASql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    ASql = ASql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    ASql = ASql & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' Idx is the running index inside quotes, Name joins columns 3 and 4 and the
                    ' grade is column 6. The price is column 9 text inserted bare, so it must be
                    ' numeric text.
                    ASql = ASql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & index & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    ASql = ASql & ",'" & SqlText(.Cell(i, 3).Text) & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    ASql = ASql & ",'" & Temp(0) & "'," & Temp(1) & "," & Temp(2) & "," & Temp(3)
                    ASql = ASql & ",'" & Temp(4) & "'," & Temp(5) & "," & Temp(6) & "," & Temp(7)
                    ASql = ASql & ",'" & Temp(8) & "'," & Temp(9) & "," & Temp(10) & "," & Temp(11)
                    ASql = ASql & ",'" & Temp(12) & "'," & Temp(13) & "," & Temp(14) & "," & Temp(15)
                    ASql = ASql & ",'" & Temp(16) & "'," & Temp(17) & "," & Temp(18) & "," & Temp(19)
                    ASql = ASql & ",'" & Temp(20) & "'," & Temp(21) & "," & Temp(22) & "," & Temp(23)
                    ASql = ASql & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(ASql)
                    index = index + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per machine with a nonzero amount in column 15 and a
    ''' resource list in column 12, placing each resource into fixed slots chosen by its code.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean

        Dim i As Integer
        Dim Asign As Integer
        Dim Temp(24) As String
        Dim ATemp() As String
        Dim index As Integer = 1
        Dim ALstGuid As String()
        Dim ABasicPrice As String()
        Dim ASql As String
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For Asign = 0 To 23
                        Temp(Asign) = "0"
                    Next
                    ATemp = Split(.Cell(i, 12).Text, ",")
                    ' Column 12 here holds code,quantity pairs, not triples, and each total is
                    ' price × quantity without the Formatprice rounding that the concrete analysis
                    ' applies.
                    For Asign = 0 To ATemp.Length / 2 - 1
                        If ATemp(Asign * 2) <> "" Then
                            ABasicPrice = Split(GetBasicPrice(ATemp(Asign * 2)), "|")
                            ' Slot order follows the INSERT's column list: C0002 fills the RG
                            ' group, C0100 to C0104 fill QY, CY, Dian, Feng and Shui, C0106 fills
                            ' MC and C0105 fills Mei, so C0105 and C0106 are not in code order.
                            Select Case ATemp(Asign * 2)
                                Case "C0002"
                                    Temp(0) = Val(ATemp(Asign * 2 + 1))
                                    Temp(1) = Val(ABasicPrice(0))
                                    Temp(2) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0100"
                                    Temp(3) = Val(ATemp(Asign * 2 + 1))
                                    Temp(4) = Val(ABasicPrice(0))
                                    Temp(5) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0101"
                                    Temp(6) = Val(ATemp(Asign * 2 + 1))
                                    Temp(7) = Val(ABasicPrice(0))
                                    Temp(8) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0102"
                                    Temp(9) = Val(ATemp(Asign * 2 + 1))
                                    Temp(10) = Val(ABasicPrice(0))
                                    Temp(11) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0103"
                                    Temp(12) = Val(ATemp(Asign * 2 + 1))
                                    Temp(13) = Val(ABasicPrice(0))
                                    Temp(14) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0104"
                                    Temp(15) = Val(ATemp(Asign * 2 + 1))
                                    Temp(16) = Val(ABasicPrice(0))
                                    Temp(17) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0106"
                                    Temp(18) = Val(ATemp(Asign * 2 + 1))
                                    Temp(19) = Val(ABasicPrice(0))
                                    Temp(20) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                                Case "C0105"
                                    Temp(21) = Val(ATemp(Asign * 2 + 1))
                                    Temp(22) = Val(ABasicPrice(0))
                                    Temp(23) = Val(ABasicPrice(0)) * Val(ATemp(Asign * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    End If
                    ASql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    ASql = ASql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    ASql = ASql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    ASql = ASql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ASql = ASql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & index & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The price is column 5 text inserted bare; first and second prices come from
                    ' columns 9 and 10, and maan_JXJC from column 6.
                    ASql = ASql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    ASql = ASql & ",'" & Temp(0) & "'," & Temp(1) & "," & Temp(2)
                    ASql = ASql & ",'" & Temp(3) & "'," & Temp(4) & "," & Temp(5)
                    ASql = ASql & ",'" & Temp(6) & "'," & Temp(7) & "," & Temp(8)
                    ASql = ASql & ",'" & Temp(9) & "'," & Temp(10) & "," & Temp(11)
                    ASql = ASql & ",'" & Temp(12) & "'," & Temp(13) & "," & Temp(14)
                    ASql = ASql & ",'" & Temp(15) & "'," & Temp(16) & "," & Temp(17)
                    ASql = ASql & ",'" & Temp(18) & "'," & Temp(19) & "," & Temp(20)
                    ASql = ASql & ",'" & Temp(21) & "'," & Temp(22) & "," & Temp(23)
                    ASql = ASql & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(ASql)
                    index = index + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal, turning 3'x into
    ''' 3''x. Ids and numbers are concatenated without it.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function
End Class

' Exports the open pricing workbook into a copy of a template database. Button_Click copies the
' template to a temporary file and opens the connection CNN through connectdatebase. It then runs
' a fixed sequence of Out* methods, each reading a FlexCell grid (FXMQD.GridM, FCLK.GRID1,
' FJXK.GRID1 or FHNTK.BG_HNT) and executing INSERT statements built by string concatenation, and
' finally copies the temporary file to the path typed in Tenderfrm. Every row carries the project
' GUID ZT_PGuid, and IDs generated on the fly are written back into the grids' column 1 Tags, so
' later exporters reuse IDs stored by earlier ones and the call order matters. In FXMQD.GridM,
' column 21 Tag marks section rows and column 5 Tag holds a row's tree level, from which the tree
' exporters rebuild parent links and index codes.
Imports ADODB
Imports FlexCell
Imports System.Data.OleDb

Public Class ZT_TZBid
    ''' <summary>
    ''' Set True at the start of every Button_Click run and set False only by OutBidInfo when the
    ''' write time is empty; read at the end of Button_Click to choose between the success path
    ''' (delete the temporary file, close the form) and the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Scans every row of FXMQD.GridM from row 0 upward and returns the first row whose column 21
    ''' Tag equals Asign, or -1 when none does. Button_Click passes section numbers such as 1, 2,
    ''' 11, 4, 5 and 6 and skips that section's export on -1. Only the first matching row is used,
    ''' so a second row carrying the same tag is not exported by these callers.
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
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal built by
    ''' concatenation; for example a'b becomes a''b. Empty input returns empty text. Every text
    ''' value in the INSERT statements below passes through this or an equivalent Replace call.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function

    ''' <summary>
    ''' Drives the whole export. It validates the target path, prepares the project GUID and the
    ''' temporary database, runs the exporters in a fixed order while updating the progress bar and
    ''' status label, and finally copies the temporary database to the chosen path. The order is
    ''' required: OutManageNode and the bill exporters assign GUIDs into grid Tags that OutCostSum,
    ''' the analysis tables and the budget-calc tables read later.
    ''' </summary>
    Sub Button_Click()
        Dim FileName As String
        Dim I As Integer

        FileName = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' An empty or blank path stops the export before anything is deleted or copied, and focus
        ' returns to the path box so the user can type one.
        If Trim(FileName) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        '形成层次码和结束码

        Jllevel()

        ' ZT_PGuid is created only when empty, so repeated exports in the same session reuse one
        ' project ID. The uppercase GUID string is written into the ProjectID column of every
        ' table below.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If

        ' Removes any existing file at the target path first. The final FileCopy then writes a
        ' fresh copy of the temporary database there.
        If My.Computer.FileSystem.FileExists(FileName) Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If


        '调用主程序
        mysuccess = True

        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' Starts every export from the template ZT_MbPath, so the temporary database never holds
        ' rows from an earlier run. initPath must run first because it is the call placed before
        ' the two paths are used.
        FileCopy(ZT_MbPath, ZT_TempPath)
        ' The connection is opened before the Try block, so Closeconnectdatebase in the Finally
        ' part runs only once this call has returned.
        Call connectdatebase()
        ' If any exporter throws, the Finally part still closes the connection, but the exception
        ' then propagates, so the copy to the target file and the message boxes below are skipped
        ' and the temporary file stays in place.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()

        OutVerInfo()

        '计算措施费汇总表及安全生产费 包括计算措施费汇总表 间接费 利润  安全生产费
        CLCXJS.Jsdjhejzj()
        ' These three calculations run after the project and version rows are written and before
        ' OutManageNode, so every grid total read from columns 17 and 18 by the exporters below is
        ' read only after they have run.
        CompelseBasic()
        CLSJCL.qddjfxb()

        ' Must precede OutBudgetNode and OutCostSum: it creates GUIDs in column 1 Tag for section
        ' rows tagged 1, 2 or 11. OutBudgetNode uses that Tag as buno_ManageNodeID without
        ' creating one itself.
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is located by its column 21 Tag: 1, 2 and 11 go to OutBudgetNode, 4 to
        ' OutMeasuresNode, 5 to OutOtherNode and 6 to OutOtherSpec, matching the status text shown
        ' before each call. A missing section is silently skipped.
        I = GetPositionBySign(1)
        If I <> -1 Then
            OutBudgetNode(I)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        I = GetPositionBySign(2)

        If I <> -1 Then
            OutBudgetNode(I)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        I = GetPositionBySign(11)

        If I <> -1 Then
            OutBudgetNode(I)
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        I = GetPositionBySign(4)

        If I <> -1 Then
            OutMeasuresNode(I)
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        I = GetPositionBySign(5)

        If I <> -1 Then
            OutOtherNode(I)
        End If
        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表"
        Tenderfrm.ProgressBar1.Value = 35
        OutOtherCost()
        Tenderfrm.Label2.Text = "正在导出其他专业表..."

        I = GetPositionBySign(6)

        If I <> -1 Then
            OutOtherSpec(I)
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo returns False and clears mysuccess when the write time is empty, but its
        ' result is not checked here, so the remaining exporters still run. The failure only shows
        ' at the end, as the failure message.
        OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        '重新生成清单工料机分析表
        OutBasicListFX_Bid()
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        '重新生成清单材料表
        OutBudgetBasicList_Bid()
        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        '重新生成预算清单工料机汇总表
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

        ' Runs last inside the Try block, after all INSERTs, and writes the encrypted project name
        ' into BidFile.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Finally
        Closeconnectdatebase()
        End Try
        ' Copies the temporary database to the target whether or not mysuccess is still True. It
        ' is reached only when no exporter threw.
        FileCopy(ZT_TempPath, FileName)
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temporary copy is deleted and the dialog is closed and disposed. On
        ' failure the temporary file is kept and the form stays open, so the user can correct the
        ' input and run the export again.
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
    ''' Writes the single project row: the project ID, the project name from GetPValuebyCode("GCMC")
    ''' with quotes doubled, and the literal type 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim sqlstr As String
        sqlstr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        sqlstr = sqlstr & "'" & ZT_PGuid & "','" & Replace(GetPValuebyCode("GCMC"), "'", "''") & "',2)"
        CNN.Execute(sqlstr)

        Return True
    End Function

    ''' <summary>
    ''' Writes one version row with the project ID, ZT_AreaID placed unquoted as a number, and the
    ''' literal values 5 for vein_Budget and 1 for vein_Struct.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim sqlstr As String
        sqlstr = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        sqlstr = sqlstr & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 5 & "," & 1 & ")"
        CNN.Execute(sqlstr)
        Return True
    End Function

    ''' <summary>
    ''' Fills the four strings through GetValueList and overwrites the bid-info columns. With no
    ''' WHERE clause, the UPDATE applies to every row already in td_BidInfo. The dog code is taken
    ''' from NetDog.dogCode.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim sqlstr As String
        Dim Writetime As String
        Dim BidName As String
        Dim Corporate As String
        Dim Writer As String
        Writetime = ""
        BidName = ""
        Corporate = ""
        Writer = ""

        GetValueList(Writetime, BidName, Corporate, Writer)
        sqlstr = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & Replace(BidName, "'", "''") & "'"

        sqlstr = sqlstr & ",biin_Corporate='" & Replace(Corporate, "'", "''") & "',biin_Writer='" & Replace(Writer, "'", "''") & "'"

        sqlstr = sqlstr & ",biin_WriteDate='" & Replace(Writetime, "'", "''") & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(sqlstr)
        Return True
    End Function

    ''' <summary>
    ''' Stores the project name, passed through EncryptStr, in FileSource. With no WHERE clause,
    ''' every row of BidFile receives the same value.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim sqlstr As String
        Dim FileSource As String

        FileSource = GetPValuebyCode("GCMC")
        sqlstr = "update BidFile set FileSource='" & EncryptStr(FileSource) & "'"

        CNN.Execute(sqlstr)
        Return True
    End Function

    ''' <summary>
    ''' Writes the management-node tree: a whole-project row, a unit-project row under it, and one
    ''' child per section row tagged 1, 2 or 11. Each section row's GUID is kept in its column 1 Tag
    ''' for later exporters. The mano_Total of each row is column 17 plus column 18 of its grid row.
    ''' </summary>
    Public Function OutManageNode() As Boolean

        Dim sqlstr, sqlnodestr As String
        Dim ManageNodeid As String
        Dim ChildNodeid As String
        Dim idxcode As Integer
        Dim Check1, Check2 As Integer
        Dim Code As String

        With FXMQD.GridM
            ' Row 1's Tag is the unit-project ID and becomes the parent of every section child. It
            ' is not generated here, so row 1 must already carry one.
            ManageNodeid = .Cell(1, 1).Tag
            ' An ADODB State of 0 means the connection is closed. The method reopens it, so it can
            ' also run without Button_Click having connected first.
            If CNN.State = 0 Then
                Call connectdatebase()
            End If

            sqlnodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            sqlnodestr = sqlnodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            ' Root row: all-zero GUID as its ID, empty parent, index code 001, with Measures and
            ' Other flags set to 1. Its total is row 1's column 17 plus column 18; for example
            ' 1200 and 300 give 1500, the same total used for the unit row below.
            sqlstr = sqlnodestr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
            CNN.Execute(sqlstr)
            sqlnodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            sqlnodestr = sqlnodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            ' Unit row: row 1's GUID, parented to the all-zero root, index code 001001, type 1 and
            ' count 1, with the same row-1 total as the root.
            sqlstr = sqlnodestr & "('" & ZT_PGuid & "','" & SqlText(ManageNodeid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
            CNN.Execute(sqlstr)


            idxcode = 1
            ' Starts at row 2 because row 1 is the unit itself. idxcode counts only exported
            ' sections: it feeds GetTreedxIndex for mano_IdxCode and is also written unquoted into
            ' mano_Code. For example, sections at rows 3, 9 and 20 receive counters 1, 2 and 3.
            For i = 2 To FXMQD.GridM.Rows - 1
                If FXMQD.GridM.Cell(i, 21).Tag = "1" Or FXMQD.GridM.Cell(i, 21).Tag = "2" _
                    Or FXMQD.GridM.Cell(i, 21).Tag = "11" Then
                    ' A GUID is created and stored back in the grid when missing, so
                    ' OutBudgetNode, OutCostSum and the calc exporters later see the same section
                    ' ID.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    ChildNodeid = .Cell(i, 1).Tag

                    sqlnodestr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    sqlnodestr = sqlnodestr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    sqlstr = sqlnodestr & "('" & ZT_PGuid & "','" & SqlText(ChildNodeid) & "','" & SqlText(ManageNodeid) & "','" _
                        & GetTreedxIndex("001001", idxcode) _
                        & "'," & idxcode
                    ' Each section child gets mano_Type 2, count 0, its column 21 tag as
                    ' mano_SpecType, and Budget 1, Measures 0, Other 0.
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(sqlstr)

                    idxcode = idxcode + 1
                End If

            Next i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports one bill section (row AIndex) and the rows beneath it into td_BudgetNode_Bid. Parent
    ''' links and index codes are rebuilt from each row's level in column 5 Tag: idxcode(level)
    ''' holds the last GUID seen at each level, size(level) holds its index code, and
    ''' itemCols(level) is the next sibling number.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim rowidx As Integer
        Dim coligno As Integer, BudgetNode As String, BudgetParentNode As String, BudgetNodeCode As String
        Dim quan As Double, workday As Double, ABidPrice As Double
        Dim ApriceMode As Integer
        Dim relativeIndex As Integer
        Dim aaa As Integer, idxcode() As String = New String(20) {}
        Dim size() As String = New String(20) {}, sizeStr As String
        Dim sqlstr As String, i As Integer, sqlstr1 As String
        Dim ballAmount As Double
        Dim itemCols(20) As Integer, ManageNodeid As String
        Dim Check1, Check2 As Integer
        Dim Code As String, IsJobification As Integer, Price As Double, EquPrice As Double
        Dim MergeCount As Integer
        ' Sibling counters start at 1 for every level, so the first exported child at any level is
        ' number 1.
        For aaa = 0 To 19
            itemCols(aaa) = 1
        Next

        With FXMQD.GridM

            ManageNodeid = FXMQD.GridM.Cell(1, 1).Tag
            ' Every row in this section, top row included, is written with the section row's GUID
            ' as buno_ManageNodeID. OutManageNode must already have put that GUID into column 1
            ' Tag.
            BudgetParentNode = FXMQD.GridM.Cell(AIndex, 1).Tag

            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                IsJobification = 1
            Else
                IsJobification = 0
            End If
            sqlstr1 = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            sqlstr1 = sqlstr1 & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            sqlstr1 = sqlstr1 & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' Top row of the section: all-zero GUID as node ID, empty parent, index code 001,
            ' amount '1', type 0 and both price-hyder columns 0. Columns 15 to 18 fill Price,
            ' EquPrice, Total and EquTotal, and column 33 Tag fills PriceTag.
            sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & SqlText(BudgetParentNode) & "','00000000-0000-0000-0000-000000000000','','001','" _
                        & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            sqlstr = sqlstr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            sqlstr = sqlstr & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            sqlstr = sqlstr & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"

            CNN.Execute(sqlstr)
            ' The section row's level seeds both arrays, so its direct children (one level deeper)
            ' get the all-zero GUID as parent and codes derived from 001.
            coligno = Int(.Cell(AIndex, 5).Tag)
            idxcode(coligno) = "00000000-0000-0000-0000-000000000000"
            size(coligno) = "001"

            ' FindNode takes the grid row plus 1, because node AbsIndex is one more than the grid
            ' row, as other methods here compute row = AbsIndex - 1. The loop then visits the
            ' ChildrenCount rows placed directly under the section row.
            For rowidx = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                Check1 = -1

                i = Int(.Cell(rowidx + AIndex, 5).Tag)
                ' When a row is shallower than the previous one, the counters of all deeper levels
                ' reset to 1. For levels 2, 3, 3, 2, 3, all exported: the level-3 rows get 1 and
                ' 2, the second level-2 row gets 2, and its level-3 child starts again at 1.
                If coligno > i Then
                    For aaa = i + 1 To 19
                        itemCols(aaa) = 1
                    Next
                End If

                If Trim(.Cell(rowidx + AIndex, 48).Text) = "1" Then
                    IsJobification = 1
                Else
                    IsJobification = 0
                End If

                coligno = Int(.Cell(rowidx + AIndex, 5).Tag)
                relativeIndex = itemCols(coligno)

                ' Rows without an ID get a fresh uppercase GUID written back into the grid, so
                ' OutBudgetBasicList_Bid and OutBudgetCalc_Bid later reference the same
                ' buno_BudgetNodeID.
                If .Cell(rowidx + AIndex, 1).Tag = "" Then
                    .Cell(rowidx + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                idxcode(coligno) = .Cell(rowidx + AIndex, 1).Tag
                ' Both arrays are updated even for rows that are not exported, so deeper rows
                ' still name this row's GUID as parent. A row that jumps more than one level
                ' deeper reads whatever an earlier row left at level-1, or Nothing.
                size(coligno) = GetTreedxIndex(size(coligno - 1), relativeIndex)

                ' Type 1: index (column 3) and name (column 6) are filled but the quantity text in
                ' column 12 is empty. Type 2: the quantity is present and DEMC returns False for
                ' the column 23 text. Any other row keeps -1 and is not inserted.
                If .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text = "" Then
                    Check1 = 1
                ElseIf .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text <> "" And Not DEMC(.Cell(rowidx + AIndex, 23).Text) Then
                    Check1 = 2
                End If

                If Check1 <> -1 Then
                    workday = 0
                    ballAmount = 0
                    ' The sibling counter advances only for exported rows, so skipped rows never
                    ' consume an index number.
                    itemCols(coligno) = relativeIndex + 1
                    ' A zero or empty quantity is written as amount 1.
                    If .Cell(rowidx + AIndex, 12).DoubleValue = 0 Then
                        quan = 1
                    Else
                        quan = .Cell(rowidx + AIndex, 12).DoubleValue
                    End If
                    If .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        MergeCount = 1

                    Else
                        MergeCount = 0

                    End If

                    ' Column 17 Tag is a comma list. With more than one part, element 0 becomes
                    ' workday (BidPriceHyder). With more than three parts, element 2 becomes
                    ' ballAmount (EquPriceHyder). For example "3.5,a,2,b" gives 3.5 and 2, while
                    ' "3.5,a,2" gives 3.5 and 0. Val turns non-numeric text into 0.
                    If .Cell(rowidx + AIndex, 17).Tag.Split(",").Length > 1 Then
                        workday = Val(.Cell(rowidx + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    If .Cell(rowidx + AIndex, 17).Tag.Split(",").Length > 3 Then
                        ballAmount = Val(.Cell(rowidx + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If


                    sqlstr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    sqlstr = sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    sqlstr = sqlstr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' ParentID is the GUID last seen one level up, or the all-zero GUID for direct
                    ' children of the section row. IdxCode comes from size(level), and Type is
                    ' Check1 (1 or 2).
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(BudgetParentNode) & "','" & SqlText(.Cell(rowidx + AIndex, 1).Tag) & "','" & SqlText(idxcode(coligno - 1)) & "','" _
                        & size(coligno) & "','" & SqlText(.Cell(rowidx + AIndex, 3).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 6).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 10).Text) & "','" & quan & "'," & Check1
                    sqlstr = sqlstr & "," & workday & "," & ballAmount


                    ' For a row marked 暂定价项目 with empty text (Nothing and "" compare equal in VB),
                    ' the price or total column is written as SQL null. Every other row gets the
                    ' cell's DoubleValue. The same test repeats for columns 16, 17 and 18.
                    If .Cell(rowidx + AIndex, 15).Text = Nothing And .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        sqlstr = sqlstr & ",null"
                    Else
                        sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 15).DoubleValue
                    End If
                    If .Cell(rowidx + AIndex, 16).Text = Nothing And .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        sqlstr = sqlstr & ",null"
                    Else
                        sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 16).DoubleValue
                    End If
                    If .Cell(rowidx + AIndex, 17).Text = Nothing And .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        sqlstr = sqlstr & ",null"
                    Else
                        sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 17).DoubleValue
                    End If
                    If .Cell(rowidx + AIndex, 18).Text = Nothing And .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        sqlstr = sqlstr & ",null"
                    Else
                        sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 18).DoubleValue
                    End If

                    sqlstr = sqlstr & ",1,'" & SqlText(.Cell(rowidx + AIndex, 20).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 19).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 7).Text)
                    sqlstr = sqlstr & "','" & SqlText(.Cell(rowidx + AIndex, 5).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 33).Tag) & "')"
                    CNN.Execute(sqlstr)
                End If

            Next

        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the section tagged 4 into td_MeasuresNode_Bid. It uses the same level-tracking
    ''' scheme as OutBudgetNode, but every row shares the all-zero GUID as meno_ManageNodeID, and
    ''' the export of child rows is gated by the column 20 Tag rather than by the type check.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim Code As String
        Dim rowidx As Integer
        Dim coligno As Integer, BudgetNode As String, BudgetParentNode As String, BudgetNodeCode As String
        Dim quan As Double, workday As Double, ABidPrice As Double
        Dim ApriceMode As Integer
        Dim relativeIndex As Integer
        Dim aaa As Integer, idxcode() As String = New String(20) {}
        Dim size() As String = New String(20) {}, sizeStr As String
        Dim sqlstr As String, i As Integer, sqlstr1 As String
        Dim AMGuid As String
        Dim itemCols(20) As Integer
        Dim ballAmount As Double, Check2, Check1 As Integer
        For aaa = 0 To 19
            itemCols(aaa) = 1
        Next

        With FXMQD.GridM



            ' The all-zero GUID fills meno_ManageNodeID for the top row and all children alike;
            ' meno_MeasuresNodeID and the parent of direct children use the same value.
            AMGuid = "00000000-0000-0000-0000-000000000000"
            sqlstr1 = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            sqlstr1 = sqlstr1 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' Top row: amount '1', type 1, memo from column 20, price column 15, total column 17,
            ' BidPriceHyder 0 and source 1; job content, identity and code come from columns 19, 7
            ' and 5.
            sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & AMGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text)
            sqlstr = sqlstr & "'," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)

            sqlstr = sqlstr & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(sqlstr)
            coligno = Int(.Cell(AIndex, 5).Tag)
            idxcode(coligno) = "00000000-0000-0000-0000-000000000000"
            size(coligno) = "001"

            For rowidx = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Check1 = 0

                i = Int(.Cell(rowidx + AIndex, 5).Tag)
                If coligno > i Then
                    For aaa = i + 1 To 19
                        itemCols(aaa) = 1
                    Next
                End If


                coligno = Int(.Cell(rowidx + AIndex, 5).Tag)
                relativeIndex = itemCols(coligno)

                If .Cell(rowidx + AIndex, 1).Tag = "" Then
                    .Cell(rowidx + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                idxcode(coligno) = .Cell(rowidx + AIndex, 1).Tag
                size(coligno) = GetTreedxIndex(size(coligno - 1), relativeIndex)

                If .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text = "" Then
                    Check1 = 1
                ElseIf .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text <> "" And Not DEMC(.Cell(rowidx + AIndex, 23).Text) Then
                    Check1 = 2
                End If

                ' A child row is written only when its trimmed column 20 Tag is "1". Check1 starts
                ' at 0 here, so a written row whose index or name is empty goes out with meno_Type
                ' 0. Only written rows advance the sibling counter.
                If Trim(.Cell(rowidx + AIndex, 20).Tag) = "1" Then
                    workday = 0
                    itemCols(coligno) = relativeIndex + 1
                    If .Cell(rowidx + AIndex, 12).DoubleValue = 0 Then
                        quan = 1
                    Else
                        quan = .Cell(rowidx + AIndex, 12).DoubleValue
                    End If
                    If .Cell(rowidx + AIndex, 17).Tag.Split(",").Length > 1 Then
                        workday = Val(.Cell(rowidx + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    sqlstr1 = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    sqlstr1 = sqlstr1 & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    ' meno_Type receives Check1 (0, 1 or 2). meno_BidPriceHyder receives workday
                    ' from element 0 of column 17 Tag, or 0 when that Tag has fewer than two
                    ' parts.
                    sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & AMGuid & "','" & SqlText(.Cell(rowidx + AIndex, 1).Tag) & "','" & SqlText(idxcode(coligno - 1)) & "','" _
                        & size(coligno) & "','" & SqlText(.Cell(rowidx + AIndex, 3).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 6).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 10).Text) & "','" & quan & "'," & Check1 & ",'" & SqlText(.Cell(rowidx + AIndex, 20).Text) & "'"
                    sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 15).DoubleValue & "," & .Cell(rowidx + AIndex, 17).DoubleValue & "," & workday & ",1,'" & SqlText(.Cell(rowidx + AIndex, 19).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 7).Text)
                    sqlstr = sqlstr & "','" & SqlText(.Cell(rowidx + AIndex, 5).Text) & "')"

                    CNN.Execute(sqlstr)
                End If

            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the section tagged 5 into td_OtherNode_Bid as a three-tier tree: a root row written
    ''' last with the all-zero GUID and index code 001, the section row with its own GUID and code
    ''' 001001, and the child rows whose column 20 Tag is "1", coded under 001001.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        Dim rowidx As Integer
        Dim coligno As Integer, BudgetNode As String, BudgetParentNode As String, OtherNodeCode As String
        Dim price As Double, total As Double
        Dim ApriceMode As Integer
        Dim relativeIndex As Integer
        Dim aaa As Integer, idxcode() As String = New String(20) {}
        Dim size() As String = New String(20) {}, sizeStr As String
        Dim sqlstr As String, i As Integer, sqlstr1 As String
        Dim OMGuid As String
        Dim itemCols(20) As Integer, quan As Double
        For aaa = 0 To 19
            itemCols(aaa) = 1
        Next

        With FXMQD.GridM

            OMGuid = "00000000-0000-0000-0000-000000000000"


            ' Unlike the other section exporters, the section row keeps its own GUID as
            ' otno_OtherNodeID, created here if missing, and is parented to the all-zero root.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If
            ' The section's column 17 value is kept so that the root row added after the loop gets
            ' it as both price and total.
            total = .Cell(AIndex, 17).DoubleValue


            sqlstr1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sqlstr1 = sqlstr1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Section row: index code 001001, amount '1', price column 15, total column 17, memo
            ' column 20, and the literals type 5, source 1 and pay sign 2.
            sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & OMGuid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            sqlstr = sqlstr & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"

            CNN.Execute(sqlstr)
            coligno = Int(.Cell(AIndex, 5).Tag)
            ' Seeding the section's level with its own GUID and 001001 makes direct children point
            ' to the section row rather than to the root.
            idxcode(coligno) = .Cell(AIndex, 1).Tag
            size(coligno) = "001001"
            For rowidx = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                i = Int(.Cell(rowidx + AIndex, 5).Tag)
                If coligno > i Then
                    For aaa = i + 1 To 19
                        itemCols(aaa) = 1
                    Next
                End If

                coligno = Int(.Cell(rowidx + AIndex, 5).Tag)
                relativeIndex = itemCols(coligno)

                If .Cell(rowidx + AIndex, 1).Tag = "" Then
                    .Cell(rowidx + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                idxcode(coligno) = .Cell(rowidx + AIndex, 1).Tag
                size(coligno) = GetTreedxIndex(size(coligno - 1), relativeIndex)
                ' Only rows whose trimmed column 20 Tag is "1" are written and advance the sibling
                ' counter; the index/name checks used by the other exporters do not apply here.
                If Trim(.Cell(rowidx + AIndex, 20).Tag) = "1" Then


                    itemCols(coligno) = relativeIndex + 1
                    ' A zero quantity writes amount 1 and takes the price from column 17, so
                    ' amount × price equals the row total. For example, column 17 at 5000 with an
                    ' empty column 12 gives amount 1 and price 5000. Otherwise the price comes
                    ' from column 15.
                    If .Cell(rowidx + AIndex, 12).DoubleValue = 0 Then
                        quan = 1
                        price = .Cell(rowidx + AIndex, 17).DoubleValue
                    Else
                        quan = .Cell(rowidx + AIndex, 12).DoubleValue
                        price = .Cell(rowidx + AIndex, 15).DoubleValue
                    End If
                    ' CInt needs column 21 Tag of every written child to hold an integer; the
                    ' value becomes otno_Type.
                    i = CInt(.Cell(rowidx + AIndex, 21).Tag)

                    sqlstr1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    sqlstr1 = sqlstr1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "

                    ' The column list here orders the last three as Type, PaySign, Source, so
                    ' children get type from column 21, pay sign 2 and source 1, while the section
                    ' and root rows list Source before PaySign.
                    sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & OMGuid & "','" & SqlText(.Cell(rowidx + AIndex, 1).Tag) & "','" _
                        & SqlText(idxcode(coligno - 1)) & "','" _
                        & size(coligno) & "','" & SqlText(.Cell(rowidx + AIndex, 3).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 6).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 10).Text) & "','" & quan & "'," & price
                    sqlstr = sqlstr & "," & .Cell(rowidx + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(rowidx + AIndex, 20).Text) & "'," & i & ",2,1)"

                    CNN.Execute(sqlstr)
                End If

            Next
            ' Root row: all-zero GUID, empty parent, code 001, the literals 根 as index and unit
            ' and qt as name, and the saved section total as price and total, with type 0, source
            ' 1 and pay sign 0.
            sqlstr1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sqlstr1 = sqlstr1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & OMGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            sqlstr = sqlstr & ",'根','1'," & total & "," & total
            sqlstr = sqlstr & ",'',0,1,0)"
            CNN.Execute(sqlstr)

        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the section tagged 6 into td_AWHLNode_Bid. It uses the same level tracking and type
    ''' check as OutBudgetNode; all rows share the all-zero GUID as manage node, and column 20 Tag
    ''' feeds ahno_Source.
    ''' </summary>
    Public Function OutOtherSpec(ByVal AIndex As Integer) As Boolean
        Dim rowidx As Integer
        Dim coligno As Integer, BudgetNode As String, BudgetParentNode As String, OtherNodeCode As String
        Dim price As Double, total As Double
        Dim ApriceMode As Integer
        Dim relativeIndex As Integer
        Dim aaa As Integer, idxcode() As String = New String(20) {}
        Dim size() As String = New String(20) {}, sizeStr As String
        Dim sqlstr As String, i As Integer, sqlstr1 As String, Check2 As Integer
        Dim OMGuid As String
        Dim itemCols(20) As Integer, quan As Double
        For aaa = 0 To 19
            itemCols(aaa) = 1
        Next

        With FXMQD.GridM

            OMGuid = "00000000-0000-0000-0000-000000000000"

            sqlstr1 = "INSERT INTO td_AWHLNode_Bid (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
            sqlstr1 = sqlstr1 & "ahno_Unit,ahno_Amount,ahno_Price,ahno_Total,ahno_Type,ahno_Memo, ahno_Source) values "
            ' Top row: all-zero GUID, empty parent, code 001, empty Idx, code column 5, name
            ' column 6, unit column 10. Amount, price and total are written as quoted text, with
            ' type 0.
            sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & OMGuid & "','00000000-0000-0000-0000-000000000000','','001','','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1','" & .Cell(AIndex, 15).DoubleValue
            sqlstr = sqlstr & "','" & .Cell(AIndex, 17).DoubleValue & "',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 20).Tag) & "')"

            CNN.Execute(sqlstr)
            coligno = Int(.Cell(AIndex, 5).Tag)
            idxcode(coligno) = "00000000-0000-0000-0000-000000000000"
            size(coligno) = "001"
            For rowidx = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Check2 = -1
                i = Int(.Cell(rowidx + AIndex, 5).Tag)
                If coligno > i Then
                    For aaa = i + 1 To 19
                        itemCols(aaa) = 1
                    Next
                End If

                coligno = Int(.Cell(rowidx + AIndex, 5).Tag)
                relativeIndex = itemCols(coligno)

                If .Cell(rowidx + AIndex, 1).Tag = "" Then
                    .Cell(rowidx + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                idxcode(coligno) = .Cell(rowidx + AIndex, 1).Tag
                size(coligno) = GetTreedxIndex(size(coligno - 1), relativeIndex)
                ' Check2 follows the same rules as Check1 in OutBudgetNode: 1 when there is no
                ' quantity text, 2 when there is a quantity and DEMC is False, otherwise the row
                ' is skipped and does not advance the counter.
                If .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text = "" Then
                    Check2 = 1
                ElseIf .Cell(rowidx + AIndex, 3).Text <> "" And .Cell(rowidx + AIndex, 6).Text <> "" _
                    And .Cell(rowidx + AIndex, 12).Text <> "" And Not DEMC(.Cell(rowidx + AIndex, 23).Text) Then
                    Check2 = 2
                End If
                If Check2 <> -1 Then
                    itemCols(coligno) = relativeIndex + 1
                    If .Cell(rowidx + AIndex, 12).DoubleValue = 0 Then
                        quan = 1
                    Else
                        quan = .Cell(rowidx + AIndex, 12).DoubleValue
                    End If

                    sqlstr1 = "INSERT INTO td_AWHLNode_Bid (ahno_ProjectID,ahno_ManageNodeID,ahno_AWHLNodeID,ahno_ParentID,ahno_IdxCode,ahno_Idx,ahno_Code,ahno_Name,"
                    sqlstr1 = sqlstr1 & "ahno_Unit,ahno_Amount,ahno_Price,ahno_Total,ahno_BidPriceHyder,ahno_Type,ahno_Memo,ahno_Source) values "
                    sqlstr = sqlstr1 & "('" & ZT_PGuid & "','" & OMGuid & "','" & SqlText(.Cell(rowidx + AIndex, 1).Tag) & "','" _
                        & SqlText(idxcode(coligno - 1)) & "','" _
                        & size(coligno) & "','" & SqlText(.Cell(rowidx + AIndex, 3).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 5).Text) & "','" & SqlText(.Cell(rowidx + AIndex, 6).Text) & "'"

                    ' Only rows marked 暂定价项目 copy their column 15 price into ahno_BidPriceHyder;
                    ' every other row writes null there.
                    If .Cell(rowidx + AIndex, 23).Text = "暂定价项目" Then
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(rowidx + AIndex, 10).Text) & "','" & quan & "','" & .Cell(rowidx + AIndex, 15).DoubleValue & "','" & .Cell(rowidx + AIndex, 17).DoubleValue & "','" & .Cell(rowidx + AIndex, 15).DoubleValue & "'"


                    Else
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(rowidx + AIndex, 10).Text) & "','" & quan & "','" & .Cell(rowidx + AIndex, 15).DoubleValue & "','" & .Cell(rowidx + AIndex, 17).DoubleValue & "',null"
                    End If
                    ' ahno_Type receives Check2, ahno_Memo receives the column 20 text, and
                    ' ahno_Source receives the column 20 Tag of the same row.
                    sqlstr = sqlstr & "," & Check2 & ",'" & SqlText(.Cell(rowidx + AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex + rowidx, 20).Tag) & "')"


                    CNN.Execute(sqlstr)
                End If

            Next

        End With
        Return True
    End Function


    ''' <summary>
    ''' Writes one tax row under the all-zero GUID, used as both the manage node and the cost ID.
    ''' The budget value fills both otco_Formula and otco_Total.
    ''' </summary>
    Public Function OutOtherCost() As Boolean
        Dim sqlstr As String
        Dim Writetime As String
        Dim BidName As String
        Dim Corporate As String
        Dim Writer As String
        Dim budget As String
        Dim OtherCostID As String
        Writetime = ""
        BidName = ""
        Corporate = ""
        Writer = ""
        budget = "0"
        OtherCostID = "00000000-0000-0000-0000-000000000000"
        ' budget is preset to "0" before the call; whatever it holds afterwards is inserted as a
        ' quoted value.
        GetValueListEx(Writetime, BidName, Corporate, Writer, budget)


        sqlstr = "INSERT INTO  td_OtherCost_Bid (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,"
        sqlstr = sqlstr & "otco_Name,otco_CostType,otco_Formula,otco_Total) values ("
        sqlstr = sqlstr & "'" & ZT_PGuid & "','" & OtherCostID & "','" & OtherCostID & "'"
        ' The index code is the literal ' 005', leading space included. The cost type is 1 and the
        ' name is 税金.
        sqlstr = sqlstr & ",' 005', 1,'税金'"
        sqlstr = sqlstr & ",'5','" & budget & "','" & budget & "')"

        CNN.Execute(sqlstr)
        Return True
    End Function


    ''' <summary>
    ''' Writes one td_BasicList_Bid row for each FCLK.GRID1 row marked as a provisional material.
    ''' Some columns are located by header name through GRID_COL, others by fixed position.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i As Integer

        ' 导出材料基价
        Dim sqlstr As String
        Dim BasicTypeCode As Integer, IsMajor As Integer
        With FCLK.GRID1


            IsMajor = 2
            For i = 1 To .Rows - 1

                ' The filter is the exact text 暂定价材料 in the 暂定材料 column; all other materials are
                ' left to OutBasicListFX_Bid.
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    BasicTypeCode = GetBasictypeByCode(.Cell(i, 1).Text)
                    sqlstr = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    sqlstr = sqlstr & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The mapping is: amount from the 用量 column (quoted), price from column 8,
                    ' type from GetBasictypeByCode, bali_State from IsMajor (always 2 here),
                    ' IsBudget 0, PriceHyder from column 7, memo from the 备注 column.
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & _
                        .Cell(i, 8).DoubleValue & "," & BasicTypeCode & "," & IsMajor & ",0," & _
                    .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(sqlstr)
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes the bid-info row: the four strings from GetValueList with quotes doubled, the grand
    ''' total, and a value read through Dog.GetEncStringContent.
    ''' </summary>
    Public Function OutBidInfo() As Boolean

        Dim sqlstr As String
        Dim Writetime As String
        Dim BidName As String
        Dim Corporate As String
        Dim Writer As String

        Dim Total As Double

        Writetime = ""
        BidName = ""
        Corporate = ""
        Writer = ""
        Dim Abid As String
        GetValueList(Writetime, BidName, Corporate, Writer)


        ' An empty write time clears mysuccess, shows a message and returns before anything is
        ' inserted, so td_BidInfo stays empty for this run.
        If Writetime = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Abid is filled by the call with index 4 and inserted as quoted text without quote
        ' doubling.
        Dog.GetEncStringContent(4, Abid)


        sqlstr = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        sqlstr = sqlstr & "'" & ZT_PGuid & "','" & Replace(BidName, "'", "''") & "','" & Replace(Corporate, "'", "''") & "','" & Replace(Writer, "'", "''") & "','" & Replace(Writetime, "'", "''") & "',"
        ' The bid total is row 1's column 17 plus column 18, the same figure used for the root and
        ' unit rows in OutManageNode.
        sqlstr = sqlstr & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & Abid & "')"
        CNN.Execute(sqlstr)
        Return True

    End Function

    ''' <summary>
    ''' Builds the cost summary: one row per section, then a unit-project summary and a
    ''' whole-project summary. Sections tagged 1, 2 and 11 use their own GUID with type 1, those
    ''' tagged 4 use the all-zero GUID with type 2, and those tagged 5 use the all-zero GUID with
    ''' type 3.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim FCode As String
        Dim Price As Double
        Dim Total As Double
        Dim i As Integer
        Dim sqlstr As String

        Dim Totalsum As Double

        Totalsum = 0
        Total = 0
        With FXMQD.GridM
            '对单位工程
            For i = 1 To .Rows - 1

                ' Each total is column 17 plus column 18. Only rows tagged 1, 2 or 11 are added
                ' into Totalsum. For example, sections at 100 + 20 and 250 + 30 give rows of 120
                ' and 280 and a 单位工程 sum of 400.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" _
              Or .Cell(i, 21).Tag = "11" Then
                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Totalsum = Totalsum + Total

                    sqlstr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sqlstr)

                End If
                ' Rows tagged 4 and 5 get their own summary rows, but they are not added into
                ' Totalsum.
                If .Cell(i, 21).Tag = "4" Then
                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    sqlstr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sqlstr)
                End If

                If .Cell(i, 21).Tag = "5" Then
                    Total = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue

                    sqlstr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & Total & ")"
                    CNN.Execute(sqlstr)
                End If

            Next

            ' The unit summary uses row 1's GUID and Totalsum. The whole-project row that follows
            ' uses row 1's own column 17 + 18 instead, so the two may differ.
            sqlstr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & Totalsum & ")"
            CNN.Execute(sqlstr)
            Total = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue

            sqlstr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000',1,'整体工程'," & Total & ")"

            CNN.Execute(sqlstr)

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes td_BasicListFX_Bid from three grids in turn: FCLK.GRID1 rows with their type from
    ''' GetBasictypeByCode, FJXK.GRID1 rows with type 3, and FHNTK.BG_HNT rows with type 2. Each
    ''' written row gets a GUID in its column 1 Tag, used as blfx_BasicListFXID.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i, j, IsMajor, IsBasic As Integer

        Dim strAmount As String
        Dim MaterialPrice As Double
        Dim sqlstr As String
        Dim BasicTypeCode As Integer
        Dim BasicListFXId As System.Guid

        ' 导出清单材料分析表
        With FCLK.GRID1

            For i = 1 To .Rows - 1
                ' A row is written when its 用量 amount is nonzero, when its code is one of the
                ' listed fixed codes, or when it is marked 暂定价材料. The codes C0100 to C0106 are the
                ' same ones OutMachineryAnalysis_Bid places into fixed slots.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or _
                .Cell(i, 1).Text = "C0030" Or _
                .Cell(i, 1).Text = "C0031" Or _
                .Cell(i, 1).Text = "C0100" Or _
                .Cell(i, 1).Text = "C0101" Or _
                .Cell(i, 1).Text = "C0102" Or _
                .Cell(i, 1).Text = "C0103" Or _
                .Cell(i, 1).Text = "C0104" Or _
                .Cell(i, 1).Text = "C0105" Or _
                .Cell(i, 1).Text = "C0106" Or _
                .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    BasicTypeCode = GetBasictypeByCode(.Cell(i, 1).Text)
                    ' The Tag is kept in the grid. Every row that the concrete and machinery
                    ' analyses later export passes their stricter filter (nonzero column 15 and
                    ' non-empty column 12), so it already received its ID here, and
                    ' coan_ConcreteID and maan_MachineryID match these FX IDs.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        IsMajor = 1
                    Else
                        IsMajor = 0
                    End If

                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        IsBasic = 1
                    Else
                        IsBasic = 0
                    End If

                    sqlstr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sqlstr = sqlstr & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ' Mapping: BasicListID from the 招标材料GUID column, price column 5, PriceHyder
                    ' column 6, Major 1 when the 主材 column is non-empty, BasePriceTag 1 when the
                    ' 基础材料标识 column is non-empty.
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue & "," & BasicTypeCode & "," & IsMajor & "," & _
                      .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & IsBasic & ")"
                    CNN.Execute(sqlstr)
                End If
            Next
        End With

        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' FJXK rows are written when column 15 is nonzero, or for codes J0005 and J0009
                ' even at zero. Their BasicListID is empty and Major is 0.
                If .Cell(i, 15).DoubleValue <> 0 Or
                    .Cell(i, 1).Text = "J0005" Or
                    .Cell(i, 1).Text = "J0009" Then
                    BasicTypeCode = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If

                    ' PriceHyder is column 5 only when column 6 is nonzero, otherwise 0. Amount
                    ' comes from column 15 and price from column 8.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        MaterialPrice = .Cell(i, 5).DoubleValue
                    Else
                        MaterialPrice = 0
                    End If



                    sqlstr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sqlstr = sqlstr & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue _
                      & "," & BasicTypeCode & ",0," & MaterialPrice & ",'')"
                    CNN.Execute(sqlstr)
                End If
            Next
        End With
        ' FHNTK rows need a nonzero column 15. Name, spec and unit come from columns 3, 4 and 8,
        ' price from column 11, and PriceHyder is column 9 only when column 10 is nonzero.
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 Then
                    BasicTypeCode = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        MaterialPrice = .Cell(i, 9).DoubleValue
                    Else
                        MaterialPrice = 0
                    End If
                    sqlstr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sqlstr = sqlstr & ",blfx_Major,blfx_PriceHyder) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue _
                      & "," & BasicTypeCode & ",0," & MaterialPrice & ")"
                    CNN.Execute(sqlstr)
                End If
            Next
        End With


        Return True
    End Function

    ''' <summary>
    ''' Linear scan of AGridTemp from row 1 for the row whose columns 1, 2 and 4 equal the section
    ''' GUID, the bill GUID and the material code. The loop does not stop early, so the last match
    ''' wins, and -1 means none. Its only caller adds a row only after a miss, so at most one row
    ''' per key exists.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i As Integer
        FindBasicformGrudTemp = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And _
                    ABGuid = .Cell(i, 2).Text And _
                    ABCode = .Cell(i, 4).Text Then
                    FindBasicformGrudTemp = i
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' Aggregates, per bill row, the material amounts listed in column 31 into an in-memory grid
    ''' keyed by section, bill and code, then writes one td_BudgetBasicList_Bid row per key.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean

        ' GridTemp columns: 1 section GUID, 2 bill GUID, 3 the first part of GetTenderBasicInfo, 4
        ' material code, 5 summed amount. Row 0 is the header, so data starts at row 1.
        Dim GridTemp As New FlexCell.Grid
        GridTemp.Cols = 6
        GridTemp.Rows = 1
        Dim i, j, IfoundIndex As Integer
        Dim sname() As String

        Dim bname As String
        Dim mname As String = ""
        Dim tname As String = ""
        Dim sqlstr As String
        With FXMQD.GridM
            '导出每个清单的所含工程量清单
            For i = 1 To .Rows - 1
                ' Rows tagged 1, 2, 11, 4 or 5 set mname to their column 1 Tag, so each bill row
                ' that follows is grouped under the most recent of these rows.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" _
                   Or .Cell(i, 21).Tag = "11" _
                   Or .Cell(i, 21).Tag = "4" _
                    Or .Cell(i, 21).Tag = "5" Then
                    mname = .Cell(i, 1).Tag
                ElseIf .Cell(i, 3).Text <> "" And _
                 .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then

                    bname = .Cell(i, 1).Tag
                    ' Column 31 holds code,amount pairs. For example "C01,2,C02,3,C01,1.5" is
                    ' three pairs: C01 is found again on its second occurrence and summed to 3.5,
                    ' and C02 gets 3. Empty codes are skipped.
                    sname = Split(.Cell(i, 31).Text, ",")
                    For j = 0 To sname.Length / 2 - 1
                        If sname(j * 2) <> "" Then
                            ' On a miss a row is appended and its amount set; on a hit Val of the
                            ' new amount is added to the stored DoubleValue.
                            IfoundIndex = FindBasicformGrudTemp(mname, bname, sname(j * 2), GridTemp)
                            If IfoundIndex = -1 Then
                                GridTemp.AddItem("", True)
                                IfoundIndex = GridTemp.Rows - 1
                                GridTemp.Cell(IfoundIndex, 5).Text = Val(sname(j * 2 + 1))
                            Else
                                GridTemp.Cell(IfoundIndex, 5).Text = GridTemp.Cell(IfoundIndex, 5).DoubleValue + Val(sname(j * 2 + 1))

                            End If
                            GridTemp.Cell(IfoundIndex, 1).Text = mname
                            GridTemp.Cell(IfoundIndex, 2).Text = bname
                            ' Columns 1 to 4 are rewritten on every hit as well. Column 3 takes
                            ' the text before the first "|" of GetTenderBasicInfo(code, 0) and
                            ' becomes bubl_BasicListID.
                            tname = GetTenderBasicInfo(sname(j * 2), 0)
                            GridTemp.Cell(IfoundIndex, 3).Text = tname.Split("|").GetValue(0)
                            GridTemp.Cell(IfoundIndex, 4).Text = sname(j * 2)
                        End If
                    Next
                End If
            Next
        End With

        ' One INSERT per aggregated row, with the amount written as a quoted number.
        With GridTemp
            For i = 1 To .Rows - 1

                sqlstr = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(sqlstr)
            Next
        End With

        Return True

    End Function

    ''' <summary>
    ''' Exports the quota rows of a referenced bill (ANode) as if they belonged to the current bill,
    ''' scaling each child's amount by this bill's quantity divided by the referenced bill's column
    ''' 12 quantity. Only children with a non-empty column 6 are written.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim I, J As Integer
        Dim Scale As Double
        Dim sqlstr As String
        Dim CNode As Node

        With FXMQD.GridM
            '计算预算套定额时已计算清单和工程量清单的比例系数
            Scale = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For J = 1 To ANode.Nodes.Count
                CNode = ANode.Nodes(J)
                If CNode IsNot Nothing Then
                    ' Child rows are addressed as AbsIndex - 1. The child's own column 1 Tag,
                    ' created if missing, becomes buca_QuotaID, so every bill referencing the same
                    ' node writes the same quota IDs.
                    I = CNode.AbsIndex - 1
                    If .Cell(I, 6).Text <> "" Then
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        End If

                        sqlstr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sqlstr = sqlstr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(I, 1).Tag) & "'"
                        ' amount = child quantity × ABillAmount ÷ referenced bill quantity, passed
                        ' through Formatprice. For example a referenced bill of 200, this bill of
                        ' 50 and a child quota of 400 give 400 × 50 ÷ 200 = 100.
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(I, 43).Tag) & "','" & SqlText(.Cell(I, 5).Text) & "', '" _
                        & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) & "','" & _
                        Formatprice(.Cell(I, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ' The total is the Formatprice'd amount times the child's column 15 price,
                        ' passed through Formatprice again. With the example above and a price of
                        ' 12.5, it is Formatprice(Formatprice(100) × 12.5).
                        sqlstr = sqlstr & "," & .Cell(I, 15).DoubleValue & "," & _
                                        Formatprice(Formatprice(.Cell(I, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(I, 15).DoubleValue) & ",'" & _
                                         SqlText(.Cell(I, 20).Text) & "')"
                        CNN.Execute(sqlstr)


                    End If

                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Walks FXMQD.GridM from row 2 and writes td_BudgetCalc_Bid rows. PAMGuid tracks the current
    ''' section (sections tagged 1, 2 or 11 set it, those tagged 4 or 5 clear it) and ABGuid tracks
    ''' the current bill. Quotas come from referenced bills, from leaf bills themselves, or from the
    ''' child rows of a bill.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim BNode As Node
        Dim pNode As Node
        Dim PAMGuid As String = ""
        Dim ABGuid As String = ""
        Dim sqlstr As String

        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' pNode is the tree node for this row, found as row plus 1. Its children count and
                ' its parent decide the two later branches.
                pNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" _
                  Or .Cell(i, 21).Tag = "11" Then
                    PAMGuid = .Cell(i, 1).Tag
                ' Clearing PAMGuid means nothing under the sections tagged 4 and 5 is written,
                ' since every insert below requires a non-empty PAMGuid.
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    PAMGuid = ""
                ElseIf .Cell(i, 3).Text <> "" And _
                    .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABGuid = .Cell(i, 1).Tag
                    ' For a bill marked 引用单价, GetBillyyPostion resolves the column 15 Tag to the
                    ' referenced node. That node's quotas are exported scaled to this bill's
                    ' column 12 quantity; a Nothing result writes nothing.
                    If .Cell(i, 23).Text = "引用单价" And PAMGuid <> "" Then
                        BNode = GetBillyyPostion(.Cell(i, 15).Tag)
                        If BNode IsNot Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, PAMGuid, ABGuid, BNode)

                        End If


                    ElseIf pNode.Nodes.Count = 0 And .Cell(i, 23).Text <> "暂定价项目" _
                    And PAMGuid <> "" Then

                        ' A leaf bill that is not 暂定价项目 is written as its own quota, using column
                        ' 29 Tag (created and stored if missing) as QuotaID and keeping column 1
                        ' Tag as the budget node ID.
                        If .Cell(i, 29).Tag = "" Then
                            .Cell(i, 29).Tag = Guid.NewGuid.ToString.ToUpper
                        End If
                        sqlstr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sqlstr = sqlstr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(PAMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 29).Tag) & "'"
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" _
                        & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        sqlstr = sqlstr & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & _
                                         SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(sqlstr)

                    End If
                ' A row that is neither a section nor a bill is written as a quota when its parent
                ' row passes the bill test. ABGuid still holds the last bill seen, which is that
                ' parent, because child rows follow their parent in the grid.
                ElseIf .Cell(pNode.Parent.AbsIndex - 1, 3).Text <> "" And _
                 .Cell(pNode.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(pNode.Parent.AbsIndex - 1, 23).Text) Then
                    If PAMGuid <> "" Then
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        End If
                        sqlstr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sqlstr = sqlstr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(PAMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" _
                        & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        sqlstr = sqlstr & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"

                        CNN.Execute(sqlstr)
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds a dash-joined path of column 3 texts by walking up from Anode until a node at level 1
    ''' or less, taken from column 5 Tag, or no node is left. For example, a level-3 row "2" under a
    ''' level-2 row "1" under a level-1 row gives "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim idxcode As Node

        idxcode = Anode
        GetIdx = ""
        Do Until idxcode Is Nothing Or Val(FXMQD.GridM.Cell(idxcode.AbsIndex - 1, 5).Tag) <= 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(idxcode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(idxcode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            idxcode = idxcode.Parent
        Loop
    End Function

    '处理清单已定额直接换算导出来的单价分析表
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        ' For each direct child of ANode, shows a message box with the child's grid row, its
        ' column 6 text and its parent's column 6 text; nothing is written to the database.
        Dim I, J As Integer
        Dim CNode As Node
        For J = 1 To ANode.Nodes.Count
            CNode = ANode.Nodes(J)
            If CNode IsNot Nothing Then
                I = CNode.AbsIndex - 1
                MsgBox(I & "|" & FXMQD.GridM.Cell(I, 6).Text & "|" & FXMQD.GridM.Cell(CNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the unit-price analysis rows for quota rows (DEMC True) under sections tagged 1, 2 or
    ''' 11. Each quota first gets one row per resource listed in column 41, then nine summary rows
    ''' built from the comma list in column 27 and the rates in column 25, all numbered in order
    ''' through max_idx.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean

        Dim I, J As Integer
        Dim Strtmp, Strparent As String
        Dim totalprice As Double
        Dim name() As String
        Dim ColCount As Integer
        Dim max_idx As Integer
        Dim IsBasic As Boolean
        Dim Ai As String
        Dim Ci As String
        Dim Gljv As String, fixmoney As Double
        Dim IdxCodes As String
        Dim jdxs As Double, bsleaf As Double, Strtemp As String
        Dim BasicPricetemp As String
        Dim sqlstr As String

        Strtmp = ""
        Strparent = ""
        BasicPricetemp = ""

        Dim FEE As String()
        Dim gljname As String
        Dim gljfl As Integer
        jdxs = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            For I = 1 To .Rows() - 1
                FEE = Split(.Cell(I, 26).Text, ",")

                Dim PbsNode As Node = m_Root.FindNode(I + 1)

                ' Strtmp holds the current section GUID and becomes pran_ManageNodeID. The
                ' sections tagged 4 and 5 clear it, so their quotas are skipped.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" _
                   Or .Cell(I, 21).Tag = "11" Then

                    Strtmp = .Cell(I, 1).Tag
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    Strtmp = ""

                ElseIf DEMC(.Cell(I, 23).Text) And Strtmp <> "" Then

                    max_idx = 1
                    ' Strparent is the quota row's own column 1 Tag, so pran_BudgetNodeID and
                    ' pran_QuotaID carry the same value in every row written for this quota.
                    Strparent = .Cell(I, 1).Tag
                    Gljv = .Cell(I, 41).Text
                    If .Cell(I, 12).DoubleValue = 0 Then
                        Ci = 1
                    Else
                        Ci = .Cell(I, 12).DoubleValue
                    End If

                    name = Split(.Cell(I, 25).Text, ",")

                    If Gljv <> "" Then
                        ' Column 41 holds code,a,b triples. A triple is written only when its code
                        ' is non-empty and a is nonzero; for example "M1,2,3,M2,0,5" writes M1
                        ' only.
                        For J = 0 To Gljv.Split(",").Length / 3 - 1
                            If Gljv.Split(",").GetValue(J * 3) <> "" And _
                               Val(Gljv.Split(",").GetValue(J * 3 + 1)) <> 0 Then

                                BasicPricetemp = GetTenderBasicInfo(Gljv.Split(",").GetValue(J * 3), 1)
                                ' fixmoney is part 4 of GetTenderBasicInfo(code, 1) × a × b. With
                                ' part 4 = 5, a = 2 and b = 3 it is 30.
                                fixmoney = Val(BasicPricetemp.Split("|").GetValue(4)) * Val(Gljv.Split(",").GetValue(J * 3 + 1)) _
                                 * Val(Gljv.Split(",").GetValue(J * 3 + 2))
                                gljfl = DM.gljfl(Gljv.Split(",").GetValue(J * 3))
                                ' For resource classes 11, 21, 22, 23, 31, 32, 33 and 35, the
                                ' total is divided by 100, the price written is b and the amount
                                ' written is a; the example gives 0.3, 3 and 2. Every other class
                                ' writes price = part 4 and amount = a × b; the example gives 5, 6
                                ' and a total of 30.
                                If gljfl = "11" Or gljfl = "21" Or gljfl = "22" Or gljfl = "23" Or gljfl = "31" _
                                  Or gljfl = "32" Or gljfl = "33" Or gljfl = "35" Then
                                    fixmoney = fixmoney / 100
                                    jdxs = Val(Gljv.Split(",").GetValue(J * 3 + 2))
                                    bsleaf = Val(Gljv.Split(",").GetValue(J * 3 + 1))
                                Else
                                    jdxs = BasicPricetemp.Split("|").GetValue(4)
                                    bsleaf = Val(Gljv.Split(",").GetValue(J * 3 + 1)) * Val(Gljv.Split(",").GetValue(J * 3 + 2))
                                End If

                                Ai = fixmoney

                                Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "

                                Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                                ' pran_Idx is GetTreedxIndex("", max_idx). BasicListFXID, MacName
                                ' and MacUnit are parts 0, 2 and 3 of the lookup string, and
                                ' FixAmount joins the column 28 and column 10 texts.
                                Strtemp = Strtemp & "','" & SqlText(BasicPricetemp.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", max_idx) _
                                & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                                Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" & SqlText(BasicPricetemp.Split("|").GetValue(2)) & "','" & SqlText(BasicPricetemp.Split("|").GetValue(3)) & "','" & bsleaf & "'"
                                Strtemp = Strtemp & ",'" & jdxs & "'," & Ai & ",2," & GetBasictypeByCode(Gljv.Split(",").GetValue(J * 3)) & " ,'" & SqlText(.Cell(I, 20).Text) & "')"

                                CNN.Execute(Strtemp)
                                max_idx = max_idx + 1

                            End If
                        Next
                    End If

                    ' The summary rows read FEE up to index 32, so column 27 must split into at
                    ' least 33 entries, and column 25 must provide at least 4 rates for name(0) to
                    ' name(3).
                    FEE = Split(.Cell(I, 27).Text, ",")

                    ' Summary rows each get a fresh GUID as BasicListFXID, unit 元 and pran_Type 2.
                    ' This first one is 直接工程费小计, with cost type 4 and total FEE(3).
                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','直接工程费小计','元',''"
                    Strtemp = Strtemp & ",''," & Val(FEE(3)) & ",2,4 ,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    ' 措施费 row: rate name(0)% as MacAmount, FEE(3) as MacPrice, FEE(5) as total,
                    ' cost type 5. The 间接费, 利润 and 税金 rows that follow use name(1) to name(3) with
                    ' the FEE pairs 6/7, 8/9 and 11/12 and cost types 7, 8 and 10.
                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','措施费','元','" & SqlText(name(0)) & "%'"
                    Strtemp = Strtemp & ",'" & Val(FEE(3)) & "'," & Val(FEE(5)) & ",2,5 ,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','间接费','元','" & SqlText(name(1)) & "%'"
                    Strtemp = Strtemp & ",'" & Val(FEE(6)) & "'," & Val(FEE(7)) & ",2,7 ,'')"

                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','利润','元','" & SqlText(name(2)) & "%'"
                    Strtemp = Strtemp & ",'" & Val(FEE(8)) & "'," & Val(FEE(9)) & ",2,8 ,'')"

                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    ' 人工补差 row: only a total, FEE(29), with cost type 12. The 材料补差 row after it
                    ' uses FEE(10) with cost type 9.
                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','人工补差','元',''"
                    Strtemp = Strtemp & ",''," & Val(FEE(29))
                    Strtemp = Strtemp & ",2,12 ,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','材料补差','元',''"
                    Strtemp = Strtemp & ",''," & Val(FEE(10))
                    Strtemp = Strtemp & ",2,9 ,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','税金','元','" & SqlText(name(3)) & "%'"
                    Strtemp = Strtemp & ",'" & Val(FEE(11)) & "'," & Val(FEE(12)) & ",2,10 ,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1


                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    ' 合计 row: total FEE(19), with cost type 999.
                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','合计','元',''"
                    Strtemp = Strtemp & ",''," & Val(FEE(19))
                    Strtemp = Strtemp & ",2,999,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                    Strtemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Strtemp = Strtemp & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Strtemp = Strtemp & "('" & ZT_PGuid & "','" & SqlText(Strtmp) & "','" & SqlText(Strparent) & "','" & SqlText(.Cell(I, 1).Tag)
                    Strtemp = Strtemp & "','" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", max_idx) _
                    & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"

                    ' 单价 row, last for each quota: total FEE(32), with cost type 13.
                    Strtemp = Strtemp & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) _
                    & "','单价','元',''"
                    Strtemp = Strtemp & ",''," & Val(FEE(32))
                    Strtemp = Strtemp & ",2,13,'')"
                    CNN.Execute(Strtemp)
                    max_idx = max_idx + 1

                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Finds the first FCLK.GRID1 row whose code matches and returns "price|category|column 6",
    ''' with the category taken from the 材料分类 column. The concrete and machinery analyses read parts
    ''' 0, 1 and 2 of this string.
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
        ' An unknown code returns "|", which splits into two empty parts. No category case then
        ' matches in OutConcreteAnalysis_Bid, so part 2 is never read, and in
        ' OutMachineryAnalysis_Bid Val turns the empty price into 0.
        Return "|"
    End Function
    '导出清单计价文件分析表
    Public Function OutConcreteAnalysis_Bid() As Boolean
        ' Writes one td_ConcreteAnalysis_Bid row per FHNTK.BG_HNT mix that has a nonzero column 15
        ' and a component list in column 12. Each component is placed by its material category
        ' into one of six four-value slots in hntFee (amount, price, total, column 6 value), and
        ' unmatched slots stay "0".
        Dim hntFee(24) As String
        Dim i, j As Integer
        Dim idx As Integer = 1
        Dim name() As String
        Dim title As String
        Dim name1() As String
        Dim sqlstr As String

        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1

                ' Slots are reset to "0" for every mix, so one mix's components never carry over
                ' into the next.
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then

                    For j = 0 To 23
                        hntFee(j) = "0"
                    Next

                    ' Column 12 holds code,a,b triples, and the category comes from GetBasicPrice.
                    ' 碎石, 卵石 and 石子 share one slot, and a later component in the same category
                    ' overwrites an earlier one.
                    name = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To name.Length / 3 - 1
                        If name(j * 3) <> "" Then

                            name1 = Split(GetBasicPrice(name(j * 3)), "|")

                            Select Case name1(1)

                                Case "水泥"

                                    ' amount = FormatAmount(a × b); total = Formatprice(price ×
                                    ' the formatted amount). For example a = 0.35 and b = 1.02
                                    ' give FormatAmount(0.357), and the total multiplies that
                                    ' formatted value by the material price.
                                    hntFee(0) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))
                                    hntFee(1) = Val(name1(0))
                                    hntFee(2) = Formatprice(Val(name1(0)) * Val(hntFee(0)))
                                    hntFee(3) = Val(name1(2))
                                Case "砂"
                                    hntFee(4) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))

                                    hntFee(5) = Val(name1(0))
                                    hntFee(6) = Formatprice(Val(name1(0)) * Val(hntFee(4)))

                                    hntFee(7) = Val(name1(2))
                                Case "碎石", "卵石", "石子"
                                    hntFee(8) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))

                                    hntFee(9) = Val(name1(0))
                                    hntFee(10) = Formatprice(Val(name1(0)) * Val(hntFee(8)))

                                    hntFee(11) = Val(name1(2))
                                Case "水"
                                    hntFee(12) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))
                                    hntFee(13) = Val(name1(0))
                                    hntFee(14) = Formatprice(Val(name1(0)) * Val(hntFee(12)))

                                    hntFee(15) = Val(name1(2))

                                Case "粉煤灰"
                                    hntFee(16) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))

                                    hntFee(17) = Val(name1(0))
                                    hntFee(18) = Formatprice(Val(name1(0)) * Val(hntFee(16)))

                                    hntFee(19) = Val(name1(2))


                                Case "外加剂"
                                    hntFee(20) = FormatAmount(name(j * 3 + 1) * Val(name(j * 3 + 2)))

                                    hntFee(21) = Val(name1(0))
                                    hntFee(22) = Formatprice(Val(name1(0)) * Val(hntFee(20)))

                                    hntFee(23) = Val(name1(2))

                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If
                    sqlstr = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    sqlstr = sqlstr & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    sqlstr = sqlstr & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    sqlstr = sqlstr & ",Coan_WJJBCPrice,coan_CLJC) values "
                    ' coan_Idx is a running number, starting at 1, over exported mixes only,
                    ' written as quoted text. coan_ConcreteID is the column 1 Tag, shared with the
                    ' FX row written earlier.
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & "" & idx & "','" & SqlText(.Cell(i, 1).Text) & "'"

                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" _
                        & SqlText(.Cell(i, 6).Text) & "'," & Val(.Cell(i, 9).Text)

                    sqlstr = sqlstr & ",'" & hntFee(0) & "'," & hntFee(1) & "," & hntFee(2) & "," & hntFee(3)
                    sqlstr = sqlstr & ",'" & hntFee(4) & "'," & hntFee(5) & "," & hntFee(6) & "," & hntFee(7)
                    sqlstr = sqlstr & ",'" & hntFee(8) & "'," & hntFee(9) & "," & hntFee(10) & "," & hntFee(11)
                    sqlstr = sqlstr & ",'" & hntFee(12) & "'," & hntFee(13) & "," & hntFee(14) & "," & hntFee(15)

                    sqlstr = sqlstr & ",'" & hntFee(16) & "'," & hntFee(17) & "," & hntFee(18) & "," & hntFee(19)
                    sqlstr = sqlstr & ",'" & hntFee(20) & "'," & hntFee(21) & "," & hntFee(22) & "," & hntFee(23)
                    ' Name joins columns 3 and 4; spec, unit and grade come from columns 5, 8 and
                    ' 6; price is Val of column 9; coan_CLJC is column 10.
                    sqlstr = sqlstr & "," & .Cell(i, 10).DoubleValue & ")"

                    CNN.Execute(sqlstr)
                    idx = idx + 1

                End If
            Next

        End With

        Return True
    End Function
    '导出清单计价文件分析表
    Public Function OutMachineryAnalysis_Bid() As Boolean
        ' Writes one td_MachineryAnalysis_Bid row per FJXK.GRID1 machine that has a nonzero column
        ' 15 and a resource list in column 12. Eight fixed resource codes each fill a three-value
        ' slot (amount, price, total) in jxkFee, and all other codes are ignored.
        Dim jxkFee(24) As String
        Dim i, j As Integer
        Dim idx As Integer = 1
        Dim name() As String
        Dim title As String
        Dim name1() As String
        Dim sqlstr As String
        With FJXK.GRID1
            For i = 1 To .Rows - 1

                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then

                    For j = 0 To 23
                        jxkFee(j) = "0"
                    Next

                    name = Split(.Cell(i, 12).Text, ",")
                    ' Column 12 holds code,amount pairs. Each price comes from GetBasicPrice on
                    ' FCLK.GRID1, so a code missing there gets price 0.
                    For j = 0 To name.Length / 2 - 1
                        If name(j * 2) <> "" Then

                            name1 = Split(GetBasicPrice(name(j * 2)), "|")

                            ' Slot order follows the column list: C0002 fills RG, C0100 QY, C0101
                            ' CY, C0102 Dian, C0103 Feng, C0104 Shui, C0106 MC and C0105 Mei.
                            Select Case name(j * 2)

                                Case "C0002"

                                    jxkFee(0) = Val(name(j * 2 + 1))
                                    jxkFee(1) = Val(name1(0))
                                    ' The total is price × amount with no rounding. For example
                                    ' "C0100,2.5" with a price of 6 fills QY with 2.5, 6 and 15.
                                    jxkFee(2) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0100"

                                    jxkFee(3) = Val(name(j * 2 + 1))
                                    jxkFee(4) = Val(name1(0))
                                    jxkFee(5) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0101"

                                    jxkFee(6) = Val(name(j * 2 + 1))
                                    jxkFee(7) = Val(name1(0))
                                    jxkFee(8) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0102"

                                    jxkFee(9) = Val(name(j * 2 + 1))
                                    jxkFee(10) = Val(name1(0))
                                    jxkFee(11) = Val(name1(0)) * Val(name(j * 2 + 1))


                                Case "C0103"

                                    jxkFee(12) = Val(name(j * 2 + 1))
                                    jxkFee(13) = Val(name1(0))
                                    jxkFee(14) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0104"

                                    jxkFee(15) = Val(name(j * 2 + 1))
                                    jxkFee(16) = Val(name1(0))
                                    jxkFee(17) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0106"

                                    jxkFee(18) = Val(name(j * 2 + 1))
                                    jxkFee(19) = Val(name1(0))
                                    jxkFee(20) = Val(name1(0)) * Val(name(j * 2 + 1))

                                Case "C0105"

                                    jxkFee(21) = Val(name(j * 2 + 1))
                                    jxkFee(22) = Val(name1(0))
                                    jxkFee(23) = Val(name1(0)) * Val(name(j * 2 + 1))

                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    End If

                    sqlstr = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    sqlstr = sqlstr & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    sqlstr = sqlstr & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    sqlstr = sqlstr & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' maan_Idx is the unquoted running number of exported machines,
                    ' maan_MachineryID is the column 1 Tag shared with the FX row, and the price
                    ' fields come from Val of column 5 and from columns 9 and 10, with column 6 in
                    ' maan_JXJC.
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & idx & ",'" & SqlText(.Cell(i, 1).Text) & "'"

                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "',"
                    sqlstr = sqlstr & Val(.Cell(i, 5).Text) & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue

                    sqlstr = sqlstr & ",'" & jxkFee(0) & "'," & jxkFee(1) & "," & jxkFee(2)
                    sqlstr = sqlstr & ",'" & jxkFee(3) & "'," & jxkFee(4) & "," & jxkFee(5)
                    sqlstr = sqlstr & ",'" & jxkFee(6) & "'," & jxkFee(7) & "," & jxkFee(8)
                    sqlstr = sqlstr & ",'" & jxkFee(9) & "'," & jxkFee(10) & "," & jxkFee(11)

                    sqlstr = sqlstr & ",'" & jxkFee(12) & "'," & jxkFee(13) & "," & jxkFee(14)
                    sqlstr = sqlstr & ",'" & jxkFee(15) & "'," & jxkFee(16) & "," & jxkFee(17)
                    sqlstr = sqlstr & ",'" & jxkFee(18) & "'," & jxkFee(19) & "," & jxkFee(20)
                    sqlstr = sqlstr & ",'" & jxkFee(21) & "'," & jxkFee(22) & "," & jxkFee(23)
                    sqlstr = sqlstr & "," & .Cell(i, 6).DoubleValue & ")"

                    CNN.Execute(sqlstr)
                    idx = idx + 1
                End If
            Next
        End With

        Return True

    End Function


End Class

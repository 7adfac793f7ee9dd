' Exports the bid quotation into an archive. Button_Click unzips a template to ZT_TempPath, opens
' CNN, runs the Out* exporters in a fixed order, closes CNN and zips the result to the chosen
' file. The exporters turn rows of FXMQD.GridM and of the material, machinery and concrete grids
' into INSERT statements keyed by ZT_PGuid. They share identities through grid cell tags: a column
' 1 tag gets a GUID the first time its row is exported, and later exporters read it back. So
' OutManageNode must come before the node and cost exporters, and OutBasicListFX_Bid before the
' concrete and machinery analyses.
Imports FlexCell.Grid
Imports System.Data.OleDb
Imports FlexCell

''' <summary>
''' Relies on these FXMQD.GridM conventions throughout. Column 1 tag holds a row's GUID. Column 21
''' tag holds its section sign: 1, 2 and 11 for the permanent-works lists, 4 for temporary works and
''' 5 for other items, going by the status texts shown while exporting them. Column 5 tag holds the
''' level number that indexes the per-level arrays. The tree node of grid row r is m_Root.FindNode(r
''' + 1), the inverse of the AbsIndex - 1 conversions used when walking nodes.
''' </summary>
Public Class ZT_TZXJBid

    ''' <summary>
    ''' Set True at the start of each export. It is cleared by OutBidInfo when the write date is
    ''' empty and by a failed zip, and it decides whether the run ends with the success or the
    ''' failure message.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDbDataAdapter
    Private myDataSet As DataSet

    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Scans from row 0 for the first row whose column 21 tag equals Asign and returns -1 when none
    ''' matches, which Button_Click uses to skip that section. Callers pass integers such as 1 or
    ''' 11, which become the strings "1" and "11" before the comparison, so a row signed "11" never
    ''' matches sign 1.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            Dim I As Integer
            For I = 0 To .Rows - 1
                If .Cell(I, 21).Tag = Asign Then
                    Return I
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Doubles every single quote so text can sit inside a quoted SQL literal; for example It's
    ''' becomes It''s. Numbers formatted with CStr are concatenated without going through it.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function

    ''' <summary>
    ''' Drives the whole export, and the call order below is part of the contract because later
    ''' steps read GUIDs that earlier steps store in grid tags. If any exporter throws, the Catch
    ''' closes the connection and rethrows, so the zip, the success message and the form close are
    ''' all skipped.
    ''' </summary>
    Sub Button_Click()

        '导出投标书报价文件
        Dim strFilename As String

        Dim I As Integer
        Dim intPage As Integer
        ' The target path comes from the form's text box. A blank or whitespace-only name returns
        ' focus to the box and ends the export before anything is deleted, unzipped or connected.
        strFilename = Tenderfrm.TextBox1.Text

        ' Progress and status are reset so a second attempt from the same form starts from zero.
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        '文件名为空
        If Trim(strFilename) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        '定级
        Jllevel()

        ' The project GUID is created only when ZT_PGuid is empty, so repeating the export reuses
        ' the same project ID. It is upper-cased like every other GUID this class generates.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString().ToUpper
        End If
        ' An existing file of the same name is removed up front, so ZipZTFile writes a fresh
        ' archive. If a later step fails, the old file is already gone.
        If My.Computer.FileSystem.FileExists(strFilename) Then
            My.Computer.FileSystem.DeleteFile(strFilename)
        End If

        ' Starts optimistic. OutBidInfo (empty write date) and a failed ZipZTFile are the two
        ' places that set it to False.
        mysuccess = True
        ' initPath runs before ZT_MbPath and ZT_TempPath are read by UnzipZTFile below.
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."

        Tenderfrm.ProgressBar1.Value = 10

        '解压导出文件
        If UnzipZTFile(ZT_MbPath, ZT_TempPath) = False Then
            ' A failed unzip stops the export before connectdatebase, so there is no open
            ' connection to close on this path.
            MsgBox("解压失败！")
            Exit Sub
        End If

        ' Opens the shared CNN used by every CNN.Execute below. It has to stay open until the last
        ' exporter has finished.
        connectdatebase()

        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' The project row is written first. The three calls after it run before OutManageNode, so
        ' they run before any node rows are written.
        OutProject()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' OutManageNode assigns GUIDs to the section rows' column 1 tags. OutBudgetNode,
        ' OutCostSum and the later exporters read those tags back as manage-node IDs, so this call
        ' must stay ahead of them.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' Sections are found by their column 21 sign, and a section missing from the grid is
        ' skipped silently. Signs 1, 2 and 11 all go through OutBudgetNode.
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
        ' The sign 4 section uses a different table and a different row filter, so OutMeasuresNode
        ' handles it.
        I = GetPositionBySign(4)
        If I <> -1 Then
            OutMeasuresNode(I)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        ' The sign 5 section goes to OutOtherNode, which also writes the root row of the
        ' other-items tree.
        I = GetPositionBySign(5)
        If I <> -1 Then
            OutOtherNode(I)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        ' OutBasicList only reads the material grid, so it does not depend on GUIDs stamped by the
        ' node exporters.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo may clear mysuccess and return False when the write date is empty. Its result
        ' is ignored here, so the remaining steps still run and the archive is still zipped, but
        ' the final message reports failure.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' OutBasicListFX_Bid stamps GUIDs on the material, machinery and concrete grid rows.
        ' OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid reuse those tags as their own row
        ' IDs, so this call must come before them.
        OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()

        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        ' OutBudgetCalc_Bid stamps column 1 GUIDs on quota rows under bills. OutPriceAnalysis_Bid
        ' then uses those tags as pran_QuotaID, which lets the two tables join.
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
        ' This is the last database write: it stamps every BidFile row with the encrypted project
        ' name.
        UpdateBidFile()
        Catch
            ' The connection is closed on any exception, and the plain Throw rethrows the original
            ' exception with its stack trace to the caller.
            Closeconnectdatebase()
            Throw
        End Try

        Tenderfrm.ProgressBar1.Value = 95
        ' The connection is closed before ZipZTFile packs ZT_TempPath into strFilename.
        Closeconnectdatebase()
        ' A zip failure marks the whole run as failed, even when every exporter succeeded.
        If ZipZTFile(ZT_TempPath, strFilename) = False Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If
        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temporary path is deleted and the form is closed and disposed. On failure
        ' neither happens, so the temporary data and the form remain.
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

    '导出项目信息
    Function OutProject() As Boolean
        ' Writes the single td_Project row: ID ZT_PGuid, name taken from the GCMC parameter, type
        ' fixed at 2. It returns True unconditionally, so a failed Execute shows up only as an
        ' exception.
        Dim strSqltemp As String
        strSqltemp = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        strSqltemp = strSqltemp + "'" + SqlText(ZT_PGuid) + "','" + SqlText(GetPValuebyCode("GCMC")) + "',2)"
        CNN.Execute(strSqltemp)
        Return True
    End Function

    ''' <summary>
    ''' Rewrites td_BidInfo from the four values passed through GetValueList: A1 becomes the write
    ''' date, A2 the name, A3 the corporate and A4 the writer, plus NetDog.dogCode as text. The
    ''' UPDATE has no WHERE clause, so it changes every row in the table.
    ''' </summary>
    Function UpdateBidinfo() As Boolean
        Dim strSqltemp As String
        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""
        GetValueList(A1, A2, A3, A4)

        strSqltemp = "update  td_BidInfo  set biin_ProjectID='" + SqlText(ZT_PGuid) + "',biin_Name='" + SqlText(A2) + "'"
        strSqltemp = strSqltemp + ",biin_Corporate='" + SqlText(A3) + "',biin_Writer='" + SqlText(A4) + "'"
        strSqltemp = strSqltemp + ",biin_WriteDate='" + SqlText(A1) + "',biin_bugdtdogid='" + SqlText(NetDog.dogCode.ToString) + "'"

        CNN.Execute(strSqltemp)
        Return True
    End Function

    ''' <summary>
    ''' Stores Module_qzzip.EncryptStr of the GCMC project name in FileSource of every BidFile row,
    ''' since there is no WHERE clause. The encrypted text is quoted with SqlText like any other
    ''' literal.
    ''' </summary>
    Function UpdateBidFile() As Boolean
        Dim strSqltemp As String
        Dim A1 As String = GetPValuebyCode("GCMC")
        strSqltemp = "update BidFile set FileSource='" + SqlText(Module_qzzip.EncryptStr(A1)) + "'"
        CNN.Execute(strSqltemp)
        Return True
    End Function

    ''' <summary>
    ''' Builds the three-tier manage-node tree. A whole-project root uses the all-zero GUID, one
    ''' unit-project node uses row 1's column 1 tag, and each section row signed 1, 2 or 11 gets a
    ''' child node. Every node's total is columns 17 plus 18 of its own row, with row 1 serving both
    ''' upper tiers.
    ''' </summary>
    Function OutManageNode() As Boolean

        Dim strSqltemp As String
        Dim strManageNodeID As String
        Dim strWholeGuid As String
        Dim bH As Integer
        With FXMQD.GridM
            ' Row 1's tag is used as-is: it is the unit-project node's ID and the parent of every
            ' section node. Unlike the section rows, it is not given a GUID here when empty.
            strWholeGuid = FXMQD.GridM.Cell(1, 1).Tag
            ' Reopens CNN if it is closed, so this method also works when called outside
            ' Button_Click's connect and close bracket.
            If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
                connectdatebase()
            End If
            strSqltemp = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            strSqltemp = strSqltemp + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            ' Root row: empty parent, index code 001, type 0, and Count 0, SpecType 0, Budget 0,
            ' Measures 1, Other 1.
            strSqltemp = strSqltemp + "('" + SqlText(ZT_PGuid) + "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
            strSqltemp = strSqltemp + CStr(FXMQD.GridM.Cell(1, 17).DoubleValue +
                                      FXMQD.GridM.Cell(1, 18).DoubleValue) + ")"
            CNN.Execute(strSqltemp)
            strSqltemp = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            strSqltemp = strSqltemp + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            ' Unit-project row: its parent is the root's all-zero GUID, index code 001001, type 1,
            ' Count 1, and the remaining three flags 0.
            strSqltemp = strSqltemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strWholeGuid) + "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0,"
            strSqltemp = strSqltemp + CStr(FXMQD.GridM.Cell(1, 17).DoubleValue +
                                      FXMQD.GridM.Cell(1, 18).DoubleValue) + ")"
            CNN.Execute(strSqltemp)
            ' bH numbers the section nodes 1, 2, 3 in grid order and only advances when a row is
            ' written. It feeds both GetTreedxIndex under 001001 and the unquoted mano_Code. For
            ' example, sections signed 1 and 11 with a sign 4 row between them get codes 1 and 2.
            bH = 1
            ' Starts at row 2 because row 1 has already been written as the unit-project node.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        ' A GUID is assigned on first export and stored back in the grid. Later
                        ' exporters, and later runs from the same grid, therefore see the same
                        ' manage-node ID.
                        .Cell(i, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    strManageNodeID = .Cell(i, 1).Tag
                    strSqltemp = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strSqltemp = strSqltemp + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    strSqltemp = strSqltemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strManageNodeID) + "','" + SqlText(strWholeGuid) + "','" + GetTreedxIndex("001001", bH) + "'," + CStr(bH)
                    ' The sign itself becomes mano_SpecType, inserted unquoted. The other values
                    ' are Type 2, Count 0, Budget 1, Measures 0 and Other 0.
                    strSqltemp = strSqltemp + ",'" + SqlText(.Cell(i, 6).Text) + "',2,0," + .Cell(i, 21).Tag + ",1,0,0,"
                    strSqltemp = strSqltemp + CStr(FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue) + ")"
                    CNN.Execute(strSqltemp)
                    bH = bH + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports one permanent-works section starting at grid row AIndex. The section header is
    ''' written first as the root of the section; then the rows that follow it are written, as many
    ''' as the header node's ChildrenCount. Parent links and index codes are rebuilt from each row's
    ''' level in the column 5 tag.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim strSqlTemp As String, strBudgetNodeID As String, strManageNodeID As String, bH As Integer, strBillUnit As String
        Dim I As Integer, J As Integer, fBillPrice As Double, tIdx As Integer, tMeasure As Integer, ibiaotemp As Integer
        Dim bHIndex As Integer, iM As Integer, iL As Integer, fEquPrice As Double
        Dim strUUIDTemp(20) As String, strTreedx(20) As String
        Dim iNType(20) As Integer
        Dim fTemp1 As Double, fTemp2 As Double

        ' iNType(level) is the next sibling ordinal to hand out at that level, and every level
        ' starts at 1.
        For I = 0 To 19
            iNType(I) = 1
        Next
        With FXMQD.GridM
            strBudgetNodeID = FXMQD.GridM.Cell(1, 1).Tag
            ' Every row of the section carries the header's column 1 tag as buno_ManageNodeID. For
            ' sections signed 1, 2 or 11, OutManageNode has already filled that tag.
            strManageNodeID = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                iM = 1
            Else
                iM = 0
            End If
            strSqlTemp = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            strSqlTemp = strSqlTemp + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            strSqlTemp = strSqlTemp + "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' Header row: the budget-node ID is the all-zero GUID, the parent is empty and the
            ' index code is 001. Amount is '1', Type 0 and both price hyders 0, while price,
            ' equipment price, total and equipment total come from columns 15 to 18. Column 19
            ' feeds JobContent, 7 JobIdentity, 5 Code, and the column 33 tag PriceTag.
            strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strManageNodeID) + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex,
                3).Text)
            strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(AIndex, 6).Text) + "','" + SqlText(.Cell(AIndex, 10).Text) + "','1',0,0,0"
            strSqlTemp = strSqlTemp + "," + CStr(.Cell(AIndex, 15).DoubleValue) + "," + CStr(.Cell(AIndex, 16).DoubleValue)
            strSqlTemp = strSqlTemp + "," + CStr(.Cell(AIndex, 17).DoubleValue) + "," + CStr(.Cell(AIndex, 18).DoubleValue)
            strSqlTemp = strSqlTemp + ",1,'" + SqlText(.Cell(AIndex, 20).Text) + "',0,'" + SqlText(.Cell(AIndex,
                19).Text) + "','" + SqlText(.Cell(AIndex, 7).Text)
            strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(AIndex, 5).Text) + "','" + SqlText(.Cell(AIndex, 33).Tag) + "')"
            CNN.Execute(strSqlTemp)
            ' The header's level seeds the per-level arrays, so rows one level deeper find the
            ' all-zero GUID as their parent ID and 001 as their parent index code.
            bHIndex = Int(.Cell(AIndex, 5).Tag)
            strUUIDTemp(bHIndex) = "00000000-0000-0000-0000-000000000000"
            strTreedx(bHIndex) = "001"
            ' Grid row AIndex + i walks the rows after the header. Because the node of row r is
            ' FindNode(r + 1), FindNode(AIndex + 1) is the header's own node.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                tMeasure = -1
                iL = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving back up to a shallower level resets the sibling counters of every deeper
                ' level, so a new branch numbers its children from 1 again. For example, levels 2,
                ' 3, 3, 2, 3 get ordinals 1, 1, 2, 2, 1 when every row is exported.
                If bHIndex > iL Then
                    For j = iL + 1 To 19
                        iNType(j) = 1
                    Next
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    iM = 1
                Else
                    iM = 0
                End If
                ' The row's GUID and index code are recorded at its level even when the row is not
                ' exported, so rows below it still name it as their parent.
                bHIndex = Int(.Cell(i + AIndex, 5).Tag)
                tIdx = iNType(bHIndex)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString().ToUpper
                End If
                strUUIDTemp(bHIndex) = .Cell(i + AIndex, 1).Tag
                ' The index code extends the parent level's code with this row's ordinal; the
                ' header seeded the first parent code.
                strTreedx(bHIndex) = GetTreedxIndex(strTreedx(bHIndex - 1), tIdx)
                ' Type 1 is a row with an index (column 3) and a name (column 6) but an empty
                ' quantity (column 12). Type 2 is the same with a quantity present and DEMC of
                ' column 23 false. Any other row stays at -1: it is not written and its level's
                ' counter does not advance.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex,
                        12).Text = "" Then
                    tMeasure = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex,
                        12).Text <> "" And
                    Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    tMeasure = 2
                End If
                If Not tMeasure = -1 Then
                    fBillPrice = 0
                    fEquPrice = 0
                    iNType(bHIndex) = tIdx + 1
                    ' A zero quantity is written as Amount '1'; otherwise the quantity text is
                    ' written unchanged.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        strBillUnit = "1"
                    Else
                        strBillUnit = .Cell(i + AIndex, 12).Text
                    End If
                    ' Rows marked 暂定价项目 in column 23 get IsPriceAnalysis 1, and their blank price
                    ' cells are written as NULL below.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ibiaotemp = 1
                    Else
                        ibiaotemp = 0
                    End If
                    ' Column 17's tag is a comma list. With at least two parts, the first part is
                    ' the bid price hyder; with at least four, the third part is the equipment
                    ' hyder. For example, '12.5,a,3,b' gives 12.5 and 3, while '12.5' alone gives
                    ' 0 and 0.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        fBillPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 3 Then
                        fEquPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If
                    strSqlTemp = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    strSqlTemp = strSqlTemp + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    strSqlTemp = strSqlTemp + "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' The parent ID is the GUID last recorded at the level above, which is correct
                    ' only when rows appear in tree order below their parents.
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strManageNodeID) + "','" + SqlText(.Cell(i + AIndex, 1).Tag) + "','" + SqlText(strUUIDTemp(bHIndex - 1)) + "','" + strTreedx(bHIndex) + "','"
                    strSqlTemp = strSqlTemp + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" + SqlText(strBillUnit) + "'," + CStr(tMeasure)
                    strSqlTemp = strSqlTemp + "," + CStr(fBillPrice) + "," + CStr(fEquPrice)
                    ' In VB a string compares equal to Nothing when it is empty. So a blank price
                    ' cell on a 暂定价项目 row becomes SQL NULL instead of 0, and the same rule applies
                    ' to columns 16, 17 and 18.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        strSqlTemp = strSqlTemp + ",null"
                    Else
                        strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 15).DoubleValue)
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        strSqlTemp = strSqlTemp + ",null"
                    Else
                        strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 16).DoubleValue)
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        strSqlTemp = strSqlTemp + ",null"
                    Else
                        strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 17).DoubleValue)
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        strSqlTemp = strSqlTemp + ",null"
                    Else
                        strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 18).DoubleValue)
                    End If
                    strSqlTemp = strSqlTemp + ",1,'" + SqlText(.Cell(i + AIndex, 20).Text) + "'," + CStr(ibiaotemp)
                    strSqlTemp = strSqlTemp + ",'" + SqlText(.Cell(i + AIndex, 19).Text) + "','" + SqlText(.Cell(i + AIndex, 7).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 5).Text) + "','" + SqlText(.Cell(i + AIndex, 33).Tag) + "')"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Uses the same level walk as OutBudgetNode for the sign 4 section, writing to
    ''' td_MeasuresNode_Bid with the all-zero GUID as the manage-node ID of every row. Rows are
    ''' written only when their column 20 tag is '1'. The type computed from columns 3, 6, 12 and 23
    ''' defaults to 0 instead of causing a skip.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim strSqlTemp As String, strBudgetNodeID As String, bH As Integer, strBillUnit As String
        Dim I As Integer, J As Integer, fBillPrice As Double, tIdx As Integer, tMeasure As Integer
        Dim bHIndex As Integer, iM As Integer, iL As Integer, fEquPrice As Double
        Dim strUUIDTemp(20) As String, strTreedx(20) As String
        Dim iNType(20) As Integer
        For I = 0 To 19
            iNType(I) = 1
        Next
        With FXMQD.GridM
            strBudgetNodeID = "00000000-0000-0000-0000-000000000000"
            strSqlTemp = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            strSqlTemp = strSqlTemp + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' Header row: the all-zero GUID for both the manage node and the measures node, empty
            ' parent, index 001, Amount '1', Type 1, price from column 15, total from column 17,
            ' and bid price hyder 0.
            strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + strBudgetNodeID
            strSqlTemp = strSqlTemp + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text)
            strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"
            strSqlTemp = strSqlTemp + ",'" + SqlText(.Cell(AIndex, 10).Text) + "','1',1,'" + SqlText(.Cell(AIndex, 20).Text) + "'"
            strSqlTemp = strSqlTemp + "," + CStr(.Cell(AIndex, 15).DoubleValue)
            strSqlTemp = strSqlTemp + "," + CStr(.Cell(AIndex, 17).DoubleValue) + ",0,1,'" + SqlText(.Cell(AIndex,
                19).Text) + "','" + SqlText(.Cell(AIndex, 7).Text)
            strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(AIndex, 5).Text) + "')"
            CNN.Execute(strSqlTemp)
            bHIndex = Int(.Cell(AIndex, 5).Tag)
            strUUIDTemp(bHIndex) = "00000000-0000-0000-0000-000000000000"
            strTreedx(bHIndex) = "001"
            ' Children are numbered exactly as in OutBudgetNode: counters reset when the level
            ' rises, and only written rows advance their level's counter.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                tMeasure = 0
                iL = Int(.Cell(i + AIndex, 5).Tag)
                If bHIndex > iL Then
                    For j = iL + 1 To 19
                        iNType(j) = 1
                    Next
                End If
                bHIndex = Int(.Cell(i + AIndex, 5).Tag)
                tIdx = iNType(bHIndex)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString().ToUpper
                End If
                strUUIDTemp(bHIndex) = .Cell(i + AIndex, 1).Tag
                strTreedx(bHIndex) = GetTreedxIndex(strTreedx(bHIndex - 1), tIdx)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex,
                        12).Text = "" Then
                    tMeasure = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex,
                        12).Text <> "" And
                    Not DEMC(.Cell(i + AIndex, 23).Text) Then
                    tMeasure = 2
                End If
                ' The export filter is the column 20 tag, so a row of type 0 is still written when
                ' flagged. Unflagged rows are skipped but are still recorded as a parent at their
                ' level.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    fBillPrice = 0
                    iNType(bHIndex) = tIdx + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        strBillUnit = "1"
                    Else
                        strBillUnit = .Cell(i + AIndex, 12).Text
                    End If
                    ' Only the first part of column 17's tag is used here, as meno_BidPriceHyder,
                    ' and only when the tag has at least two comma parts.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        fBillPrice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    strSqlTemp = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    strSqlTemp = strSqlTemp + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + strBudgetNodeID + "','" + SqlText(.Cell(i + AIndex,
                        1).Tag)
                    strSqlTemp = strSqlTemp + "','" + SqlText(strUUIDTemp(bHIndex - 1)) + "','" + strTreedx(bHIndex)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" + SqlText(strBillUnit) + "'," + CStr(tMeasure)
                    strSqlTemp = strSqlTemp + ",'" + SqlText(.Cell(i + AIndex, 20).Text) + "'"
                    strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 15).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 17).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(fBillPrice)
                    strSqlTemp = strSqlTemp + ",1,'" + SqlText(.Cell(i + AIndex, 19).Text) + "','" + SqlText(.Cell(i + AIndex,
                        7).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 5).Text) + "')"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the sign 5 section into td_OtherNode_Bid as a three-tier tree. A root row uses the
    ''' all-zero GUID and index 001, the section header sits under it with index 001001, and the
    ''' flagged rows sit below the header. The root row is inserted last, but its amount comes from
    ''' the header's total, which is read first.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim strSqlTemp As String, strBudgetNodeID As String, bH As Integer, strBillUnit As String
        Dim I As Integer, J As Integer, fBillPrice As Double, tIdx As Integer
        Dim bHIndex As Integer, iM As Integer, iL As Integer, fEquPrice As Double, iO As Integer
        Dim strUUIDTemp(20) As String, strTreedx(20) As String
        Dim iNType(20) As Integer
        Dim TotalPrice As Double
        For I = 0 To 19
            iNType(I) = 1
        Next

        '生成暂列金额
        With FXMQD.GridM   '  最后一个表项
            strBudgetNodeID = "00000000-0000-0000-0000-000000000000"
            ' The header gets a GUID here if it lacks one, because its ID becomes the parent of
            ' the section's top-level rows.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString().ToUpper
            End If
            ' The header's column 17 total is kept to become both the price and the total of the
            ' root row written after the loop.
            TotalPrice = .Cell(AIndex, 17).DoubleValue
            strSqlTemp = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            strSqlTemp = strSqlTemp + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The header gets the all-zero parent, index code 001001, otno_Type 5, otno_Source 1
            ' and otno_PaySign 2.
            strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + strBudgetNodeID + "','" + SqlText(.Cell(AIndex,
                  1).Tag) +
                      "','" + "00000000-0000-0000-0000-000000000000','001001" + "','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"
            strSqlTemp = strSqlTemp + ",'" + SqlText(.Cell(AIndex, 10).Text) + "','1'," + CStr(.Cell(AIndex, 15).DoubleValue)
            strSqlTemp = strSqlTemp + "," + CStr(.Cell(AIndex, 17).DoubleValue) + ",'" + SqlText(.Cell(AIndex,
                  20).Text) + "',5,1,2)"
            CNN.Execute(strSqlTemp)
            bHIndex = Int(.Cell(AIndex, 5).Tag)
            ' Unlike the other sections, the header's own GUID is the parent of the top-level
            ' children, and their index codes extend 001001.
            strUUIDTemp(bHIndex) = .Cell(AIndex, 1).Tag
            strTreedx(bHIndex) = "001001"
            ' Uses the same level walk as OutBudgetNode, with counters reset on rising levels and
            ' advanced only for written rows.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                iL = Int(.Cell(i + AIndex, 5).Tag)
                If bHIndex > iL Then
                    For j = iL + 1 To 19
                        iNType(j) = 1
                    Next
                End If
                bHIndex = Int(.Cell(i + AIndex, 5).Tag)
                tIdx = iNType(bHIndex)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString().ToUpper
                End If
                strUUIDTemp(bHIndex) = .Cell(i + AIndex, 1).Tag
                strTreedx(bHIndex) = GetTreedxIndex(strTreedx(bHIndex - 1), tIdx)
                ' A row is written only when its column 20 tag is '1'.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    iNType(bHIndex) = tIdx + 1
                    ' With no quantity, Amount is '1' and the price is the row total from column
                    ' 17, so 1 × price equals the total. Otherwise Amount is the quantity and the
                    ' price is the unit price from column 15.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        strBillUnit = "1"
                        fBillPrice = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        strBillUnit = .Cell(i + AIndex, 12).Text
                        fBillPrice = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' Column 21's tag becomes otno_Type. It is converted implicitly to Integer, so
                    ' it has to hold numeric text.
                    iO = .Cell(i + AIndex, 21).Tag
                    strSqlTemp = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    strSqlTemp = strSqlTemp + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + strBudgetNodeID + "','" + SqlText(.Cell(i +
                        AIndex,
                        1).Tag)
                    strSqlTemp = strSqlTemp + "','" + SqlText(strUUIDTemp(bHIndex - 1)) + "','" + strTreedx(bHIndex)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" + SqlText(strBillUnit) + "'," + CStr(fBillPrice)
                    strSqlTemp = strSqlTemp + "," + CStr(.Cell(i + AIndex, 17).DoubleValue) + ",'" + SqlText(.Cell(i + AIndex,
                        20).Text) + "'," + CStr(iO)
                    ' Child rows get PaySign 2 and Source 1; the column list here is ordered Type,
                    ' PaySign, Source.
                    strSqlTemp = strSqlTemp + ",2,1)"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        ' Root row: OtherNodeID is the all-zero GUID with an empty parent and index 001. Amount is
        ' '1', price and total are both the header total, and Type 0, Source 1, PaySign 0.
        strSqlTemp = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        strSqlTemp = strSqlTemp + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + strBudgetNodeID + "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
        strSqlTemp = strSqlTemp + ",'根','1'," + CStr(TotalPrice)
        strSqlTemp = strSqlTemp + "," + CStr(TotalPrice)
        strSqlTemp = strSqlTemp + ",'',0,1,0)"
        CNN.Execute(strSqlTemp)
        Return True
    End Function

    ''' <summary>
    ''' Copies the provisional materials (暂定材料 column equal to 暂定价材料) from the material grid into
    ''' td_BasicList_Bid, one row each, with the 招标材料GUID column as bali_BasicListID.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim strSqlTemp As String, bH As Integer, iT As Integer
        Dim I As Integer

        With FCLK.GRID1
            ' bH never changes, so every row is written with bali_State 2.
            bH = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' The type code comes from GetBasictypeByCode applied to the material code in
                    ' column 1.
                    iT = GetBasictypeByCode(.Cell(i, 1).Text)
                    strSqlTemp = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    strSqlTemp = strSqlTemp + ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    ' The 用量 amount is inserted as a quoted string. Price comes from column 8,
                    ' bali_IsBudget is 0, and the price hyder comes from column 7.
                    strSqlTemp = strSqlTemp + ",'" + SqlText(.Cell(i, 3).Text) + "','" + SqlText(.Cell(i, 4).Text) + "', '" + CStr(.Cell(i, GRID_COL("用量")).DoubleValue) + "'," + CStr(.Cell(i, 8).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(iT) + "," + CStr(bH) + ",0," + CStr(.Cell(i, 7).DoubleValue) + ",'" + SqlText(.Cell(i, GRID_COL("备注")).Text) + "')"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With

        Return True

    End Function

    ''' <summary>
    ''' Inserts the single td_BidInfo row. A1 from GetValueList is the write date and is required:
    ''' when it is empty, no row is written, mysuccess is cleared and False is returned.
    ''' Button_Click then finishes the other steps and reports failure at the end.
    ''' </summary>
    Function OutBidInfo() As Boolean
        Dim strSqlTemp As String, strEncrypt As String
        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""
        GetValueList(A1, A2, A3, A4)
        If A1 = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' strEncrypt is passed to Dog.f26, and the value it holds afterwards is stored as
        ' biin_bugdtdogid.
        Dog.f26(4, strEncrypt)

        strSqlTemp = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        strSqlTemp = strSqlTemp + "'" + SqlText(ZT_PGuid) + "','" + SqlText(A2) + "','" + SqlText(A3) + "','" + SqlText(A4) + "','" + SqlText(A1) + "',"
        ' biin_Total is row 1's columns 17 plus 18, the same figure used for the whole-project
        ' manage node.
        strSqlTemp = strSqlTemp + CStr(FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) + ",'" + SqlText(strEncrypt) + "')"

        CNN.Execute(strSqlTemp)
        Return True
    End Function

    '导出工程造价汇总表
    Function OutCostSum() As Boolean
        ' Writes the cost summary. Each section signed 1, 2 or 11 gets a CostType 1 row keyed by
        ' its manage-node GUID. Sign 4 gets CostType 2 and sign 5 CostType 3, both keyed by the
        ' all-zero GUID. A unit-project row and a whole-project row follow.
        Dim strSqlTemp As String
        Dim I As Integer, fVal As Double, fPrj As Double = 0.0#
        With FXMQD.GridM
            fVal = 0
            For I = 1 To .Rows - 1
                ' Permanent-works sections are also summed into fPrj. For example, section totals
                ' of 100, 50 and 30 give a unit-project row of 180.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    fVal = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    fPrj = fPrj + fVal
                    strSqlTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "',1,'" + SqlText(.Cell(I,
                        6).Text) + "'," + CStr(fVal) + ")"
                    CNN.Execute(strSqlTemp)
                End If
                If .Cell(I, 21).Tag = "4" Then
                    fVal = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    strSqlTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','00000000-0000-0000-0000-000000000000',2,'" + SqlText(.Cell(I,
                        6).Text) + "'," + CStr(fVal) + ")"
                    CNN.Execute(strSqlTemp)
                End If
                If .Cell(I, 21).Tag = "5" Then
                    fVal = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    strSqlTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','00000000-0000-0000-0000-000000000000',3,'" + SqlText(.Cell(I,
                        6).Text) + "'," + CStr(fVal) + ")"
                    CNN.Execute(strSqlTemp)
                End If
            Next
            '单位工程项目
            strSqlTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit-project row reuses row 1's tag, which matches the unit-project manage node
            ' written by OutManageNode.
            strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(1, 1).Tag) + "',1,'单位工程'," + CStr(fPrj) + ")"
            CNN.Execute(strSqlTemp)

            fVal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            strSqlTemp = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The whole-project row carries row 1's own total.
            strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','00000000-0000-0000-0000-000000000000',1,'整体工程'," + CStr(fVal) + ")"
            CNN.Execute(strSqlTemp)
        End With
        Return True
    End Function

    '导出清单工料机分析
    Function OutBasicListFX_Bid() As Boolean
        ' Builds the analysed resource list td_BasicListFX_Bid from three grids: materials (FCLK),
        ' machinery (FJXK, type 3) and concrete mixes (FHNTK, type 2). Each exported grid row gets
        ' a GUID in its column 1 tag when it lacks one, and that tag becomes blfx_BasicListFXID.
        Dim I As Integer, strBasicListTag As String, bH As Integer
        Dim strSqlTemp As String, iT As Integer, bJ As Integer
        Dim bL As Integer, strBlfxid As String
        Dim fTemp As Double, bBasePriceTag As Integer

        With FCLK.GRID1
            For I = 1 To .Rows - 1
                ' A material is included when its 用量 is nonzero, when it is provisional, or when
                ' its code is one of the nine listed here; those nine are written even with zero
                ' use.
                If .Cell(I, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(I, 1).Text = "C0030" Or .Cell(I, 1).Text = "C0031" Or .Cell(I, 1).Text = "C0100" _
                    Or .Cell(I, 1).Text = "C0101" Or .Cell(I, 1).Text = "C0102" Or .Cell(I, 1).Text = "C0103" _
                    Or .Cell(I, 1).Text = "C0104" Or .Cell(I, 1).Text = "C0105" Or .Cell(I, 1).Text = "C0106" Or .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    iT = GetBasictypeByCode(.Cell(I, 1).Text)
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    ' blfx_Major is 1 when the 主材 column is non-empty, and blfx_BasePriceTag is 1
                    ' when the 基础材料标识 column is non-empty.
                    If .Cell(I, GRID_COL("主材")).Text <> "" Then
                        bJ = 1
                    Else
                        bJ = 0
                    End If
                    If .Cell(I, GRID_COL("基础材料标识")).Text <> "" Then
                        bL = 1
                    Else
                        bL = 0
                    End If
                    strSqlTemp = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlTemp = strSqlTemp + ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ' BasicListID links to the 招标材料GUID column. Amount is the 用量 text, quoted;
                    ' Price comes from column 5 and PriceHyder from column 6.
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "','" + SqlText(.Cell(I, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(I, 1).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(I, 2).Text) + "','" + SqlText(.Cell(I, 3).Text) + "','" + SqlText(.Cell(I, 4).Text)
                    strSqlTemp = strSqlTemp + "', '" + SqlText(.Cell(I, GRID_COL("用量")).Text) + "'," + CStr(.Cell(I, 5).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(iT) + "," + CStr(bJ) + "," + CStr(.Cell(I, 6).DoubleValue) + ",'" + SqlText(.Cell(I, GRID_COL("备注")).Text) + "'," + CStr(bL) + ")"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        With FJXK.GRID1
            For I = 1 To .Rows - 1
                ' Machinery rows are included when their column 15 amount is nonzero, and always
                ' for codes J0005 and J0009.
                If .Cell(I, 15).DoubleValue <> 0 Or .Cell(I, 1).Text = "J0005" Or .Cell(I, 1).Text = "J0009" Then
                    iT = 3
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    ' The price hyder is column 5 only when column 6 is nonzero, otherwise 0.
                    ' BasicListID is written empty for machinery and concrete.
                    If .Cell(I, 6).DoubleValue <> 0 Then
                        fTemp = .Cell(I, 5).DoubleValue
                    Else
                        fTemp = 0
                    End If
                    strSqlTemp = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlTemp = strSqlTemp + ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "','','" + SqlText(.Cell(I, 1).Text) + "','" + SqlText(.Cell(I, 2).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(I, 3).Text) + "','" + SqlText(.Cell(I, 4).Text) + "', '" + SqlText(.Cell(I, 15).Text) + "'," + CStr(.Cell(I, 8).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(iT) + ",0," + CStr(fTemp) + ",'')"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For I = 1 To .Rows - 1
                ' A concrete row needs a nonzero column 15 amount. Name, spec and unit come from
                ' columns 3, 4 and 8, price from column 11, and the hyder from column 9 only when
                ' column 10 is nonzero.
                If .Cell(I, 15).DoubleValue <> 0 Then
                    iT = 2
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    If .Cell(I, 10).DoubleValue <> 0 Then
                        fTemp = .Cell(I, 9).DoubleValue
                    Else
                        fTemp = 0
                    End If
                    strSqlTemp = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSqlTemp = strSqlTemp + ",blfx_Major,blfx_PriceHyder) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "','','" + SqlText(.Cell(I, 1).Text) + "','" + SqlText(.Cell(I, 3).Text)
                    strSqlTemp = strSqlTemp + "','" + SqlText(.Cell(I, 4).Text) + "','" + SqlText(.Cell(I, 8).Text) + "', '" + SqlText(.Cell(I, 15).Text) + "'," + CStr(.Cell(I, 11).DoubleValue)
                    strSqlTemp = strSqlTemp + "," + CStr(iT) + ",0," + CStr(fTemp) + ")"
                    CNN.Execute(strSqlTemp)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the row of AGridTemp whose columns 1, 2 and 4 equal the manage GUID, bill GUID and
    ''' material code, or -1 if none does. The scan does not stop early, so the last match wins.
    ''' OutBudgetBasicList_Bid only adds a row when none matches, so there is at most one.
    ''' </summary>
    Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim I As Integer, IResult As Integer
        IResult = -1
        With AGridTemp
            For I = 1 To .Rows - 1
                If AMGuid = .Cell(I, 1).Text And ABGuid = .Cell(I, 2).Text And ABCode = .Cell(I, 4).Text Then
                    IResult = I
                End If
            Next
        End With
        Return IResult
    End Function

    ''' <summary>
    ''' Aggregates material use per bill into td_BudgetBasicList_Bid. An off-screen FlexCell grid
    ''' serves as a keyed accumulator: column 1 holds the manage GUID, 2 the bill GUID, 3 the
    ''' basic-list ID, 4 the material code and 5 the running amount. Rows starts at 1 and both loops
    ''' start at row 1, so row 0 holds no data.
    ''' </summary>
    Function OutBudgetBasicList_Bid() As Boolean
        Dim GridTemp As New FlexCell.Grid
        GridTemp.Cols = 6
        GridTemp.Rows = 1
        Dim I As Integer, J As Integer, strSqlTemp As String
        Dim S() As String
        Dim strMGuid As String, strBGuid As String
        Dim ADx As Integer, strBasicType As String
        strMGuid = ""
        strBasicType = ""
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ' Section rows (signs 1, 2, 11, 4 and 5) set the current manage GUID, and every
                ' bill row after them is attributed to it.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Or .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    strMGuid = .Cell(I, 1).Tag
                ' Bill rows are those with an index and a quantity and DEMC of column 23 false.
                ' Column 31 holds 'code,amount' pairs; for example, 'C1,2.5,C2,1' runs J over 0
                ' and 1.
                ElseIf .Cell(I, 3).Text <> "" And .Cell(I, 12).Text <> "" And Not DEMC(.Cell(I, 23).Text) Then
                    strBGuid = .Cell(I, 1).Tag
                    S = Split(.Cell(I, 31).Text, ",")
                    For J = 0 To S.Length / 2 - 1
                        If S(J * 2) <> "" Then
                            ' Repeats of the same material under the same bill are summed, so
                            ' amounts 2 and 3 for one code give 5.
                            ADx = FindBasicformGrudTemp(strMGuid, strBGuid, S(J * 2), GridTemp)
                            If ADx = -1 Then
                                GridTemp.AddItem("", True)
                                ADx = GridTemp.Rows - 1
                                ' A new row starts from Val of the amount, and an existing row
                                ' adds to its running DoubleValue.
                                GridTemp.Cell(ADx, 5).Text = Val(S(J * 2 + 1))
                            Else
                                GridTemp.Cell(ADx, 5).Text = GridTemp.Cell(ADx, 5).DoubleValue + Val(S(J * 2 + 1))
                            End If
                            GridTemp.Cell(ADx, 1).Text = strMGuid
                            GridTemp.Cell(ADx, 2).Text = strBGuid
                            ' Column 3 takes the first '|' part of GetTenderBasicInfo(code, 0),
                            ' which is written as bubl_BasicListID.
                            strBasicType = GetTenderBasicInfo(S(J * 2), 0)
                            GridTemp.Cell(ADx, 3).Text = strBasicType.Split("|").GetValue(0)
                            GridTemp.Cell(ADx, 4).Text = S(J * 2)
                        End If
                    Next
                End If
            Next
        End With
        With GridTemp
            For I = 1 To .Rows - 1
                ' Writes one row per aggregated key, with the amount inserted as a quoted string.
                strSqlTemp = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Text) + "','" + SqlText(.Cell(I,
                    2).Text) + "','" +
                          SqlText(.Cell(I,
                    3).Text)
                strSqlTemp = strSqlTemp + "','" + CStr(.Cell(I, 5).DoubleValue) + "')"
                CNN.Execute(strSqlTemp)
            Next
        End With
        Return True
    End Function

    '计算按以前的单价预算等于MGuid,且预算等于BGuid
    Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)

        '根据计价单价的费用组成得到树节点中对应的定额节点
        Dim I As Integer, J As Integer, bJ As Integer
        ' Expands a bill that borrows another bill's unit price. Each direct child of ANode (the
        ' referenced bill) that has a name becomes a quota row under this bill. Its quantity is
        ' scaled by ABillAmount over the referenced bill's quantity, which is column 12 of ANode's
        ' row.
        Dim ABudgetAmount As Double

        Dim CurNode As Node, strTemp As String
        '计算工程量
        With FXMQD.GridM
            ABudgetAmount = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            ' Worked example: referenced bill quantity 200, child quantity 50 and this bill 100
            ' give amount Formatprice(50 × 100 / 200) = 25. With price 8 in column 15, the total
            ' is Formatprice(25 × 8) = 200.
            For J = 1 To ANode.Nodes.Count()
                CurNode = ANode.Nodes(J)
                If Not CurNode Is Nothing Then
                    I = CurNode.AbsIndex - 1
                    If Not .Cell(I, 6).Text = "" Then
                        ' The child's own GUID becomes buca_QuotaID. A quota referenced by several
                        ' bills therefore appears under each of them with the same QuotaID but
                        ' different bill GUIDs.
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                        End If
                        strTemp = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        strTemp = strTemp + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        strTemp = strTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(AMGuid) + "','" + SqlText(ABGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                        strTemp = strTemp + ",'" + SqlText(.Cell(I, 43).Tag) + "','" + SqlText(.Cell(I, 5).Text) + "', '" + SqlText(.Cell(I, 6).Text) + "', '" + SqlText(.Cell(I,
                            10).Text) + "','" +
                                  CStr(Formatprice(.Cell(I, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1,
                            12).DoubleValue)) +
                                  "'"
                        strTemp = strTemp + "," + CStr(.Cell(I, 15).DoubleValue) + "," + CStr(Formatprice(Formatprice(.Cell(I,
                                    12).DoubleValue *
                                ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(I, 15).DoubleValue)) + ",'" +
                                  SqlText(.Cell(I, 20).Text) + "')"
                        CNN.Execute(strTemp)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, the quotas behind each bill, scanning rows from 2 while tracking
    ''' the current section's manage GUID and the last bill's GUID. Three cases produce rows. A bill
    ''' that borrows a unit price is expanded through OutBudgetCalc_Bidyyqd. A bill with no child
    ''' nodes is written as its own quota. A non-bill row whose parent is a bill is written as a
    ''' quota of that bill.
    ''' </summary>
    Function OutBudgetCalc_Bid() As Boolean
        Dim strMGuid As String, strBGuid As String
        strMGuid = ""
        strBGuid = ""
        Dim I As Integer
        Dim strTemp As String, BillNode As Node, BudgetNode As Node
        With FXMQD.GridM
            For I = 2 To .Rows - 1
                ' FindNode(I + 1) is the tree node of grid row I.
                BillNode = m_Root.FindNode(I + 1)
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    strMGuid = .Cell(I, 1).Tag
                ' Signs 4 and 5 clear the manage GUID, and every branch below requires one, so
                ' nothing in those sections is written.
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    strMGuid = ""
                ElseIf .Cell(I, 3).Text <> "" And .Cell(I, 12).Text <> "" And Not DEMC(.Cell(I,
                    23).Text) Then
                    strBGuid = .Cell(I, 1).Tag
                    ' 引用单价 rows locate the referenced bill's node through the integer held in
                    ' column 15's tag.
                    If .Cell(I, 23).Text = "引用单价" And strMGuid <> "" Then
                        '通过引用单价得到所在的树的节点
                        BudgetNode = GetBillyyPostion(CInt(.Cell(I, 15).Tag))
                        If Not BudgetNode Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(I, 12).DoubleValue, strMGuid, strBGuid, BudgetNode)
                        End If
                    ElseIf BillNode.Nodes.Count() = 0 And Not .Cell(I, 23).Text = "暂定价项目" And Not strMGuid = "" Then
                        If .Cell(I, 29).Tag = "" Then
                            .Cell(I, 29).Tag = Guid.NewGuid.ToString().ToUpper
                        End If
                        strTemp = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        strTemp = strTemp + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        strTemp = strTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMGuid) + "','" + SqlText(strBGuid) + "','" + SqlText(.Cell(I, 29).Tag) + "'"
                        strTemp = strTemp + ",'" + SqlText(.Cell(I, 43).Tag) + "','" + SqlText(.Cell(I, 5).Text) + "', '" + SqlText(.Cell(I, 6).Text) + "', '" + SqlText(.Cell(I,
                            10).Text) + "','" +
                                  SqlText(.Cell(I, 12).Text) + "'"
                        strTemp = strTemp + "," + CStr(.Cell(I, 15).DoubleValue) + "," + CStr(.Cell(I, 17).DoubleValue) + ",'" + SqlText(.Cell(I,
                            20).Text) + "')"
                        CNN.Execute(strTemp)
                    End If
                Else
                    ' Remaining rows are written only when their parent row is a bill. They are
                    ' attributed to strBGuid, the last bill seen, which is that parent when rows
                    ' are in tree order. A bill that has children and borrows no price writes
                    ' nothing itself; its quota rows do.
                    If .Cell(BillNode.Parent.AbsIndex - 1, 3).Text <> "" And Not .Cell(BillNode.Parent.AbsIndex - 1,
                            12).Text = "" And Not DEMC(.Cell(BillNode.Parent.AbsIndex - 1, 23).Text) AndAlso
                                     Not strMGuid = "" Then

                        ' This GUID is reused as pran_QuotaID by OutPriceAnalysis_Bid.
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                        End If
                        strTemp = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        strTemp = strTemp + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        strTemp = strTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMGuid) + "','" + SqlText(strBGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                        strTemp = strTemp + ",'" + SqlText(.Cell(I, 43).Tag) + "','" + SqlText(.Cell(I, 5).Text) + "', '" + SqlText(.Cell(I, 6).Text) + "', '" + SqlText(.Cell(I,
                            10).Text) + "','" +
                                  SqlText(.Cell(I, 12).Text) + "'"
                        strTemp = strTemp + "," + CStr(.Cell(I, 15).DoubleValue) + "," + CStr(.Cell(I, 17).DoubleValue) + ",'" + SqlText(.Cell(I,
                            20).Text) + "')"
                        CNN.Execute(strTemp)
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds a hyphen-joined path of column 3 indexes from Anode up through its ancestors. It
    ''' stops at the first node whose level (column 5 tag) is 1 or lower. For example, a level-3
    ''' node '2' under a level-2 node '1' under a level-1 node gives '1-2'.
    ''' </summary>
    Function GetIdx(ByVal Anode As Node) As String
        Dim CurNode As Node
        CurNode = Anode
        Dim strTemp As String = ""

        Do While Not CurNode Is Nothing And Val(FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 5).Tag) > 1
            If strTemp = "" Then
                strTemp = FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 3).Text
            Else
                strTemp = FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 3).Text + "-" + strTemp
            End If
            CurNode = CurNode.Parent
        Loop
        Return strTemp
    End Function

    ''' <summary>
    ''' Shows one message box per direct child of ANode, giving the child's grid row, its name in
    ''' column 6 and the parent's name.
    ''' </summary>
    Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim I As Integer, J As Integer
        Dim CurNode As Node
        For J = 1 To ANode.Nodes.Count()
            CurNode = ANode.Nodes(J)
            If Not CurNode Is Nothing Then
                I = CurNode.AbsIndex - 1
                MsgBox(CStr(I) + "|" + FXMQD.GridM.Cell(I, 6).Text + "|" + FXMQD.GridM.Cell(CurNode.Parent.AbsIndex - 1,
                    6).Text)
            End If
        Next
    End Sub

    '导出人工市场价情况
    Function OutPriceAnalysis_Bid() As Boolean
        ' Writes the unit-price analysis td_PriceAnalysis_Bid for each quota row (DEMC of column
        ' 23 true) inside a permanent-works section. Each quota gets one line per resource in its
        ' column 41 analysis, then nine fixed summary lines. All lines of one quota share its
        ' manage GUID, the parent bill's GUID and the quota's column 1 tag, and are numbered with
        ' GetTreedxIndex("", bH) from bH = 1.
        Dim strRGtemp As String
        Dim fRGTotal, fTotal As Double
        Dim I As Integer, J As Integer, bH As Integer
        Dim strMC As String, strMX As String, strSB As String, strSqlTemp, strMCType As String, iBS As Integer
        Dim strFY() As String, strZC As String, strRGCost As String
        Dim ABasicAnalysis() As String
        Dim strAnalysis As String
        Dim ALJS() As String
        Dim ARGJSXS As Double = GetPValuebyCode("JDXS")
        Dim bTemp As Integer, strMgUid As String, strBgUid As String
        Dim aNode As Node
        strMgUid = ""
        strBgUid = ""
        strMX = ""
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ALJS = Split(.Cell(I, 26).Text, ",")
                aNode = m_Root.FindNode(I + 1)
                ' Section tracking matches OutBudgetCalc_Bid: signs 1, 2 and 11 set the manage
                ' GUID, and signs 4 and 5 clear it so their quotas are skipped.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    strMgUid = .Cell(I, 1).Tag
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    strMgUid = ""
                ElseIf DEMC(.Cell(I, 23).Text) And Not strMgUid = "" Then
                    bH = 1
                    ' The bill GUID is the parent row's column 1 tag, found through the tree node
                    ' rather than by scanning upward in the grid.
                    strBgUid = .Cell(aNode.Parent.AbsIndex - 1, 1).Tag
                    strAnalysis = .Cell(I, 41).Text
                    '数量
                    Dim strDemand As String
                    If .Cell(I, 12).DoubleValue = 0 Then
                        strDemand = 1
                    Else
                        strDemand = .Cell(I, 12).DoubleValue
                    End If
                    ' Column 25 holds four rates used by the summary lines, in this order:
                    ' measures, indirect, profit and tax.
                    ALJS = Split(.Cell(I, 25).Text, ",")
                    If Not strAnalysis = "" Then
                        ' Column 41 is a list of 'code,quantity,factor' triples. Triples with an
                        ' empty code or a zero quantity are skipped and use up no line number.
                        For J = 0 To strAnalysis.Split(",").Length() / 3 - 1
                            If strAnalysis.Split(",").GetValue(J * 3) <> "" And Not Val(strAnalysis.Split(",").GetValue(J * 3 + 1)) = 0 Then
                                strMX = GetTenderBasicInfo(strAnalysis.Split(",").GetValue(J * 3), 1)
                                ' MacTotal is price × quantity × factor, where price is the fifth
                                ' '|' part of GetTenderBasicInfo(code, 1), divided by 100 when
                                ' GetBasicType is 4. For example, price 5, quantity 2 and factor
                                ' 1.5 give 15, or 0.15 for type 4, with MacAmount 3.
                                fTotal = Val(strMX.Split("|").GetValue(4)) * Val(strAnalysis.Split(",").GetValue(J * 3 + 1)) *
                                          Val(strAnalysis.Split(",").GetValue(J * 3 + 2))
                                If GetBasicType(strAnalysis.Split(",").GetValue(J * 3)) = 4 Then
                                    fTotal = fTotal / 100
                                End If
                                strRGtemp = CStr(fTotal)
                                strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                                ' From the same lookup, part 0 is the BasicListFXID, part 2 the
                                ' name and part 3 the unit. FixAmount joins column 28 with the
                                ' unit in column 10.
                                strSqlTemp = strSqlTemp + ",'" & SqlText(strMX.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", bH) &
                                              "', '" &
                                              SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" &
                                              SqlText(.Cell(I, 30).Text) & "'"
                                strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" & SqlText(strMX.Split("|").GetValue(2)) &
                                              "','" &
                                              SqlText(strMX.Split("|").GetValue(3)) & "','" &
                                              Val(strAnalysis.Split(",").GetValue(J * 3 + 1)) *
                                              Val(strAnalysis.Split(",").GetValue(J * 3 + 2)) & "'"
                                strSqlTemp = strSqlTemp + ",'" & SqlText(strMX.Split("|").GetValue(4)) & "'," & strRGtemp
                                strSqlTemp = strSqlTemp + ",2," + CStr(GetBasictypeByCode(strAnalysis.Split(",").GetValue(J * 3) _
                                              )) +
                                              " ,'" + SqlText(.Cell(I, 20).Text) + "')"
                                CNN.Execute(strSqlTemp)
                                bH = bH + 1
                            End If
                        Next
                    End If

                    '先输出小计
                    strFY = Split(.Cell(I, 27).Text, ",")
                    ' Column 27 is read by position: 3 is the direct cost, 5 the measures amount,
                    ' 6 and 7 the indirect base and amount, 8 and 9 the profit base and amount, 10
                    ' the material difference, 11 and 12 the tax base and amount, 19 the total, 29
                    ' the labour difference and 32 the unit price. It therefore needs at least 33
                    ' entries.
                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    ' Summary lines get a fresh GUID as BasicListFXID, so they link to no
                    ' resource. The subtotal line has an empty amount and price and CostType 4.
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" &
                                              SqlText(.Cell(I, 30).Text) & "'"
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','直接工程费小计','元',''"
                    strSqlTemp = strSqlTemp + ",''," + CStr(Val(strFY(3)))
                    strSqlTemp = strSqlTemp + ",2,4 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Rate lines put the rate with a percent sign in MacAmount and the base in
                    ' MacPrice. The measures line uses strFY(3) as its base and strFY(5) as its
                    ' total, with CostType 5.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "措施费" & "','元','" & SqlText(ALJS(0)) & "%'"
                    strSqlTemp = strSqlTemp + ",'" & CStr(Val(strFY(3))) & "'," & CStr(Val(strFY(5)))

                    strSqlTemp = strSqlTemp + ",2,5 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Indirect cost line: base strFY(6), amount strFY(7), CostType 7.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "间接费" & "','元','" & SqlText(ALJS(1)) & "%'"
                    strSqlTemp = strSqlTemp + ",'" & CStr(Val(strFY(6))) & "'," & CStr(Val(strFY(7)))

                    strSqlTemp = strSqlTemp + ",2,7 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Profit line: base strFY(8), amount strFY(9), CostType 8.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "利润" & "','元','" & SqlText(ALJS(2)) & "%'"
                    strSqlTemp = strSqlTemp + ",'" & CStr(Val(strFY(8))) & "'," & CStr(Val(strFY(9)))

                    strSqlTemp = strSqlTemp + ",2,8 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' The two price-difference lines carry only a total: 人工补差 from strFY(29) with
                    ' CostType 12, then 材料补差 from strFY(10) with CostType 9.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "人工补差" & "','元',''"
                    strSqlTemp = strSqlTemp + ",''," + CStr(Val(strFY(29)))
                    strSqlTemp = strSqlTemp + ",2,12 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "材料补差" & "','元',''"
                    strSqlTemp = strSqlTemp + ",''," + CStr(Val(strFY(10)))
                    strSqlTemp = strSqlTemp + ",2,9 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Tax line: rate ALJS(3), base strFY(11), amount strFY(12), CostType 10.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "税金" & "','元','" & SqlText(ALJS(3)) & "%'"
                    strSqlTemp = strSqlTemp + ",'" & CStr(Val(strFY(11))) & "'," & CStr(Val(strFY(12)))

                    strSqlTemp = strSqlTemp + ",2,10 ,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' The total line uses CostType 999 and the final unit-price line CostType 13.
                    ' With three resource lines, the nine summary lines take numbers 4 to 12.
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "合计" & "','元',''"
                    strSqlTemp = strSqlTemp + ",''," + CStr(Val(strFY(19)))
                    strSqlTemp = strSqlTemp + ",2,999,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                    strSqlTemp = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSqlTemp = strSqlTemp + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSqlTemp = strSqlTemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(strMgUid) + "','" + SqlText(strBgUid) + "','" + SqlText(.Cell(I, 1).Tag) + "'"
                    strSqlTemp = strSqlTemp + ",'" + System.Guid.NewGuid.ToString().ToUpper + "','" + GetTreedxIndex("", bH) + "', '" +
                                      SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSqlTemp = strSqlTemp + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" +
                                              "单价" & "','元',''"
                    strSqlTemp = strSqlTemp + ",''," + CStr(Val(strFY(32)))
                    strSqlTemp = strSqlTemp + ",2,13,'')"
                    CNN.Execute(strSqlTemp)
                    bH = bH + 1

                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Looks up a material by code in the material grid and returns 'price|category|hyder' built
    ''' from columns 5, 材料分类 and 6. A code that is not found yields '|'.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String
        With FCLK.GRID1
            Dim I As Integer
            For I = 1 To .Rows - 1
                If .Cell(I, 1).Text = Acode Then
                    Return .Cell(I, 5).Text + "|" + .Cell(I, GRID_COL("材料分类")).Text + "|" + .Cell(I, 6).Text
                End If
            Next
        End With
        Return "|"
    End Function

    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per used concrete mix, meaning a nonzero column 15
    ''' and a column 12 recipe. The recipe is spread into six fixed material groups of four values
    ''' each: amount, price, total and price difference.
    ''' </summary>
    Function OutConcreteAnalysis_Bid() As Boolean
        Dim strTemp As String
        Dim I As Integer, strSqltemp As String, iTemp As Integer, bTemp As Integer
        Dim StrAnalysis() As String
        Dim StrConAnalysis(24) As String, iBH As Integer, ABasicAnalysis() As String, strType As String
        '导出混凝土配合比数据
        With FHNTK.BG_HNT
            iBH = 1
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    ' All 24 slots start as '0', so a group with no matching material is written
                    ' as zeros.
                    For bTemp = 0 To 23
                        StrConAnalysis(bTemp) = "0"
                    Next
                    ' Column 12 holds 'code,quantity,factor' triples. The material's category from
                    ' GetBasicPrice picks its group, and a later material of the same category
                    ' overwrites an earlier one.
                    StrAnalysis = Split(.Cell(I, 12).Text, ",")
                    For iTemp = 0 To StrAnalysis.Length / 3 - 1
                        If StrAnalysis(iTemp * 3) <> "" Then
                            ABasicAnalysis = Split(GetBasicPrice(StrAnalysis(iTemp * 3)), "|")
                            strType = ABasicAnalysis(1)
                            If strType = "水泥" Then '材料水泥用量
                                ' Amount is FormatAmount(quantity × factor), total is
                                ' Formatprice(price × amount), and the price difference is the
                                ' material's column 6. For example, quantity 0.3, factor 1.05 and
                                ' price 400 give an amount of 0.315 before FormatAmount and a
                                ' total near 126.
                                StrConAnalysis(0) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(1) = Val(ABasicAnalysis(0))
                                StrConAnalysis(2) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(0)))
                                StrConAnalysis(3) = Val(ABasicAnalysis(2))
                            ElseIf strType = "砂" Then
                                StrConAnalysis(4) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(5) = Val(ABasicAnalysis(0))
                                StrConAnalysis(6) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(4)))
                                StrConAnalysis(7) = Val(ABasicAnalysis(2))
                            ElseIf strType = "碎石" Or strType = "卵石" Or strType = "石子" Then
                                StrConAnalysis(8) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(9) = Val(ABasicAnalysis(0))
                                StrConAnalysis(10) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(8)))
                                StrConAnalysis(11) = Val(ABasicAnalysis(2))
                            ElseIf strType = "水" Then
                                StrConAnalysis(12) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(13) = Val(ABasicAnalysis(0))
                                StrConAnalysis(14) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(12)))
                                StrConAnalysis(15) = Val(ABasicAnalysis(2))
                            ElseIf strType = "粉煤灰" Then
                                StrConAnalysis(16) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(17) = Val(ABasicAnalysis(0))
                                StrConAnalysis(18) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(16)))
                                StrConAnalysis(19) = Val(ABasicAnalysis(2))
                            ElseIf strType = "外加剂" Then
                                StrConAnalysis(20) = FormatAmount(StrAnalysis(iTemp * 3 + 1) * Val(StrAnalysis(iTemp * 3 + 2)))
                                StrConAnalysis(21) = Val(ABasicAnalysis(0))
                                StrConAnalysis(22) = Formatprice(Val(ABasicAnalysis(0)) * Val(StrConAnalysis(20)))
                                StrConAnalysis(23) = Val(ABasicAnalysis(2))
                            End If
                        End If
                    Next
                    ' Normally already set by OutBasicListFX_Bid, so coan_ConcreteID matches that
                    ' mix's blfx_BasicListFXID.
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    strSqltemp = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    strSqltemp = strSqltemp + ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    strSqltemp = strSqltemp + ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    strSqltemp = strSqltemp + ",coan_WJJTotal,coan_CLJC) values "
                    ' coan_Idx numbers the exported mixes 1, 2, 3 in grid order. The name joins
                    ' columns 3 and 4, grade is column 6, price column 9 and CLJC column 10.
                    strSqltemp = strSqltemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "','" +
                                  CType(iBH, String) + "','" + SqlText(.Cell(I, 1).Text) + "'"
                    strSqltemp = strSqltemp + ",'" + SqlText(.Cell(I, 3).Text & .Cell(I, 4).Text) + "','" + SqlText(.Cell(I, 5).Text) + "', '" + SqlText(.Cell(I,
                        8).Text) + "','" + SqlText(.Cell(I, 6).Text) & "'," & CStr(.Cell(I, 9).DoubleValue)
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(0) + "'," + StrConAnalysis(1) + "," & StrConAnalysis(2) + "," & StrConAnalysis(3)
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(4) + "'," + StrConAnalysis(5) + "," & StrConAnalysis(6) + "," & StrConAnalysis(7)
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(8) + "'," + StrConAnalysis(9) + "," & StrConAnalysis(10) + "," & StrConAnalysis(11)
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(12) + "'," + StrConAnalysis(13) + "," & StrConAnalysis(14) + "," & StrConAnalysis(15)
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(16) + "'," + StrConAnalysis(17) + "," & StrConAnalysis(18) + "," & StrConAnalysis(19)
                    ' The WJJ columns are listed as Amount, Price, BCPrice, Total, so slot 23 is
                    ' written before slot 22. The other groups list Total before BCPrice.
                    strSqltemp = strSqltemp + ",'" & StrConAnalysis(20) + "'," + StrConAnalysis(21) + "," & StrConAnalysis(23) + "," & StrConAnalysis(22)
                    strSqltemp = strSqltemp + "," + CStr(.Cell(I, 10).DoubleValue) + ")"
                    CNN.Execute(strSqltemp)
                    iBH = iBH + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per used machine, meaning a nonzero column 15 and a
    ''' column 12 list. Its 'code,quantity' pairs are split into eight fixed resource groups of
    ''' amount, price and total.
    ''' </summary>
    Function OutMachineryAnalysis_Bid() As Boolean
        Dim strTemp As String
        Dim I As Integer, strSqltemp As String, iTemp As Integer, bTemp As Integer
        Dim StrAnalysis() As String
        Dim StrJXMX(24) As String, iBH As Integer, ABasicAnalysis() As String, strType As String
        With FJXK.GRID1
            iBH = 1
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    ' All 24 slots start as '0', so a code absent from the list leaves its three
                    ' columns at zero.
                    For bTemp = 0 To 23
                        StrJXMX(bTemp) = "0"
                    Next
                    StrAnalysis = Split(.Cell(I, 12).Text, ",")
                    For iTemp = 0 To StrAnalysis.Length / 2 - 1
                        If StrAnalysis(iTemp * 2) <> "" Then
                            ABasicAnalysis = Split(GetBasicPrice(StrAnalysis(iTemp * 2)), "|")
                            strType = StrAnalysis(iTemp * 2)
                            ' Each listed code owns three slots: C0002 takes 0-2 (RG columns),
                            ' C0100 3-5 (QY), C0101 6-8 (CY), C0102 9-11 (Dian), C0103 12-14
                            ' (Feng), C0104 15-17 (Shui), C0106 18-20 (MC) and C0105 21-23 (Mei).
                            ' Other codes are ignored.
                            If strType = "C0002" Then
                                StrJXMX(0) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(1) = Val(ABasicAnalysis(0))
                                ' Total is the GetBasicPrice price × quantity, unrounded; for
                                ' example, quantity 2 at 5.5 gives 11.
                                StrJXMX(2) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0100" Then
                                StrJXMX(3) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(4) = Val(ABasicAnalysis(0))
                                StrJXMX(5) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0101" Then
                                StrJXMX(6) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(7) = Val(ABasicAnalysis(0))
                                StrJXMX(8) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0102" Then
                                StrJXMX(9) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(10) = Val(ABasicAnalysis(0))
                                StrJXMX(11) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0103" Then
                                StrJXMX(12) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(13) = Val(ABasicAnalysis(0))
                                StrJXMX(14) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0104" Then
                                StrJXMX(15) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(16) = Val(ABasicAnalysis(0))
                                StrJXMX(17) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0106" Then
                                StrJXMX(18) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(19) = Val(ABasicAnalysis(0))
                                StrJXMX(20) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            ElseIf strType = "C0105" Then
                                StrJXMX(21) = Val(StrAnalysis(iTemp * 2 + 1))
                                StrJXMX(22) = Val(ABasicAnalysis(0))
                                StrJXMX(23) = Val(ABasicAnalysis(0)) * Val(StrAnalysis(iTemp * 2 + 1))
                            End If
                        End If
                    Next
                    ' Normally already set by OutBasicListFX_Bid, so maan_MachineryID matches that
                    ' machine's blfx_BasicListFXID.
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = Guid.NewGuid.ToString().ToUpper
                    End If
                    strSqltemp = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    strSqltemp = strSqltemp + ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    strSqltemp = strSqltemp + ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    strSqltemp = strSqltemp + ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' Idx numbers the exported machines 1, 2, 3. Price, first price and second
                    ' price come from columns 5, 9 and 10, and JXJC from column 6.
                    strSqltemp = strSqltemp + "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(I, 1).Tag) + "'," + CStr(iBH) + ",'" + SqlText(.Cell(I, 1).Text) + "'"
                    strSqltemp = strSqltemp + ",'" + SqlText(.Cell(I, 2).Text) & "','" + SqlText(.Cell(I, 3).Text) + "','" + SqlText(.Cell(I, 4).Text) & "'," & CStr(.Cell(I, 5).DoubleValue) & "," & .Cell(I, 9).DoubleValue & "," & .Cell(I, 10).DoubleValue
                    strSqltemp = strSqltemp + ",'" & StrJXMX(0) + "'," + StrJXMX(1) + "," & StrJXMX(2)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(3) + "'," + StrJXMX(4) + "," & StrJXMX(5)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(6) + "'," + StrJXMX(7) + "," & StrJXMX(8)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(9) + "'," + StrJXMX(10) + "," & StrJXMX(11)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(12) + "'," + StrJXMX(13) + "," & StrJXMX(14)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(15) + "'," + StrJXMX(16) + "," & StrJXMX(17)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(18) + "'," + StrJXMX(19) + "," & StrJXMX(20)
                    strSqltemp = strSqltemp + ",'" & StrJXMX(21) + "'," + StrJXMX(22) + "," & StrJXMX(23)
                    strSqltemp = strSqltemp + "," + CStr(.Cell(I, 6).DoubleValue) + ")"
                    CNN.Execute(strSqltemp)
                    iBH = iBH + 1
                End If
            Next
        End With
        Return True
    End Function

End Class

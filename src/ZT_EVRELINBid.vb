' Exports the open estimate as a packaged bid file. A template database is unpacked to a temporary
' path, filled table by table through the shared ADODB connection CNN, and zipped to the path
' typed on Tenderfrm. Button_Click drives the sequence, and every table writer sends parameterized
' SQL through ExecuteCommand. The writers read the bill grid FXMQD.GridM, the material grid
' FCLK.GRID1, the machinery grid FJXK.GRID1 and the concrete grid FHNTK.BG_HNT. The GUIDs they
' leave in row tags are the keys that later tables point back to, so the call order in
' Button_Click matters. In the bill grid, column 21's tag marks section rows: 1, 2 and 11 for
' permanent works, 4 for temporary works, 5 for other items and 6 for the row that OutOtherNode
' places beside section 5.
Imports ADODB
Imports FlexCell
Imports FlexCell.Grid

Public Class ZT_EVRELINBid
    ''' <summary>
    ''' OutBidInfo clears this flag when the writing date is missing, and Button_Click clears it
    ''' when zipping fails. Button_Click reads it at the end to choose between the success path
    ''' (delete the temporary copy, close the form) and the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet

    Dim intTopRow As Integer                ' Store the top row of fetched data.
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Returns the first row of FXMQD.GridM, counting from row 0, whose column-21 tag equals Asign,
    ''' or -1 when no row matches. Callers pass integers such as 1 or 11, which VB turns into the
    ''' strings "1" and "11" before the comparison, so a sign of 1 does not match a tag of "11".
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            Dim i As Integer
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    GetPositionBySign = i
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function

    ''' <summary>
    ''' Runs one SQL statement on CNN, binding AValues in order to the statement's ? placeholders.
    ''' The number and order of values must match the placeholders exactly, and text written
    ''' literally into the SQL takes no value. The runtime type of each value picks its ADO type,
    ''' which is why callers wrap numbers in CStr when a column is to receive text.
    ''' </summary>
    Private Sub ExecuteCommand(ByVal ASql As String, ByVal ParamArray AValues() As Object)
        Dim myCmd As New ADODB.Command
        Dim myText As String
        myCmd.ActiveConnection = CNN
        myCmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        myCmd.CommandText = ASql
        ' Every parameter is created without a name, so binding is purely positional.
        For Each myValue As Object In AValues
            If TypeOf myValue Is Integer OrElse TypeOf myValue Is Short Then
                ' Integer and Short values bind as adInteger.
                myCmd.Parameters.Append(myCmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(myValue)))
            ElseIf TypeOf myValue Is Double OrElse TypeOf myValue Is Single OrElse TypeOf myValue Is Decimal OrElse TypeOf myValue Is Long Then
                ' Double, Single, Decimal and Long values are all converted with CDbl and bind as
                ' adDouble.
                myCmd.Parameters.Append(myCmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, CDbl(myValue)))
            Else
                ' Every other type, including Boolean, Date and Nothing, goes through CStr;
                ' Nothing becomes an empty string.
                myText = If(myValue Is Nothing, "", CStr(myValue))
                ' Strings over 255 characters bind as adLongVarWChar and shorter ones as
                ' adVarWChar, with the size set to the text length but never below 1. Example: a
                ' 300-character memo is sent as adLongVarWChar with size 300, and an empty string
                ' as adVarWChar with size 1.
                myCmd.Parameters.Append(myCmd.CreateParameter("", If(myText.Length > 255, ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adVarWChar), ADODB.ParameterDirectionEnum.adParamInput, Math.Max(myText.Length, 1), myText))
            End If
        Next
        ' The statement returns no result set. Any provider error propagates to the caller; during
        ' Button_Click it reaches the Catch, which closes the connection and rethrows.
        myCmd.Execute()
    End Sub

    ''' <summary>
    ''' Runs the whole export. A blank target path stops it before any file is touched. If the
    ''' template cannot be unpacked, it stops after the old target file has already been deleted. An
    ''' exception from any writer closes the connection and is rethrown, which leaves the temporary
    ''' copy in place and writes no zip.
    ''' </summary>
    Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path only moves focus back to the text box; the progress bar
        ' and label have already been reset.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim myfile As String
        myfile = Tenderfrm.TextBox1.Text
        Jllevel()

        ' A new upper-case GUID is made only when ZT_PGuid is empty; otherwise the existing one is
        ' reused. Every table written below stores this value as its project ID.
        If ZT_PGuid = "" Then ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        ' The old target file is removed before the template is unpacked, so any failure after
        ' this point leaves no file at the chosen path.
        If My.Computer.FileSystem.FileExists(myfile) Then
            My.Computer.FileSystem.DeleteFile(myfile)
        End If
        ' Set before the writers run; OutBidInfo and the zip step are the only places in this
        ' class that set it back to False.
        mysuccess = True

        initPath()

        Dim nposition As Integer
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template at ZT_MbPath is unpacked into ZT_TempPath before connectdatebase runs. If
        ' unpacking fails, the method returns before any connection is opened, so nothing needs
        ' closing.
        If Not UnzipZTFile(ZT_MbPath, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        connectdatebase()
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' The project row goes in first. All later rows carry the same ZT_PGuid.
        OutProject()

        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        '清单单价分析表
        CLSJCL.qddjfxb()

        ' OutManageNode must run before OutBudgetNode and OutCostSum. It gives GUIDs to empty tags
        ' of section rows with signs 1, 2 and 11, and those writers store these tags as
        ' manage-node IDs.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is found by its sign. A missing section is skipped silently, and the
        ' progress bar still advances as if it had been written.
        nposition = GetPositionBySign(1)
        If nposition <> -1 Then
            OutBudgetNode(nposition)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        nposition = GetPositionBySign(2)
        If nposition <> -1 Then
            OutBudgetNode(nposition)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        nposition = GetPositionBySign(11)
        If nposition <> -1 Then
            OutBudgetNode(nposition)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' The temporary-works section (sign 4) goes to the measures table, not to the budget
        ' table.
        nposition = GetPositionBySign(4)
        If nposition <> -1 Then
            OutMeasuresNode(nposition)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        ' Section 5 writes the other-items tree, which also takes in the sign-6 row and writes a
        ' root for both.
        nposition = GetPositionBySign(5)
        If nposition <> -1 Then
            OutOtherNode(nposition)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        ' Only provisional materials are written here; the full resource list is written later by
        ' OutBasicListFX_Bid.
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' When the writing date is empty, OutBidInfo clears mysuccess and returns False, but its
        ' result is not checked. The remaining tables are still written and the file is still
        ' zipped; only the final message reports the failure, and the temporary copy is kept.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' OutBasicListFX_Bid gives GUIDs to empty tags of material, machinery and concrete rows.
        ' The concrete and machinery analyses at the end reuse those tags as their own IDs.
        OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        ' OutBudgetBasicList_Bid, OutBudgetCalc_Bid and OutPriceAnalysis_Bid read the bill-row
        ' tags that the section writers filled in, so they must stay after OutBudgetNode.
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

        ' The file-source row is updated after every insert has run.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            ' The connection is closed on any failure before the same exception is rethrown
            ' unchanged with Throw.
            Closeconnectdatebase()
            Throw
        End Try

        ' The connection is closed before ZipZTFile packs the temporary database into the chosen
        ' file.
        Closeconnectdatebase()
        If Not ZipZTFile(ZT_TempPath, myfile) Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            ' On success the temporary copy is deleted as a single file and the form is closed and
            ' disposed. On failure both stay, so the user can retry from the same form.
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
    ''' Writes the single td_Project row: ZT_PGuid, the project name from parameter GCMC, and the
    ''' literal type 2. CStr forces the name to bind as text. The method always returns True; a
    ''' failing insert raises an exception instead.
    ''' </summary>
    Function OutProject() As Boolean
        Dim myjlstr As String
        myjlstr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        myjlstr = myjlstr & "?,?,2)"
        ExecuteCommand(myjlstr, ZT_PGuid, CStr(GetPValuebyCode("GCMC")))
        Return True
    End Function

    ''' <summary>
    ''' Overwrites the bid-info columns with ZT_PGuid and the four values from GetValueList. The
    ''' UPDATE has no WHERE clause, so these columns are set on every row of td_BidInfo. The four
    ''' locals start as empty strings, so any value GetValueList leaves unset is written as an empty
    ''' string.
    ''' </summary>
    Function UpdateBidinfo() As Boolean
        Dim Datime_Project, Name_OBJ As String
        Dim Corporate_Project As String
        Dim Writor_Project As String
        Datime_Project = ""
        Name_OBJ = ""
        Corporate_Project = ""
        Writor_Project = ""
        GetValueList(Datime_Project, Name_OBJ, Corporate_Project, Writor_Project)

        Dim mystr As String
        mystr = "update  td_BidInfo  set biin_ProjectID=?,biin_Name=?"
        mystr = mystr & ",biin_Corporate=?,biin_Writer=?"
        mystr = mystr & ",biin_WriteDate=?"
        ExecuteCommand(mystr, ZT_PGuid, Name_OBJ, Corporate_Project, Writor_Project, Datime_Project)

        Return True
    End Function

    ''' <summary>
    ''' Stores the encrypted project name in BidFile.FileSource. With no WHERE clause, every row of
    ''' BidFile receives it. CStr makes the encrypted value bind as text, whatever type EncryptStr
    ''' returns.
    ''' </summary>
    Function UpdateBidFile() As Boolean
        Dim myValue As String
        myValue = GetPValuebyCode("GCMC")
        Dim mystr As String
        mystr = "update BidFile set FileSource=?"
        ExecuteCommand(mystr, CStr(EncryptStr(myValue)))

        Return True
    End Function


    ''' <summary>
    ''' Writes the three-level management tree to td_ManageNode_Bid. The whole-project root has the
    ''' all-zero GUID and index code 001. One unit node, keyed by row 1's tag, sits under it with
    ''' code 001001. One node per section row of sign 1, 2 or 11 sits under the unit node. Each
    ''' node's total is column 17 plus column 18 of its row.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim imno As Integer
        Dim FMNGuid As String
        Dim MNGuid As String
        Dim mystr As String
        Dim Gridtemp As FlexCell.Grid
        Gridtemp = FXMQD.GridM
        FMNGuid = Gridtemp.Cell(1, 1).Tag

        ' State 0 is ADO's closed state; the connection is reopened only in that case.
        If (CNN.State = 0) Then
            connectdatebase()
        End If

        mystr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mystr = mystr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The root row has type 0, Budget 0, and the Measures and Other flags set to 1. Its total
        ' is bound as a Double; for example, 800 and 200 in row 1's columns 17 and 18 give 1000.
        mystr = mystr & "(?,'00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
        mystr = mystr & "?)"
        ExecuteCommand(mystr, ZT_PGuid, Gridtemp.Cell(1, 17).DoubleValue + Gridtemp.Cell(1, 18).DoubleValue)

        mystr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mystr = mystr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The unit node uses row 1's tag as its ID. That tag is read here but never generated, so
        ' it must already hold a value; every section node names it as its parent.
        mystr = mystr & "(?,?,'00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,"
        mystr = mystr & "0,0,0,0,?)"
        ExecuteCommand(mystr, ZT_PGuid, FMNGuid, Gridtemp.Cell(1, 17).DoubleValue + Gridtemp.Cell(1, 18).DoubleValue)

        imno = 1
        ' Sections are numbered in grid order from row 2. The n-th row of sign 1, 2 or 11 gets
        ' code n and index code GetTreedxIndex("001001", n). Rows with other signs do not advance
        ' imno, so codes stay gapless, for example 1, 2, 3 even when a sign-4 row lies between
        ' them.
        For i = 2 To Gridtemp.Rows - 1
            If Gridtemp.Cell(i, 21).Tag = "1" Or Gridtemp.Cell(i, 21).Tag = "2" Or Gridtemp.Cell(i, 21).Tag = "11" Then
                ' A GUID written into the tag here stays on the grid cell, so OutBudgetNode,
                ' OutCostSum and the later writers all see the same ID for the section.
                If Gridtemp.Cell(i, 1).Tag = "" Then Gridtemp.Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                MNGuid = Gridtemp.Cell(i, 1).Tag
                mystr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                mystr = mystr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                mystr = mystr & "(?,?,?,?,?"
                mystr = mystr & ",?,2,0,?,1,0,0,"
                mystr = mystr & "?)"
                ' CInt turns the tag into mano_SpecType, so that column holds 1, 2 or 11. imno
                ' binds as an integer code, and the name comes from column 6.
                ExecuteCommand(mystr, ZT_PGuid, MNGuid, FMNGuid, CStr(GetTreedxIndex("001001", imno)), imno,
                    Gridtemp.Cell(i, 6).Text, CInt(Gridtemp.Cell(i, 21).Tag),
                    FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue)
                imno = imno + 1
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes one permanent-works section and the rows beneath it to td_BudgetNode_Bid. AIndex is
    ''' the section's grid row, and its tag becomes buno_ManageNodeID on every row written. The
    ''' section itself is written as the tree root, with the all-zero node ID, an empty parent and
    ''' index code 001. The rows below are rebuilt into a tree from the level numbers in column 5's
    ''' tag.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, aREAL, iIsBudget1, iIsBudget2 As Integer
        Dim aUnit As String
        Dim MNText As String
        Dim iNum As Integer
        Dim iPriceInit1 As Double
        Dim iPriceInit2 As Double
        Dim iIsYd As Integer
        Dim Objname, BNGuid, MNGuid, bNParentGuid(20), bnidxcode(20) As String
        Dim nodeInteger(20) As Integer
        Dim Gridtemp As FlexCell.Grid
        Dim mystr, bnCode, bnName As String
        Dim iLevel, ilevel2 As Integer
        Dim IsBudget As Integer               '费率类顺序码
        Dim CurNode As Node
        ' nodeInteger(L) is the next sibling number to hand out at level L, and levels 0 to 19 all
        ' start at 1. bNParentGuid(L) and bnidxcode(L) hold the GUID and index code of the latest
        ' row seen at level L, which is the parent of rows at level L+1.
        iLevel = 0
        Do
            nodeInteger(iLevel) = 1
            iLevel = iLevel + 1
        Loop While iLevel <= 19

        Gridtemp = FXMQD.GridM
        MNGuid = FXMQD.GridM.Cell(1, 1).Tag
        BNGuid = FXMQD.GridM.Cell(AIndex, 1).Tag

        mystr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        mystr = mystr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
        mystr = mystr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis) values "

        mystr = mystr & "(?,?,'00000000-0000-0000-0000-000000000000','','001',?"
        mystr = mystr & ",?,?,'1',0,0,0"
        mystr = mystr & ",?,?"
        mystr = mystr & ",?,?,1,?,0)"
        ' Header values: idx, name and unit from columns 3, 6 and 10; amount '1'; both price
        ' hyders 0; price, equipment price, total and equipment total from columns 15 to 18; memo
        ' from column 20; source 1.
        ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(AIndex, 3).Text,
            Gridtemp.Cell(AIndex, 6).Text, Gridtemp.Cell(AIndex, 10).Text,
            Gridtemp.Cell(AIndex, 15).DoubleValue, Gridtemp.Cell(AIndex, 16).DoubleValue,
            Gridtemp.Cell(AIndex, 17).DoubleValue, Gridtemp.Cell(AIndex, 18).DoubleValue, Gridtemp.Cell(AIndex, 20).Text)

        ' The section's own level seeds the parent slots. Rows one level deeper get the all-zero
        ' GUID as their parent and 001 as the prefix of their index codes.
        iIsBudget2 = Int(Gridtemp.Cell(AIndex, 5).Tag)
        bNParentGuid(iIsBudget2) = "00000000-0000-0000-0000-000000000000"
        bnidxcode(iIsBudget2) = "001"
        ' The loop walks the ChildrenCount rows directly below AIndex in grid order; the tree node
        ' for grid row r is FindNode(r + 1). Those rows must therefore be the section's subtree,
        ' laid out without gaps.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            iIsYd = -1
            iIsBudget1 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            ' Moving up to a shallower level restarts numbering at every deeper level. Example
            ' with levels 2, 3, 3, 2, 3, all written: the rows get sibling numbers 1, 1, 2, 2, 1.
            ' The fourth row resets levels 3 and deeper, so the fifth row starts again at 1.
            If iIsBudget2 > iIsBudget1 Then
                ilevel2 = iIsBudget1 + 1
                While ilevel2 <= 19
                    nodeInteger(ilevel2) = 1
                    ilevel2 += 1
                End While
            End If

            ' From here on, iIsBudget2 holds this row's level; on the next pass it is the previous
            ' level compared above.
            iIsBudget2 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            ilevel2 = nodeInteger(iIsBudget2)

            ' Every row in the range gets a GUID and fills its level's parent slot, whether or not
            ' it is written. A skipped row therefore still serves as parent, by GUID and index
            ' code, for the rows beneath it.
            If Gridtemp.Cell(i + AIndex, 1).Tag = "" Then Gridtemp.Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            bNParentGuid(iIsBudget2) = Gridtemp.Cell(i + AIndex, 1).Tag
            ' The index code extends the parent level's code with this row's sibling number.
            ' Example: with the section at level 1, a level-2 row numbered 3 gets
            ' GetTreedxIndex("001", 3).
            bnidxcode(iIsBudget2) = GetTreedxIndex(bnidxcode(iIsBudget2 - 1), ilevel2)
            ' Type 1 is a row with a code and a name but an empty quantity in column 12. Type 2 is
            ' a row with a quantity where DEMC is false for column 23. Any other row keeps -1 and
            ' is not written, and it does not use up its sibling number, so the next written
            ' sibling gets the same number.
            If Gridtemp.Cell(i + AIndex, 3).Text <> "" And Gridtemp.Cell(i + AIndex, 6).Text <> "" And Gridtemp.Cell(i + AIndex, 12).Text = "" Then
                iIsYd = 1
            ElseIf Gridtemp.Cell(i + AIndex, 3).Text <> "" And Gridtemp.Cell(i + AIndex, 6).Text <> "" And Gridtemp.Cell(i + AIndex, 12).Text <> "" And Not DEMC(Gridtemp.Cell(i + AIndex, 23).Text) Then
                iIsYd = 2
            End If

            If iIsYd <> -1 Then

                iPriceInit1 = 0.0#
                iPriceInit2 = 0.0#
                nodeInteger(iIsBudget2) = ilevel2 + 1
                ' A quantity whose DoubleValue is 0 is written as amount "1"; otherwise column
                ' 12's text is written unchanged.
                If Gridtemp.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    aUnit = "1"
                Else
                    aUnit = Gridtemp.Cell(i + AIndex, 12).Text
                End If
                ' Rows marked 暂定价项目 in column 23 are flagged 1 in buno_IsPriceAnalysis; all other
                ' rows get 0.
                If Gridtemp.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    iNum = 1
                Else
                    iNum = 0
                End If

                ' Column 17's tag is a comma list. Field 0 becomes the bid price hyder when the
                ' list has at least two fields, and field 2 the equipment price hyder when it has
                ' at least four. Example: "12.5,a,3.4,b" gives 12.5 and 3.4, while "7" leaves both
                ' at 0. Val reads a leading number and returns 0 for text.
                If (Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").Length > 1) Then
                    iPriceInit1 = Val(Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                End If
                If (Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").Length > 3) Then
                    iPriceInit2 = Val(Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))
                End If

                mystr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                mystr = mystr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                mystr = mystr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis) values "

                mystr = mystr & "(?,?,?,?,?,?"
                mystr = mystr & ",?,?,?,?"
                mystr = mystr & ",?,?"
                ' The values go into a list because the four price columns below may be literal
                ' nulls that take no placeholder. Each "?" appended must be paired with exactly
                ' one Add, in the same order, or ExecuteCommand binds values to the wrong columns.
                Dim myValues As New System.Collections.Generic.List(Of Object)(New Object() {ZT_PGuid, BNGuid, Gridtemp.Cell(i + AIndex, 1).Tag, bNParentGuid(iIsBudget2 - 1), bnidxcode(iIsBudget2), Gridtemp.Cell(i + AIndex, 3).Text, Gridtemp.Cell(i + AIndex, 6).Text, Gridtemp.Cell(i + AIndex, 10).Text, aUnit, iIsYd, iPriceInit1, iPriceInit2})

                ' VB treats an empty string as equal to Nothing, so an empty cell on a 暂定价项目 row
                ' writes SQL NULL rather than 0. Every other case binds the cell's DoubleValue.
                ' The same rule repeats for columns 16, 17 and 18.
                If Gridtemp.Cell(i + AIndex, 15).Text = Nothing And Gridtemp.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    mystr = mystr & ",null"
                Else
                    mystr = mystr & ",?"
                    myValues.Add(Gridtemp.Cell(i + AIndex, 15).DoubleValue)
                End If

                If Gridtemp.Cell(i + AIndex, 16).Text = Nothing And Gridtemp.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    mystr = mystr & ",null"
                Else
                    mystr = mystr & ",?"
                    myValues.Add(Gridtemp.Cell(i + AIndex, 16).DoubleValue)
                End If

                If Gridtemp.Cell(i + AIndex, 17).Text = Nothing And Gridtemp.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    mystr = mystr & ",null"
                Else
                    mystr = mystr & ",?"
                    myValues.Add(Gridtemp.Cell(i + AIndex, 17).DoubleValue)
                End If

                If Gridtemp.Cell(i + AIndex, 18).Text = Nothing And Gridtemp.Cell(i + AIndex, 23).Text = "暂定价项目" Then
                    mystr = mystr & ",null"
                Else
                    mystr = mystr & ",?"
                    myValues.Add(Gridtemp.Cell(i + AIndex, 18).DoubleValue)
                End If

                ' Source is fixed at 1, and the memo from column 20 and the provisional flag close
                ' the value list.
                mystr = mystr & ",1,?,?)"
                myValues.Add(Gridtemp.Cell(i + AIndex, 20).Text)
                myValues.Add(iNum)
                ExecuteCommand(mystr, myValues.ToArray())
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the temporary-works section at AIndex and its rows to td_MeasuresNode_Bid, using the
    ''' same level-based tree numbering as OutBudgetNode. Unlike the budget writer, every row here
    ''' carries the all-zero GUID as its manage-node ID. A row is written only when column 20's tag
    ''' is "1"; the type 1 or 2 is still worked out and stored in meno_Type.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, aREAL, iIsBudget1, iIsBudget2 As Integer
        Dim aUnit As String
        Dim MNText As String
        Dim iNum As Integer
        Dim iPriceInit1 As Double
        Dim iIsYd As Integer
        Dim Objname, BNGuid, MNGuid, bNParentGuid(20), bnidxcode(20) As String
        Dim nodeInteger(20) As Integer
        Dim Gridtemp As FlexCell.Grid
        Dim mystr, bnCode, bnName As String
        Dim iLevel, ilevel2 As Integer
        Dim IsBudget As Integer               '费率类顺序码
        Dim CurNode As Node

        iLevel = 0
        Do
            nodeInteger(iLevel) = 1
            iLevel = iLevel + 1
        Loop While iLevel <= 19

        Gridtemp = FXMQD.GridM

        ' The measures table takes the all-zero GUID as manage-node ID for the section and for
        ' every row under it.
        BNGuid = "00000000-0000-0000-0000-000000000000"

        mystr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        mystr = mystr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source) values "
        mystr = mystr & "(?,?,'00000000-0000-0000-0000-000000000000','','001',?"
        mystr = mystr & ",?"
        mystr = mystr & ",?,'1',1,?"
        mystr = mystr & ",?"
        mystr = mystr & ",?"
        mystr = mystr & ",0,1)"
        ' Section header: type 1, amount '1', bid price hyder 0 and source 1; memo, price and
        ' total come from columns 20, 15 and 17.
        ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(AIndex, 3).Text,
            Gridtemp.Cell(AIndex, 6).Text, Gridtemp.Cell(AIndex, 10).Text, Gridtemp.Cell(AIndex, 20).Text,
            Gridtemp.Cell(AIndex, 15).DoubleValue, Gridtemp.Cell(AIndex, 17).DoubleValue)

        iIsBudget2 = Int(Gridtemp.Cell(AIndex, 5).Tag)
        bNParentGuid(iIsBudget2) = "00000000-0000-0000-0000-000000000000"
        bnidxcode(iIsBudget2) = "001"
        ' Level tracking, resets and index codes work exactly as in OutBudgetNode, including the
        ' rule that every row fills its parent slot.
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            iIsBudget1 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            If iIsBudget2 > iIsBudget1 Then
                ilevel2 = iIsBudget1 + 1
                While ilevel2 <= 19
                    nodeInteger(ilevel2) = 1
                    ilevel2 += 1
                End While
            End If

            iIsBudget2 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            ilevel2 = nodeInteger(iIsBudget2)

            If Gridtemp.Cell(i + AIndex, 1).Tag = "" Then Gridtemp.Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            bNParentGuid(iIsBudget2) = Gridtemp.Cell(i + AIndex, 1).Tag
            bnidxcode(iIsBudget2) = GetTreedxIndex(bnidxcode(iIsBudget2 - 1), ilevel2)
            If Gridtemp.Cell(i + AIndex, 3).Text <> "" And Gridtemp.Cell(i + AIndex, 6).Text <> "" And Gridtemp.Cell(i + AIndex, 12).Text = "" Then
                iIsYd = 1
            ElseIf Gridtemp.Cell(i + AIndex, 3).Text <> "" And Gridtemp.Cell(i + AIndex, 6).Text <> "" And Gridtemp.Cell(i + AIndex, 12).Text <> "" And Not DEMC(Gridtemp.Cell(i + AIndex, 23).Text) Then
                iIsYd = 2
            End If
            ' Only rows whose column-20 tag trims to "1" are written and use up a sibling number;
            ' the type tests above do not decide this.
            If Trim(Gridtemp.Cell(i + AIndex, 20).Tag) = "1" Then
                iPriceInit1 = 0.0#
                nodeInteger(iIsBudget2) = ilevel2 + 1
                If Gridtemp.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    aUnit = "1"
                Else
                    aUnit = Gridtemp.Cell(i + AIndex, 12).Text

                End If

                ' Only field 0 of column 17's tag is read here, and only when the tag has at least
                ' two comma-separated fields; otherwise the hyder stays 0.
                If (Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").Length > 1) Then
                    iPriceInit1 = Val(Gridtemp.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                End If

                mystr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                mystr = mystr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source) values "
                mystr = mystr & "(?,?,?,?,?,?"
                mystr = mystr & ",?"
                mystr = mystr & ",?,?,?,?"
                mystr = mystr & ",?"
                mystr = mystr & ",?"
                mystr = mystr & ",?"
                mystr = mystr & ",1)"
                ' The memo comes from column 20's text, while the decision to write the row came
                ' from column 20's tag.
                ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(i + AIndex, 1).Tag, bNParentGuid(iIsBudget2 - 1), bnidxcode(iIsBudget2), Gridtemp.Cell(i + AIndex, 3).Text,
                    Gridtemp.Cell(i + AIndex, 6).Text,
                    Gridtemp.Cell(i + AIndex, 10).Text, aUnit, iIsYd, Gridtemp.Cell(i + AIndex, 20).Text,
                    Gridtemp.Cell(i + AIndex, 15).DoubleValue,
                    Gridtemp.Cell(i + AIndex, 17).DoubleValue,
                    iPriceInit1)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the other-items section at AIndex, its rows, the sign-6 row and a root above them to
    ''' td_OtherNode_Bid. Unlike the other section writers, the section row keeps its own GUID and
    ''' sits under the all-zero root with index code 001001. The sign-6 row sits beside it as
    ''' 001002. The root, with code 001, carries the sum of both totals and is written last.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, aREAL, iIsBudget1, iIsBudget2 As Integer
        Dim aUnit As String
        Dim MNText As String
        Dim iNum As Integer
        Dim iPriceInit1 As Double
        Dim Objname, BNGuid, MNGuid, bNParentGuid(20), bnidxcode(20) As String
        Dim nodeInteger(20) As Integer
        Dim Gridtemp As FlexCell.Grid
        Dim mystr, bnCode, bnName As String
        Dim iLevel, ilevel2 As Integer
        Dim IsBudget As Integer               '费率类顺序码
        Dim CurNode As Node
        Dim QTSBAI As Integer
        Dim mtotal, mypriceinit1 As Double
        Dim aunit1 As String
        Dim maxno As Double

        iLevel = 0
        Do
            nodeInteger(iLevel) = 1
            iLevel = iLevel + 1
        Loop While iLevel <= 19

        Gridtemp = FXMQD.GridM

        BNGuid = "00000000-0000-0000-0000-000000000000"
        ' The section's tag is generated here if it is empty, because its children name it as
        ' their parent.
        If Gridtemp.Cell(AIndex, 1).Tag = "" Then Gridtemp.Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
        ' mtotal starts from the section's column-17 total. The sign-6 total is added below, and
        ' the sum goes into the root row.
        mtotal = Gridtemp.Cell(AIndex, 17).DoubleValue

        mystr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        mystr = mystr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        mystr = mystr & "(?,?,?,'00000000-0000-0000-0000-000000000000','001001',?"
        mystr = mystr & ",?,?,'1',?"
        mystr = mystr & ",?,?,1,1,2)"
        ' Section header: amount '1', price and total from columns 15 and 17, memo from column 20,
        ' type 1, source 1 and pay sign 2.
        ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(AIndex, 1).Tag, Gridtemp.Cell(AIndex, 3).Text,
            Gridtemp.Cell(AIndex, 6).Text, Gridtemp.Cell(AIndex, 10).Text, Gridtemp.Cell(AIndex, 15).DoubleValue,
            Gridtemp.Cell(AIndex, 17).DoubleValue, Gridtemp.Cell(AIndex, 20).Text)

        iIsBudget2 = Int(Gridtemp.Cell(AIndex, 5).Tag)
        ' Rows under the section point at the section's GUID rather than at the root, and their
        ' index codes grow from 001001.
        bNParentGuid(iIsBudget2) = Gridtemp.Cell(AIndex, 1).Tag
        bnidxcode(iIsBudget2) = "001001"
        For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
            iIsBudget1 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            If iIsBudget2 > iIsBudget1 Then
                ilevel2 = iIsBudget1 + 1
                While ilevel2 <= 19
                    nodeInteger(ilevel2) = 1
                    ilevel2 += 1
                End While
            End If

            iIsBudget2 = Int(Gridtemp.Cell(i + AIndex, 5).Tag)
            ilevel2 = nodeInteger(iIsBudget2)

            If Gridtemp.Cell(i + AIndex, 1).Tag = "" Then Gridtemp.Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            bNParentGuid(iIsBudget2) = Gridtemp.Cell(i + AIndex, 1).Tag
            bnidxcode(iIsBudget2) = GetTreedxIndex(bnidxcode(iIsBudget2 - 1), ilevel2)


            ' As in OutMeasuresNode, column 20's tag alone decides which rows are written.
            If Trim(Gridtemp.Cell(i + AIndex, 20).Tag) = "1" Then
                nodeInteger(iIsBudget2) = ilevel2 + 1
                ' With a zero quantity, the amount becomes "1" and the price is the row's total
                ' from column 17, so amount times price still equals the total. Otherwise the
                ' quantity text and the unit price from column 15 are written. Example: a total of
                ' 500 with no quantity gives amount 1 and price 500.
                If Gridtemp.Cell(i + AIndex, 12).DoubleValue = 0 Then
                    aunit1 = "1"
                    mypriceinit1 = Gridtemp.Cell(i + AIndex, 17).DoubleValue
                Else
                    aunit1 = Gridtemp.Cell(i + AIndex, 12).Text
                    mypriceinit1 = Gridtemp.Cell(i + AIndex, 15).DoubleValue
                End If

                mystr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                mystr = mystr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                mystr = mystr & "(?,?,?,?,?,?"
                mystr = mystr & ",?"
                mystr = mystr & ",?,?,?"
                mystr = mystr & ",?,?"
                ' Child rows get type 1, pay sign 2 and source 1. The column list here names
                ' PaySign before Source, so the literal order differs from the section header
                ' while the stored values match.
                mystr = mystr & ",1,2,1)"
                ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(i + AIndex, 1).Tag, bNParentGuid(iIsBudget2 - 1), bnidxcode(iIsBudget2), Gridtemp.Cell(i + AIndex, 3).Text,
                    Gridtemp.Cell(i + AIndex, 6).Text,
                    Gridtemp.Cell(i + AIndex, 10).Text, aunit1, mypriceinit1,
                    Gridtemp.Cell(i + AIndex, 17).DoubleValue, Gridtemp.Cell(i + AIndex, 20).Text)
            End If

        Next

        ' The sign-6 row is optional. When present, it is written directly under the root with an
        ' empty parent ID, index code 001002, type 2 and pay sign 1, and its column-17 total is
        ' added to mtotal.
        QTSBAI = GetPositionBySign(6)
        If QTSBAI <> -1 Then
            If Gridtemp.Cell(QTSBAI, 1).Tag = "" Then Gridtemp.Cell(QTSBAI, 1).Tag = Guid.NewGuid.ToString.ToUpper

            iIsBudget2 = Int(Gridtemp.Cell(AIndex, 5).Tag) + 1
            ilevel2 = nodeInteger(iIsBudget2)

            ' Example: a section total of 1000 and a sign-6 total of 200 give the root a price and
            ' a total of 1200.
            mtotal = mtotal + Gridtemp.Cell(QTSBAI, 17).DoubleValue
            mystr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            mystr = mystr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
            mystr = mystr & "(?,?,?,''"
            mystr = mystr & ",'001002',?,?"
            mystr = mystr & ",?,'1',?"
            mystr = mystr & ",?,?,2,1,1)"
            ExecuteCommand(mystr, ZT_PGuid, BNGuid, Gridtemp.Cell(QTSBAI, 1).Tag,
                Gridtemp.Cell(QTSBAI, 3).Text, Gridtemp.Cell(QTSBAI, 6).Text,
                Gridtemp.Cell(QTSBAI, 10).Text, Gridtemp.Cell(QTSBAI, 15).DoubleValue,
                Gridtemp.Cell(QTSBAI, 17).DoubleValue, Gridtemp.Cell(QTSBAI, 20).Text)
        End If

        ' The root uses the all-zero GUID as its node ID, with an empty parent, fixed idx, name
        ' and unit text, amount '1', price and total both mtotal, an empty memo, type 0, source 1
        ' and pay sign 0.
        mystr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        mystr = mystr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
        mystr = mystr & "(?,?,'00000000-0000-0000-0000-000000000000','','001','根','qt'"
        mystr = mystr & ",'根','1',?,?"
        mystr = mystr & ",''" & ",0,1,0)"
        ExecuteCommand(mystr, ZT_PGuid, BNGuid, mtotal, mtotal)

        Return True
    End Function

    ''' <summary>
    ''' Writes each material row of FCLK.GRID1 marked 暂定价材料 to td_BasicList_Bid, with the
    ''' tender-material GUID column as its ID. The amount is turned into text with CStr before
    ''' binding. The type comes from GetBasictypeByCode on the material code, and IsBudget is fixed
    ''' at 0.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim M_Object As String
        Dim M_Ins As String
        Dim FCLKGrid As Grid
        Dim legalrowcount As Integer
        Dim i, iIsBudget1 As Integer
        Dim iIsBudget2 As Integer
        Dim mystr As String

        FCLKGrid = FCLK.GRID1
        ' legalrowcount is set to 2 and never changes, so bali_State is 2 on every row written.
        legalrowcount = 2
        With FCLKGrid
            For i = 1 To .Rows - 1

                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    iIsBudget1 = GetBasictypeByCode(.Cell(i, 1).Text)

                    mystr = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    mystr = mystr & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    mystr = mystr & "(?,?,?,?"
                    mystr = mystr & ",?,?,?,?"
                    mystr = mystr & ",?,?,0,?"
                    mystr = mystr & ",?)"
                    ' Code, name, spec and unit come from columns 1 to 4, the price from column 8,
                    ' the price hyder from column 7, and the memo from the 备注 column.
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(i, GRID_COL("招标材料GUID")).Text, .Cell(i, 1).Text, .Cell(i, 2).Text,
                        .Cell(i, 3).Text, .Cell(i, 4).Text, CStr(.Cell(i, GRID_COL("用量")).DoubleValue), .Cell(i, 8).DoubleValue,
                        iIsBudget1, legalrowcount, .Cell(i, 7).DoubleValue,
                        .Cell(i, GRID_COL("备注")).Text)
                End If
            Next
        End With


        Return True
    End Function

    ''' <summary>
    ''' Inserts the single td_BidInfo row. Name, company, writer and writing date come from
    ''' GetValueList, and the total is row 1's columns 17 plus 18. An empty date clears mysuccess,
    ''' shows a message and returns False without inserting; Button_Click carries on regardless.
    ''' </summary>
    Function OutBidInfo() As Boolean
        Dim Datime_Project, Name_OBJ As String
        Dim Corporate_Project As String
        Dim Writor_Project As String
        Datime_Project = ""
        Name_OBJ = ""
        Corporate_Project = ""
        Writor_Project = ""
        GetValueList(Datime_Project, Name_OBJ, Corporate_Project, Writor_Project)

        If Datime_Project = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Dim mystr As String
        mystr = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total) values ("
        mystr = mystr & "?,?,?,?"
        mystr = mystr & ",?,"
        mystr = mystr & "?)"
        ' All four text values, including the date, bind as text; only the summed total binds as a
        ' Double.
        ExecuteCommand(mystr, ZT_PGuid, Name_OBJ, Corporate_Project, Writor_Project, Datime_Project,
            FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue)

        Return True
    End Function

    ''' <summary>
    ''' Writes td_CostSum_Bid. Each section of sign 1, 2 or 11 gets a type-1 row keyed by its GUID.
    ''' Sign-4 rows get type 2 and sign-5 rows type 3, both keyed by the all-zero GUID. The unit and
    ''' whole-project rows follow. Every total is column 17 plus column 18 of its row.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim Gridtemp As FlexCell.Grid
        Dim mlj As Integer
        Dim mGuid As String
        Dim mCostType As Integer
        Dim mystr As String
        Dim mtotal, mtotal1 As Double

        mtotal1 = 0.0#
        mtotal = 0.0#

        Gridtemp = FXMQD.GridM
        With Gridtemp
            ' The scan starts at row 1, so row 1 is tested too. A row can match at most one of the
            ' three branches, because its tag holds a single value.
            For mlj = 1 To .Rows - 1
                If .Cell(mlj, 21).Tag = "1" Or .Cell(mlj, 21).Tag = "2" Or .Cell(mlj, 21).Tag = "11" Then
                    mtotal = .Cell(mlj, 17).DoubleValue + .Cell(mlj, 18).DoubleValue
                    ' Only signs 1, 2 and 11 add to mtotal1. Example: sections of 1000, 500 and
                    ' 250 give a unit row of 1750, whatever the sign-4 and sign-5 rows hold.
                    mtotal1 = mtotal1 + mtotal

                    mystr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystr = mystr & "(?,?,1,?"
                    mystr = mystr & ",?)"
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 1).Tag, .Cell(mlj, 6).Text, mtotal)

                End If

                If .Cell(mlj, 21).Tag = "4" Then
                    mtotal = .Cell(mlj, 17).DoubleValue + .Cell(mlj, 18).DoubleValue
                    mystr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystr = mystr & "(?,'00000000-0000-0000-0000-000000000000',2,?"
                    mystr = mystr & ",?)"
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 6).Text, mtotal)
                End If


                If .Cell(mlj, 21).Tag = "5" Then
                    mtotal = .Cell(mlj, 17).DoubleValue + .Cell(mlj, 18).DoubleValue
                    mystr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystr = mystr & "(?,'00000000-0000-0000-0000-000000000000',3,?"
                    mystr = mystr & ",?)"
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 6).Text, mtotal)

                End If

            Next

            ' The unit row carries mtotal1 and is keyed by row 1's tag; the whole-project row
            ' carries row 1's total and the all-zero ID.
            mystr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mystr = mystr & "(?,?,1,'单位工程'"
            mystr = mystr & ",?)"
            ExecuteCommand(mystr, ZT_PGuid, .Cell(1, 1).Tag, mtotal1)

            mtotal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            mystr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mystr = mystr & "(?,'00000000-0000-0000-0000-000000000000',1,'整体工程'"
            mystr = mystr & ",?)"
            ExecuteCommand(mystr, ZT_PGuid, mtotal)

        End With


        Return True
    End Function

    ''' <summary>
    ''' Writes the full resource list to td_BasicListFX_Bid from three grids: materials from
    ''' FCLK.GRID1, typed by GetBasictypeByCode; machinery from FJXK.GRID1 as type 3; and mixes from
    ''' FHNTK.BG_HNT as type 2. The column-1 tag of each written row becomes its blfx_BasicListFXID
    ''' and is generated when empty. Later writers reuse these tags.
    ''' </summary>
    Function OutBasicListFX_Bid() As Boolean
        Dim mlj, iIsBudget1 As Integer
        Dim iIsBudget2 As Integer
        Dim mystr As String
        Dim mGuid As System.Guid
        Dim mainmaterial As Integer
        Dim P0 As Double
        Dim FCLKGrid As Grid

        FCLKGrid = FCLK.GRID1
        With FCLKGrid
            For mlj = 1 To .Rows - 1
                ' The empty Then branch turns the test around. A material row is written when its
                ' 用量 amount is non-zero, or its code is C0030, C0031 or one of C0100 to C0106, or
                ' it is marked 暂定价材料. Only a zero-amount row with an unlisted code that is not
                ' provisional is skipped.
                If .Cell(mlj, GRID_COL("用量")).DoubleValue = 0 And
                .Cell(mlj, 1).Text <> "C0030" And
                .Cell(mlj, 1).Text <> "C0031" And
                .Cell(mlj, 1).Text <> "C0100" And
                .Cell(mlj, 1).Text <> "C0101" And
                .Cell(mlj, 1).Text <> "C0102" And
                .Cell(mlj, 1).Text <> "C0103" And
                .Cell(mlj, 1).Text <> "C0104" And
                .Cell(mlj, 1).Text <> "C0105" And
                .Cell(mlj, 1).Text <> "C0106" And
                .Cell(mlj, GRID_COL("暂定材料")).Text <> "暂定价材料" Then
                Else
                    iIsBudget1 = GetBasictypeByCode(.Cell(mlj, 1).Text)
                    If .Cell(mlj, 1).Tag = "" Then .Cell(mlj, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' Any text in the 主材 column marks the row as a main material, so blfx_Major is
                    ' 1.
                    If .Cell(mlj, GRID_COL("主材")).Text <> "" Then
                        mainmaterial = 1
                    Else
                        mainmaterial = 0
                    End If

                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    mystr = mystr & "(?,?,?"
                    mystr = mystr & ",?,?"
                    mystr = mystr & ",?,?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?)"
                    ' The amount comes from column 9's text, the price from column 8, the price
                    ' hyder from column 7 and the memo from column 19; the tender-material GUID
                    ' links the row to td_BasicList_Bid.
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 1).Tag, .Cell(mlj, GRID_COL("招标材料GUID")).Text,
                        .Cell(mlj, 1).Text, .Cell(mlj, 2).Text,
                        .Cell(mlj, 3).Text, .Cell(mlj, 4).Text, .Cell(mlj, 9).Text, .Cell(mlj, 8).DoubleValue,
                        iIsBudget1, mainmaterial, .Cell(mlj, 7).DoubleValue,
                        .Cell(mlj, 19).Text)
                End If
            Next
        End With
        Dim myGridcom, myGridsc, myGridwg As Grid
        myGridcom = FJXK.GRID1
        With myGridcom
            For mlj = 1 To .Rows - 1
                ' A machinery row is written when column 15 is non-zero or its code is J0005 or
                ' J0009. These rows carry an empty basic-list ID and an empty memo, and major is
                ' fixed at 0.
                If .Cell(mlj, 15).DoubleValue = 0 And
                .Cell(mlj, 1).Text <> "J0005" And
                .Cell(mlj, 1).Text <> "J0009" Then
                Else
                    iIsBudget1 = 3

                    If .Cell(mlj, 1).Tag = "" Then .Cell(mlj, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' The price hyder is column 5 only when column 6 is non-zero, and 0 otherwise.
                    ' Example: column 5 = 120 with column 6 = 0 writes 0.
                    If .Cell(mlj, 6).DoubleValue <> 0 Then
                        P0 = .Cell(mlj, 5).DoubleValue
                    Else
                        P0 = 0.0#
                    End If

                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    mystr = mystr & "(?,?,'',?,?"
                    mystr = mystr & ",?,?,?,?"
                    mystr = mystr & ",?,0,"
                    mystr = mystr & "?"
                    mystr = mystr & ",'')"
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 1).Tag, .Cell(mlj, 1).Text, .Cell(mlj, 2).Text,
                        .Cell(mlj, 3).Text, .Cell(mlj, 4).Text, .Cell(mlj, 15).Text, .Cell(mlj, 8).DoubleValue,
                        iIsBudget1, P0)
                End If
            Next
        End With

        myGridsc = FHNTK.BG_HNT
        With myGridsc
            For mlj = 1 To .Rows - 1
                ' A concrete row is written only when column 15 is non-zero. Name, spec, unit and
                ' price come from columns 3, 4, 8 and 11, the amount is column 15's text, and no
                ' memo column is written.
                If .Cell(mlj, 15).DoubleValue <> 0 Then
                    iIsBudget1 = 2

                    If .Cell(mlj, 1).Tag = "" Then .Cell(mlj, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' Same rule as for machinery, shifted: column 9 is the price hyder only when
                    ' column 10 is non-zero.
                    If .Cell(mlj, 10).DoubleValue <> 0 Then
                        P0 = .Cell(mlj, 9).DoubleValue
                    Else
                        P0 = 0.0#
                    End If

                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr & ",blfx_Major,blfx_PriceHyder) values "
                    mystr = mystr & "(?,?,'',?,?"
                    mystr = mystr & ",?,?,?,?"
                    mystr = mystr & ",?,0,"
                    mystr = mystr & "?"
                    mystr = mystr & ")"
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(mlj, 1).Tag, .Cell(mlj, 1).Text, .Cell(mlj, 3).Text,
                        .Cell(mlj, 4).Text, .Cell(mlj, 8).Text, .Cell(mlj, 15).Text, .Cell(mlj, 11).DoubleValue,
                        iIsBudget1, P0)
                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Searches rows 1 onward of AGridTemp for a row whose columns 1, 2 and 4 equal the given
    ''' manage-node GUID, bill GUID and material code. The loop never exits early, so with
    ''' duplicates the last match wins; -1 means no match.
    ''' </summary>
    Function FindBasicformGrudTemp(ByVal AMGuid As String,
                                   ByVal ABGuid As String,
                                   ByVal ABCode As String,
                                  ByVal AGridTemp As FlexCell.Grid
                                  ) As Integer
        Dim i As Integer
        Dim myGridcom As Grid
        FindBasicformGrudTemp = -1
        myGridcom = AGridTemp
        With myGridcom
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And
                    ABGuid = .Cell(i, 2).Text And
                    ABCode = .Cell(i, 4).Text Then
                    FindBasicformGrudTemp = i
                End If
            Next
        End With
        Return FindBasicformGrudTemp
    End Function

    ''' <summary>
    ''' Writes per-bill material quantities to td_BudgetBasicList_Bid. A scratch six-column Grid
    ''' collects one row per combination of section, bill and material code, summing quantities that
    ''' repeat. Its columns hold the section GUID (1), the bill GUID (2), the material ID taken as
    ''' the first field of GetTenderBasicInfo(code, 0) (3), the code (4) and the summed amount (5).
    ''' The scratch grid is then written out row by row.
    ''' </summary>
    Function OutBudgetBasicList_Bid() As Boolean
        Dim myGridTempBL As New Grid
        Dim i, j, ixh As Integer, mystr As String

        Dim result() As String
        Dim myMGuid, myBGuid, myBLConten, myNum, BLsource As String

        ' Row 0 of the scratch grid acts as a header and is never searched or written.
        myGridTempBL.Cols = 6
        myGridTempBL.Rows = 1

        myMGuid = ""
        myBLConten = ""

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Any section row, including signs 4 and 5, becomes the owner of the bills that
                ' follow it. Unlike OutBudgetCalc_Bid, bills under the temporary and other
                ' sections are included here.
                If .Cell(i, 21).Tag = "1" Or
                .Cell(i, 21).Tag = "2" Or
                .Cell(i, 21).Tag = "11" Or
                    .Cell(i, 21).Tag = "4" Or
                .Cell(i, 21).Tag = "5" Then

                    myMGuid = .Cell(i, 1).Tag
                Else
                    ' A bill row needs a code, a quantity and a column-23 value for which DEMC is
                    ' false.
                    If Not .Cell(i, 3).Text = "" And
                    Not .Cell(i, 12).Text = "" And
                    Not DEMC(.Cell(i, 23).Text) Then
                        myBGuid = .Cell(i, 1).Tag
                        ' Column 31 holds code,amount pairs. Example: "C1,2.5,C2,1,C1,0.5" yields
                        ' C1 with 3 and C2 with 1, because the second C1 is found and added to the
                        ' first.
                        result = Split(.Cell(i, 31).Text, ",")

                        For j = 0 To result.Length / 2 - 1
                            ' Entries with an empty code are skipped and add nothing.
                            If result(j * 2) <> "" Then

                                '查找此次基础材料id在暂定材料grid中存在
                                '如果已经存在，则求和
                                '否则增加一行
                                ixh = FindBasicformGrudTemp(myMGuid, myBGuid, result(j * 2), myGridTempBL)
                                If ixh = -1 Then
                                    myGridTempBL.AddItem("", True)
                                    ixh = myGridTempBL.Rows - 1
                                    ' The amount is stored as cell text, and later additions read
                                    ' it back through DoubleValue.
                                    myGridTempBL.Cell(ixh, 5).Text = Val(result(j * 2 + 1))
                                Else
                                    myGridTempBL.Cell(ixh, 5).Text = myGridTempBL.Cell(ixh, 5).DoubleValue + Val(result(j * 2 + 1))
                                End If
                                ' Owner, bill, material ID and code are rewritten on every pass,
                                ' including for a matched row, where they already hold the same
                                ' owner, bill and code.
                                myGridTempBL.Cell(ixh, 1).Text = myMGuid
                                myGridTempBL.Cell(ixh, 2).Text = myBGuid
                                '查找基础单位
                                myBLConten = GetTenderBasicInfo(result(j * 2), 0)
                                myGridTempBL.Cell(ixh, 3).Text = myBLConten.Split("|").GetValue(0)
                                myGridTempBL.Cell(ixh, 4).Text = result(j * 2)

                            End If
                        Next
                    End If
                End If
            Next
        End With

        With myGridTempBL
            For i = 1 To .Rows - 1
                mystr = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "

                mystr = mystr & "(?"
                mystr = mystr & ",?"
                mystr = mystr & ",?"
                mystr = mystr & ",?"
                mystr = mystr & ",?"
                mystr = mystr & ")"
                ' The material ID comes from column 3 of the scratch grid, and the summed amount
                ' binds as text through CStr.
                ExecuteCommand(mystr, ZT_PGuid, .Cell(i, 1).Text, .Cell(i, 2).Text, .Cell(i, 3).Text, CStr(.Cell(i, 5).DoubleValue))
            Next

        End With


        Return True
    End Function

    ''' <summary>
    ''' Writes the quotas of a referenced bill (ANode) as quotas of the referencing bill ABGuid,
    ''' scaled by the ratio of the two bills' quantities. The quota ID is each child row's own tag,
    ''' so several referencing bills that use the same bill share quota IDs under different
    ''' budget-node IDs.
    ''' </summary>
    Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim myTransBillAmout As Double
        Dim i, ixh As Integer
        Dim myNode As Node
        Dim myQDText As String
        With FXMQD.GridM
            myTransBillAmout = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue

            ' Children are read through Nodes.Item from index 1, and a node's grid row is its
            ' AbsIndex minus 1.
            For i = 1 To ANode.Nodes.Count
                myNode = ANode.Nodes.Item(i)
                If Not myNode Is Nothing Then
                    ixh = myNode.AbsIndex - 1
                    ' Children with an empty name in column 6 are skipped.
                    If Not .Cell(ixh, 6).Text = "" Then

                        If .Cell(ixh, 1).Tag = "" Then .Cell(ixh, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        myQDText = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        myQDText = myQDText & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "

                        myQDText = myQDText & "(?,?,?,?"
                        myQDText = myQDText & ",?,?"
                        myQDText = myQDText & ",?,?,?"
                        myQDText = myQDText & ",?"
                        myQDText = myQDText & ",?"
                        myQDText = myQDText & ",?)"

                        ' The amount is Formatprice(child quantity × ABillAmount ÷ referenced bill
                        ' quantity), bound as text, and the total is Formatprice of that amount
                        ' times the child's price. Example: referenced bill 100, child 50 and
                        ' referencing bill 20 give amount 10; at price 8 the total is 80.
                        ExecuteCommand(myQDText, ZT_PGuid, AMGuid, ABGuid, .Cell(ixh, 1).Tag,
                            .Cell(ixh, 3).Text, .Cell(ixh, 5).Text,
                            .Cell(ixh, 6).Text, .Cell(ixh, 10).Text, CStr(Formatprice(.Cell(ixh, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue)),
                            .Cell(ixh, 15).DoubleValue,
                            Formatprice(Formatprice(.Cell(ixh, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(ixh, 15).DoubleValue),
                            .Cell(ixh, 20).Text)
                    End If
                End If
            Next
        End With


    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, the quotas under each bill in the permanent-works sections.
    ''' Walking the bill grid from row 2, it tracks the current section GUID, which signs 1, 2 and
    ''' 11 set and signs 4 and 5 clear, and the current bill GUID. A quota row is written in three
    ''' cases: a 引用单价 bill copies the referenced bill's quotas; a childless, non-provisional bill is
    ''' written as its own single quota; and a non-bill row whose parent is a bill is written as a
    ''' quota of the last bill seen.
    ''' </summary>
    Function OutBudgetCalc_Bid() As Boolean
        Dim i, ixh As Integer
        Dim myBGGuid, myBGuid, myQDText As String
        myBGGuid = ""
        myBGuid = ""
        Dim Parentnode, ChildNode As Node
        With FXMQD.GridM
            For i = 2 To .Rows - 1

                ' The tree node for grid row i is FindNode(i + 1); it decides whether a bill has
                ' quota rows beneath it.
                ChildNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or _
                    .Cell(i, 21).Tag = "2" Or _
                    .Cell(i, 21).Tag = "11" Then
                    myBGGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or _
                    .Cell(i, 21).Tag = "5" Then
                    myBGGuid = ""
                Else
                    If Not .Cell(i, 3).Text = "" And _
                        Not .Cell(i, 12).Text = "" And _
                        Not DEMC(.Cell(i, 23).Text) Then

                        myBGuid = .Cell(i, 1).Tag
                        ' GetBillyyPostion resolves the referenced bill from column 15's tag. If
                        ' it returns Nothing, this bill writes no quotas at all.
                        If .Cell(i, 23).Text = "引用单价" And Not myBGGuid = "" Then
                            Parentnode = GetBillyyPostion(.Cell(i, 15).Tag)
                            If Not Parentnode Is Nothing Then
                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, myBGGuid, myBGuid, Parentnode)
                            End If
                        ElseIf ChildNode.Nodes.Count = 0 And _
                            Not .Cell(i, 23).Text = "暂定价项目" And _
                            Not myBGGuid = "" Then

                            ' A childless bill takes its quota ID from column 29's tag, which is
                            ' separate from the bill ID in column 1, so the bill and its single
                            ' quota have different GUIDs. The amount is column 12's text.
                            If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = Guid.NewGuid.ToString.ToUpper
                            myQDText = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            myQDText = myQDText & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            myQDText = myQDText & "(?,?,?,?"
                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",?,?,?"
                            myQDText = myQDText & ",?"
                            myQDText = myQDText & ",?"
                            myQDText = myQDText & ",?)"

                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid, .Cell(i, 29).Tag,
                                .Cell(i, 3).Text, .Cell(i, 5).Text,
                                .Cell(i, 6).Text, .Cell(i, 10).Text, .Cell(i, 12).Text,
                                .Cell(i, 15).DoubleValue, .Cell(i, 17).DoubleValue, .Cell(i, 20).Text)
                        End If
                    ElseIf Not .Cell(ChildNode.Parent().AbsIndex - 1, 3).Text = "" And _
                        Not .Cell(ChildNode.Parent.AbsIndex - 1, 12).Text = "" And _
                        Not DEMC(.Cell(ChildNode.Parent.AbsIndex - 1, 23).Text) AndAlso _
                        Not myBGGuid = "" Then

                        ' This branch handles rows that fail the bill test but whose parent row
                        ' passes it. They attach to myBGuid, the last bill seen, which is their
                        ' parent as long as a bill's quotas follow it directly in the grid. Their
                        ' quota ID is their own column-1 tag.
                        If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        myQDText = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        myQDText = myQDText & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "

                        myQDText = myQDText & "(?,?,?,?"
                        myQDText = myQDText & ",?,?"
                        myQDText = myQDText & ",?,?,?"
                        myQDText = myQDText & ",?"
                        myQDText = myQDText & ",?"
                        myQDText = myQDText & ",?)"

                        ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid, .Cell(i, 1).Tag,
                            .Cell(i, 3).Text, .Cell(i, 5).Text,
                            .Cell(i, 6).Text, .Cell(i, 10).Text, .Cell(i, 12).Text,
                            .Cell(i, 15).DoubleValue, .Cell(i, 17).DoubleValue, .Cell(i, 20).Text)
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds a dash-joined path of column-3 codes, from the topmost ancestor above level 1 down to
    ''' Anode. It stops at the first node whose level tag is 1 or less. Example: a level-3 row coded
    ''' 2 under a level-2 row coded 1 gives "1-2"; a level-1 node gives an empty string.
    ''' </summary>
    Function GetIdx(ByVal Anode As Node) As String
        Dim CurNode As Node

        CurNode = Anode
        GetIdx = ""
        While Not CurNode Is Nothing And Val(FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(CurNode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            CurNode = CurNode.Parent
        End While


    End Function

    ''' <summary>
    ''' Shows one message box per child of ANode, with the child's row index, its column-6 name and
    ''' its parent's column-6 name separated by |; it writes nothing.
    ''' </summary>
    Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i, ixh As Integer
        Dim myNode As Node
        For i = 1 To ANode.Nodes.Count
            myNode = ANode.Nodes.Item(i)
            If Not myNode Is Nothing Then
                ixh = myNode.AbsIndex - 1

                MsgBox(ixh & "|" & FXMQD.GridM.Cell(ixh, 6).Text & "|" & FXMQD.GridM.Cell(myNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes td_PriceAnalysis_Bid, the unit-price breakdown of each bill in the permanent-works
    ''' sections. For each qualifying bill it writes one line per resource listed in column 37. It
    ''' then writes nine summary lines built from the comma lists in columns 26 and 27: direct works
    ''' subtotal, measures, direct cost, indirect cost, profit, material difference, tax, stage
    ''' coefficient and total. The lines of one bill are numbered through myIdxNum and
    ''' GetTreedxIndex.
    ''' </summary>
    Function OutPriceAnalysis_Bid() As Boolean
        Dim myMBidIndex, myKey As String
        Dim i, ixh, j As Integer
        Dim myBGGuid, myBGuid, myQDText, myGuid, myYHCLGuid As String
        Dim results() As String
        Dim myArray(), myArray2() As String
        Dim myIdxNum As Integer

        Dim iidsy As String
        Dim myIdx As String
        Dim ixul As Integer
        Dim myYHBGuid As String
        Dim myjdxs As Double
        Dim mynode As Node
        myBGGuid = ""
        myBGuid = ""
        myYHBGuid = ""
        myYHCLGuid = ""
        ' The stage coefficient is read once. It multiplies field 28 of column 27 in the last two
        ' summary lines.
        myjdxs = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                results = Split(.Cell(i, 26).Text, ",")

                mynode = m_Root.FindNode(i + 1)
                If mynode.Parent.ChildrenCount > 1 Then
                    myMBidIndex = Replace(mynode.Key, "N", "@")
                Else
                    myMBidIndex = ""
                End If

                ' Section tracking matches OutBudgetCalc_Bid: bills under signs 4 and 5 have an
                ' empty myBGGuid and are skipped.
                If .Cell(i, 21).Tag = "1" Or _
                    .Cell(i, 21).Tag = "2" Or _
                    .Cell(i, 21).Tag = "11" Then
                    myBGGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or _
                    .Cell(i, 21).Tag = "5" Then
                    myBGGuid = ""
                Else
                    If Not myBGGuid = "" And _
                        Not .Cell(i, 3).Text = "" And _
                        Not .Cell(i, 12).Text = "" And _
                        Not DEMC(.Cell(i, 23).Text) Then

                        myBGuid = .Cell(i, 1).Tag
                        ' Line numbering restarts at 1 for each bill.
                        myIdxNum = 1
                        ' A "引用单价" bill reads its breakdown columns (26, 27 and 37) from the
                        ' referenced bill's row. Code, content and fixed amount still come from
                        ' this bill's own row i, and so do the breakdown columns when the
                        ' referenced bill is not found.
                        If Trim(.Cell(i, 23).Text) = "引用单价" AndAlso Not GetBillyyPostion(.Cell(i, 15).Tag) Is Nothing Then

                            ixul = GetBillyyPostion(.Cell(i, 15).Tag).AbsIndex - 1
                        Else
                            ixul = i
                        End If
                        ' Column 37 is a code,amount list of resources. Column 27 is split into
                        ' fields that the lines below read by position, up to field 28, so it must
                        ' hold at least 29 fields.
                        iidsy = .Cell(ixul, 37).Text
                        myArray2 = Split(.Cell(ixul, 27).Text, ",")
                        If Not Trim(.Cell(ixul, 37).Text) = "" Then

                            ' The code path from GetIdx is written as pran_Idx on this bill's
                            ' lines.
                            myIdx = GetIdx(mynode)
                            For j = 0 To (iidsy.Split(",").Length / 2) - 1
                                If Not iidsy.Split(",").GetValue(j * 2) = "" Then

                                    ' GetTenderBasicInfo(code, 1) returns a |-separated record.
                                    ' Fields 0, 2, 3 and 4 supply the basic-list ID, name, unit
                                    ' and price of the line.
                                    myYHCLGuid = GetTenderBasicInfo(iidsy.Split(",").GetValue(j * 2), 1)
                                    Dim myYHCLParts() As String = myYHCLGuid.Split("|")
                                    ' A resource measured in % is rewritten to unit 元. Its code
                                    ' becomes C0030 when it starts with C and J0005 when it starts
                                    ' with J; OutBasicListFX_Bid always writes both of those
                                    ' codes.
                                    If myYHCLParts(3) = "%" And Microsoft.VisualBasic.Left(myYHCLParts(1), 1) = "C" Then
                                        myYHCLParts(1) = "C0030"
                                        myYHCLParts(3) = "元"
                                    ElseIf myYHCLParts(3) = "%" And Microsoft.VisualBasic.Left(myYHCLParts(1), 1) = "J" Then
                                        myYHCLParts(1) = "J0005"
                                        myYHCLParts(3) = "元"
                                    End If
                                    myYHCLGuid = String.Join("|", myYHCLParts)
                                    myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                                    myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                    myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"
                                    myQDText = myQDText & ",?,?,?,?,?"
                                    myQDText = myQDText & ",?,?,?"
                                    myQDText = myQDText & ",?"
                                    myQDText = myQDText & ",?,?"
                                    myQDText = myQDText & ",1,? ,?)"
                                    ' The fixed amount is field 19 of column 27 divided by column
                                    ' 15, rounded to a whole number with Math.Round's default
                                    ' round-half-to-even, then followed by the unit text. Example:
                                    ' 1250 / 12.5 = 100 gives "100m3" for unit m3, while a
                                    ' quotient of 12.5 would round to 12. The line total is price
                                    ' × amount through Val, and the cost type comes from
                                    ' GetBasictypeByCode.
                                    ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                        CStr(myYHCLGuid.Split("|").GetValue(0)), CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                        Math.Round(Val(myArray2(19)) / .Cell(i, 15).DoubleValue, 0) & .Cell(i, 10).Text, CStr(myYHCLGuid.Split("|").GetValue(2)), CStr(myYHCLGuid.Split("|").GetValue(3)),
                                        CStr(iidsy.Split(",").GetValue(j * 2 + 1)),
                                        CStr(Val(myYHCLGuid.Split("|").GetValue(4))), Val(myYHCLGuid.Split("|").GetValue(4)) * Val(iidsy.Split(",").GetValue(j * 2 + 1)),
                                        GetBasictypeByCode(iidsy.Split(",").GetValue(j * 2)), .Cell(i, 20).Text)
                                    ' Resources with an empty code are skipped without using up a
                                    ' line number.
                                    myIdxNum = myIdxNum + 1
                                End If
                            Next
                        End If

                        ' The rates for the summary lines come from column 26 of the same row as
                        ' column 27. Fields 0 to 3 are read, so the list needs at least four
                        ' fields.
                        results = Split(.Cell(ixul, 26).Text, ",")

                        If Not .Cell(ixul, 27).Text = "" Then

                            ' The summary lines use the all-zero quota ID, a fresh GUID as
                            ' basic-list ID, type 1 and cost types 4 to 11 and then 999. Their
                            ' fixed amount is column 28's text followed by the unit.
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"
                            myQDText = myQDText & ",?,?,?,?,?"
                            myQDText = myQDText & ",?,'直接工程费小计','元',''"
                            myQDText = myQDText & ",'',?"


                            myQDText = myQDText & ",1,4 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, myArray2(3))
                            myIdxNum = myIdxNum + 1


                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"

                            myQDText = myQDText & ",?,?,?,?,?"
                            ' Rate-based lines write a rate, a base and a result. For measures,
                            ' the rate is field 0 of column 26 with "%" appended, and the base and
                            ' total are fields 4 and 5 of column 27.
                            myQDText = myQDText & ",?,'措施费','元',?"

                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",1,5 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, results(0) & "%",
                                myArray2(4), myArray2(5))
                            myIdxNum = myIdxNum + 1
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"

                            myQDText = myQDText & ",?,?,?,?,?"
                            ' The direct-cost total is field 6, which also serves as the base of
                            ' the indirect-cost line.
                            myQDText = myQDText & ",?,'直接费','元',''"
                            myQDText = myQDText & ",'',?"


                            myQDText = myQDText & ",1,6 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, myArray2(6))
                            myIdxNum = myIdxNum + 1
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"

                            myQDText = myQDText & ",?,?,?,?,?"
                            ' Indirect cost uses rate field 1, base field 6 and total field 7.
                            myQDText = myQDText & ",?,'间接费','元',?"

                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",1,7 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, results(1) & "%",
                                myArray2(6), myArray2(7))

                            myIdxNum = myIdxNum + 1
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"

                            myQDText = myQDText & ",?,?,?,?,?"
                            ' Profit uses rate field 2, base field 8 and total field 9.
                            myQDText = myQDText & ",?,'利润','元',?"

                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",1,8 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, results(2) & "%",
                                myArray2(8), myArray2(9))


                            myIdxNum = myIdxNum + 1
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"
                            myQDText = myQDText & ",?,?,?,?,?"
                            ' The material-difference line writes only a total, from field 10.
                            myQDText = myQDText & ",?,'材料补差','元',''"
                            myQDText = myQDText & ",'',?"


                            myQDText = myQDText & ",1,9 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, myArray2(10))
                            myIdxNum = myIdxNum + 1
                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"

                            myQDText = myQDText & ",?,?,?,?,?"
                            ' Tax uses rate field 3, base field 11 and total field 12.
                            myQDText = myQDText & ",?,'税金','元',?"

                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",1,10 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, results(3) & "%",
                                myArray2(11), myArray2(12))
                            myIdxNum = myIdxNum + 1

                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"
                            myQDText = myQDText & ",?,?,?,?,?"
                            ' The amount is the coefficient as text, the price is field 28, and
                            ' the total is field 28 × coefficient. Example: 1000 with a
                            ' coefficient of 1.05 gives 1050, which the 合计 line repeats.
                            myQDText = myQDText & ",?,'定额阶段系数','元',?"

                            myQDText = myQDText & ",?,?"
                            myQDText = myQDText & ",1,11 ,'')"

                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, CStr(myjdxs),
                                myArray2(28), Val(myArray2(28)) * myjdxs)
                            myIdxNum = myIdxNum + 1

                            myQDText = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                            myQDText = myQDText & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                            myQDText = myQDText & "(?,?,?,'00000000-0000-0000-0000-000000000000'"
                            myQDText = myQDText & ",?,?,?,?,?"
                            myQDText = myQDText & ",?,'合计','元',''"
                            myQDText = myQDText & ",'',?"

                            ' The closing line carries cost type 999 and the same product as the
                            ' stage-coefficient line.
                            myQDText = myQDText & ",1,999 ,'')"
                            ExecuteCommand(myQDText, ZT_PGuid, myBGGuid, myBGuid,
                                Guid.NewGuid.ToString.ToUpper, CStr(GetTreedxIndex("", myIdxNum)), myIdx, .Cell(i, 32).Text, .Cell(i, 30).Text,
                                .Cell(i, 28).Text & .Cell(i, 10).Text, Val(myArray2(28)) * myjdxs)
                            myIdxNum = myIdxNum + 1

                        End If
                    ElseIf Not .Cell(mynode.Parent.AbsIndex - 1, 3).Text = "" And _
                        Not .Cell(mynode.Parent.AbsIndex - 1, 12).Text = "" And _
                        Not DEMC(.Cell(mynode.Parent.AbsIndex - 1, 23).Text) Then

                        ' A non-bill row whose parent is a bill writes nothing here; it only
                        ' advances myIdxNum, which the next bill resets to 1.
                        myIdxNum = myIdxNum + 1

                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Looks up a material code in FCLK.GRID1 and returns "price|category" from column 5 and the
    ''' 材料分类 column, or "|" when the code is not found. Splitting on | therefore always yields two
    ''' fields, and Val turns a missing price into 0.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        Dim myGridcom As Grid
        myGridcom = FCLK.GRID1
        With myGridcom
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    GetBasicPrice = .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text
                    Exit Function
                End If
            Next
        End With
        Return "|"
    End Function

    ''' <summary>
    ''' Writes a mix breakdown to td_ConcreteAnalysis_Bid for each concrete row with a non-zero
    ''' column 15 and a component list in column 12. Each component is placed by its material
    ''' category into one of six fixed triples of amount, price and total: cement, sand, coarse
    ''' aggregate, water, fly ash and admixture. Rows are numbered 1, 2, … in the order they are
    ''' written.
    ''' </summary>
    Function OutConcreteAnalysis_Bid() As Boolean
        Dim result() As String
        Dim i, ixh As Integer
        Dim mystr As String
        Dim myMclj(18), myBasic(), myzc As String
        Dim myArrayQE As Integer = 1
        Dim myGridhnt As Grid
        Dim myType As String
        Dim myZZQE(17) As String

        myGridhnt = FHNTK.BG_HNT
        With myGridhnt
            For i = 1 To .Rows - 1
                If Not .Cell(i, 15).DoubleValue = 0 And
                    Not .Cell(i, 12).Text = "" Then

                    ' All eighteen slots are reset to "0", so a category absent from the mix is
                    ' written as zero rather than keeping the previous row's value.
                    For ixh = 0 To 17
                        myMclj(ixh) = "0"
                    Next
                    result = Split(.Cell(i, 12).Text, ",")

                    ' Column 12 holds code,a,b triples, and the amount is a × b. Example:
                    ' "X1,300,1.02" with price 0.5 in category 水泥 gives amount FormatAmount(306),
                    ' price 0.5 and total Formatprice(0.5 × that amount).
                    For ixh = 0 To result.Length / 3 - 1
                        If Not result(ixh * 3) = "" Then
                            myBasic = Split(GetBasicPrice(result(ixh * 3)), "|")
                            myType = myBasic(1)

                            ' Categories other than the listed ones are ignored, and a category
                            ' that appears twice keeps only its last component.
                            Select Case myType
                                Case "水泥"
                                    myMclj(0) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(1) = Val(myBasic(0))
                                    myMclj(2) = Formatprice(Val(myBasic(0)) * Val(myMclj(0)))
                                Case "砂"
                                    myMclj(3) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(4) = Val(myBasic(0))
                                    myMclj(5) = Formatprice(Val(myBasic(0)) * Val(myMclj(3)))
                                Case "碎石", "卵石", "石子"
                                    myMclj(6) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(7) = Val(myBasic(0))
                                    myMclj(8) = Formatprice(Val(myBasic(0)) * Val(myMclj(6)))
                                Case "水"
                                    myMclj(9) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(10) = Val(myBasic(0))
                                    myMclj(11) = Formatprice(Val(myBasic(0)) * Val(myMclj(9)))
                                Case "粉煤灰"
                                    myMclj(12) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(13) = Val(myBasic(0))
                                    myMclj(14) = Formatprice(Val(myBasic(0)) * Val(myMclj(12)))
                                Case "外加剂"
                                    myMclj(15) = FormatAmount(result(ixh * 3 + 1) * Val(result(ixh * 3 + 2)))
                                    myMclj(16) = Val(myBasic(0))
                                    myMclj(17) = Formatprice(Val(myBasic(0)) * Val(myMclj(15)))
                            End Select
                        End If
                    Next
                    ' The written condition matches OutBasicListFX_Bid's concrete test, so this
                    ' tag is normally the ID the row already received there.
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    mystr = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    mystr = mystr & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal"
                    mystr = mystr & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,coan_WJJAmount,coan_WJJPrice"
                    mystr = mystr & ",coan_WJJTotal,coan_CLJC) values "
                    mystr = mystr & "(?,?,?" _
                        & ",?,?" _
                        & ",?" _
                        & ",?" _
                        & ",?" _
                        & ",?,?,?,?"

                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"

                    mystr = mystr & ",?)"
                    ' The sequence number binds as text through CStr. The name joins columns 3 and
                    ' 4, spec is column 5, unit column 8, grade column 6, price column 9, and
                    ' column 10 goes to the last column.
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(i, 1).Tag, CStr(myArrayQE),
                        .Cell(i, 1).Text, .Cell(i, 3).Text & .Cell(i, 4).Text,
                        .Cell(i, 5).Text,
                        .Cell(i, 8).Text,
                        .Cell(i, 6).Text,
                        .Cell(i, 9).Text, myMclj(0), myMclj(1), myMclj(2),
                        myMclj(3), myMclj(4), myMclj(5),
                        myMclj(6), myMclj(7), myMclj(8),
                        myMclj(9), myMclj(10), myMclj(11),
                        myMclj(12), myMclj(13), myMclj(14),
                        myMclj(15), myMclj(16), myMclj(17),
                        .Cell(i, 10).DoubleValue)
                    myArrayQE = myArrayQE + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes a shift-cost breakdown to td_MachineryAnalysis_Bid for each machinery row with a
    ''' non-zero column 15 and a component list in column 12. Eight fixed resource codes each own a
    ''' triple of amount, price and total, in a fixed slot order. Rows are numbered 1, 2, … in the
    ''' order they are written.
    ''' </summary>
    Function OutMachineryAnalysis_Bid() As Boolean
        Dim result() As String
        Dim i, ixh As Integer
        Dim mystr As String
        Dim mylj(24), myBasic(), myzc As String
        Dim myArrayQE As Integer = 1
        Dim myGridjxk As Grid
        Dim myType As String
        Dim myZZQE(17) As String

        myGridjxk = FJXK.GRID1
        With myGridjxk
            For i = 1 To .Rows - 1
                If Not .Cell(i, 15).DoubleValue = 0 And
                    Not .Cell(i, 12).Text = "" Then

                    ' All twenty-four slots are reset to "0" for each row.
                    For ixh = 0 To 23
                        mylj(ixh) = "0"
                    Next
                    ' Column 12 holds code,amount pairs. Unlike the concrete analysis, the total
                    ' is the plain product and is not passed through Formatprice. Example:
                    ' "C0100,8.5" at price 6 fills slots 3 to 5 with 8.5, 6 and 51.
                    result = Split(.Cell(i, 12).Text, ",")

                    For ixh = 0 To result.Length / 2 - 1
                        If Not result(ixh * 2) = "" Then
                            myBasic = Split(GetBasicPrice(result(ixh * 2)), "|")
                            myType = result(ixh * 2)

                            ' The case order maps C0106 to slots 18 to 20 and C0105 to slots 21 to
                            ' 23, and the slot triples line up with the maan_ column triples in
                            ' the insert. Any other code is ignored.
                            Select Case myType
                                Case "C0002"
                                    mylj(0) = Val(result(ixh * 2 + 1))
                                    mylj(1) = Val(myBasic(0))
                                    mylj(2) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0100"
                                    mylj(3) = Val(result(ixh * 2 + 1))
                                    mylj(4) = Val(myBasic(0))
                                    mylj(5) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0101"
                                    mylj(6) = Val(result(ixh * 2 + 1))
                                    mylj(7) = Val(myBasic(0))
                                    mylj(8) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0102"
                                    mylj(9) = Val(result(ixh * 2 + 1))
                                    mylj(10) = Val(myBasic(0))
                                    mylj(11) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0103"
                                    mylj(12) = Val(result(ixh * 2 + 1))
                                    mylj(13) = Val(myBasic(0))
                                    mylj(14) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0104"
                                    mylj(15) = Val(result(ixh * 2 + 1))
                                    mylj(16) = Val(myBasic(0))
                                    mylj(17) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0106"
                                    mylj(18) = Val(result(ixh * 2 + 1))
                                    mylj(19) = Val(myBasic(0))
                                    mylj(20) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))
                                Case "C0105"
                                    mylj(21) = Val(result(ixh * 2 + 1))
                                    mylj(22) = Val(myBasic(0))
                                    mylj(23) = Val(myBasic(0)) * Val(result(ixh * 2 + 1))

                            End Select
                        End If
                    Next
                    ' Rows written here also pass OutBasicListFX_Bid's machinery test, so the tag
                    ' is normally the ID set there.
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper

                    mystr = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    mystr = mystr & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    mystr = mystr & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    mystr = mystr & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    mystr = mystr & "(?,?,?" _
                        & ",?,?" _
                        & ",?" _
                        & ",?,?" _
                        & ",?" _
                        & ",?"

                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"
                    mystr = mystr & ",?,?,?"

                    mystr = mystr & ",?)"
                    ' The sequence number binds as an integer here. Price, first price and second
                    ' price come from columns 5, 9 and 10, and column 6 goes to the last column.
                    ExecuteCommand(mystr, ZT_PGuid, .Cell(i, 1).Tag, myArrayQE,
                        .Cell(i, 1).Text, .Cell(i, 2).Text,
                        .Cell(i, 3).Text,
                        .Cell(i, 4).Text, .Cell(i, 5).Text,
                        .Cell(i, 9).DoubleValue,
                        .Cell(i, 10).DoubleValue,
                        mylj(0), mylj(1), mylj(2),
                        mylj(3), mylj(4), mylj(5),
                        mylj(6), mylj(7), mylj(8),
                        mylj(9), mylj(10), mylj(11),
                        mylj(12), mylj(13), mylj(14),
                        mylj(15), mylj(16), mylj(17),
                        mylj(18), mylj(19), mylj(20),
                        mylj(21), mylj(22), mylj(23),
                        .Cell(i, 6).DoubleValue)
                    myArrayQE = myArrayQE + 1
                End If

            Next

        End With
        Return True
    End Function
End Class

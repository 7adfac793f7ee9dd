''' <summary>
''' Lets the user pick a region and city, then either exports the bill-of-quantities grid
''' FXMQD.GridM to an XML file or rebuilds that grid from an XML file or from a zipped tender file
''' that holds an Access database. The public field lx must be set before the form loads, because
''' both the title and Button1's dispatch read it, alongside the city in ComboBox2 and RadioButton1.
''' The constructor fills ComboBox1 from a region sheet loaded into Grid1, and choosing a region
''' fills ComboBox2 from that same sheet. Both import paths shrink the grid to two rows, append rows
''' tagged in column 5, and clear YNCX, cxjsing and YNsrdeh during the fill, restoring them before
''' the shared recalculation calls.
''' </summary>
Public Class DATA_OUT
    '1=导出,2=导入
    Public lx As Short
    ''' <summary>
    ''' SAVEFile is a field, so the title, filter and overwrite settings are reapplied on every
    ''' export; Stpath8 keeps the path chosen last.
    ''' </summary>
    Dim NetDog As New Dog, Stpath8 As String
    Dim SAVEFile As New SaveFileDialog
    '树的根列表和子列表
    Dim node, FBnode As Node
    Dim intCurrentRow As Integer
    ''' <summary>
    ''' Grid rows are held in Short, so rows above 32767 cannot be addressed through these two
    ''' fields.
    ''' </summary>
    Dim dqrow, FBrow As Short

    ''' <summary>
    ''' One XmlDocument is reused by each import; Load replaces its earlier contents.
    ''' </summary>
    Dim xmldoc As New System.Xml.XmlDocument
    Dim nd, ndx As System.Xml.XmlNode
    ''' <summary>
    ''' Starts as the chosen tender file path, then is replaced by the path of the extracted .mdb
    ''' database.
    ''' </summary>
    Public lj As String

    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As System.Data.DataSet
    Dim intTopRow, intCurrentCol As Integer

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\地区.flx")
        ' Row 0 of the sheet is skipped, so the region names come from column 1 of rows 1 onward.
        For i = 1 To Grid1.Rows - 1
            ComboBox1.Items.Add(Grid1.Cell(i, 1).Text)
        Next

    End Sub

    Private Sub DATA_OUT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any value other than 1 or 2 leaves the title set in the designer.
        Select Case lx
            Case 1
                Text = "数据导出"
            Case 2
                Text = "数据导入"
        End Select

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        With Grid1
            Dim tmp() As String
            For i = 1 To .Rows - 1
                ' Only the first row whose column 1 matches the chosen region is used, and its
                ' column 2 holds several cities joined by hyphens; for example, "杭州-宁波" yields two
                ' entries.
                If .Cell(i, 1).Text = ComboBox1.Text Then
                    tmp = .Cell(i, 2).Text.Split("-")
                    Exit For
                End If
            Next
            ComboBox2.Items.Clear()
            For j = 0 To tmp.Length - 1
                ComboBox2.Items.Add(tmp(j))
            Next
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Export is possible only for 杭州. For import, RadioButton1 chooses between the XML reader
        ' and the tender-file reader.
        If lx = 1 Then
            Select Case ComboBox2.Text
                Case "杭州"
                    OUT_XML_HZ()
                Case "宁波"

            End Select
        ElseIf lx = 2 Then
            Select Case ComboBox2.Text
                Case "杭州"
                    If RadioButton1.Checked = True Then
                        INT_XML_HZ()
                    Else
                        INT_ZBWJ_HZ()
                    End If
                Case "宁波"
                    If RadioButton1.Checked = True Then

                    End If
            End Select
        End If
        ' The form is closed and disposed after every click, whichever branch ran, so each opening
        ' of the form serves one action.
        Close()
        Dispose()
    End Sub

    '杭州导出
    Private Sub OUT_XML_HZ()
        ' The writer is declared outside Try so that the Catch block can close a file that was
        ' opened but only partly written.
        Dim xw As System.Xml.XmlTextWriter = Nothing
        Try
            SAVEFile.Title = "选定导出路径"
            SAVEFile.Filter = "电子投标格式(*.xml)|*.xml|all files(*.*)|*.*"
            SAVEFile.FilterIndex = 1
            SAVEFile.OverwritePrompt = True
            SAVEFile.DefaultExt = "xml"
            If SAVEFile.ShowDialog = DialogResult.OK Then
                Stpath8 = SAVEFile.FileName
                ' The file is written in GB2312, and WriteStartDocument(True) marks it standalone.
                xw = New System.Xml.XmlTextWriter(Stpath8, System.Text.Encoding.GetEncoding("GB2312"))
                xw.Formatting = Xml.Formatting.Indented
                xw.WriteStartDocument(True)
                xw.WriteStartElement("ConstructProject")

                ' The project name and code come from column 2 of rows 3 and 4 of FrmMAIN.Grid8.
                xw.WriteAttributeString("Name", FrmMAIN.Grid8.Cell(3, 2).Text)
                xw.WriteAttributeString("Code", FrmMAIN.Grid8.Cell(4, 2).Text)
                xw.WriteAttributeString("Version", "3.0")
                xw.WriteAttributeString("Tende", "3.0")
                ' The total is the sum of GridM row 1 columns 17 and 18 read as doubles; for
                ' example, 1000.5 and 200 give "1200.5".
                xw.WriteAttributeString("ProjectTotal", CStr(FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue))
                xw.WriteAttributeString("ProjectManager", "")
                xw.WriteAttributeString("Projectday", "300")
                xw.WriteAttributeString("AssurePrice", "")
                xw.WriteAttributeString("AssureType", "3.0")
                xw.WriteAttributeString("Address", "3.0")
                xw.WriteAttributeString("QualityPro", "合格")


                With FXMQD.GridM
                    xw.WriteStartElement("ConstructStruct")
                    xw.WriteStartElement("JobStruct")
                    xw.WriteAttributeString("JobID", "1")
                    xw.WriteAttributeString("Name", FrmMAIN.Grid8.Cell(3, 2).Text)
                    xw.WriteAttributeString("Remark", "")
                    ' Each child of tree node 2 maps to GridM row AbsIndex - 1 and becomes one
                    ' SpecStruct, numbered from 2; three children give SpecIDs 2, 3 and 4.
                    node = m_Root.FindNode(2)
                    For i = 1 To node.Nodes.Count
                        dqrow = node.Nodes(i).AbsIndex - 1
                        xw.WriteStartElement("SpecStruct")
                        xw.WriteAttributeString("SpecID", CStr(i + 1))
                        xw.WriteAttributeString("Name", .Cell(dqrow, 6).Text)
                        xw.WriteAttributeString("rationType", "0")
                        xw.WriteAttributeString("Speciality", "0")
                        xw.WriteAttributeString("Remark", "")
                        xw.WriteEndElement()
                    Next
                    ' These two calls close JobStruct and ConstructStruct, so JobList is written
                    ' as a sibling of ConstructStruct under ConstructProject.
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                    xw.WriteStartElement("JobList")
                    xw.WriteAttributeString("JobID", "1")
                    xw.WriteStartElement("SpecList")
                    ' SpecID is the child count plus one, the same number as the last SpecStruct
                    ' above; with three children it is 4.
                    xw.WriteAttributeString("SpecID", CStr(node.Nodes.Count + 1))
                    xw.WriteStartElement("BQTable")
                    node = m_Root.FindNode(2)
                    For i = 1 To node.Nodes.Count
                        dqrow = node.Nodes(i).AbsIndex - 1
                        xw.WriteStartElement("BQItemTitle")
                        xw.WriteAttributeString("OrdCode", .Cell(dqrow, 3).Text)
                        xw.WriteAttributeString("Name", .Cell(dqrow, 6).Text)
                        xw.WriteAttributeString("Total", "")
                        xw.WriteAttributeString("Remark", "")
                        ' The tree node for a title row is found again from its grid row plus one.
                        ' Each of its children becomes a BQItem holding the code, name, unit and
                        ' quantity from columns 5, 6, 10 and 12.
                        FBnode = m_Root.FindNode(dqrow + 1)
                        For j = 1 To FBnode.Nodes.Count
                            FBrow = FBnode.Nodes(j).AbsIndex - 1
                            xw.WriteStartElement("BQItem")
                            xw.WriteAttributeString("OrdCode", .Cell(FBrow, 3).Text)
                            xw.WriteAttributeString("Code", .Cell(FBrow, 5).Text)
                            xw.WriteAttributeString("Name", .Cell(FBrow, 6).Text)
                            xw.WriteAttributeString("Attr", "")
                            xw.WriteAttributeString("Unit", .Cell(FBrow, 10).Text)
                            xw.WriteAttributeString("Quantity", .Cell(FBrow, 12).Text)
                            xw.WriteAttributeString("Rate", "")
                            xw.WriteAttributeString("LimitedRate", "")
                            xw.WriteEndElement()
                        Next
                        xw.WriteEndElement()
                    Next
                    ' These four calls close BQTable, SpecList, JobList and the root
                    ' ConstructProject, in that order.
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                    xw.Flush()
                    xw.Close()
                End With

            End If
        Catch ex As Exception
            If xw IsNot Nothing Then xw.Close()
            MsgBox(ex.ToString)
        End Try
    End Sub
    '杭州导入
    Private Sub INT_XML_HZ()
        Dim OpenFD As New OpenFileDialog
        OpenFD.Title = "选择打开的工程"
        OpenFD.Filter = "garvidor(*.xml)|*.xml|all files(*.*)|*.*"
        OpenFD.FilterIndex = 1
        OpenFD.ShowReadOnly = True
        OpenFD.DefaultExt = "xml"
        If OpenFD.ShowDialog = DialogResult.OK Then
            If Len(OpenFD.FileName) > 0 Then
                Try
                ' With no resolver set, Load does not fetch external DTDs or entities referenced
                ' by the file.
                xmldoc.XmlResolver = Nothing
                xmldoc.Load(OpenFD.FileName)
                With FXMQD.GridM
                    ' These three flags are cleared and redraw is turned off for the bulk fill.
                    ' Both the success path and the Catch block set them back.
                    YNCX = False
                    cxjsing = True
                    YNsrdeh = False
                    .AutoRedraw = False
                    ' Keeping two rows leaves row 1 as the last row, so strow starting at 1 stays
                    ' equal to the index of each row AddItem appends.
                    .Rows = 2
                    Dim strow As Short
                    strow = 1
                    ' The path JobList/SpecList/BQTable under the root matches the layout written
                    ' by OUT_XML_HZ; if any step is missing, the null result raises an exception
                    ' that the Catch block reports.
                    nd = xmldoc.DocumentElement.SelectSingleNode("JobList").SelectSingleNode("SpecList").SelectSingleNode("BQTable")
                    ' Each BQTable child becomes a title row tagged "2", and each of its children
                    ' an item row tagged "3". For example, two titles with three items each add
                    ' eight rows, ending at row 9.
                    For i = 1 To nd.ChildNodes.Count
                        ndx = nd.ChildNodes.Item(i - 1)
                        .AddItem("", True)
                        strow += 1
                        .Cell(strow, 3).Text = ndx.Attributes.GetNamedItem("OrdCode").Value
                        .Cell(strow, 6).Text = ndx.Attributes.GetNamedItem("Name").Value
                        .Cell(strow, 5).Tag = "2"
                        For j = 1 To ndx.ChildNodes.Count
                            .AddItem("", True)
                            strow += 1
                            .Cell(strow, 5).Text = ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Code").Value
                            ' A non-empty Attr is appended to the name after a line feed, the 项目特征
                            ' label and another line feed. OUT_XML_HZ always writes Attr as empty,
                            ' so its own files take the else branch.
                            If ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Attr").Value <> "" Then
                                .Cell(strow, 6).Text = ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Name").Value & vbLf & "[项目特征]" & vbLf & ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Attr").Value
                            Else
                                .Cell(strow, 6).Text = ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Name").Value
                            End If
                            .Cell(strow, 10).Text = ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Unit").Value
                            .Cell(strow, 12).Text = ndx.ChildNodes.Item(j - 1).Attributes.GetNamedItem("Quantity").Value
                            .Cell(strow, 5).Tag = "3"
                        Next
                    Next

                    ' The flags are restored before XMQDJLS, Jllevel and CLstsx.Sxym run over the
                    ' filled grid.
                    YNCX = True
                    cxjsing = False
                    YNsrdeh = True
                    XMQDJLS()
                    Jllevel()
                    CLstsx.Sxym()
                    .AutoRedraw = True
                    .Refresh()
                End With
                Catch ex As Exception
                    YNCX = True
                    cxjsing = False
                    YNsrdeh = True
                    FXMQD.GridM.AutoRedraw = True
                    FXMQD.GridM.Refresh()
                    MsgBox(ex.ToString)
                End Try
            End If
        End If
    End Sub
    '杭州招标文件导入
    Private Sub INT_ZBWJ_HZ()
        ' The tender file is unzipped to its own path plus ".mdb", and that database is read
        ' through Jet OLE DB in two passes: first the management-node IDs, then the budget nodes
        ' under each ID.
        Try
            Dim OpenFD As New OpenFileDialog
            OpenFD.Title = "选择打开的工程"
            OpenFD.Filter = "招标文件(*.招标文件)|*.招标文件|招标清单(*.招标清单)|*.招标清单|all files(*.*)|*.*"
            OpenFD.FilterIndex = 1
            OpenFD.ShowReadOnly = True
            OpenFD.DefaultExt = "招标文件"
            If OpenFD.ShowDialog = DialogResult.OK Then
                If Len(OpenFD.FileName) > 0 Then
                    lj = OpenFD.FileName
                    Dim tmp() As String
                    Dim fo As Module_qzzip.ZipOption_t
                    Dim cb As Module_qzzip.StepFunc_t
                    Dim str As String = ""
                    With fo
                        .src = lj
                        .dst = lj & ".mdb"
                    End With
                    With cb
                        ' UnzipFile receives these three handlers as its progress callbacks.
                        .BeginStep = AddressOf BeginStep
                        .Step_ = AddressOf Step_
                        .EndStep = AddressOf EndStep
                    End With
                    ToolStripStatusLabel1.Text = zip_ht
                    UnzipFile(fo, cb)
                    lj = fo.dst

                    ' The IDs of type-2 management nodes are joined in index-code order, each with
                    ' a leading comma. For example, IDs 7 and 9 give ",7,9", which splits into
                    ' {"", "7", "9"}, so the loop below starts at index 1.
                    strSQL = "SELECT * FROM td_ManageNode WHERE mano_Type=2 order by mano_IdxCode asc"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source = " & lj)
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
                    While Not RST.EOF
                        str = str & "," & RST.Fields("mano_ManageNodeID").Value
                        RST.MoveNext()
                    End While
                    RST.Close()
                    CNN.Close()
                    With FXMQD.GridM
                        YNCX = False
                        cxjsing = True
                        YNsrdeh = False
                        .AutoRedraw = False
                        .Rows = 2
                        tmp = str.Split(",")
                        For i = 1 To tmp.Length - 1
                            ' For each ID, the connection is reopened and its budget nodes are
                            ' read in index-code order, with single quotes in the ID doubled
                            ' inside the literal.
                            strSQL = "Select * from td_BudgetNode WHERE buno_ManageNodeID='" & tmp(i).Replace("'", "''") & "' order by buno_IdxCode asc"
                            If CNN.State = 1 Then CNN.Close()
                            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source = " & lj)
                            If RST.State = 1 Then RST.Close()
                            RST.Open(strSQL, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
                            While Not RST.EOF
                                .AddItem("", True)
                                ' The level tag is the index-code length divided by 3, plus 1; for
                                ' example, "001002" has length 6 and gives "3".
                                .Cell(.Rows - 1, 5).Tag = CStr(RST.Fields("buno_IdxCode").Value.ToString.Length / 3 + 1)
                                ' Column 1's tag keeps the database ID of the budget node that
                                ' each grid row came from.
                                .Cell(.Rows - 1, 1).Tag = CStr(RST.Fields("buno_BudgetNodeID").Value)
                                .Cell(.Rows - 1, 3).Text = IIf(IsDBNull(RST.Fields("buno_Idx").Value), "", RST.Fields("buno_Idx").Value)
                                .Cell(.Rows - 1, 5).Text = IIf(IsDBNull(RST.Fields("buno_Code").Value), "", RST.Fields("buno_Code").Value)
                                ' When a project-feature text is present, it is appended to the
                                ' name after the 项目特征 label, in the same form the XML import uses.
                                If IsDBNull(RST.Fields("buno_JobIdentity").Value) Then
                                    .Cell(.Rows - 1, 6).Text = IIf(IsDBNull(RST.Fields("buno_Name").Value), "", RST.Fields("buno_Name").Value)
                                Else
                                    .Cell(.Rows - 1, 6).Text = IIf(IsDBNull(RST.Fields("buno_Name").Value), "", RST.Fields("buno_Name").Value) & vbLf & "[项目特征]" & vbLf & IIf(IsDBNull(RST.Fields("buno_JobIdentity").Value), "", RST.Fields("buno_JobIdentity").Value)
                                End If
                                .Cell(.Rows - 1, 10).Text = IIf(IsDBNull(RST.Fields("buno_Unit").Value), "", RST.Fields("buno_Unit").Value)
                                ' The amount goes through Val, so "12.5" becomes 12.5, and a null
                                ' amount leaves the cell empty.
                                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("buno_Amount").Value), "", Val(RST.Fields("buno_Amount").Value))
                                .Cell(.Rows - 1, 20).Text = IIf(IsDBNull(RST.Fields("buno_Memo").Value), "", RST.Fields("buno_Memo").Value)
                                RST.MoveNext()
                            End While
                            RST.Close()
                            CNN.Close()
                        Next
                        ' XMQDJLS runs once while the flags are still cleared and again after they
                        ' are restored, followed by Jllevel and CLstsx.Sxym.
                        XMQDJLS()
                        YNCX = True
                        cxjsing = False
                        YNsrdeh = True
                        XMQDJLS()
                        Jllevel()
                        CLstsx.Sxym()
                        .AutoRedraw = True
                        .Refresh()
                    End With
                End If
            End If
        Catch ex As Exception
            ' A State of 1 means open, so only an open recordset or connection is closed before
            ' the error is shown.
            If RST.State = 1 Then RST.Close()
            If CNN.State = 1 Then CNN.Close()
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class

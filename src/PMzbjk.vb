Imports FlexCell
Imports System.Xml
Imports ADODB
Public Class PMzbjk
    ''' <summary>
    ''' Both button handlers branch on this value. Nothing in this class assigns it, so it has to be
    ''' set from outside before Button1 is clicked. Any value other than 1 or 2 makes Button1 show
    ''' no dialog, and makes Button2 skip straight to the message box and close the form.
    ''' </summary>
    Public QDLX As Int16  '1：导入广联万翔招标工程清单 2：导出江河源组价文件
    ''' <summary>
    ''' xmldoc holds the bid file between Button1 and Button2. nd to nd4 are cursors shared by all
    ''' QD_ routines for the section root and nesting levels one to four; each routine reassigns
    ''' them before use.
    ''' </summary>
    Public xmldoc As New Xml.XmlDocument
    Public nd As Xml.XmlNode
    Public nd1 As Xml.XmlNode
    Public nd2 As Xml.XmlNode
    Public nd3 As Xml.XmlNode
    Public nd4 As Xml.XmlNode

    Private Sub PMzbjk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' In import mode the chosen file is loaded into xmldoc right away, and Button2 relies on that.
    ''' In export mode only the target path is recorded; the file is created when Button2 runs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim SaveFileDialog1 As New SaveFileDialog
        ' In both modes the chosen path ends up in TextBox1. Import reads the file at once. Export
        ' later passes TextBox1.Text to the XML writer in JHYKDC, so Button1 and Button2 must run
        ' with the same mode value.
        Select Case QDLX
            Case 1
                OpenFileDialog1.Title = "选择打开的工程"
                ' Filter holds description and pattern pairs separated by bars. FilterIndex is
                ' one-based, so 1 preselects the XML entry. The second pair lets any file be
                ' chosen, which Load then has to parse as XML.
                OpenFileDialog1.Filter = "招标文件(*.xml)|*.xml|all files(*.*)|*.*"
                OpenFileDialog1.FilterIndex = 1
                OpenFileDialog1.ShowReadOnly = True
                OpenFileDialog1.DefaultExt = "xml"
                ' Cancelling leaves TextBox1 and xmldoc as they were. If nothing was ever loaded,
                ' xmldoc has no document element, and the first lookup in duxmxx fails when
                ' Button2 runs.
                If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                    TextBox1.Text = OpenFileDialog1.FileName
                    ' With no resolver, external DTDs and entities named in the file are not
                    ' fetched while loading.
                    xmldoc.XmlResolver = Nothing
                    ' Load replaces whatever xmldoc held before, so choosing a second file
                    ' discards the first. A malformed file raises an exception out of this
                    ' handler, after TextBox1 already shows the new path.
                    xmldoc.Load(OpenFileDialog1.FileName)
                End If
            Case 2
                SaveFileDialog1.Title = "选定导出路径"
                ' The extension literal is given without a leading dot in DefaultExt. When the
                ' user types a name with no extension, the dialog appends it, because AddExtension
                ' is left at its default.
                SaveFileDialog1.Filter = "电子投标格式(*.组价文件)|*.组价文件|all files(*.*)|*.*"
                SaveFileDialog1.FilterIndex = 1
                ' OverwritePrompt only asks for confirmation at this point. The existing file is
                ' not touched until JHYKDC creates its writer, which truncates it.
                SaveFileDialog1.OverwritePrompt = True
                SaveFileDialog1.DefaultExt = "组价文件"
                If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' On cancel TextBox1 keeps its previous text, which may be empty, and JHYKDC
                    ' later passes whatever is there to the writer as the output path.
                    TextBox1.Text = SaveFileDialog1.FileName
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Runs the whole import or export, then closes and disposes the form, so each instance is used
    ''' once. Import needs xmldoc to have been loaded through Button1.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Button2 follows the same mode value as Button1, so the path in TextBox1 and the contents
        ' of xmldoc were prepared for the branch taken here.
        Select Case QDLX
            Case 1
                ' These flags are switched for the length of the import and set back to True, True
                ' and False once every step has returned.
                YNCX = False
                YNsrdeh = False
                cxjsing = True
                ListBox1.Items.Add("读入工程项目信息")
                ' duxmxx only fills the project info grid. The bill grid is first touched by
                ' QD_JZGC, which also resets it.
                duxmxx()
                ' Each step sets an absolute value from 10 to 60. ProgressBar1.Maximum is 60, and
                ' a larger value throws.
                ProgressBar1.Value = 10
                ' The import runs on the UI thread, so the form is repainted explicitly to show
                ' each message before the next long step.
                Me.Refresh()
                ListBox1.Items.Add("读入建筑工程清单信息")
                Me.Refresh()
                ' QD_JZGC must come first among the section steps because it cuts the grid back.
                ' QD_JDSBGC, QD_JSJGQD, QD_CSXM and QD_QTQD only append rows after whatever is
                ' already there, so a different order would lose earlier sections.
                QD_JZGC()
                Me.Refresh()
                ListBox1.Items.Add("读入机电设备及安装工程清单信息")
                Me.Refresh()
                QD_JDSBGC()
                Me.Refresh()
                ListBox1.Items.Add("读入金属结构设备及安装工程清单信息")
                QD_JSJGQD()
                Me.Refresh()
                ListBox1.Items.Add("读入措施项目清单信息")
                QD_CSXM()
                Me.Refresh()
                ListBox1.Items.Add("读入其他项目清单信息")
                QD_QTQD()
                Me.Refresh()
                ' These run only after every section has been appended, so they see the complete
                ' bill.
                XMQDJLS()
                Jllevel()
                LockFXMQD_GridM()
                YNCX = True
                YNsrdeh = True
                cxjsing = False
            Case 2
                ' Export needs no loaded document. It reads the bill grid, its tree, the project
                ' info grid and the material, mix and machine grids as they stand, and writes to
                ' the path held in TextBox1.
                JHYKDC()
        End Select

        ' The message appears only when every step returned normally. An exception from any step
        ' leaves the handler before this point, so the form stays open. On import, the three flags
        ' then keep the values set at the start of the import.
        MsgBox("OK")
        ' Close followed by Dispose releases the form. Running another import or export needs a
        ' new instance with QDLX set on it again.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Copies project data from BasicInforTable into the main info grid and locks each filled cell.
    ''' Values are picked by child position (1, 3, 16, 18, 26), not by name, so the file's element
    ''' order must match. A comment node among the children would shift every position.
    ''' GetPRowbyCode returns -1 for a code the grid lacks, and that field is skipped.
    ''' </summary>
    Sub duxmxx()
        ' SelectSingleNode with a bare name matches only a direct child of the document element.
        ' Without a BasicInforTable there, nd is Nothing and the first ChildNodes access fails.
        nd = xmldoc.DocumentElement.SelectSingleNode("BasicInforTable")
        Dim i As Int32
        ' Each grid row is found by its code rather than by a fixed position, so the info grid's
        ' row order does not matter here. The order of the XML children does matter.
        i = GetPRowbyCode("GCMC")
        If i > -1 Then
            ' Each child read here needs a Content attribute. For a child without one,
            ' Attributes("Content") is Nothing and reading Value fails. Column 2 of the info grid
            ' receives the value.
            FrmMAIN.Grid8.Cell(i, 2).Text = nd.ChildNodes(1).Attributes("Content").Value
            ' Locking the filled cell keeps the imported value from being edited in the grid. A
            ' field whose code the grid lacks is neither filled nor locked.
            FrmMAIN.Grid8.Cell(i, 2).Locked = True
        End If
        i = GetPRowbyCode("HTBH")
        If i > -1 Then
            FrmMAIN.Grid8.Cell(i, 2).Text = nd.ChildNodes(3).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(i, 2).Locked = True
        End If
        i = GetPRowbyCode("ZBRMC")
        If i > -1 Then
            ' The children are not read in document order: ZBRMC takes child 18 and BZSJ takes
            ' child 16. Because child 26 is the highest position read, BasicInforTable needs at
            ' least 27 children.
            FrmMAIN.Grid8.Cell(i, 2).Text = nd.ChildNodes(18).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(i, 2).Locked = True
        End If
        i = GetPRowbyCode("BZSJ")
        If i > -1 Then
            FrmMAIN.Grid8.Cell(i, 2).Text = nd.ChildNodes(16).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(i, 2).Locked = True
        End If
        i = GetPRowbyCode("DLRMC")
        If i > -1 Then
            FrmMAIN.Grid8.Cell(i, 2).Text = nd.ChildNodes(26).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(i, 2).Locked = True
        End If
    End Sub
    ''' <summary>
    ''' Appends the construction section to the bill grid, reading up to four levels below the
    ''' section head. On each row the column 5 tag is the depth (2 for the head, 3 to 5 below), the
    ''' column 21 tag is the section code (1 here), and the column 35, 36 and 38 tags carry
    ''' Variable, Type and Formulas. Every attribute read must exist on its element; a missing one
    ''' leaves Attributes(...) as Nothing.
    ''' </summary>
    Public Sub QD_JZGC()
        ' QD_JZGC, QD_JDSBGC and QD_JSJGQD all start from this same ConstructionTable element, and
        ' each picks its own sub-table from it. The three sections must therefore share that
        ' parent in the file.
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        With FXMQD.GridM
            ' Redraw stays off through every section import and comes back on only at the end of
            ' QD_QTQD. The import steps must keep their order, with QD_QTQD last.
            .AutoRedraw = False
            ' Cutting the grid back to rows 0 and 1 drops any earlier bill, so the section head
            ' always lands on row 2, where every export loop starts. The other QD_ routines only
            ' append, so this one must run first.
            .Rows = 2
            .AddItem("", True)
            ' SelectSingleNode returns the first match at each step, so only the first
            ' ConstrucTable and its first ConstrucTitle are imported. If either is missing, nd1 is
            ' Nothing and the next attribute read fails.
            nd1 = nd.SelectSingleNode("ConstrucTable").SelectSingleNode("ConstrucTitle")
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 1
            ' The column 2 tag holds the row's id. After AddItem, Rows already counts the new row,
            ' so the id is the new row index + 1: a grid of rows 0 and 1 gets a new row 2 with id
            ' 3. GetCom_Formula finds referenced rows by this id.
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            ' Columns 1, 10, 20 and 22 get the same tag values on every row imported by every
            ' section. The export compares the column 20 tag with "1" to decide whether a title's
            ' children are written, and every imported row stores 1 there.
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            .Cell(.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
            ' The same text columns are filled on every imported row: 3 ordinal, 5 code, 6 name
            ' and 20 remark. The export reads exactly these columns back into OrdCode, Code, Name
            ' and Remark, so moving any of them means changing both directions.
            .Cell(.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
            .Cell(.Rows - 1, 5).Text = nd1.Attributes("Code").Value
            .Cell(.Rows - 1, 6).Text = nd1.Attributes("Name").Value
            .Cell(.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
            ' The branch is chosen by the first child's name only, and every sibling is then read
            ' the same way. Unlike the later sections there is no empty check, so the construction
            ' head must have at least one child element.
            Select Case nd1.ChildNodes(0).Name
                Case "ConstrucTitle"
                    ' When the first child is a title, every sibling is read as a title, and each
                    ' must have children of its own. When the first child is a list, every sibling
                    ' is read as a list and must carry Type, Unit and Quantity, plus Formulas when
                    ' its unit is not empty.
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        ' Each row's id is taken when the row is added, so ids rise by one per row
                        ' across all sections in insertion order. The head on row 2 gets 3, and
                        ' its first child on row 3 gets 4.
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        ' Each title directly below the head also has its ChildNodes(0) read with
                        ' no count check. Such a title therefore needs at least one child element;
                        ' for one without, ChildNodes(0) yields Nothing and reading its Name
                        ' fails.
                        Select Case nd2.ChildNodes(0).Name
                            Case "ConstrucTitle"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    ' Titles at the fifth level are added as rows, but their
                                    ' children are not read.
                                    Select Case nd3.ChildNodes(0).Name
                                        Case "ConstrucTitle"
                                            ' Title rows at this depth get depth tag 5 in column
                                            ' 5. Like all title rows, they get no Type, unit or
                                            ' quantity.
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            Next
                                        Case "ConstructList"
                                            ' Lists at the deepest level carry the same fields as
                                            ' lists higher up. Type goes in the column 36 tag and
                                            ' the unit in column 10 text. When the unit is
                                            ' present, the quantity goes in column 12 and the
                                            ' formulas in the column 38 tag.
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                ' Only list rows get a Type tag in column 36; title
                                                ' rows leave it unset. On export, that tag together
                                                ' with the column 10 unit decides whether a row is
                                                ' written as a title or as a bill item.
                                                .Cell(.Rows - 1, 36).Tag = nd4.Attributes("Type").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                                .Cell(.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                                ' Only rows with a unit get a quantity and formula;
                                                ' a list row with an empty unit keeps column 12
                                                ' empty.
                                                If nd4.Attributes("Unit").Value <> "" Then
                                                    ' The quantity is copied into column 12 as the
                                                    ' file's text, without parsing, so a non-numeric
                                                    ' value reaches the grid unchanged. The column 38
                                                    ' formulas tag is later written back out as the
                                                    ' Formulas attribute of ConstructList.
                                                    .Cell(.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                    .Cell(.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                                End If
                                            Next
                                    End Select
                                Next
                            Case "ConstructList"
                                ' A list group one level below a title under the head uses the
                                ' same fields as the deeper list block, with depth tag 4.
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 36).Tag = nd3.Attributes("Type").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    .Cell(.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                    If nd3.Attributes("Unit").Value <> "" Then
                                        .Cell(.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                        .Cell(.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                    End If
                                Next
                        End Select
                    Next
                Case "ConstructList"
                    ' Lists directly under the construction head get depth tag 3. No deeper level
                    ' is read, so any child elements of these list elements are ignored.
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 36).Tag = nd2.Attributes("Type").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        ' At this level the quantity is written before the unit check, so it stays
                        ' even when Unit is empty. The check then stores the formula tag.
                        .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        .Cell(.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                        If nd2.Attributes("Unit").Value <> "" Then
                            .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                            .Cell(.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                        End If
                    Next
            End Select
        End With
        ' This routine has no early exit, so reaching this point means the whole construction
        ' section was read.
        ProgressBar1.Value = 20
    End Sub
    ''' <summary>
    ''' Same layout as QD_JZGC for the electromechanical section. The head's column 21 tag is 2, and
    ''' every row below it carries 1.
    ''' </summary>
    Public Sub QD_JDSBGC()
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        With FXMQD.GridM
            ' The electromechanical head is appended directly after the last construction row. The
            ' order of sections in the grid is therefore the order of the calls in Button2.
            .AddItem("", True)
            ' Only the first ElectromechanicaTable and its first ElectromechanicalTitle are read.
            ' The element names must match these spellings exactly, because SelectSingleNode
            ' compares names case-sensitively.
            nd1 = nd.SelectSingleNode("ElectromechanicaTable").SelectSingleNode("ElectromechanicalTitle")
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 2
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            .Cell(.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
            .Cell(.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
            .Cell(.Rows - 1, 5).Text = nd1.Attributes("Code").Value
            .Cell(.Rows - 1, 6).Text = nd1.Attributes("Name").Value
            .Cell(.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
            ' With no children the routine ends here, so this step's progress value is not set,
            ' but the later steps still run.
            If nd1.ChildNodes.Count = 0 Then Exit Sub
            ' Below the head the node names are still ConstrucTitle and ConstructList, the same as
            ' in the construction section. Only the table and head names differ.
            Select Case nd1.ChildNodes(0).Name
                Case "ConstrucTitle"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        ' As in QD_JZGC, each title below the head needs at least one child,
                        ' because only the head's own child count is checked.
                        Select Case nd2.ChildNodes(0).Name
                            Case "ConstrucTitle"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    Select Case nd3.ChildNodes(0).Name
                                        Case "ConstrucTitle"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            Next
                                        ' Unlike the construction section, list rows here get no
                                        ' Type tag in column 36. On export such a row is
                                        ' classified by its unit alone. With a non-empty column 10
                                        ' it becomes a bill item; with an empty one it is treated
                                        ' as a title.
                                        Case "ConstructList"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                                .Cell(.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                                If nd4.Attributes("Unit").Value <> "" Then
                                                    .Cell(.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                    .Cell(.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                                End If
                                            Next
                                    End Select
                                Next
                            Case "ConstructList"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    .Cell(.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                    If nd3.Attributes("Unit").Value <> "" Then
                                        .Cell(.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                        .Cell(.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                    End If
                                Next
                        End Select
                    Next
                ' Here too the quantity is written before the unit check. A list directly under
                ' the head therefore keeps its quantity text even with an empty unit, but it gets
                ' a formulas tag only when the unit is present.
                Case "ConstructList"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        .Cell(.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                        If nd2.Attributes("Unit").Value <> "" Then
                            .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                            .Cell(.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                        End If
                    Next
            End Select
        End With
        ' An empty head makes the routine return before this point, so the bar stays at 20 until
        ' QD_JSJGQD sets 40.
        ProgressBar1.Value = 30
    End Sub
    ''' <summary>
    ''' Same layout as QD_JZGC for the metal structure section. The head's column 21 tag is 11, and
    ''' rows below it carry 1.
    ''' </summary>
    Public Sub QD_JSJGQD()
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        With FXMQD.GridM
            .AddItem("", True)
            ' Only the first MetalTable and its first MetalTitle are read. As in the
            ' electromechanical section, the nested node names are ConstrucTitle and
            ' ConstructList.
            nd1 = nd.SelectSingleNode("MetalTable").SelectSingleNode("MetalTitle")
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 11
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            .Cell(.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
            .Cell(.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
            .Cell(.Rows - 1, 5).Text = nd1.Attributes("Code").Value
            .Cell(.Rows - 1, 6).Text = nd1.Attributes("Name").Value
            .Cell(.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
            ' The head row has already been added when this check returns. An empty metal head is
            ' therefore still in the grid, and the export still finds a row tagged 11 for it.
            If nd1.ChildNodes.Count = 0 Then Exit Sub
            Select Case nd1.ChildNodes(0).Name
                Case "ConstrucTitle"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        Select Case nd2.ChildNodes(0).Name
                            Case "ConstrucTitle"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    Select Case nd3.ChildNodes(0).Name
                                        Case "ConstrucTitle"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            Next
                                        ' List rows in this section also get no Type tag. The
                                        ' export then relies on the column 10 unit to treat them
                                        ' as bill items.
                                        Case "ConstructList"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                                .Cell(.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                                If nd4.Attributes("Unit").Value <> "" Then
                                                    .Cell(.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                    .Cell(.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                                End If
                                            Next
                                    End Select
                                Next
                            Case "ConstructList"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    .Cell(.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                    If nd3.Attributes("Unit").Value <> "" Then
                                        .Cell(.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                        .Cell(.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                    End If
                                Next
                        End Select
                    Next
                Case "ConstructList"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        .Cell(.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                        If nd2.Attributes("Unit").Value <> "" Then
                            .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                            .Cell(.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                        End If
                    Next
            End Select
        End With
        ProgressBar1.Value = 40
    End Sub
    ''' <summary>
    ''' Same layout for the measures section, with MeasureProjectTitle and MeasureProjectList nodes.
    ''' The head's column 21 tag is 4. List items with a unit whose quantity is blank or zero get
    ''' quantity 1.
    ''' </summary>
    Public Sub QD_CSXM()
        ' Measures come from their own MeasureProjectTable directly under the document element,
        ' not from ConstructionTable. The head is that table's first MeasureProjectTitle.
        nd = xmldoc.DocumentElement.SelectSingleNode("MeasureProjectTable")
        With FXMQD.GridM
            .AddItem("", True)
            nd1 = nd.SelectSingleNode("MeasureProjectTitle")
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 4
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            .Cell(.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
            .Cell(.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
            .Cell(.Rows - 1, 5).Text = nd1.Attributes("Code").Value
            .Cell(.Rows - 1, 6).Text = nd1.Attributes("Name").Value
            .Cell(.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
            ' Returning here skips the progress update to 50, as in the electromechanical and
            ' metal routines, but the head row stays in the grid.
            If nd1.ChildNodes.Count = 0 Then Exit Sub
            Select Case nd1.ChildNodes(0).Name
                ' The nested node names here are MeasureProjectTitle and MeasureProjectList. Each
                ' title below the head again needs at least one child, because only the head's
                ' count is checked.
                Case "MeasureProjectTitle"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        Select Case nd2.ChildNodes(0).Name
                            Case "MeasureProjectTitle"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    Select Case nd3.ChildNodes(0).Name
                                        Case "MeasureProjectTitle"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            Next
                                        Case "MeasureProjectList"
                                            For k = 0 To nd3.ChildNodes.Count - 1
                                                nd4 = nd3.ChildNodes(k)
                                                .AddItem("", True)
                                                .Cell(.Rows - 1, 1).Tag = ""
                                                .Cell(.Rows - 1, 21).Tag = 1
                                                .Cell(.Rows - 1, 2).Tag = .Rows
                                                .Cell(.Rows - 1, 5).Tag = 5
                                                .Cell(.Rows - 1, 10).Tag = "True"
                                                .Cell(.Rows - 1, 20).Tag = 1
                                                .Cell(.Rows - 1, 22).Tag = 1
                                                ' Measures lists store Type in column 36 like
                                                ' construction lists. The export compares this tag
                                                ' with "9" when it writes the measures section.
                                                .Cell(.Rows - 1, 36).Tag = nd4.Attributes("Type").Value
                                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                                .Cell(.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                                .Cell(.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                                If nd4.Attributes("Unit").Value <> "" Then
                                                    ' Val reads only the leading number and gives 0 for
                                                    ' empty or non-numeric text, so "", "0" and "abc"
                                                    ' all become quantity 1. "12.5m" passes the test as
                                                    ' 12.5, and the original text is what gets stored.
                                                    If Val(nd4.Attributes("Quantity").Value) = 0 Then
                                                        ' The integer 1 is stored as the text "1", so a list
                                                        ' item with a unit and a blank or zero quantity ends
                                                        ' up with a quantity of one.
                                                        .Cell(.Rows - 1, 12).Text = 1
                                                    Else
                                                        .Cell(.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                    End If
                                                    .Cell(.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                                End If
                                            Next
                                    End Select
                                Next
                            Case "MeasureProjectList"
                                For j = 0 To nd2.ChildNodes.Count - 1
                                    nd3 = nd2.ChildNodes(j)
                                    .AddItem("", True)
                                    .Cell(.Rows - 1, 1).Tag = ""
                                    .Cell(.Rows - 1, 21).Tag = 1
                                    .Cell(.Rows - 1, 2).Tag = .Rows
                                    .Cell(.Rows - 1, 5).Tag = 4
                                    .Cell(.Rows - 1, 10).Tag = "True"
                                    .Cell(.Rows - 1, 20).Tag = 1
                                    .Cell(.Rows - 1, 22).Tag = 1
                                    .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                    .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                    .Cell(.Rows - 1, 36).Tag = nd3.Attributes("Type").Value
                                    .Cell(.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                    .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                    .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                    .Cell(.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                    If nd3.Attributes("Unit").Value <> "" Then
                                        If Val(nd3.Attributes("Quantity").Value) = 0 Then
                                            .Cell(.Rows - 1, 12).Text = 1
                                        Else
                                            .Cell(.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                        End If
                                        .Cell(.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                    End If
                                Next
                        End Select
                    Next
                Case "MeasureProjectList"
                    For i = 0 To nd1.ChildNodes.Count - 1
                        nd2 = nd1.ChildNodes(i)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 3
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 36).Tag = nd2.Attributes("Type").Value
                        .Cell(.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                        .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                        .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                        ' At this level the quantity text is written first and replaced only
                        ' inside the unit check. A unitless list keeps its raw quantity even when
                        ' it is blank or zero, while one with a unit and quantity "0" ends with
                        ' "1".
                        .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        .Cell(.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                        If nd2.Attributes("Unit").Value <> "" Then
                            If Val(nd2.Attributes("Quantity").Value) = 0 Then
                                .Cell(.Rows - 1, 12).Text = 1
                            Else
                                .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                            End If
                            .Cell(.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                        End If
                    Next
            End Select
        End With
        ProgressBar1.Value = 50
    End Sub
    ''' <summary>
    ''' Appends the other-items section, with the head's column 21 tag set to 5, reading up to three
    ''' levels below it. Only rows without children get a unit and quantity, and a blank or zero
    ''' quantity becomes 1.
    ''' </summary>
    Public Sub QD_QTQD()
        With FXMQD.GridM
            ' The head is the first OtherProjectsItem under OtherProjectTable. Its children at
            ' every level are read by position, whatever their element names. nd is not used in
            ' this routine.
            nd1 = xmldoc.DocumentElement.SelectSingleNode("OtherProjectTable").SelectSingleNode("OtherProjectsItem")
            .AddItem("", True)
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 5
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            .Cell(.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
            ' Other-items rows never get a Code, Type or Formulas value. Column 5 text stays empty
            ' and no column 36 or 38 tag is set, while columns 7 and 19 are set to empty text.
            .Cell(.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
            .Cell(.Rows - 1, 6).Text = nd1.Attributes("Name").Value
            .Cell(.Rows - 1, 7).Text = ""
            .Cell(.Rows - 1, 19).Text = ""
            .Cell(.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
            ' The loops count from 1 and index ChildNodes with the counter minus 1.
            For i = 1 To nd1.ChildNodes.Count
                nd2 = nd1.ChildNodes(i - 1)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 21).Tag = 1
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = 3
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                .Cell(.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                .Cell(.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                .Cell(.Rows - 1, 7).Text = ""
                .Cell(.Rows - 1, 19).Text = ""
                .Cell(.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                ' The choice here is made per node from its own child count, not from the first
                ' child's name. Titles and leaves can therefore be mixed in one group, and an
                ' element with no children is handled without error.
                If nd2.ChildNodes.Count > 0 Then
                    For j = 1 To nd2.ChildNodes.Count
                        nd3 = nd2.ChildNodes(j - 1)
                        .AddItem("", True)
                        .Cell(.Rows - 1, 1).Tag = ""
                        .Cell(.Rows - 1, 21).Tag = 1
                        .Cell(.Rows - 1, 2).Tag = .Rows
                        .Cell(.Rows - 1, 5).Tag = 4
                        .Cell(.Rows - 1, 10).Tag = "True"
                        .Cell(.Rows - 1, 20).Tag = 1
                        .Cell(.Rows - 1, 22).Tag = 1
                        .Cell(.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                        .Cell(.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                        .Cell(.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                        .Cell(.Rows - 1, 7).Text = ""
                        .Cell(.Rows - 1, 19).Text = ""
                        .Cell(.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                        If nd3.ChildNodes.Count > 0 Then
                            ' Rows at the fifth level always take a unit and a quantity. Their own
                            ' children, if any, are not read.
                            For k = 1 To nd3.ChildNodes.Count
                                nd4 = nd3.ChildNodes(k - 1)
                                .AddItem("", True)
                                .Cell(.Rows - 1, 1).Tag = ""
                                .Cell(.Rows - 1, 21).Tag = 1
                                .Cell(.Rows - 1, 2).Tag = .Rows
                                .Cell(.Rows - 1, 5).Tag = 5
                                .Cell(.Rows - 1, 10).Tag = "True"
                                .Cell(.Rows - 1, 20).Tag = 1
                                .Cell(.Rows - 1, 22).Tag = 1
                                .Cell(.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                .Cell(.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                .Cell(.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                .Cell(.Rows - 1, 7).Text = ""
                                .Cell(.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                .Cell(.Rows - 1, 19).Text = ""
                                ' Unlike the measures section, the 1-for-blank rule here applies
                                ' whatever the unit is. A leaf with an empty Unit and quantity "0"
                                ' still gets "1".
                                If Val(nd4.Attributes("Quantity").Value) = 0 Then
                                    .Cell(.Rows - 1, 12).Text = 1
                                Else
                                    .Cell(.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                End If
                                .Cell(.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                            Next
                        Else
                            .Cell(.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                            If Val(nd3.Attributes("Quantity").Value) = 0 Then
                                .Cell(.Rows - 1, 12).Text = 1
                            Else
                                .Cell(.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                            End If
                        End If
                    Next
                Else
                    ' A child of the head with no children of its own is a leaf. It takes its unit
                    ' and quantity here by the same rule as the deeper leaves.
                    .Cell(.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                    If Val(nd2.Attributes("Quantity").Value) = 0 Then
                        .Cell(.Rows - 1, 12).Text = 1
                    Else
                        .Cell(.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                    End If
                End If
            Next
            ' Redraw resumes only here, after every section has been appended.
            .AutoRedraw = True
            .Refresh()
        End With
        ProgressBar1.Value = 60
    End Sub
    ''' <summary>
    ''' Gives each norm row (DEMC true for its column 23 text) a running DEID in the column 43 tag,
    ''' counting from 1 in grid order. If rows 5, 9 and 12 are the only norms, they get 1, 2 and 3.
    ''' Rows that are not norms keep whatever tag they had.
    ''' </summary>
    Public Sub cgqd()
        With FXMQD.GridM
            Dim i As Int32
            Dim Didx As Int32 = 1
            ' Numbers are reassigned on every call, so DEIDs follow the grid's current row order.
            ' If a new norm row is inserted above the one that had DEID 2, the new row gets 2 on
            ' the next export and the old one gets 3.
            For i = 1 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) Then
                    .Cell(i, 43).Tag = Didx
                    Didx += 1
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes the priced bill to the file named in TextBox1 as one XML document, section by
    ''' section. The sections are the project attributes; the construction, electromechanical and
    ''' metal bills with their norms; measures; the norm resource and rate breakdowns; other items;
    ''' a fixed sporadic-work block; cost totals; and resource tables built from the material, mix
    ''' and machine grids. Rows are located through column tags and through m_Root, whose nodes give
    ''' each row's children. The writer is forward-only, so every attribute goes before an element's
    ''' first child, and elements close in reverse order of opening.
    ''' </summary>
    Sub JHYKDC()
        Dim Job As Int16
        ' Each Node comes from m_Root.FindNode(row + 1) and is walked through its one-based Nodes
        ' collection. ndi_ holds a section head, ndf_ and nds_ hold the titles one and two levels
        ' below it, and ndr_ holds the bill item whose norms are being written.
        Dim ndr_, nds_, ndf_, ndi_ As Node

        ' Creating the writer creates or truncates the chosen file at once and writes it in
        ' GB2312. An exception later in the export leaves a partial file behind.
        Dim writer As XmlTextWriter = New XmlTextWriter(TextBox1.Text, System.Text.Encoding.GetEncoding("GB2312"))
        ' Numbers the norm rows before anything is written. ConstructNorm DEID, NormItem DEID and
        ' the RateGroup text from GetCom_Formula all read the column 43 tag set here.
        cgqd()
        ' strr holds the split fields of the current list row (column 25) or norm row (column 27)
        ' and is overwritten for each row. strs and strf are reused the same way in the later
        ' tables.
        Dim strr() As String
        Dim strs() As String
        Dim strf() As String
        ' These hold grid row numbers as Int16, so a grid past row 32767 overflows them.
        Dim k_, l_, m_, o_ As Int16
        Dim tmpType As Int16
        With FXMQD.GridM
            ' Indented output starts each element on its own indented line.
            writer.Formatting = Formatting.Indented
            ' Passing True writes standalone="yes" in the XML declaration.
            writer.WriteStartDocument(True)
            writer.WriteStartElement("Project")

            '工程属性
            writer.WriteStartElement("AttributeTable")
            ' Name and Code come from fixed rows 3 and 4 of the info grid. Version and
            ' SerialNumber are fixed literals.
            writer.WriteStartElement("AttributeItem")
            ' These fixed rows are not looked up by code the way duxmxx finds its rows. Name and
            ' Code therefore depend on the info grid keeping its row layout.
            writer.WriteAttributeString("Name", FrmMAIN.Grid8.Cell(3, 2).Text)
            writer.WriteAttributeString("Code", FrmMAIN.Grid8.Cell(4, 2).Text)
            writer.WriteAttributeString("Version", "1.0")
            writer.WriteAttributeString("SerialNumber", "PM018623")
            writer.WriteEndElement()
            writer.WriteEndElement()
            '基本信息
            writer.WriteStartElement("BasicInforTable")
            writer.WriteStartElement("BasicInforItem")
            ' Integer arguments such as this 1 are converted to their text form, so the attribute
            ' is written as "1". The same applies wherever a number is passed to
            ' WriteAttributeString below.
            writer.WriteAttributeString("OrdCode", 1)
            writer.WriteAttributeString("Name", 1)
            writer.WriteEndElement()
            writer.WriteEndElement()
            '建筑清单
            writer.WriteStartElement("ConstructionTable")
            ' 建筑, 机电 and 金结 (heads tagged 1, 2 and 11) are written alike: the head with its titles,
            ' bill items and their quotas.
            For Each zy As String() In {New String() {"ConstrucTable", "ConstrucTitle", "1"}, New String() {"ElectromechanicaTable", "ElectromechanicalTitle", "2"}, New String() {"MetalTable", "MetalTitle", "11"}}
                ' For each pass, the table and its single head element open here and stay open
                ' through the child loop. That lets the search below still add the head's own
                ' attributes once it finds the head's row.
                writer.WriteStartElement(zy(0))
                writer.WriteStartElement(zy(1))
                ' A bill without this head writes it empty.
                ndi_ = New Node
                ' Each pass searches again from row 2, below the total row, and uses the first row
                ' whose column 21 tag equals the pass's code.
                For i = 2 To .Rows - 1
                    ' The first row tagged 1 is taken as the construction head. On import, every child
                    ' row of every section is also tagged 1, so this only finds the right row while
                    ' the construction head sits at row 2, ahead of all other sections.
                    If .Cell(i, 21).Tag = zy(2) Then
                        ' These attributes go onto the head opened before the loop. They must be
                        ' written before any child element starts.
                        writer.WriteAttributeString("OrdCode", .Cell(i, 3).Text)
                        writer.WriteAttributeString("Code", .Cell(i, 5).Text)
                        writer.WriteAttributeString("Name", .Cell(i, 6).Text)
                        writer.WriteAttributeString("Total", .Cell(i, 17).Text)
                        writer.WriteAttributeString("Remark", .Cell(i, 20).Text)
                        writer.WriteAttributeString("Variable", .Cell(i, 35).Tag)
                        ' FindNode takes grid row + 1. Throughout this file a tree node's index is one
                        ' more than its grid row, which is why children are turned back into rows with
                        ' AbsIndex - 1.
                        ndi_ = m_Root.FindNode(i + 1)
                        ' Only the first matching row is taken as the head. Any later row with the
                        ' same tag is ignored in this search and can only be reached as a child in
                        ' the tree.
                        Exit For
                    End If
                Next

                '建筑有子节点
                For j = 1 To ndi_.Nodes.Count

                    k_ = ndi_.Nodes(j).AbsIndex - 1
                    ' Rows imported as titles never got a column 36 tag. An unset Tag compares equal
                    ' to "" here, so they take the title branch; a row without the tag but with a
                    ' unit is a bill item ("8"). A row whose type is neither "" nor "8" writes no
                    ' element for itself or anything under it.
                    Select Case If(.Cell(k_, 36).Tag = "" And .Cell(k_, 10).Text <> "", "8", .Cell(k_, 36).Tag)
                        Case ""
                            writer.WriteStartElement("ConstrucTitle")
                            writer.WriteAttributeString("OrdCode", .Cell(k_, 3).Text)
                            writer.WriteAttributeString("Code", .Cell(k_, 5).Text)
                            writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                            writer.WriteAttributeString("Total", .Cell(k_, 17).Text)
                            writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                            writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                            '建筑有子节点
                            If .Cell(k_ + 1, 20).Tag = "1" Then
                                ' k_ came from AbsIndex - 1, so looking up k_ + 1 returns this
                                ' child's node again, this time to walk its own children.
                                ndf_ = m_Root.FindNode(k_ + 1)
                                For k = 1 To ndf_.Nodes.Count
                                    l_ = ndf_.Nodes(k).AbsIndex - 1
                                    ' The same title-or-item choice, with the same unit fallback,
                                    ' is made at each depth.
                                    Select Case If(.Cell(l_, 36).Tag = "" And .Cell(l_, 10).Text <> "", "8", .Cell(l_, 36).Tag)
                                        Case ""
                                            writer.WriteStartElement("ConstrucTitle")
                                            writer.WriteAttributeString("OrdCode", .Cell(l_, 3).Text)
                                            writer.WriteAttributeString("Code", .Cell(l_, 5).Text)
                                            writer.WriteAttributeString("Name", .Cell(l_, 6).Text)
                                            writer.WriteAttributeString("Total", .Cell(l_, 17).Text)
                                            writer.WriteAttributeString("Remark", .Cell(l_, 20).Text)
                                            writer.WriteAttributeString("Variable", .Cell(l_, 35).Tag)
                                            ' The next-row test from the level above is repeated
                                            ' here to decide whether this title's children are
                                            ' walked.
                                            If .Cell(l_ + 1, 20).Tag = "1" Then
                                                nds_ = m_Root.FindNode(l_ + 1)
                                                For l = 1 To nds_.Nodes.Count
                                                    m_ = nds_.Nodes(l).AbsIndex - 1
                                                    ' A title at this depth is closed at once without
                                                    ' looking at its children. The import likewise reads
                                                    ' no children of titles at its deepest level.
                                                    Select Case If(.Cell(m_, 36).Tag = "" And .Cell(m_, 10).Text <> "", "8", .Cell(m_, 36).Tag)
                                                        Case ""
                                                            writer.WriteStartElement("ConstrucTitle")
                                                            writer.WriteAttributeString("OrdCode", .Cell(m_, 3).Text)
                                                            writer.WriteAttributeString("Code", .Cell(m_, 5).Text)
                                                            writer.WriteAttributeString("Name", .Cell(m_, 6).Text)
                                                            writer.WriteAttributeString("Total", .Cell(m_, 17).Text)
                                                            writer.WriteAttributeString("Remark", .Cell(m_, 20).Text)
                                                            writer.WriteAttributeString("Variable", .Cell(m_, 35).Tag)
                                                            writer.WriteEndElement()
                                                        Case "8"
                                                            ' Eleven commas split into twelve empty fields, so
                                                            ' every index up to 11 read below exists. The
                                                            ' default is written back into the grid, so the cell
                                                            ' stays filled after the export.
                                                            If .Cell(m_, 25).Text = "" Then .Cell(m_, 25).Text = ",,,,,,,,,,,"
                                                            strr = Split(.Cell(m_, 25).Text, ",")
                                                            writer.WriteStartElement("ConstructList")
                                                            writer.WriteAttributeString("OrdCode", .Cell(m_, 3).Text)
                                                            writer.WriteAttributeString("Code", .Cell(m_, 5).Text)
                                                            ' Type carries the row's own column 36 tag, not the
                                                            ' "8" used to choose this branch. For a row chosen
                                                            ' by the unit fallback, it is therefore written
                                                            ' empty.
                                                            writer.WriteAttributeString("Type", .Cell(m_, 36).Tag)
                                                            writer.WriteAttributeString("Name", .Cell(m_, 6).Text)
                                                            ' Attr, Other, Overhead, Mainflag and TechnicalTerm
                                                            ' are always written empty for bill items, and Ratio
                                                            ' is always 1.
                                                            writer.WriteAttributeString("Attr", "")
                                                            writer.WriteAttributeString("Unit", .Cell(m_, 10).Text)
                                                            writer.WriteAttributeString("Ratio", 1)
                                                            ' The formulas tag comes from the import. A list
                                                            ' imported with an empty unit got no formulas tag,
                                                            ' so its attribute comes out empty.
                                                            writer.WriteAttributeString("Formulas", .Cell(m_, 38).Tag)
                                                            writer.WriteAttributeString("Quantity", .Cell(m_, 12).Text)
                                                            writer.WriteAttributeString("Rate", .Cell(m_, 15).Text)
                                                            writer.WriteAttributeString("Total", .Cell(m_, 17).Text)
                                                            ' DoubleValue gives the cell's numeric value,
                                                            ' written in the current culture's number format.
                                                            ' Rate, Total and Quantity instead copy the cell
                                                            ' text exactly as shown.
                                                            writer.WriteAttributeString("EquipmentRate", .Cell(m_, 16).DoubleValue)
                                                            writer.WriteAttributeString("EquipmentTotal", .Cell(m_, 18).DoubleValue)
                                                            ' In column 25 of a list row, Material is field 1
                                                            ' and Machine is field 2. Norm rows, read from
                                                            ' column 27, have them the other way round, so the
                                                            ' indices differ between the two blocks.
                                                            writer.WriteAttributeString("Labor", strr(0))
                                                            writer.WriteAttributeString("Machine", strr(2))
                                                            writer.WriteAttributeString("Material", strr(1))
                                                            writer.WriteAttributeString("Other", "")
                                                            ' Column 25 of a list row is read by position: field
                                                            ' 3 is Measures, 4 Fees, 5 Profit, 6
                                                            ' Materialreserve, 7 Taxes and 11 LaborReserve.
                                                            ' Fields 8 to 10 are not written.
                                                            writer.WriteAttributeString("Measures", strr(3))
                                                            writer.WriteAttributeString("Overhead", "")
                                                            writer.WriteAttributeString("Fees", strr(4))
                                                            writer.WriteAttributeString("Profit", strr(5))
                                                            writer.WriteAttributeString("LaborReserve", strr(11))
                                                            writer.WriteAttributeString("Materialreserve", strr(6))
                                                            writer.WriteAttributeString("Taxes", strr(7))
                                                            ' RatePrivilege, like RateClass below, is a fixed
                                                            ' literal written for every item, not a value read
                                                            ' from the grid.
                                                            writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                                                            writer.WriteAttributeString("Remark", .Cell(m_, 20).Text)
                                                            writer.WriteAttributeString("Variable", .Cell(m_, 35).Tag)
                                                            writer.WriteAttributeString("Mainflag", "")
                                                            ' The DEIDs listed here, such as "(4)+(7)", are the
                                                            ' same numbers written as DEID on this item's
                                                            ' ConstructNorm children and on the matching
                                                            ' NormItem elements in NormTable. That shared
                                                            ' numbering ties the three places together.
                                                            writer.WriteAttributeString("RateGroup", GetCom_Formula(m_))
                                                            writer.WriteAttributeString("TechnicalTerm", "")
                                                            ' A list row's children in the tree are its norms.
                                                            ' Each one becomes a ConstructNorm inside the
                                                            ' ConstructList.
                                                            ndr_ = m_Root.FindNode(m_ + 1)
                                                            If ndr_.Nodes.Count > 0 Then
                                                                For m = 1 To ndr_.Nodes.Count
                                                                    o_ = ndr_.Nodes(m).AbsIndex - 1
                                                                    ' Column 27 of a norm row must split into at least
                                                                    ' 37 fields, since field 36 is read below.
                                                                    strr = Split(.Cell(o_, 27).Text, ",")
                                                                    writer.WriteStartElement("ConstructNorm")
                                                                    ' Every norm gets an empty OrdCode and a fixed Type
                                                                    ' of 10, whatever its row holds.
                                                                    writer.WriteAttributeString("OrdCode", "")
                                                                    writer.WriteAttributeString("Code", .Cell(o_, 5).Text)
                                                                    writer.WriteAttributeString("Type", 10)
                                                                    writer.WriteAttributeString("Name", .Cell(o_, 6).Text)

                                                                    ' The unit joins column 28 and column 10 text with
                                                                    ' no separator: "100" and "m3" give "100m3".
                                                                    writer.WriteAttributeString("Unit", .Cell(o_, 28).Text & .Cell(o_, 10).Text)
                                                                    writer.WriteAttributeString("Ratio", 1)
                                                                    ' Formulas and Quantity are fixed at 1 for every
                                                                    ' norm; no grid value is read for them.
                                                                    writer.WriteAttributeString("Formulas", 1)
                                                                    writer.WriteAttributeString("Quantity", "1")

                                                                    ' Rate and Total both take field 19 of column 27.
                                                                    ' NormTable writes the same field as the total of
                                                                    ' its thirteenth rate item.
                                                                    writer.WriteAttributeString("Rate", strr(19))
                                                                    writer.WriteAttributeString("Total", strr(19))
                                                                    writer.WriteAttributeString("EquipmentRate", .Cell(o_, 16).DoubleValue)
                                                                    writer.WriteAttributeString("EquipmentTotal", .Cell(o_, 18).DoubleValue)
                                                                    writer.WriteAttributeString("RateClass", "4067")

                                                                    ' Column 27 of a norm row is read by position: 0
                                                                    ' Labor, 1 Machine, 2 Material, 36 Other, 5
                                                                    ' Measures, 20 Overhead, 21 Fees, 9 Profit, 29
                                                                    ' LaborReserve, 10 Materialreserve and 12 Taxes.
                                                                    ' NormTable reads the same column with the same
                                                                    ' indices, except that its material and machine
                                                                    ' totals come from fields 34 and 35.
                                                                    writer.WriteAttributeString("Labor", strr(0))
                                                                    writer.WriteAttributeString("Machine", strr(1))
                                                                    writer.WriteAttributeString("Material", strr(2))
                                                                    writer.WriteAttributeString("Other", strr(36))
                                                                    writer.WriteAttributeString("Measures", strr(5))
                                                                    writer.WriteAttributeString("Overhead", strr(20))
                                                                    writer.WriteAttributeString("Fees", strr(21))
                                                                    writer.WriteAttributeString("Profit", strr(9))
                                                                    writer.WriteAttributeString("LaborReserve", strr(29))
                                                                    writer.WriteAttributeString("Materialreserve", strr(10))
                                                                    writer.WriteAttributeString("Taxes", strr(12))
                                                                    writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                                                                    writer.WriteAttributeString("Remark", .Cell(o_, 20).Text)
                                                                    ' Job starts at 0 and is shared by every
                                                                    ' ConstructNorm in the file, so Variable runs 10_0,
                                                                    ' 10_1, ... in write order and never repeats within
                                                                    ' one export. Job is Int16, so more than 32767 norms
                                                                    ' overflow it.
                                                                    writer.WriteAttributeString("Variable", "10_" & Job)
                                                                    ' This DEID must match a NormItem DEID in NormTable.
                                                                    ' Both come from the column 43 tag that cgqd writes
                                                                    ' at the start of this export.
                                                                    writer.WriteAttributeString("DEID", .Cell(o_, 43).Tag)
                                                                    writer.WriteEndElement()
                                                                    ' Job keeps rising across all three construction
                                                                    ' passes. Numbering therefore continues from the
                                                                    ' construction section into the electromechanical
                                                                    ' and metal sections.
                                                                    Job = Job + 1
                                                                Next
                                                            End If
                                                            ' Closing the ConstructList only after its norms
                                                            ' keeps the norms inside the item.
                                                            writer.WriteEndElement()
                                                    End Select
                                                Next
                                            End If
                                            writer.WriteEndElement()
                                        ' This block repeats the list writer for an item one level
                                        ' higher, on row l_. A change to one of the three
                                        ' ConstructList copies has to be made in the other two as
                                        ' well.
                                        Case "8"
                                            If .Cell(l_, 25).Text = "" Then .Cell(l_, 25).Text = ",,,,,,,,,,,"
                                            strr = Split(.Cell(l_, 25).Text, ",")
                                            writer.WriteStartElement("ConstructList")
                                            writer.WriteAttributeString("OrdCode", .Cell(l_, 3).Text)
                                            writer.WriteAttributeString("Code", .Cell(l_, 5).Text)
                                            writer.WriteAttributeString("Type", .Cell(l_, 36).Tag)
                                            writer.WriteAttributeString("Name", .Cell(l_, 6).Text)
                                            writer.WriteAttributeString("Attr", "")
                                            writer.WriteAttributeString("Unit", .Cell(l_, 10).Text)
                                            writer.WriteAttributeString("Ratio", 1)
                                            writer.WriteAttributeString("Formulas", .Cell(l_, 38).Tag)
                                            writer.WriteAttributeString("Quantity", .Cell(l_, 12).Text)
                                            writer.WriteAttributeString("Rate", .Cell(l_, 15).Text)
                                            writer.WriteAttributeString("Total", .Cell(l_, 17).Text)
                                            writer.WriteAttributeString("EquipmentRate", .Cell(l_, 16).DoubleValue)
                                            writer.WriteAttributeString("EquipmentTotal", .Cell(l_, 18).DoubleValue)
                                            writer.WriteAttributeString("Labor", strr(0))
                                            writer.WriteAttributeString("Machine", strr(2))
                                            writer.WriteAttributeString("Material", strr(1))
                                            writer.WriteAttributeString("Other", "")
                                            writer.WriteAttributeString("Measures", strr(3))
                                            writer.WriteAttributeString("Overhead", "")
                                            writer.WriteAttributeString("Fees", strr(4))
                                            writer.WriteAttributeString("Profit", strr(5))
                                            writer.WriteAttributeString("LaborReserve", strr(11))
                                            writer.WriteAttributeString("Materialreserve", strr(6))
                                            writer.WriteAttributeString("Taxes", strr(7))
                                            writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                                            writer.WriteAttributeString("Remark", .Cell(l_, 20).Text)
                                            writer.WriteAttributeString("Variable", .Cell(l_, 35).Tag)
                                            writer.WriteAttributeString("Mainflag", "")
                                            writer.WriteAttributeString("RateGroup", GetCom_Formula(l_))
                                            writer.WriteAttributeString("TechnicalTerm", "")
                                            ndr_ = m_Root.FindNode(l_ + 1)
                                            If ndr_.Nodes.Count > 0 Then
                                                For m = 1 To ndr_.Nodes.Count
                                                    o_ = ndr_.Nodes(m).AbsIndex - 1
                                                    strr = Split(.Cell(o_, 27).Text, ",")
                                                    writer.WriteStartElement("ConstructNorm")
                                                    writer.WriteAttributeString("OrdCode", "")
                                                    writer.WriteAttributeString("Code", .Cell(o_, 5).Text)
                                                    writer.WriteAttributeString("Type", 10)
                                                    writer.WriteAttributeString("Name", .Cell(o_, 6).Text)

                                                    writer.WriteAttributeString("Unit", .Cell(o_, 28).Text & .Cell(o_, 10).Text)
                                                    writer.WriteAttributeString("Ratio", 1)
                                                    writer.WriteAttributeString("Formulas", 1)
                                                    writer.WriteAttributeString("Quantity", "1")

                                                    writer.WriteAttributeString("Rate", strr(19))
                                                    writer.WriteAttributeString("Total", strr(19))
                                                    writer.WriteAttributeString("EquipmentRate", .Cell(o_, 16).DoubleValue)
                                                    writer.WriteAttributeString("EquipmentTotal", .Cell(o_, 18).DoubleValue)
                                                    writer.WriteAttributeString("RateClass", "4067")

                                                    writer.WriteAttributeString("Labor", strr(0))
                                                    writer.WriteAttributeString("Machine", strr(1))
                                                    writer.WriteAttributeString("Material", strr(2))
                                                    writer.WriteAttributeString("Other", strr(36))
                                                    writer.WriteAttributeString("Measures", strr(5))
                                                    writer.WriteAttributeString("Overhead", strr(20))
                                                    writer.WriteAttributeString("Fees", strr(21))
                                                    writer.WriteAttributeString("Profit", strr(9))
                                                    writer.WriteAttributeString("LaborReserve", strr(29))
                                                    writer.WriteAttributeString("Materialreserve", strr(10))
                                                    writer.WriteAttributeString("Taxes", strr(12))
                                                    writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                                                    writer.WriteAttributeString("Remark", .Cell(o_, 20).Text)
                                                    writer.WriteAttributeString("Variable", "10_" & Job)
                                                    writer.WriteAttributeString("DEID", .Cell(o_, 43).Tag)
                                                    writer.WriteEndElement()
                                                    Job = Job + 1
                                                Next
                                            End If
                                            writer.WriteEndElement()
                                    End Select
                                Next

                            End If
                            ' Closes this child title after all its descendants have been written.
                            writer.WriteEndElement()
                        ' The third copy of the list writer, for items directly under the section
                        ' head, on row k_.
                        Case "8"
                            If .Cell(k_, 25).Text = "" Then .Cell(k_, 25).Text = ",,,,,,,,,,,"
                            strr = Split(.Cell(k_, 25).Text, ",")
                            writer.WriteStartElement("ConstructList")
                            writer.WriteAttributeString("OrdCode", .Cell(k_, 3).Text)
                            writer.WriteAttributeString("Code", .Cell(k_, 5).Text)
                            writer.WriteAttributeString("Type", .Cell(k_, 36).Tag)
                            writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                            writer.WriteAttributeString("Attr", "")
                            writer.WriteAttributeString("Unit", .Cell(k_, 10).Text)
                            writer.WriteAttributeString("Ratio", 1)
                            writer.WriteAttributeString("Formulas", .Cell(k_, 38).Tag)
                            writer.WriteAttributeString("Quantity", .Cell(k_, 12).Text)
                            writer.WriteAttributeString("Rate", .Cell(k_, 15).Text)
                            writer.WriteAttributeString("Total", .Cell(k_, 17).Text)
                            writer.WriteAttributeString("EquipmentRate", .Cell(k_, 16).DoubleValue)
                            writer.WriteAttributeString("EquipmentTotal", .Cell(k_, 18).DoubleValue)
                            writer.WriteAttributeString("Labor", strr(0))
                            writer.WriteAttributeString("Machine", strr(2))
                            writer.WriteAttributeString("Material", strr(1))
                            writer.WriteAttributeString("Other", "")
                            writer.WriteAttributeString("Measures", strr(3))
                            writer.WriteAttributeString("Overhead", "")
                            writer.WriteAttributeString("Fees", strr(4))
                            writer.WriteAttributeString("Profit", strr(5))
                            writer.WriteAttributeString("LaborReserve", strr(11))
                            writer.WriteAttributeString("Materialreserve", strr(6))
                            writer.WriteAttributeString("Taxes", strr(7))
                            writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                            writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                            writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                            writer.WriteAttributeString("Mainflag", "")
                            writer.WriteAttributeString("RateGroup", GetCom_Formula(k_))
                            writer.WriteAttributeString("TechnicalTerm", "")
                            ndr_ = m_Root.FindNode(k_ + 1)
                            If ndr_.Nodes.Count > 0 Then
                                For m = 1 To ndr_.Nodes.Count
                                    o_ = ndr_.Nodes(m).AbsIndex - 1
                                    strr = Split(.Cell(o_, 27).Text, ",")
                                    writer.WriteStartElement("ConstructNorm")
                                    writer.WriteAttributeString("OrdCode", "")
                                    writer.WriteAttributeString("Code", .Cell(o_, 5).Text)
                                    writer.WriteAttributeString("Type", 10)
                                    writer.WriteAttributeString("Name", .Cell(o_, 6).Text)

                                    writer.WriteAttributeString("Unit", .Cell(o_, 28).Text & .Cell(o_, 10).Text)
                                    writer.WriteAttributeString("Ratio", 1)
                                    writer.WriteAttributeString("Formulas", 1)
                                    writer.WriteAttributeString("Quantity", "1")

                                    writer.WriteAttributeString("Rate", strr(19))
                                    writer.WriteAttributeString("Total", strr(19))
                                    writer.WriteAttributeString("EquipmentRate", .Cell(o_, 16).DoubleValue)
                                    writer.WriteAttributeString("EquipmentTotal", .Cell(o_, 18).DoubleValue)
                                    writer.WriteAttributeString("RateClass", "4067")

                                    writer.WriteAttributeString("Labor", strr(0))
                                    writer.WriteAttributeString("Machine", strr(1))
                                    writer.WriteAttributeString("Material", strr(2))
                                    writer.WriteAttributeString("Other", strr(36))
                                    writer.WriteAttributeString("Measures", strr(5))
                                    writer.WriteAttributeString("Overhead", strr(20))
                                    writer.WriteAttributeString("Fees", strr(21))
                                    writer.WriteAttributeString("Profit", strr(9))
                                    writer.WriteAttributeString("LaborReserve", strr(29))
                                    writer.WriteAttributeString("Materialreserve", strr(10))
                                    writer.WriteAttributeString("Taxes", strr(12))
                                    writer.WriteAttributeString("RatePrivilege", "4.88059031926953E-313")
                                    writer.WriteAttributeString("Remark", .Cell(o_, 20).Text)
                                    writer.WriteAttributeString("Variable", "10_" & Job)
                                    writer.WriteAttributeString("DEID", .Cell(o_, 43).Tag)
                                    writer.WriteEndElement()
                                    Job = Job + 1
                                Next
                            End If
                            writer.WriteEndElement()
                    End Select
                Next

                ' Closes the head and then its table. ConstructionTable stays open, because the
                ' electromechanical and metal tables nest inside it.
                writer.WriteEndElement()
                writer.WriteEndElement()
            Next

            ' Closes ConstructionTable, which holds the construction, electromechanical and metal
            ' tables.
            writer.WriteEndElement()

            '措施项目
            writer.WriteStartElement("MeasureProjectTable")
            ' The measures head is the row whose column 21 tag is 4. The import gives that tag
            ' only to the measures head, so the first match is that head.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "4" Then
                    ' The head element is opened inside the search loop and stays open while its
                    ' children are written after the loop. It is closed just before
                    ' MeasureProjectTable.
                    writer.WriteStartElement("MeasureProjectTitle")
                    writer.WriteAttributeString("OrdCode", .Cell(i, 3).Text)
                    writer.WriteAttributeString("Code", .Cell(i, 5).Text)
                    writer.WriteAttributeString("Name", .Cell(i, 6).Text)
                    writer.WriteAttributeString("Total", .Cell(i, 17).Text)
                    writer.WriteAttributeString("Remark", .Cell(i, 20).Text)
                    writer.WriteAttributeString("Variable", .Cell(i, 35).Tag)
                    ndi_ = m_Root.FindNode(i + 1)

                    Exit For
                End If
            Next
            ' Measure children follow the same title-or-item logic as construction bills, but they
            ' write no rate fields and no norms.
            If ndi_.Nodes.Count > 0 Then
                For j = 1 To ndi_.Nodes.Count
                    k_ = ndi_.Nodes(j).AbsIndex - 1
                    ' Measure children are titles (empty type) or items of type "9", as is a row
                    ' without a type that has a unit. Any other type produces nothing.
                    Select Case If(.Cell(k_, 36).Tag = "" And .Cell(k_, 10).Text <> "", "9", .Cell(k_, 36).Tag)
                        Case ""
                            writer.WriteStartElement("MeasureProjectTitle")
                            writer.WriteAttributeString("OrdCode", .Cell(k_, 3).Text)
                            writer.WriteAttributeString("Code", .Cell(k_, 5).Text)
                            writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                            writer.WriteAttributeString("Total", .Cell(k_, 17).Text)
                            writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                            writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                            ' Unlike the construction titles, a measure title's children are
                            ' walked here without checking the next row's column 20 tag.
                            ndf_ = m_Root.FindNode(k_ + 1)
                            If ndf_.Nodes.Count > 0 Then
                                For k = 1 To ndf_.Nodes.Count
                                    l_ = ndf_.Nodes(k).AbsIndex - 1
                                    Select Case If(.Cell(l_, 36).Tag = "" And .Cell(l_, 10).Text <> "", "9", .Cell(l_, 36).Tag)
                                        Case ""
                                            writer.WriteStartElement("MeasureProjectTitle")
                                            writer.WriteAttributeString("OrdCode", .Cell(l_, 3).Text)
                                            writer.WriteAttributeString("Code", .Cell(l_, 5).Text)
                                            writer.WriteAttributeString("Name", .Cell(l_, 6).Text)
                                            writer.WriteAttributeString("Total", .Cell(l_, 17).Text)
                                            writer.WriteAttributeString("Remark", .Cell(l_, 20).Text)
                                            writer.WriteAttributeString("Variable", .Cell(l_, 35).Tag)
                                            nds_ = m_Root.FindNode(l_ + 1)
                                            ' Leaf items are written only when the title has
                                            ' children in the tree and the row after it has "1" in
                                            ' its column 20 tag.
                                            If nds_.Nodes.Count > 0 And .Cell(l_ + 1, 20).Tag = "1" Then
                                                For l = 1 To nds_.Nodes.Count
                                                    m_ = nds_.Nodes(l).AbsIndex - 1
                                                    ' Every child at this depth is written as
                                                    ' MeasureProjectList without a Type attribute,
                                                    ' whether it was imported as a title or as a list.
                                                    writer.WriteStartElement("MeasureProjectList")
                                                    writer.WriteAttributeString("OrdCode", .Cell(m_, 3).Text)
                                                    writer.WriteAttributeString("Code", .Cell(m_, 5).Text)
                                                    writer.WriteAttributeString("Name", .Cell(m_, 6).Text)
                                                    writer.WriteAttributeString("Total", .Cell(m_, 17).Text)
                                                    writer.WriteAttributeString("Remark", .Cell(m_, 20).Text)
                                                    writer.WriteAttributeString("Variable", .Cell(m_, 35).Tag)
                                                    writer.WriteEndElement()
                                                Next

                                            End If
                                            writer.WriteEndElement()
                                        ' A measure item is written with six attributes plus Type.
                                        ' None of its rate columns or tree children are exported.
                                        Case "9"
                                            writer.WriteStartElement("MeasureProjectList")
                                            writer.WriteAttributeString("OrdCode", .Cell(l_, 3).Text)
                                            writer.WriteAttributeString("Code", .Cell(l_, 5).Text)
                                            writer.WriteAttributeString("Name", .Cell(l_, 6).Text)
                                            writer.WriteAttributeString("Total", .Cell(l_, 17).Text)
                                            writer.WriteAttributeString("Remark", .Cell(l_, 20).Text)
                                            writer.WriteAttributeString("Variable", .Cell(l_, 35).Tag)
                                            writer.WriteAttributeString("Type", .Cell(l_, 36).Tag)
                                            writer.WriteEndElement()
                                    End Select
                                Next
                            End If
                            writer.WriteEndElement()
                        Case "9"
                            writer.WriteStartElement("MeasureProjectList")
                            writer.WriteAttributeString("OrdCode", .Cell(k_, 3).Text)
                            writer.WriteAttributeString("Code", .Cell(k_, 5).Text)
                            writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                            writer.WriteAttributeString("Total", .Cell(k_, 17).Text)
                            writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                            writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                            writer.WriteAttributeString("Type", .Cell(k_, 36).Tag)
                            writer.WriteEndElement()
                    End Select
                Next

            End If
            ' Closes the measures head opened in the search loop; the next call closes
            ' MeasureProjectTable.
            writer.WriteEndElement()

            writer.WriteEndElement()

            '工程量
            '分部分项清单工程量子目
            writer.WriteStartElement("NormTable")
            ' Every norm row in the bill, from any section, gets one NormItem. They are written in
            ' grid order, the same order in which cgqd numbered them.
            For i = 2 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) Then
                    writer.WriteStartElement("NormItem")
                    writer.WriteAttributeString("DEID", .Cell(i, 43).Tag)
                    strs = Split(.Cell(i, 41).Text, ",")
                    ' Column 41 holds code, quantity and factor triplets, as the calculation
                    ' writes them.
                    For j = 0 To strs.Length / 3 - 1
                        ' Triplets whose quantity is zero or negative are left out.
                        If CDbl(strs(j * 3 + 1)) > 0 Then
                            writer.WriteStartElement("NormResourceItem")
                            ' Only the code and quantity of each triplet are written; its third
                            ' field is never read.
                            writer.WriteAttributeString("Code", strs(j * 3))
                            writer.WriteAttributeString("Quantity", strs(j * 3 + 1))
                            writer.WriteEndElement()
                        End If
                    Next
                    ' strs is the norm's column 27 breakdown and strf its column 25 rate list.
                    ' Rates come from strf, while totals and formulas come from strs.
                    strs = Split(.Cell(i, 27).Text, ",")
                    ' Column 25 of a norm row must split into at least nine fields, because field
                    ' 8 is read for item 7. Column 27 needs at least 37 fields, as in the
                    ' ConstructNorm block.
                    strf = .Cell(i, 25).Text.Split(",")
                    ' Each norm gets thirteen rate items, numbered 1 to 13 in fixed order. Items
                    ' 5, 6, 7, 8 and 11 take their Rate from column 25 fields 0, 7, 8, 2 and 3;
                    ' the others use "100" or leave it empty.
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "1")
                    writer.WriteAttributeString("Name", "人工费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    ' Each item's Total and Formula carry the same column 27 field. Items 1 to 4
                    ' use fields 0, 34, 35 and 36, each with a fixed Rate of 100.
                    writer.WriteAttributeString("Total", strs(0))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(0))
                    writer.WriteEndElement()
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "2")
                    writer.WriteAttributeString("Name", "材料费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(34))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(34))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "3")
                    writer.WriteAttributeString("Name", "机械费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(35))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(35))
                    writer.WriteEndElement()
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "4")
                    writer.WriteAttributeString("Name", "其他费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(36))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(36))
                    writer.WriteEndElement()
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "5")
                    writer.WriteAttributeString("Name", "措施费")
                    writer.WriteAttributeString("Unit", "")
                    ' The totals for items 5 to 11 come from column 27 fields 5, 20, 21, 9, 29, 10
                    ' and 12. ConstructNorm writes these same fields as Measures, Overhead, Fees,
                    ' Profit, LaborReserve, Materialreserve and Taxes.
                    writer.WriteAttributeString("Rate", strf(0))
                    writer.WriteAttributeString("Total", strs(5))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(5))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "6")
                    writer.WriteAttributeString("Name", "管理费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", strf(7))
                    writer.WriteAttributeString("Total", strs(20))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(20))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "7")
                    writer.WriteAttributeString("Name", "规费")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", strf(8))
                    writer.WriteAttributeString("Total", strs(21))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(21))
                    writer.WriteEndElement()
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "8")
                    writer.WriteAttributeString("Name", "利润")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", strf(2))
                    writer.WriteAttributeString("Total", strs(9))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(9))
                    writer.WriteEndElement()
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "9")
                    writer.WriteAttributeString("Name", "人工补差")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(29))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(29))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "10")
                    writer.WriteAttributeString("Name", "材料补差")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(10))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(10))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "11")
                    writer.WriteAttributeString("Name", "税金")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", strf(3))
                    writer.WriteAttributeString("Total", strs(12))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(12))
                    writer.WriteEndElement()

                    ' Item 12 has no rate or total but carries the same formula as item 13, the
                    ' unit price total.
                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "12")
                    writer.WriteAttributeString("Name", "单价调整")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "")
                    writer.WriteAttributeString("Total", "")
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(19))
                    writer.WriteEndElement()

                    writer.WriteStartElement("NormRateItem")
                    writer.WriteAttributeString("OrdCode", "13")
                    writer.WriteAttributeString("Name", "综合单价")
                    writer.WriteAttributeString("Unit", "")
                    writer.WriteAttributeString("Rate", "100")
                    writer.WriteAttributeString("Total", strs(19))
                    writer.WriteAttributeString("Remark", "")
                    writer.WriteAttributeString("Formula", strs(19))
                    writer.WriteEndElement()
                    ' Closes NormItem after its resource items and all thirteen rate items.
                    writer.WriteEndElement()
                End If
            Next
            writer.WriteEndElement()
            writer.WriteStartElement("OtherProjectTable")

            For i = 2 To .Rows - 1
                ' The other-items head is the only row with tag 5 in column 21, so the first match
                ' is that head. Like the measures head, it stays open while its children are
                ' written.
                If .Cell(i, 21).Tag = "5" Then
                    writer.WriteStartElement("OtherProjectsItem")
                    writer.WriteAttributeString("OrdCode", .Cell(i, 3).Text)
                    writer.WriteAttributeString("Code", .Cell(i, 5).Text)
                    writer.WriteAttributeString("Name", .Cell(i, 6).Text)
                    writer.WriteAttributeString("Total", .Cell(i, 17).Text)
                    writer.WriteAttributeString("Remark", .Cell(i, 20).Text)
                    writer.WriteAttributeString("Variable", .Cell(i, 35).Tag)
                    ndi_ = m_Root.FindNode(i + 1)

                    Exit For
                End If
            Next
            ' Only direct children of the other-items head are exported, and only those tagged "1"
            ' in column 20. Deeper levels are not written.
            If ndi_.Nodes.Count > 0 Then
                For k = 1 To ndi_.Nodes.Count
                    k_ = ndi_.Nodes(k).AbsIndex - 1
                    ' The child's own column 20 tag is tested here, not the next row's tag as in
                    ' the construction titles.
                    If .Cell(k_, 20).Tag = "1" Then
                        writer.WriteStartElement("OtherProjectsItem")
                        writer.WriteAttributeString("OrdCode", .Cell(k_, 3).Text)
                        writer.WriteAttributeString("Code", .Cell(k_, 5).Text)
                        writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                        writer.WriteAttributeString("Total", .Cell(k_, 17).Text)
                        ' Remark copies the column 20 text, while the filter above uses that
                        ' column's tag, which is a separate property.
                        writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                        writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                        writer.WriteEndElement()
                    End If
                Next
            End If

            ' Closes the other-items head; the next call closes OtherProjectTable.
            writer.WriteEndElement()

            writer.WriteEndElement()

            '零星工作项目
            writer.WriteStartElement("SporadicWorkProjectTable")
            ' This section has a fixed structure with empty totals. Nothing in it is read from the
            ' grids.
            writer.WriteStartElement("SporadicWorkProjectTitle")

            writer.WriteAttributeString("OrdCode", "")
            writer.WriteAttributeString("Code", "")
            writer.WriteAttributeString("Name", "零星工作项目")
            writer.WriteAttributeString("Total", "")
            writer.WriteAttributeString("Remark", "")
            writer.WriteAttributeString("Variable", "YSST_LXGZ_HJ")

            writer.WriteStartElement("SWPLabourTitle")
            writer.WriteAttributeString("OrdCode", "")
            writer.WriteAttributeString("Code", "")
            writer.WriteAttributeString("Name", "人工")
            writer.WriteAttributeString("Total", "")
            writer.WriteAttributeString("Remark", "")
            writer.WriteAttributeString("Variable", "YSST_LXGZ_RG")
            writer.WriteEndElement()

            writer.WriteStartElement("SWPMaterialTitle")
            writer.WriteAttributeString("OrdCode", "")
            writer.WriteAttributeString("Code", "")
            writer.WriteAttributeString("Name", "材料")
            writer.WriteAttributeString("Total", "")
            writer.WriteAttributeString("Remark", "")
            writer.WriteAttributeString("Variable", "YSST_LXGZ_CL")
            writer.WriteEndElement()


            writer.WriteStartElement("SWPMachineryTitle")
            writer.WriteAttributeString("OrdCode", "")
            writer.WriteAttributeString("Code", "")
            writer.WriteAttributeString("Name", "机械")
            writer.WriteAttributeString("Total", "")
            writer.WriteAttributeString("Remark", "")
            writer.WriteAttributeString("Variable", "YSST_LXGZ_JX")
            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteStartElement("CostTable")
            writer.WriteStartElement("CostItem")
            ' For this first item OrdCode comes from column 5 and Code from column 3. That is the
            ' reverse of the bill rows, where OrdCode is column 3 and Code is column 5.
            writer.WriteAttributeString("OrdCode", .Cell(1, 5).Text)
            writer.WriteAttributeString("Code", .Cell(1, 3).Text)
            writer.WriteAttributeString("Name", .Cell(1, 6).Text)
            ' Total adds the equipment total (column 18) to the item total (column 17). Row 1 is
            ' the row kept when QD_JZGC cut the grid back.
            writer.WriteAttributeString("Total", .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue)
            writer.WriteAttributeString("Remark", .Cell(1, 20).Text)

            writer.WriteAttributeString("Variable", "YSST_GCHZ_HJ")
            writer.WriteEndElement()
            ' Row 1's node is index 2. Each of its direct children becomes one CostItem, numbered
            ' from 1 in tree order.
            ndi_ = m_Root.FindNode(2)
            For k = 1 To ndi_.Nodes.Count
                k_ = ndi_.Nodes(k).AbsIndex - 1
                writer.WriteStartElement("CostItem")
                ' k is the child's position among row 1's children, so OrdCode runs 1, 2, 3 with
                ' no gaps.
                writer.WriteAttributeString("OrdCode", k)
                writer.WriteAttributeString("Code", .Cell(k_, 3).Text)
                writer.WriteAttributeString("Name", .Cell(k_, 6).Text)
                ' Each total adds the two numeric cells before writing. For example, 1200.5 in
                ' column 17 and 300 in column 18 give "1500.5".
                writer.WriteAttributeString("Total", .Cell(k_, 17).DoubleValue + .Cell(k_, 18).DoubleValue)
                writer.WriteAttributeString("Remark", .Cell(k_, 20).Text)
                writer.WriteAttributeString("Variable", .Cell(k_, 35).Tag)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()


            '定额取费资源集合
            Dim FCLK_tmp As Int16
            writer.WriteStartElement("ResourceTable")

            '主要材料表
            writer.WriteStartElement("PrimaryMaterialTable")
            ' Inside this nested With, the leading dot means FCLK.GRID1, not the bill grid. The
            ' bill grid is the target again after End With.
            With FCLK.GRID1
                ' FCLK_tmp counts every material with a positive quantity, but only rows flagged
                ' "1" in column 12 are written. OrdCode can therefore skip: if the first and third
                ' such rows are flagged, they get 1 and 3.
                FCLK_tmp = 0
                For i = 1 To .Rows - 1
                    ' A material counts only with a positive quantity in column 9. A row with zero
                    ' quantity is skipped and takes no number.
                    If .Cell(i, 9).DoubleValue > 0 Then
                        FCLK_tmp = FCLK_tmp + 1
                        If .Cell(i, 12).Text = "1" Then
                            writer.WriteStartElement("PrimaryMaterialsItem")
                            writer.WriteAttributeString("OrdCode", FCLK_tmp)
                            ' The material grid columns used here are 1 code, 2 name, 4 unit, 10
                            ' TC, 9 quantity, 8 price, 7 limited price and 6 MaterialsBC.
                            writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                            writer.WriteAttributeString("Name", .Cell(i, 2).Text)
                            writer.WriteAttributeString("Spe", "")
                            writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                            writer.WriteAttributeString("TC", .Cell(i, 10).Text)
                            writer.WriteAttributeString("Quantity", .Cell(i, 9).Text)

                            ' Price copies the cell text, while LimitedPrice and MaterialsBC are
                            ' written from the numeric values.
                            writer.WriteAttributeString("Price", .Cell(i, 8).Text)
                            writer.WriteAttributeString("LimitedPrice", .Cell(i, 7).DoubleValue)
                            writer.WriteAttributeString("MaterialsBC", .Cell(i, 6).DoubleValue)
                            writer.WriteAttributeString("Remark", "")
                            writer.WriteEndElement()
                        End If
                    End If
                Next
            End With
            writer.WriteEndElement()


            '施工机械
            writer.WriteStartElement("ConstructionMachineryTable")

            '组价机械表
            writer.WriteStartElement("CMMPU")
            With FCLK.GRID1
                For i = 1 To .Rows - 1
                    Select Case .Cell(i, 1).Text
                        ' A material is listed here only when its code is one of these literals,
                        ' whatever its quantity.
                        Case "C0002", "C0003", "C0004", "C0005", "C0100", "C0101", "C0102", "C0103", "C0104", "C0105", "C0106"
                            writer.WriteStartElement("CMMPUItem")
                            writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                            writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                            writer.WriteAttributeString("LimitedPrice", .Cell(i, 7).DoubleValue)
                            writer.WriteEndElement()
                    End Select

                Next
            End With
            writer.WriteEndElement()

            writer.WriteStartElement("ConstructionMachineryList")
            '机械配置表
            Dim idex_ As Int16 '序号
            ' The count starts at 1 and passes over every material and mix row that
            ' ResourceSumTable will list, so each machine's OrdCode here equals its OrdCode in
            ' that table. With 3 materials and 2 mixes of positive quantity, the first machine
            ' gets 6 in both places. These two counting loops must keep the same filters as the
            ' ResourceSumTable loops (column 9 > 0 for materials, column 15 > 0 for mixes), or the
            ' numbers drift apart.
            idex_ = 1
            With FCLK.GRID1
                For i = 1 To .Rows - 1
                    If .Cell(i, 9).DoubleValue > 0 Then
                        idex_ = idex_ + 1
                    End If
                Next
            End With
            With FHNTK.BG_HNT
                For i = 1 To .Rows - 1
                    If .Cell(i, 15).DoubleValue > 0 Then
                        idex_ = idex_ + 1
                    End If
                Next
            End With
            With FJXK.GRID1
                For i = 1 To .Rows - 1
                    ' J0004 is left out here and in the main machine summary loop. It is written
                    ' separately at the very end of ResourceSumTable.
                    If .Cell(i, 15).DoubleValue > 0 And .Cell(i, 1).Text <> "J0004" Then
                        ' The default puts eight codes in the even fields and empty values in the
                        ' odd fields, sixteen fields in all, so indices 1 to 15 below exist. It is
                        ' written back into the grid.
                        If .Cell(i, 12).Text = "" Then .Cell(i, 12).Text = "C0002,,C0100,,C0101,,C0102,,C0103,,C0104,,C0105,,C0106,"
                        strs = .Cell(i, 12).Text.Split(",")
                        writer.WriteStartElement("ConstructionMachineryListItem")
                        ' idex_ is written first and increased after the item. The count from the
                        ' loops above is therefore the OrdCode of the first machine written.
                        writer.WriteAttributeString("OrdCode", idex_)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        ' Name joins columns 2 and 3 with no separator, as the machine rows in
                        ' ResourceSumTable do.
                        writer.WriteAttributeString("Name", .Cell(i, 2).Text & .Cell(i, 3).Text)
                        writer.WriteAttributeString("Spe", "")
                        writer.WriteAttributeString("FirstKindCost", .Cell(i, 9).Text)
                        ' Attributes are assigned by position, not by the code in the preceding
                        ' even field. Field 1 is always Labour and field 15 always Firewood,
                        ' whatever codes the cell lists.
                        writer.WriteAttributeString("Labour", strs(1))
                        writer.WriteAttributeString("Gasoline", strs(3))
                        writer.WriteAttributeString("Diesel", strs(5))
                        writer.WriteAttributeString("Electricity", strs(7))
                        writer.WriteAttributeString("Wind", strs(9))
                        writer.WriteAttributeString("Water", strs(11))
                        writer.WriteAttributeString("Coal", strs(13))
                        writer.WriteAttributeString("Firewood", strs(15))
                        writer.WriteAttributeString("SecondKindCost", .Cell(i, 10).Text)
                        writer.WriteAttributeString("Total", .Cell(i, 5).Text)
                        writer.WriteAttributeString("MachineBC", .Cell(i, 6).DoubleValue)
                        writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                        writer.WriteAttributeString("Remark", "")
                        idex_ = idex_ + 1
                        writer.WriteEndElement()
                    End If
                Next
            End With
            writer.WriteEndElement()

            writer.WriteEndElement()

            '混凝土表
            writer.WriteStartElement("ConcreteTable")

            '混凝土主要材料表
            writer.WriteStartElement("ConcreteMaterial")
            With FCLK.GRID1
                For i = 1 To .Rows - 1
                    Select Case .Cell(i, 1).Text
                        ' C0104 is in both this list and the machinery list above, so that
                        ' material appears in both tables.
                        Case "C0401", "C0402", "C0405", "C0414", "C0104", "C0423", "C0426"
                            writer.WriteStartElement("ConcreteMaterialItem")
                            writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                            writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                            writer.WriteAttributeString("LimitedPrice", .Cell(i, 7).DoubleValue)
                            writer.WriteAttributeString("MaterialsBC", .Cell(i, 6).DoubleValue)
                            writer.WriteEndElement()
                    End Select
                Next
            End With
            writer.WriteEndElement()

            writer.WriteStartElement("ConcreteList")
            '混凝土砂浆配合比表
            With FHNTK.BG_HNT
                For i = 1 To .Rows - 1
                    If .Cell(i, 15).DoubleValue > 0 Then
                        ' Column 12 of a mix row is read in pairs: fields 1 and 2, 4 and 5, 7 and
                        ' 8, and 10 and 11 are multiplied. Fields 0, 3, 6 and 9 are not read.
                        strs = .Cell(i, 12).Text.Split(",")
                        writer.WriteStartElement("ConcreteListItem")
                        ' OrdCode is the grid row, not a running count, so mixes with zero
                        ' quantity leave gaps.
                        writer.WriteAttributeString("OrdCode", i)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        writer.WriteAttributeString("ConcreteStrength", .Cell(i, 4).Text)
                        writer.WriteAttributeString("CementStrength", .Cell(i, 5).Text)
                        writer.WriteAttributeString("Grading", .Cell(i, 6).Text)
                        writer.WriteAttributeString("WaterCementRatio", .Cell(i, 7).Text)
                        ' Each product multiplies two string fields converted to Double under the
                        ' current culture: "300" and "1.05" give 315. Column 12 of a mix row must
                        ' split into at least twelve fields.
                        writer.WriteAttributeString("Cement", strs(1) * strs(2))
                        writer.WriteAttributeString("Sand", strs(4) * strs(5))
                        writer.WriteAttributeString("Pebble", strs(7) * strs(8))
                        writer.WriteAttributeString("Water", strs(10) * strs(11))
                        writer.WriteAttributeString("Admixture", "0")
                        writer.WriteAttributeString("Additive", "0")
                        ' The mix columns used here are 11 for price, 10 for ConcreteBC and 9 for
                        ' limited price. Admixture and Additive are always "0".
                        writer.WriteAttributeString("Price", .Cell(i, 11).Text)
                        writer.WriteAttributeString("ConcreteBC", .Cell(i, 10).Text)
                        writer.WriteAttributeString("LimitedPrice", .Cell(i, 9).DoubleValue)
                        writer.WriteAttributeString("Remark", "")
                        writer.WriteEndElement()
                    End If
                Next
            End With
            writer.WriteEndElement()

            writer.WriteEndElement()

            '投标材料表
            writer.WriteStartElement("BiddingMaterialTable")
            writer.WriteEndElement()

            '投标机械组价表
            writer.WriteStartElement("BiddingMachineTable")
            writer.WriteEndElement()

            '电电工式表
            writer.WriteStartElement("EWWBBTable")

            writer.WriteStartElement("ElectrovalenceTable")
            writer.WriteEndElement()

            writer.WriteStartElement("WindPriceTable")
            writer.WriteEndElement()

            writer.WriteStartElement("WaterPriceTable")
            writer.WriteEndElement()

            writer.WriteStartElement("BallastPriceTable")
            writer.WriteEndElement()

            writer.WriteStartElement("BallastListTable")
            writer.WriteEndElement()

            writer.WriteEndElement()

            '资源汇总表 包括材料
            writer.WriteStartElement("ResourceSumTable")

            ' tmp carries on across the material, mix and machine grids, so OrdCode in this table
            ' runs 1, 2, 3 ... with no gaps.
            Dim tmp As Int16
            tmp = 0
            With FCLK.GRID1
                For i = 1 To .Rows - 1
                    If .Cell(i, 9).DoubleValue > 0 Then
                        writer.WriteStartElement("ResourceSumItem")
                        ' OrdCode is written before the counter rises, so the first material gets
                        ' 1.
                        writer.WriteAttributeString("OrdCode", tmp + 1)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        writer.WriteAttributeString("Name", .Cell(i, 2).Text)
                        writer.WriteAttributeString("Spe", "")
                        writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                        writer.WriteAttributeString("Quantity", .Cell(i, 9).Text)
                        writer.WriteAttributeString("Price", .Cell(i, 8).Text)
                        writer.WriteAttributeString("LimitedPrice", .Cell(i, 7).DoubleValue)
                        writer.WriteAttributeString("MaterialsBC", .Cell(i, 6).DoubleValue)
                        writer.WriteAttributeString("TC", .Cell(i, 10).Text)
                        writer.WriteAttributeString("Remark", "")
                        ' A category that matches none of these cases leaves tmpType at the
                        ' previous row's value, or 0 before the first match. The first case
                        ' compares with the string "10"; the others compare with numbers.
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case "10"
                                tmpType = 1
                            Case 20, 24, 40, 41, 50
                                tmpType = 2
                            Case 21, 22, 23, 26, 27, 31, 32, 33
                                tmpType = 5
                        End Select
                        ' Across this table ResourceType is the value chosen above for materials,
                        ' 2 for every mix, 4 for machines other than J0004, and 5 for J0004.
                        writer.WriteAttributeString("ResourceType", tmpType)
                        tmp = tmp + 1
                        writer.WriteEndElement()
                    End If
                Next
            End With
            ' Mixes are numbered right after the last material, and machines right after the last
            ' mix, because tmp is never reset between the grids.
            With FHNTK.BG_HNT
                For i = 1 To .Rows - 1
                    If .Cell(i, 15).DoubleValue > 0 Then
                        writer.WriteStartElement("ResourceSumItem")
                        writer.WriteAttributeString("OrdCode", tmp + 1)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        ' The mix grid has its own column layout: name in 4, price in 5, unit in
                        ' 8, quantity in 15.
                        writer.WriteAttributeString("Name", .Cell(i, 4).Text)
                        writer.WriteAttributeString("Spe", "")
                        writer.WriteAttributeString("Unit", .Cell(i, 8).Text)
                        writer.WriteAttributeString("Quantity", .Cell(i, 15).Text)
                        writer.WriteAttributeString("Price", .Cell(i, 5).Text)
                        ' For mixes, MaterialsBC copies the column 10 text, the same cell that
                        ' ConcreteList writes as ConcreteBC.
                        writer.WriteAttributeString("MaterialsBC", .Cell(i, 10).Text)
                        writer.WriteAttributeString("LimitedPrice", .Cell(i, 9).DoubleValue)
                        writer.WriteAttributeString("TC", "")
                        writer.WriteAttributeString("Remark", "")
                        writer.WriteAttributeString("ResourceType", "2")
                        tmp = tmp + 1
                        writer.WriteEndElement()
                    End If
                Next
            End With
            With FJXK.GRID1
                For i = 1 To .Rows - 1
                    If .Cell(i, 15).DoubleValue > 0 AndAlso .Cell(i, 1).Text <> "J0004" Then
                        writer.WriteStartElement("ResourceSumItem")
                        writer.WriteAttributeString("OrdCode", tmp + 1)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        writer.WriteAttributeString("Name", .Cell(i, 2).Text & .Cell(i, 3).Text)
                        writer.WriteAttributeString("Spe", "")
                        writer.WriteAttributeString("Unit", .Cell(i, 4).Text)
                        writer.WriteAttributeString("Quantity", .Cell(i, 15).Text)
                        writer.WriteAttributeString("Price", .Cell(i, 8).Text)
                        writer.WriteAttributeString("MaterialsBC", .Cell(i, 6).DoubleValue)
                        ' In the machine grid, LimitedPrice comes from column 5 and quantity from
                        ' column 15, not the material grid's columns 7 and 9.
                        writer.WriteAttributeString("LimitedPrice", .Cell(i, 5).DoubleValue)
                        writer.WriteAttributeString("TC", "")
                        writer.WriteAttributeString("Remark", "")
                        writer.WriteAttributeString("ResourceType", "4")
                        tmp = tmp + 1
                        writer.WriteEndElement()
                    End If
                Next
                ' This second pass writes J0004 rows after all other machines, so they always come
                ' last. Their unit and price are fixed literals.
                For i = 1 To .Rows - 1
                    ' Only J0004 rows with a positive quantity are written here. Because J0004 is
                    ' left out of the machinery list, it has no matching
                    ' ConstructionMachineryListItem.
                    If .Cell(i, 15).DoubleValue > 0 AndAlso .Cell(i, 1).Text = "J0004" Then

                        writer.WriteStartElement("ResourceSumItem")
                        writer.WriteAttributeString("OrdCode", tmp + 1)
                        writer.WriteAttributeString("Code", .Cell(i, 1).Text)
                        writer.WriteAttributeString("Name", .Cell(i, 2).Text & .Cell(i, 3).Text)
                        writer.WriteAttributeString("Spe", "")
                        writer.WriteAttributeString("Unit", "%bc")
                        writer.WriteAttributeString("Quantity", .Cell(i, 15).Text)
                        writer.WriteAttributeString("Price", "1")
                        writer.WriteAttributeString("MaterialsBC", .Cell(i, 6).DoubleValue)
                        writer.WriteAttributeString("LimitedPrice", .Cell(i, 5).DoubleValue)
                        writer.WriteAttributeString("TC", "")
                        writer.WriteAttributeString("Remark", "")
                        writer.WriteAttributeString("ResourceType", "5")
                        tmp = tmp + 1
                        writer.WriteEndElement()
                    End If
                Next
            End With
            writer.WriteEndElement()

            ' Closes ResourceTable. The Project root is still open at this point; closing the
            ' writer closes any open elements before the file is closed.
            writer.WriteEndElement()

            ' Flush pushes buffered output to the file before Close releases it.
            writer.Flush()
            writer.Close()
        End With
    End Sub
    ''' <summary>
    ''' Builds a bill item's RateGroup as the sum of its norm children's DEIDs: two norms numbered 4
    ''' and 7 give "(4)+(7)". Returns "" when the row has no tree node, when its ordinal, name or
    ''' quantity is empty, when the row is itself a norm, or when it has no norm children. cgqd must
    ''' have run first.
    ''' </summary>
    Function GetCom_Formula(ByVal ARow As Int32) As String
        ' Setting the result first means that every Exit Function below returns "".
        GetCom_Formula = ""
        Dim tmt_HN As Double
        Dim INV As Node
        With FXMQD.GridM
            Dim idex As Int32
            ' dorw starts as the requesting row and changes only when a referenced row is found.
            Dim dorw As Int32 = ARow
            ' A "引用单价" row takes its norms from another row. Its column 15 tag holds that row's id
            ' (the column 2 tag), and the search below switches to the referenced row. A tag that
            ' is 0 or not numeric keeps the row itself.
            If .Cell(ARow, 23).Text = "引用单价" And Val(.Cell(ARow, 15).Tag) <> 0 Then
                Dim Linc_ As Int32 = .Cell(ARow, 15).Tag
                For idex = 1 To .Rows - 1
                    ' Every row is scanned for a column 2 tag equal to the reference. With no
                    ' match, dorw stays ARow and the row's own children are used.
                    If Linc_ = .Cell(idex, 2).Tag Then
                        dorw = idex
                        Exit For
                    End If
                Next
            End If
            ' The tree node is looked up for dorw, so a reference row takes its norms from the row
            ' it points to.
            INV = m_Root.FindNode(dorw + 1)
            If INV Is Nothing Then Exit Function
            ' These checks look at the requesting row, not the referenced one; only the children
            ' and the quantity come from dorw.
            If .Cell(ARow, 3).Text <> "" And .Cell(ARow, 6).Text <> "" And .Cell(ARow, 12).Text <> "" And Not DEMC(.Cell(ARow, 23).Text) Then
                tmt_HN = .Cell(dorw, 12).DoubleValue
                ' Only direct children are examined, in tree order, and a child that is not a norm
                ' adds nothing. Norms 2 and 5 with a non-norm between them give "(2)+(5)".
                For idex = 1 To INV.ChildrenCount
                    Dim nodeMc As Node = INV.Nodes(idex)
                    ' A child index the tree cannot resolve is skipped rather than ending the
                    ' formula.
                    If nodeMc Is Nothing Then Continue For
                    ' The norm test uses the child's column 23 text with the same DEMC check that
                    ' cgqd used to set the column 43 tag read next. Every norm found here
                    ' therefore has a DEID from this export.
                    If DEMC(.Cell(nodeMc.AbsIndex - 1, 23).Text) Then
                        If GetCom_Formula = "" Then
                            ' The first norm is written without a leading plus; each later one is
                            ' appended as "+(n)".
                            GetCom_Formula = "(" & .Cell(nodeMc.AbsIndex - 1, 43).Tag.ToString & ")"
                        Else
                            GetCom_Formula = GetCom_Formula & "+" & "(" & .Cell(nodeMc.AbsIndex - 1, 43).Tag.ToString & ")"
                        End If
                    End If
                Next
            Else
                Exit Function
            End If
        End With
    End Function
End Class

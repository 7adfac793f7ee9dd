''' <summary>
''' Moves a bill-of-quantities style document between XML and the application's grids. The QD_
''' routines read sections of the public xmldoc into FXMQD.GridM, and duxmxx fills header cells of
''' FrmMAIN.Grid8. QD_JZGC must run first because it cuts the grid back and stops redraw; QD_QTQD
''' must run last because it turns redraw back on. The import routines share the fields nd to nd4 as
''' level cursors. ExportSLSJData, started from the buttons, finds each section's head row by its
''' column-21 tag and walks the m_Root tree, whose FindNode takes a grid row plus one.
''' </summary>
Public Class SLSJData
    ''' <summary>
    ''' Source of every import routine here; each starts from DocumentElement. A document must be
    ''' loaded into it before any of them runs, otherwise DocumentElement is Nothing and the first
    ''' SelectSingleNode call throws.
    ''' </summary>
    Public xmldoc As New System.Xml.XmlDocument
    ''' <summary>
    ''' Cursors for the nested XML levels: nd holds the section table, nd1 its title and nd2 to nd4
    ''' the next three levels down. Each routine here assigns them before reading them, so none
    ''' depends on values another routine left behind, but each overwrites them.
    ''' </summary>
    Public nd As System.Xml.XmlNode, nd1 As System.Xml.XmlNode, nd2 As System.Xml.XmlNode, nd3 As System.Xml.XmlNode, nd4 As System.Xml.XmlNode
  
    Private Sub SLSJData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Asks for the output file and only stores its path in TextBox1; nothing is written yet.
    ''' OverwritePrompt makes the dialog confirm replacing an existing file, and DefaultExt adds
    ''' .xml when the user types a bare name. Cancelling leaves TextBox1 as it was, so a path chosen
    ''' earlier still applies to the next export.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dlg As New SaveFileDialog
        dlg.Title = "选定导出路径"
        ' Two filter pairs separated by the bar: the first lists only .xml files, the second every
        ' file; FilterIndex 1 below preselects the first.
        dlg.Filter = "水利审价数据格式(*.xml)|*.xml|all files(*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.OverwritePrompt = True
        dlg.DefaultExt = "xml"

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = dlg.FileName
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole export synchronously on the UI thread, then reports completion and closes the
    ''' form. ExportSLSJData has no Catch, so an exception skips the message and the close and
    ''' propagates out of this handler.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ExportSLSJData()
        MsgBox("导出完成！")
        ' For a form shown with ShowDialog, Close only hides it, so the explicit Dispose releases
        ' it. In either case this instance cannot be shown again, and a new one is needed for
        ' another export.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Copies five header values from the root's BasicInforTable into column 2 of FrmMAIN.Grid8 and
    ''' locks those cells. Each value is taken from a fixed child position (1, 3, 18, 16 and 26) and
    ''' read from that child's Content attribute. The section must therefore keep this child order,
    ''' and each of those children must carry Content, or the lookup throws. GetPRowbyCode gives -1
    ''' when a code has no row, and that value is skipped.
    ''' </summary>
    Sub duxmxx()
        ' Only the first BasicInforTable directly under the root is used. If there is none, nd is
        ' Nothing and the first lookup that finds a row throws.
        nd = xmldoc.DocumentElement.SelectSingleNode("BasicInforTable")
        Dim rowname As Integer
        ' The same rowname variable is reused for each code, so each block depends only on its own
        ' lookup.
        rowname = GetPRowbyCode("GCMC")
        If rowname > -1 Then
            ' ChildNodes counts every child node, not just elements. A comment inside the section
            ' would shift every position by one, and ChildNodes(1) is the second child, not the
            ' first.
            FrmMAIN.Grid8.Cell(rowname, 2).Text = nd.ChildNodes(1).Attributes("Content").Value
            ' Locking is done after the text is set, so the imported value stays as read and
            ' cannot be edited in that cell.
            FrmMAIN.Grid8.Cell(rowname, 2).Locked = True
        End If

        rowname = GetPRowbyCode("HTBH")
        If rowname > -1 Then
            FrmMAIN.Grid8.Cell(rowname, 2).Text = nd.ChildNodes(3).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(rowname, 2).Locked = True
        End If

        rowname = GetPRowbyCode("ZBRMC")
        If rowname > -1 Then
            FrmMAIN.Grid8.Cell(rowname, 2).Text = nd.ChildNodes(18).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(rowname, 2).Locked = True
        End If

        rowname = GetPRowbyCode("BZSJ")
        If rowname > -1 Then
            FrmMAIN.Grid8.Cell(rowname, 2).Text = nd.ChildNodes(16).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(rowname, 2).Locked = True
        End If

        rowname = GetPRowbyCode("DLRMC")
        If rowname > -1 Then
            FrmMAIN.Grid8.Cell(rowname, 2).Text = nd.ChildNodes(26).Attributes("Content").Value
            FrmMAIN.Grid8.Cell(rowname, 2).Locked = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds GridM from the construction part of ConstructionTable. It keeps only the first two
    ''' rows, adds one head row for ConstrucTable/ConstrucTitle, then appends one row per
    ''' descendant, depth first, down to four levels below the head. Each row goes to the end of the
    ''' grid, so the grid order is the document order of the tree. This is the only routine here
    ''' that truncates the grid and turns off redraw, so it must run before the other QD_ routines,
    ''' which only append.
    ''' </summary>
    Sub QD_JZGC()
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        ' Redraw stays off through every following QD_ call until QD_QTQD turns it back on.
        ' Repainting after each AddItem would otherwise redraw the grid once per imported row.
        grid.AutoRedraw = False
        ' Setting Rows to 2 discards every data row and keeps rows 0 and 1. The head added next
        ' therefore lands at row 2, which is the row from which the export starts its searches.
        grid.Rows = 2
        ' AddItem appends at the end, so the new row is always grid.Rows - 1; every following Cell
        ' call in a block writes to that row.
        grid.AddItem("", True)
        ' The chained SelectSingleNode calls require ConstrucTable and its ConstrucTitle to exist.
        ' If the first is missing, this line throws; if the second is missing, nd1 is Nothing and
        ' the attribute reads below throw.
        nd1 = nd.SelectSingleNode("ConstrucTable").SelectSingleNode("ConstrucTitle")
        grid.Cell(grid.Rows - 1, 1).Tag = ""
        ' The column-21 tag marks the section of a head row: 1 here, and 2, 11, 4 and 5 in the
        ' later routines. Child rows of every section also get 1. The export's search for tag "1"
        ' finds this head only because it is the first data row.
        grid.Cell(grid.Rows - 1, 21).Tag = 1
        ' The column-2 tag receives the row count after the append, which is the new row's index
        ' plus one. For the head, Rows becomes 3, so the tag is 3. GetCom_Formula later finds a
        ' row by comparing against this number.
        grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
        ' The column-5 tag records the depth of the row: 2 for a section head, then 3, 4 and 5 for
        ' the three levels beneath it.
        grid.Cell(grid.Rows - 1, 5).Tag = 2
        ' The tags in columns 10, 20 and 22 get the same values on every row any QD_ routine adds.
        ' The measure and other export walks test the column-20 tag for "1".
        grid.Cell(grid.Rows - 1, 10).Tag = "True"
        grid.Cell(grid.Rows - 1, 20).Tag = 1
        grid.Cell(grid.Rows - 1, 22).Tag = 1
        ' Every element read here must carry Variable, OrdCode, Code, Name and Remark.
        ' XmlNode.Attributes returns Nothing for a missing name, and reading Value from it throws.
        grid.Cell(grid.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
        grid.Cell(grid.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
        grid.Cell(grid.Rows - 1, 5).Text = nd1.Attributes("Code").Value
        grid.Cell(grid.Rows - 1, 6).Text = nd1.Attributes("Name").Value
        grid.Cell(grid.Rows - 1, 20).Text = nd1.Attributes("Remark").Value

        ' The name of the first child decides how all children of the head are read. ConstrucTitle
        ' children are treated as further titles and ConstructList children as priced items. The
        ' head needs at least one child, because ChildNodes(0) is Nothing otherwise and reading
        ' its Name throws. A child name that matches no Case leaves the head as the only row
        ' added.
        Dim tb As String = nd1.ChildNodes(0).Name
        Select Case tb
            Case "ConstrucTitle"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    ' Children of the head are depth 3. The depth tag is what tells levels apart
                    ' in the grid, since all child rows share section tag 1.
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    ' The choice is made again one level down, from this child's own first child.
                    ' tb2 is declared inside the loop, so each child title is classified on its
                    ' own: one may hold titles while its sibling holds list items. Each child
                    ' title must itself have at least one child.
                    Dim tb2 As String = nd2.ChildNodes(0).Name
                    Select Case tb2
                        Case "ConstrucTitle"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                ' Same per-node choice one level further down; every grandchild
                                ' title must have at least one child of its own.
                                Dim tb3 As String = nd3.ChildNodes(0).Name
                                Select Case tb3
                                    Case "ConstrucTitle"
                                        ' Titles at this deepest level are added without looking
                                        ' at their own children, so nothing below them is
                                        ' imported.
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                        Next
                                    ' Deepest list items take Type into the column-36 tag and Unit
                                    ' as text. Quantity and Formulas are read only when Unit is
                                    ' not empty, so a unit-less item keeps an empty quantity cell
                                    ' and gets no formula tag.
                                    Case "ConstructList"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 36).Tag = nd4.Attributes("Type").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            grid.Cell(grid.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                            ' When Unit is empty, the Quantity and Formulas
                                            ' attributes are not read at all, so such items may
                                            ' omit them. Items with a unit must carry both.
                                            If nd4.Attributes("Unit").Value <> "" Then
                                                grid.Cell(grid.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                ' The raw formula goes into the column-38 tag, which
                                                ' is where the export reads the Formulas attribute
                                                ' of its deepest bills.
                                                grid.Cell(grid.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                            End If
                                        Next
                                End Select
                            Next
                        ' List items directly under a first-level title become depth-4 rows,
                        ' loaded with the same unit rule as the deepest items.
                        Case "ConstructList"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 36).Tag = nd3.Attributes("Type").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                grid.Cell(grid.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                If nd3.Attributes("Unit").Value <> "" Then
                                    grid.Cell(grid.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                    grid.Cell(grid.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                End If
                            Next
                    End Select
                Next
            ' Top-level list items also get Type, and their formula is shown in the column-38 text
            ' wrapped in braces. For example, Formulas "A*2" appears as "{A*2}", while the tag
            ' below keeps the bare text.
            Case "ConstructList"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 36).Tag = nd2.Attributes("Type").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    ' On this branch Quantity and Formulas are read before the unit check. Every
                    ' top-level item must therefore carry both attributes, even if it has no unit.
                    grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                    grid.Cell(grid.Rows - 1, 38).Text = "{" & nd2.Attributes("Formulas").Value & "}"
                    grid.Cell(grid.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                    If nd2.Attributes("Unit").Value <> "" Then
                        ' For a non-empty Unit, the same quantity is written again and the raw
                        ' formula goes into the column-38 tag. With an empty unit the quantity
                        ' shown above stays and the tag is left unset.
                        grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        grid.Cell(grid.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                    End If
                Next
        End Select
        ' Only the local reference is dropped; the grid still belongs to FXMQD and keeps every row
        ' added.
        grid = Nothing
        ' The progress values 20, 30, 40, 50 and 60 set by the QD_ routines rise in their run
        ' order: construction, electromechanical, metal, measures, other.
        ProgressBar1.Value = 20
    End Sub

    ''' <summary>
    ''' Appends the electromechanical part of ConstructionTable after the construction rows, reading
    ''' ElectromechanicaTable/ElectromechanicalTitle. Its head gets section tag 2, while its
    ''' children get 1 like all child rows. Children are recognised by the ConstrucTitle and
    ''' ConstructList names and loaded as in the construction section, except that list items get no
    ''' Type tag here and top-level items get no braced formula text.
    ''' </summary>
    Sub QD_JDSBGC()
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        ' The grid is not reset here. Rows follow whatever QD_JZGC left, so the construction rows
        ' must already be present.
        grid.AddItem("", True)
        ' nd is still the ConstructionTable node, and this section is read from inside it rather
        ' than from the root.
        nd1 = nd.SelectSingleNode("ElectromechanicaTable").SelectSingleNode("ElectromechanicalTitle")
        grid.Cell(grid.Rows - 1, 1).Tag = ""
        ' Tag 2 is what the export searches for when it opens the electromechanical section. Only
        ' this head row carries it.
        grid.Cell(grid.Rows - 1, 21).Tag = 2
        grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
        grid.Cell(grid.Rows - 1, 5).Tag = 2
        grid.Cell(grid.Rows - 1, 10).Tag = "True"
        grid.Cell(grid.Rows - 1, 20).Tag = 1
        grid.Cell(grid.Rows - 1, 22).Tag = 1
        grid.Cell(grid.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
        grid.Cell(grid.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
        grid.Cell(grid.Rows - 1, 5).Text = nd1.Attributes("Code").Value
        grid.Cell(grid.Rows - 1, 6).Text = nd1.Attributes("Name").Value
        grid.Cell(grid.Rows - 1, 20).Text = nd1.Attributes("Remark").Value

     
        ' An empty title adds only the head row and returns before the progress bar is set to 30.
        ' Later routines set their own values, so only this displayed step is skipped.
        If nd1.ChildNodes.Count = 0 Then Exit Sub
        Dim tb As String = nd1.ChildNodes(0).Name
        Select Case tb
            Case "ConstrucTitle"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    ' Classified per child, as in the construction import. Each first-level child
                    ' must have a first child whose name is one of the two handled names, or it
                    ' adds only its own row.
                    Dim tb2 As String = nd2.ChildNodes(0).Name
                    Select Case tb2
                        Case "ConstrucTitle"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                ' Same rule for each grandchild, decided from that grandchild's
                                ' own first child.
                                Dim tb3 As String = nd3.ChildNodes(0).Name
                                Select Case tb3
                                    Case "ConstrucTitle"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                        Next
                                    ' Items at the deepest level get unit text, and quantity and
                                    ' formula tag only when the unit is present.
                                    Case "ConstructList"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            grid.Cell(grid.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                            If nd4.Attributes("Unit").Value <> "" Then
                                                grid.Cell(grid.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                grid.Cell(grid.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                            End If
                                        Next
                                End Select
                            Next
                        ' Items directly under a first-level title become depth-4 rows. Without a
                        ' unit they have neither quantity nor formula tag.
                        Case "ConstructList"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                grid.Cell(grid.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                If nd3.Attributes("Unit").Value <> "" Then
                                    grid.Cell(grid.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                    grid.Cell(grid.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                End If
                            Next
                    End Select
                Next
            ' Top-level items of this section copy Quantity unconditionally and the formula tag
            ' only with a unit. The Quantity attribute must therefore exist on each of them.
            Case "ConstructList"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                    grid.Cell(grid.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                    ' When the unit is present, the quantity is written again with the same value,
                    ' so the visible result differs only by the formula tag.
                    If nd2.Attributes("Unit").Value <> "" Then
                        grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        grid.Cell(grid.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                    End If
                Next
        End Select
        grid = Nothing
        ' Reached only when the title has children; the early exit above skips it.
        ProgressBar1.Value = 30
    End Sub

    ''' <summary>
    ''' Appends the metal-structure part of ConstructionTable from MetalTable/MetalTitle with head
    ''' tag 11. Children use the ConstrucTitle and ConstructList names and are loaded like the
    ''' electromechanical ones. The exception is that top-level list items also get the braced
    ''' formula text in column 38, as in the construction section.
    ''' </summary>
    Sub QD_JSJGQD()
        nd = xmldoc.DocumentElement.SelectSingleNode("ConstructionTable")
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        grid.AddItem("", True)
        nd1 = nd.SelectSingleNode("MetalTable").SelectSingleNode("MetalTitle")
        grid.Cell(grid.Rows - 1, 1).Tag = ""
        ' Tag 11 on the head is one of the two values the export accepts when it looks for this
        ' section.
        grid.Cell(grid.Rows - 1, 21).Tag = 11
        grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
        grid.Cell(grid.Rows - 1, 5).Tag = 2
        grid.Cell(grid.Rows - 1, 10).Tag = "True"
        grid.Cell(grid.Rows - 1, 20).Tag = 1
        grid.Cell(grid.Rows - 1, 22).Tag = 1
        grid.Cell(grid.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
        grid.Cell(grid.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
        grid.Cell(grid.Rows - 1, 5).Text = nd1.Attributes("Code").Value
        grid.Cell(grid.Rows - 1, 6).Text = nd1.Attributes("Name").Value
        grid.Cell(grid.Rows - 1, 20).Text = nd1.Attributes("Remark").Value

        ' Returning early here leaves the grid with just the head row for this section and skips
        ' the progress step to 40.
        If nd1.ChildNodes.Count = 0 Then Exit Sub
        Dim tb As String = nd1.ChildNodes(0).Name
        Select Case tb
            Case "ConstrucTitle"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    ' Each first-level metal title is classified from its own first child,
                    ' independently of its siblings.
                    Dim tb2 As String = nd2.ChildNodes(0).Name
                    Select Case tb2
                        Case "ConstrucTitle"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                Dim tb3 As String = nd3.ChildNodes(0).Name
                                Select Case tb3
                                    Case "ConstrucTitle"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                        Next
                                    Case "ConstructList"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            grid.Cell(grid.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                            If nd4.Attributes("Unit").Value <> "" Then
                                                grid.Cell(grid.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                grid.Cell(grid.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                            End If
                                        Next
                                End Select
                            Next
                        ' List items one level down: unit always, quantity and formula tag only
                        ' when the unit is non-empty.
                        Case "ConstructList"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                grid.Cell(grid.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                If nd3.Attributes("Unit").Value <> "" Then
                                    grid.Cell(grid.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                    grid.Cell(grid.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                End If
                            Next
                    End Select
                Next
            Case "ConstructList"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                    ' Braced display text for the formula, e.g. "L*B" becomes "{L*B}"; the bare
                    ' formula goes to the tag only when the unit is set.
                    grid.Cell(grid.Rows - 1, 38).Text = "{" & nd2.Attributes("Formulas").Value & "}"
                    grid.Cell(grid.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                    If nd2.Attributes("Unit").Value <> "" Then
                        grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        grid.Cell(grid.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value
                    End If
                Next
        End Select
        grid = Nothing
        ProgressBar1.Value = 40
    End Sub

    ''' <summary>
    ''' Appends the measures section from the root's MeasureProjectTable/MeasureProjectTitle, with
    ''' head tag 4. Children are classified by the MeasureProjectTitle and MeasureProjectList names.
    ''' List items at every level carry Type in column 36, and an item with a unit whose quantity
    ''' reads as zero gets quantity 1.
    ''' </summary>
    Sub QD_CSXM()
        ' Unlike the three sections before it, this table is read from the document root, not from
        ' inside ConstructionTable.
        nd = xmldoc.DocumentElement.SelectSingleNode("MeasureProjectTable")
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        grid.AddItem("", True)
        nd1 = nd.SelectSingleNode("MeasureProjectTitle")
        grid.Cell(grid.Rows - 1, 1).Tag = ""
        grid.Cell(grid.Rows - 1, 21).Tag = 4
        grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
        grid.Cell(grid.Rows - 1, 5).Tag = 2
        grid.Cell(grid.Rows - 1, 10).Tag = "True"
        grid.Cell(grid.Rows - 1, 20).Tag = 1
        grid.Cell(grid.Rows - 1, 22).Tag = 1
        grid.Cell(grid.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
        grid.Cell(grid.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
        grid.Cell(grid.Rows - 1, 5).Text = nd1.Attributes("Code").Value
        grid.Cell(grid.Rows - 1, 6).Text = nd1.Attributes("Name").Value
        grid.Cell(grid.Rows - 1, 20).Text = nd1.Attributes("Remark").Value

        ' Same guard as the other appending routines: an empty title means one head row and no
        ' progress update.
        If nd1.ChildNodes.Count = 0 Then Exit Sub
        Dim tb As String = nd1.ChildNodes(0).Name
        Select Case tb
            Case "MeasureProjectTitle"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    Dim tb2 As String = nd2.ChildNodes(0).Name
                    Select Case tb2
                        Case "MeasureProjectTitle"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                Dim tb3 As String = nd3.ChildNodes(0).Name
                                Select Case tb3
                                    Case "MeasureProjectTitle"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                        Next
                                    Case "MeasureProjectList"
                                        For k = 0 To nd3.ChildNodes.Count - 1
                                            nd4 = nd3.ChildNodes(k)
                                            grid.AddItem("", True)
                                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                                            ' Type is stored before Variable here; the order of
                                            ' these tag writes does not matter, since each goes to
                                            ' its own cell of the same row.
                                            grid.Cell(grid.Rows - 1, 36).Tag = nd4.Attributes("Type").Value
                                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                                            grid.Cell(grid.Rows - 1, 5).Text = nd4.Attributes("Code").Value
                                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                                            grid.Cell(grid.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                                            If nd4.Attributes("Unit").Value <> "" Then
                                                ' Val reads the leading number of the text and gives
                                                ' 0 for empty or non-numeric text. So "", "0" and
                                                ' "abc" all become 1, while "2.5" is kept exactly as
                                                ' written. Items without a unit skip this and get no
                                                ' quantity.
                                                If Val(nd4.Attributes("Quantity").Value) = 0 Then
                                                    grid.Cell(grid.Rows - 1, 12).Text = 1
                                                Else
                                                    grid.Cell(grid.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                                                End If

                                                grid.Cell(grid.Rows - 1, 38).Tag = nd4.Attributes("Formulas").Value
                                            End If
                                        Next
                                End Select
                            Next
                        ' List items directly under a first-level title: depth 4, Type tag, and
                        ' the same zero-to-one quantity rule when a unit is present.
                        Case "MeasureProjectList"
                            For j = 0 To nd2.ChildNodes.Count - 1
                                nd3 = nd2.ChildNodes(j)
                                grid.AddItem("", True)
                                grid.Cell(grid.Rows - 1, 1).Tag = ""
                                grid.Cell(grid.Rows - 1, 21).Tag = 1
                                grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                                grid.Cell(grid.Rows - 1, 5).Tag = 4
                                grid.Cell(grid.Rows - 1, 10).Tag = "True"
                                grid.Cell(grid.Rows - 1, 20).Tag = 1
                                grid.Cell(grid.Rows - 1, 22).Tag = 1
                                grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                                grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                                grid.Cell(grid.Rows - 1, 36).Tag = nd3.Attributes("Type").Value
                                grid.Cell(grid.Rows - 1, 5).Text = nd3.Attributes("Code").Value
                                grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                                grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                                grid.Cell(grid.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                                If nd3.Attributes("Unit").Value <> "" Then
                                    ' The same zero check as at the deepest level: an item with a
                                    ' unit and an unreadable quantity is loaded with quantity 1
                                    ' rather than left empty.
                                    If Val(nd3.Attributes("Quantity").Value) = 0 Then
                                        grid.Cell(grid.Rows - 1, 12).Text = 1
                                    Else
                                        grid.Cell(grid.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                                    End If

                                    grid.Cell(grid.Rows - 1, 38).Tag = nd3.Attributes("Formulas").Value
                                End If
                            Next
                    End Select
                Next
            ' Top-level measure items also carry Type, and their quantity is copied before the
            ' unit check.
            Case "MeasureProjectList"
                For i = 0 To nd1.ChildNodes.Count - 1
                    nd2 = nd1.ChildNodes(i)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 3
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 36).Tag = nd2.Attributes("Type").Value
                    grid.Cell(grid.Rows - 1, 5).Text = nd2.Attributes("Code").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
                    ' Quantity is copied first and replaced by 1 only when Unit is set and Val
                    ' gives 0. An item without a unit keeps the attribute text as it stands, even
                    ' "0".
                    grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                    grid.Cell(grid.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                    If nd2.Attributes("Unit").Value <> "" Then
                        If Val(nd2.Attributes("Quantity").Value) = 0 Then
                            grid.Cell(grid.Rows - 1, 12).Text = 1
                        Else
                            grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                        End If
                        grid.Cell(grid.Rows - 1, 38).Tag = nd2.Attributes("Formulas").Value

                    End If
                Next
        End Select
        grid = Nothing
        ' The last progress step before QD_QTQD.
        ProgressBar1.Value = 50
    End Sub
    ''' <summary>
    ''' Appends the other-items section and completes the import. It reads the root's
    ''' OtherProjectTable/OtherProjectsItem, adds a head with tag 5 and up to three levels below it.
    ''' Each node's role is chosen by whether it has children, not by its element name: a node with
    ''' children becomes a title row, a leaf gets Unit and Quantity. Rows here get no Code text, and
    ''' columns 7 and 19 are left empty. Redraw is switched back on at the end.
    ''' </summary>
    Sub QD_QTQD()
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        ' No ChildNodes(0) is read before looping, so an empty OtherProjectsItem simply yields the
        ' head row alone.
        nd1 = xmldoc.DocumentElement.SelectSingleNode("OtherProjectTable").SelectSingleNode("OtherProjectsItem")
        grid.AddItem("", True)
        grid.Cell(grid.Rows - 1, 1).Tag = ""
        grid.Cell(grid.Rows - 1, 21).Tag = 5
        grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
        grid.Cell(grid.Rows - 1, 5).Tag = 2
        grid.Cell(grid.Rows - 1, 10).Tag = "True"
        grid.Cell(grid.Rows - 1, 20).Tag = 1
        grid.Cell(grid.Rows - 1, 22).Tag = 1
        grid.Cell(grid.Rows - 1, 35).Tag = nd1.Attributes("Variable").Value
        grid.Cell(grid.Rows - 1, 3).Text = nd1.Attributes("OrdCode").Value
        ' Code is not read for this section. Column 5 keeps only its depth tag, and column 5 text
        ' stays empty on these rows.
        grid.Cell(grid.Rows - 1, 6).Text = nd1.Attributes("Name").Value
        grid.Cell(grid.Rows - 1, 7).Text = ""
        grid.Cell(grid.Rows - 1, 19).Text = ""
        grid.Cell(grid.Rows - 1, 20).Text = nd1.Attributes("Remark").Value
        ' Counting from 1 and indexing with i - 1 visits the same children as 0 To Count - 1. An
        ' item with no children runs no iteration.
        For i = 1 To nd1.ChildNodes.Count
            nd2 = nd1.ChildNodes(i - 1)
            grid.AddItem("", True)
            grid.Cell(grid.Rows - 1, 1).Tag = ""
            grid.Cell(grid.Rows - 1, 21).Tag = 1
            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
            grid.Cell(grid.Rows - 1, 5).Tag = 3
            grid.Cell(grid.Rows - 1, 10).Tag = "True"
            grid.Cell(grid.Rows - 1, 20).Tag = 1
            grid.Cell(grid.Rows - 1, 22).Tag = 1
            grid.Cell(grid.Rows - 1, 35).Tag = nd2.Attributes("Variable").Value
            grid.Cell(grid.Rows - 1, 3).Text = nd2.Attributes("OrdCode").Value
            grid.Cell(grid.Rows - 1, 6).Text = nd2.Attributes("Name").Value
            grid.Cell(grid.Rows - 1, 7).Text = ""
            grid.Cell(grid.Rows - 1, 19).Text = ""
            grid.Cell(grid.Rows - 1, 20).Text = nd2.Attributes("Remark").Value
            ' Whether nd2 has children decides its role. With children it stays a title and its
            ' children are added below it. Without children it is itself an entry and gets unit
            ' and quantity in the Else branch.
            If nd2.ChildNodes.Count > 0 Then
                For j = 1 To nd2.ChildNodes.Count
                    nd3 = nd2.ChildNodes(j - 1)
                    grid.AddItem("", True)
                    grid.Cell(grid.Rows - 1, 1).Tag = ""
                    grid.Cell(grid.Rows - 1, 21).Tag = 1
                    grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                    grid.Cell(grid.Rows - 1, 5).Tag = 4
                    grid.Cell(grid.Rows - 1, 10).Tag = "True"
                    grid.Cell(grid.Rows - 1, 20).Tag = 1
                    grid.Cell(grid.Rows - 1, 22).Tag = 1
                    grid.Cell(grid.Rows - 1, 35).Tag = nd3.Attributes("Variable").Value
                    grid.Cell(grid.Rows - 1, 3).Text = nd3.Attributes("OrdCode").Value
                    grid.Cell(grid.Rows - 1, 6).Text = nd3.Attributes("Name").Value
                    grid.Cell(grid.Rows - 1, 7).Text = ""
                    grid.Cell(grid.Rows - 1, 19).Text = ""
                    grid.Cell(grid.Rows - 1, 20).Text = nd3.Attributes("Remark").Value
                    ' The same test one level down: a child with its own children is a title, and
                    ' a leaf gets unit and quantity.
                    If nd3.ChildNodes.Count > 0 Then
                        ' Fourth-level nodes are always treated as entries, even if they have
                        ' children of their own; those children are not imported.
                        For k = 1 To nd3.ChildNodes.Count
                            nd4 = nd3.ChildNodes(k - 1)
                            grid.AddItem("", True)
                            grid.Cell(grid.Rows - 1, 1).Tag = ""
                            grid.Cell(grid.Rows - 1, 21).Tag = 1
                            grid.Cell(grid.Rows - 1, 2).Tag = grid.Rows
                            grid.Cell(grid.Rows - 1, 5).Tag = 5
                            grid.Cell(grid.Rows - 1, 10).Tag = "True"
                            grid.Cell(grid.Rows - 1, 20).Tag = 1
                            grid.Cell(grid.Rows - 1, 22).Tag = 1
                            grid.Cell(grid.Rows - 1, 35).Tag = nd4.Attributes("Variable").Value
                            grid.Cell(grid.Rows - 1, 3).Text = nd4.Attributes("OrdCode").Value
                            grid.Cell(grid.Rows - 1, 6).Text = nd4.Attributes("Name").Value
                            grid.Cell(grid.Rows - 1, 7).Text = ""
                            grid.Cell(grid.Rows - 1, 10).Text = nd4.Attributes("Unit").Value
                            grid.Cell(grid.Rows - 1, 19).Text = ""
                            ' Val gives 0 for empty text, so an empty quantity becomes 1. The
                            ' Quantity attribute itself must still exist, or reading its Value
                            ' throws.
                            If Val(nd4.Attributes("Quantity").Value) = 0 Then
                                grid.Cell(grid.Rows - 1, 12).Text = 1
                            Else
                                grid.Cell(grid.Rows - 1, 12).Text = nd4.Attributes("Quantity").Value
                            End If
                            grid.Cell(grid.Rows - 1, 20).Text = nd4.Attributes("Remark").Value
                        Next
                    Else
                        ' A third-level leaf: its unit and quantity go on its own row, using the
                        ' same zero-to-one rule.
                        grid.Cell(grid.Rows - 1, 10).Text = nd3.Attributes("Unit").Value
                        If Val(nd3.Attributes("Quantity").Value) = 0 Then
                            grid.Cell(grid.Rows - 1, 12).Text = 1
                        Else
                            grid.Cell(grid.Rows - 1, 12).Text = nd3.Attributes("Quantity").Value
                        End If
                    End If
                Next
            Else
                ' A first-level leaf with no children at all is loaded as an entry on its own row.
                grid.Cell(grid.Rows - 1, 10).Text = nd2.Attributes("Unit").Value
                If Val(nd2.Attributes("Quantity").Value) = 0 Then
                    grid.Cell(grid.Rows - 1, 12).Text = 1
                Else
                    grid.Cell(grid.Rows - 1, 12).Text = nd2.Attributes("Quantity").Value
                End If
            End If
        Next
        ' Redraw was turned off in QD_JZGC and stayed off through every routine in between.
        ' Turning it on and calling Refresh paints the whole grid once.
        grid.AutoRedraw = True
        grid.Refresh()
        grid = Nothing
        ProgressBar1.Value = 60
    End Sub

    ''' <summary>
    ''' Numbers, from 1 upward in grid order, every row whose column-23 text Module1.DEMC accepts,
    ''' and stores the number in that row's column-43 tag. For accepted rows at 5, 9 and 12 the tags
    ''' become 1, 2 and 3. Rows DEMC rejects keep whatever column-43 tag they had. GetCom_Formula
    ''' reads these numbers, so they are current only after this has run on the present grid.
    ''' </summary>
    Sub cgqd()
        Dim nums As Integer = 1
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM
        ' Starts at row 1, above the first data row the QD_ routines fill. Row 1 is numbered too
        ' if DEMC accepts its text.
        For rw As Integer = 1 To grid.Rows - 1
            If Module1.DEMC(grid.Cell(rw, 23).Text) Then
                grid.Cell(rw, 43).Tag = nums
                nums = nums + 1
            End If
        Next
        grid = Nothing
    End Sub
    ''' <summary>
    ''' Writes the grids out as one indented XML document in GB2312 at the path in TextBox1. The
    ''' Project root takes its attributes from fixed rows of FrmMAIN.Grid8. Five sections follow,
    ''' each found by the column-21 head tag of GridM and walked through m_Root, and then a
    ''' ResourceSumTable is built from three resource grids. A row with code, name and quantity that
    ''' DEMC rejects is written as a bill, with its m_Root children as norms; a row lacking any of
    ''' the three is written as a title.
    ''' </summary>
    Sub ExportSLSJData()
        ' xmlNode, xmlNode1 and xmlNode2 hold the m_Root nodes of the head and of the next two
        ' levels. tbz is the grid row being written. tkz is first that row's class and later,
        ' inside a bill, the row of a norm.
        Dim xmlNode As Node, xmlNode1 As Node, xmlNode2 As Node, allnums As Integer
        Dim msg1() As String
        Dim tempnode1 As Node
        Dim grid As FlexCell.Grid, j As Short, k As Short, r As Short, tbz As Int16, tkz As Short, restype As Short
        ' The writer is created before the Try. An empty or invalid path in TextBox1 throws here,
        ' before any grid cell is touched and with nothing to close.
        Dim writer As New System.Xml.XmlTextWriter(TextBox1.Text, System.Text.Encoding.GetEncoding("GB2312"))
        Try
        ' Renumbering first brings the column-43 tags in line with the grid as it is now.
        cgqd()
        grid = FXMQD.GridM
        writer.Formatting = System.Xml.Formatting.Indented
        ' WriteStartDocument(True) writes the XML declaration with standalone="yes"; the declared
        ' encoding follows the writer's GB2312 encoding.
        writer.WriteStartDocument(True)

        ProgressBar1.Value = 10
        ' The list entry names the section being written. Me.Refresh repaints the form so the
        ' entry and the progress value appear while the export still blocks the UI thread.
        ListBox1.Items.Add("项目信息")
        Me.Refresh()
        writer.WriteStartElement("Project")
        ' The Project attributes come from column 2 of fixed rows of Grid8: row 4 becomes Code,
        ' row 3 Name, and rows 9 to 16 the remaining attributes in order. Moving a row in Grid8
        ' changes which value lands in which attribute.
        writer.WriteAttributeString("Code", FrmMAIN.Grid8.Cell(4, 2).Text)
        writer.WriteAttributeString("Name", FrmMAIN.Grid8.Cell(3, 2).Text)
        writer.WriteAttributeString("GCType", FrmMAIN.Grid8.Cell(9, 2).Text)
        writer.WriteAttributeString("GClevel", FrmMAIN.Grid8.Cell(10, 2).Text)
        writer.WriteAttributeString("SJ", FrmMAIN.Grid8.Cell(11, 2).Text)
        writer.WriteAttributeString("JDXS", FrmMAIN.Grid8.Cell(12, 2).Text)
        writer.WriteAttributeString("GCHB", FrmMAIN.Grid8.Cell(13, 2).Text)
        writer.WriteAttributeString("GZQS", FrmMAIN.Grid8.Cell(14, 2).Text)
        writer.WriteAttributeString("YLFYXS", FrmMAIN.Grid8.Cell(15, 2).Text)
        writer.WriteAttributeString("SJJD", FrmMAIN.Grid8.Cell(16, 2).Text)

        ' ConstrucTitle is opened before the head row is found. The search below then only adds
        ' attributes to it, which the writer allows because nothing has been written inside the
        ' element yet.
        writer.WriteStartElement("ConstrucTable")
        writer.WriteStartElement("ConstrucTitle")
        ProgressBar1.Value = 20
        ListBox1.Items.Add("建筑工程")
        Me.Refresh()
        ' Takes the first row from row 2 whose column-21 tag equals "1". Child rows of every
        ' section also carry tag 1, so this depends on the construction head being the first data
        ' row, as QD_JZGC leaves it.
        For i = 2 To grid.Rows - 1
            If grid.Cell(i, 21).Tag = "1" Then
                writer.WriteAttributeString("OrdCode", grid.Cell(i, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(i, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(i, 6).Text)
                writer.WriteAttributeString("Total", grid.Cell(i, 17).Text)
                writer.WriteAttributeString("Remark", grid.Cell(i, 20).Text)
                ' The head's m_Root node is found at the row plus one. The walk below requires
                ' that such a head row exists, because it reads xmlNode.Nodes directly.
                xmlNode = m_Root.FindNode(i + 1)
                Exit For
            End If
        Next
        ' j runs over the head's direct children in m_Root order, and AbsIndex minus one turns
        ' each back into a grid row, the inverse of FindNode(row + 1). For a child at row 7,
        ' AbsIndex is 8 and tbz is 7.
        For j = 1 To xmlNode.Nodes.Count()
            tbz = xmlNode.Nodes(j).AbsIndex - 1
            ' tkz is reset for each child, so a row that meets neither test is written as a title
            ' (0).
            tkz = 0
            ' A row is a bill (1) when code (column 5), name (6) and quantity (12) are all
            ' non-empty and DEMC rejects its column-23 text. The same three with DEMC accepting
            ' give 2. And evaluates every operand, so DEMC is called even when an earlier cell is
            ' empty.
            If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 1
            ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 2
            End If
            ' A row classed 2 matches no Case, and nothing is written for it at this level.
            Select Case tkz
                Case 0
                    ' A first-level title: its element stays open while its own children are
                    ' written inside it, and it is closed after the k loop.
                    writer.WriteStartElement("ConstrucTitle")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' xmlNode1 is the title's m_Root node; its children are classified again one
                    ' level down.
                    xmlNode1 = m_Root.FindNode(tbz + 1)
                    For k = 1 To xmlNode1.Nodes.Count()
                        tbz = xmlNode1.Nodes(k).AbsIndex - 1
                        tkz = 0
                        ' At this level only the bill test is made, so every row that fails it is
                        ' written as a nested title.
                        If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                            tkz = 1
                        End If
                        Select Case tkz
                            Case 0
                                writer.WriteStartElement("ConstrucTitle")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' xmlNode2 is the second-level title's node; its children form the
                                ' deepest level this walk writes.
                                xmlNode2 = m_Root.FindNode(tbz + 1)
                                For l = 1 To xmlNode2.Nodes.Count()
                                    tbz = xmlNode2.Nodes(l).AbsIndex - 1
                                    tkz = 0
                                    If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 1
                                    ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 2
                                    End If
                                    Select Case tkz
                                        Case 0
                                            ' At the third level a title is written as an empty
                                            ' element and its children are not visited. Nothing
                                            ' deeper than three levels under the head is exported.
                                            writer.WriteStartElement("ConstrucTitle")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            writer.WriteEndElement()
                                        Case 1

                                            ' An empty column 25 is filled with a run of commas
                                            ' before splitting. This writes back into the grid, so
                                            ' after an export that cell no longer reads as empty.
                                            If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                            msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                            writer.WriteStartElement("ConstructBill")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                            writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                                            ' Formulas comes from the column-38 tag, which the
                                            ' import sets only for items with a unit.
                                            writer.WriteAttributeString("Formulas", grid.Cell(tbz, 38).Tag)
                                            writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                                            writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                            writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)


                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            ' The bill's own m_Root children are its norm rows.
                                            ' Each is written as a ConstructNorm element nested
                                            ' inside the bill, with its resource list nested
                                            ' inside the norm.
                                            tempnode1 = m_Root.FindNode(tbz + 1)
                                            If tempnode1.Nodes.Count() > 0 Then

                                                For m = 1 To tempnode1.Nodes.Count()
                                                    allnums = allnums + 1
                                                    ' tkz now holds a grid row, not a class. Select Case
                                                    ' evaluated tkz once on entry, so reusing it here
                                                    ' does not change the branch being run.
                                                    tkz = tempnode1.Nodes(m).AbsIndex - 1
                                                    msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                                    writer.WriteStartElement("ConstructNorm")
                                                    writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                                    writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                                    writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                                    ' Unit joins column 28 and column 10 as text. With
                                                    ' two string operands, + concatenates, so "100" and
                                                    ' "m3" give "100m3", and an empty column 28 leaves
                                                    ' just the unit.
                                                    writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                                    writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                                    writer.WriteAttributeString("Rate", grid.Cell(tkz, 15).Text)
                                                    writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)

                                                    writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                                    writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                                                    writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                                    msg1 = Split(grid.Cell(tkz, 31).Text, ",")   '定额资源组
                                                    ' Column 31 holds resources in groups of five
                                                    ' comma-separated fields; fields 0, 2 and 3 of each
                                                    ' group become Code, Quantity and Rate. The bound is
                                                    ' a Double converted to the Short r. Ten fields give
                                                    ' 10 / 5 - 1 = 1, so groups 0 and 1 are written. An
                                                    ' empty cell splits to one field, and 1 / 5 - 1 =
                                                    ' -0.8 becomes -1, so no item is written.
                                                    For r = 0 To msg1.Length / 5 - 1
                                                        writer.WriteStartElement("NormResourceItem")
                                                        writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                                        writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                                        writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                                        writer.WriteEndElement()
                                                    Next
                                                    ' Closes the norm after its resource items, so they
                                                    ' stay nested inside it.
                                                    writer.WriteEndElement()
                                                Next
                                            End If
                                            ' Closes the bill, which leaves all of its norms
                                            ' inside it.
                                            writer.WriteEndElement()
                                    End Select
                                Next
                                ' Closes the second-level title after all of its children have
                                ' been written.
                                writer.WriteEndElement()
                            Case 1
                                ' A bill one level under a title gets the same comma fill on an
                                ' empty column 25 before its attributes are written.
                                If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                writer.WriteStartElement("ConstructBill")

                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)


                                writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                                writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' As at the deepest level, each m_Root child of the bill becomes
                                ' one ConstructNorm.
                                tempnode1 = m_Root.FindNode(tbz + 1)
                                If tempnode1.Nodes.Count() > 0 Then
                                    For m = 1 To tempnode1.Nodes.Count()
                                        allnums = allnums + 1
                                        tkz = tempnode1.Nodes(m).AbsIndex - 1
                                        msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                        writer.WriteStartElement("ConstructNorm")
                                        writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                        writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                        writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                        writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                        writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                        writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                                        writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                                        writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                        writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)


                                        writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                        msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                                        ' Same five-field grouping as the deepest norms: fields 0,
                                        ' 2 and 3 of each group, and none for an empty cell.
                                        For r = 0 To msg1.Length / 5 - 1
                                            writer.WriteStartElement("NormResourceItem")
                                            writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                            writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                            writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                            writer.WriteEndElement()
                                        Next
                                        writer.WriteEndElement()
                                    Next
                                End If
                                writer.WriteEndElement()
                        End Select
                    Next
                    ' Closes the first-level ConstrucTitle opened in Case 0. Each branch closes
                    ' exactly what it opened, so the writer's element stack is balanced again for
                    ' the next child.
                    writer.WriteEndElement()
                ' A bill directly under the head has the same layout: attributes from its own row,
                ' then one ConstructNorm per m_Root child.
                Case 1
                    If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                    msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                    writer.WriteStartElement("ConstructBill")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                    writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                    writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                    writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                    writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' FindNode(row + 1) again: the node whose children are this bill's norms.
                    tempnode1 = m_Root.FindNode(tbz + 1)
                    If tempnode1.Nodes.Count() > 0 Then
                        For m = 1 To tempnode1.Nodes.Count()
                            allnums = allnums + 1
                            tkz = tempnode1.Nodes(m).AbsIndex - 1
                            msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                            writer.WriteStartElement("ConstructNorm")
                            writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                            writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                            writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                            writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                            writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)
                            writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                            writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                            writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                            writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)
                            writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                            msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                            For r = 0 To msg1.Length / 5 - 1
                                writer.WriteStartElement("NormResourceItem")
                                writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                writer.WriteEndElement()
                            Next
                            writer.WriteEndElement()
                        Next
                    End If
                    writer.WriteEndElement()
            End Select
        Next
        ' These two calls close the head ConstrucTitle and then ConstrucTable, returning to the
        ' Project element for the next section.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' Same walk as the construction section, with Electromechanical element names. The head is
        ' the first row whose column-21 tag is "2", which only QD_JDSBGC sets.
        writer.WriteStartElement("ElectromechanicaTable")
        ListBox1.Items.Add("机电设备及安装工程")
        ProgressBar1.Value = 40
        Me.Refresh()
        For i = 2 To grid.Rows - 1
            ' On a match the head element is opened and its attributes written in one step, and
            ' the search stops at the first hit.
            If grid.Cell(i, 21).Tag = "2" Then
                writer.WriteStartElement("ElectromechanicalTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(i, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(i, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(i, 6).Text)
                writer.WriteAttributeString("Total", grid.Cell(i, 17).Text)
                writer.WriteAttributeString("Remark", grid.Cell(i, 20).Text)
                xmlNode = m_Root.FindNode(i + 1)
                Exit For
            End If
        Next
        ' Each child of the electromechanical head is classified by the same code, name, quantity
        ' and DEMC test as in the construction walk.
        For j = 1 To xmlNode.Nodes.Count()
            tbz = xmlNode.Nodes(j).AbsIndex - 1
            tkz = 0
            If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 1
            ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 2
            End If
            Select Case tkz
                Case 0
                    writer.WriteStartElement("ElectromechanicalTitle")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' Unlike the construction walk, the second level here also tests for class 2,
                    ' and such a row is skipped.
                    xmlNode1 = m_Root.FindNode(tbz + 1)
                    For k = 1 To xmlNode1.Nodes.Count()
                        tbz = xmlNode1.Nodes(k).AbsIndex - 1
                        tkz = 0
                        If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                            tkz = 1
                        ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                            tkz = 2
                        End If
                        Select Case tkz
                            Case 0
                                writer.WriteStartElement("ElectromechanicalTitle")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' Third level of the electromechanical walk: titles are written as
                                ' empty elements and bills with their norms.
                                xmlNode2 = m_Root.FindNode(tbz + 1)
                                For l = 1 To xmlNode2.Nodes.Count()
                                    tbz = xmlNode2.Nodes(l).AbsIndex - 1
                                    tkz = 0
                                    If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 1
                                    ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 2
                                    End If
                                    Select Case tkz
                                        Case 0
                                            writer.WriteStartElement("ElectromechanicalTitle")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            writer.WriteEndElement()
                                        Case 1
                                            ' Comma fill of an empty column 25, writing back into
                                            ' the grid as in the construction walk.
                                            If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                            msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                            writer.WriteStartElement("ElectromechanicalBill")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                            writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                                            ' The deepest electromechanical bills carry Formulas
                                            ' from the column-38 tag.
                                            writer.WriteAttributeString("Formulas", grid.Cell(tbz, 38).Tag)
                                            writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                                            writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                            writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)

                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            ' The bill's m_Root children become
                                            ' ElectromechanicalNorm elements.
                                            tempnode1 = m_Root.FindNode(tbz + 1)
                                            If tempnode1.Nodes.Count() > 0 Then
                                                For m = 1 To tempnode1.Nodes.Count()
                                                    allnums = allnums + 1
                                                    tkz = tempnode1.Nodes(m).AbsIndex - 1
                                                    msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                                    writer.WriteStartElement("ElectromechanicalNorm")
                                                    writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                                    writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                                    writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                                    ' Column 28 text directly followed by column 10 text
                                                    ' forms the norm's Unit.
                                                    writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                                    writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                                    writer.WriteAttributeString("Rate", grid.Cell(tkz, 15).Text)
                                                    writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)

                                                    writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                                    writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                                                    writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                                    msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                                                    ' Five fields per resource group, of which fields 0,
                                                    ' 2 and 3 are written. An empty column 31 writes no
                                                    ' item.
                                                    For r = 0 To msg1.Length / 5 - 1
                                                        writer.WriteStartElement("NormResourceItem")
                                                        writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                                        writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                                        writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                                        writer.WriteEndElement()
                                                    Next
                                                    writer.WriteEndElement()
                                                Next
                                            End If
                                            writer.WriteEndElement()
                                    End Select
                                Next
                                ' Closes the second-level ElectromechanicalTitle.
                                writer.WriteEndElement()
                            ' A bill one level under a title: attributes from its row, then its
                            ' norms.
                            Case 1
                                If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                writer.WriteStartElement("ElectromechanicalBill")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                                writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                                writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' Norms of this bill are its m_Root children.
                                tempnode1 = m_Root.FindNode(tbz + 1)
                                If tempnode1.Nodes.Count() > 0 Then
                                    For m = 1 To tempnode1.Nodes.Count()
                                        allnums = allnums + 1
                                        tkz = tempnode1.Nodes(m).AbsIndex - 1
                                        msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                        writer.WriteStartElement("ElectromechanicalNorm")
                                        writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                        writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                        writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                        writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                        writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                        writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                                        writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                                        writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                        writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                                        writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                        msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                                        ' Fifteen fields give 15 / 5 - 1 = 2, so three
                                        ' NormResourceItem elements.
                                        For r = 0 To msg1.Length / 5 - 1
                                            writer.WriteStartElement("NormResourceItem")
                                            writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                            writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                            writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                            writer.WriteEndElement()
                                        Next
                                        writer.WriteEndElement()
                                    Next
                                End If
                                writer.WriteEndElement()
                        End Select
                    Next
                    ' Closes the first-level title opened in Case 0 of this walk.
                    writer.WriteEndElement()
                ' A bill directly under the electromechanical head, written with its norms.
                Case 1
                    If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                    msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                    writer.WriteStartElement("ElectromechanicalBill")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                    writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                    writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                    writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                    writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)


                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' Node of this bill in m_Root, taken at the row plus one.
                    tempnode1 = m_Root.FindNode(tbz + 1)
                    If tempnode1.Nodes.Count() > 0 Then
                        For m = 1 To tempnode1.Nodes.Count()
                            allnums = allnums + 1
                            tkz = tempnode1.Nodes(m).AbsIndex - 1
                            msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                            writer.WriteStartElement("ElectromechanicalNorm")
                            writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                            writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                            writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                            writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                            writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                            writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                            writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                            writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                            writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                            writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                            msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                            ' Same grouping rule as the other norm resource lists.
                            For r = 0 To msg1.Length / 5 - 1
                                writer.WriteStartElement("NormResourceItem")
                                writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                writer.WriteEndElement()
                            Next
                            writer.WriteEndElement()
                        Next
                    End If
                    writer.WriteEndElement()
            End Select
        Next
        ' Closes the head ElectromechanicalTitle and then ElectromechanicaTable.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' The metal-structure section is found by head tag 11 (安吉: 3) and written with
        ' MetalTitle, MetalBill and MetalNorm elements, in the same three-level layout as the
        ' construction section.
        writer.WriteStartElement("MetalTable")
        ProgressBar1.Value = 60
        ListBox1.Items.Add("金属结构设备及安装工程")
        Me.Refresh()
        For i = 2 To grid.Rows - 1
            If grid.Cell(i, 21).Tag = "11" Or grid.Cell(i, 21).Tag = "3" Then
                writer.WriteStartElement("MetalTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(i, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(i, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(i, 6).Text)
                writer.WriteAttributeString("Total", grid.Cell(i, 17).Text)
                writer.WriteAttributeString("Remark", grid.Cell(i, 20).Text)
                ' The metal head's m_Root node; the walk below starts from its children.
                xmlNode = m_Root.FindNode(i + 1)
                Exit For
            End If
        Next
        ' Each level recomputes tbz from its own parent's child list. Overwriting tbz inside a
        ' nested loop therefore does not disturb the outer loop, which reads its next child
        ' afresh.
        For j = 1 To xmlNode.Nodes.Count()
            tbz = xmlNode.Nodes(j).AbsIndex - 1
            tkz = 0
            ' The first-level metal children are classified with both the bill test and the
            ' class-2 test.
            If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 1
            ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                tkz = 2
            End If
            Select Case tkz
                Case 0
                    writer.WriteStartElement("MetalTitle")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' xmlNode1 is found from tbz before the k loop overwrites tbz with the rows of
                    ' its children.
                    xmlNode1 = m_Root.FindNode(tbz + 1)
                    For k = 1 To xmlNode1.Nodes.Count()
                        tbz = xmlNode1.Nodes(k).AbsIndex - 1
                        tkz = 0
                        ' Second-level metal rows get the same two tests as the first level.
                        If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                            tkz = 1
                        ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                            tkz = 2
                        End If
                        Select Case tkz
                            Case 0
                                writer.WriteStartElement("MetalTitle")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' xmlNode2 is taken before the l loop reuses tbz.
                                xmlNode2 = m_Root.FindNode(tbz + 1)
                                For l = 1 To xmlNode2.Nodes.Count()
                                    tbz = xmlNode2.Nodes(l).AbsIndex - 1
                                    tkz = 0
                                    If (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And Not (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 1
                                    ElseIf (grid.Cell(tbz, 5).Text <> "") And (grid.Cell(tbz, 6).Text <> "") And (grid.Cell(tbz, 12).Text <> "") And (DEMC(grid.Cell(tbz, 23).Text)) Then
                                        tkz = 2
                                    End If
                                    Select Case tkz
                                        Case 0
                                            writer.WriteStartElement("MetalTitle")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            writer.WriteEndElement()
                                        Case 1
                                            ' An empty column 25 is again filled in the grid
                                            ' itself before splitting.
                                            If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                            msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                            writer.WriteStartElement("MetalBill")
                                            writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                            writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                            writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                            writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                            writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                                            ' Formulas is written only for the deepest metal
                                            ' bills, from the column-38 tag.
                                            writer.WriteAttributeString("Formulas", grid.Cell(tbz, 38).Tag)
                                            writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                                            writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                            writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                            writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                            writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)

                                            writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                            ' Norms of the bill are its m_Root children, written
                                            ' as MetalNorm elements.
                                            tempnode1 = m_Root.FindNode(tbz + 1)
                                            If tempnode1.Nodes.Count() > 0 Then
                                                For m = 1 To tempnode1.Nodes.Count()
                                                    allnums = allnums + 1
                                                    tkz = tempnode1.Nodes(m).AbsIndex - 1
                                                    msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                                    writer.WriteStartElement("MetalNorm")
                                                    writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                                    writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                                    writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                                    ' The norm Unit is the text of column 28 followed by
                                                    ' that of column 10.
                                                    writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                                    writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                                    writer.WriteAttributeString("Rate", grid.Cell(tkz, 15).Text)
                                                    writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)

                                                    writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                                    writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                                                    writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                                    msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                                                    ' Column 31 resource groups of five: fields 0, 2 and
                                                    ' 3 are written, and an empty cell writes none.
                                                    For r = 0 To msg1.Length / 5 - 1
                                                        writer.WriteStartElement("NormResourceItem")
                                                        writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                                        writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                                        writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                                        writer.WriteEndElement()
                                                    Next
                                                    writer.WriteEndElement()
                                                Next
                                            End If
                                            writer.WriteEndElement()
                                    End Select
                                Next
                                ' Closes the second-level MetalTitle.
                                writer.WriteEndElement()
                            ' A bill one level under a title is written with its norms, like the
                            ' deepest bills.
                            Case 1
                                If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                                msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                                writer.WriteStartElement("MetalBill")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                                writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                                writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                                writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                                writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                                writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                                writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)

                                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                                ' This bill's m_Root node; its children are the norm rows.
                                tempnode1 = m_Root.FindNode(tbz + 1)
                                If tempnode1.Nodes.Count() > 0 Then
                                    For m = 1 To tempnode1.Nodes.Count()
                                        allnums = allnums + 1
                                        tkz = tempnode1.Nodes(m).AbsIndex - 1
                                        msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                                        writer.WriteStartElement("MetalNorm")
                                        writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                        writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                        writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                        writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                                        writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                                        writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                                        writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                                        writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                        writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                                        writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                        msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                                        ' Same five-field grouping rule as the other metal norms.
                                        For r = 0 To msg1.Length / 5 - 1
                                            writer.WriteStartElement("NormResourceItem")
                                            writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                            writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                            writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                            writer.WriteEndElement()
                                        Next
                                        writer.WriteEndElement()
                                    Next
                                End If
                                writer.WriteEndElement()
                        End Select
                    Next
                    ' Closes the first-level MetalTitle.
                    writer.WriteEndElement()
                ' A bill directly under the metal head.
                Case 1
                    If grid.Cell(tbz, 25).Text = "" Then grid.Cell(tbz, 25).Text = ",,,,,,,,,,,"
                    msg1 = Split(grid.Cell(tbz, 25).Text, ",")
                    writer.WriteStartElement("MetalBill")
                    writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                    writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                    writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                    writer.WriteAttributeString("Attr", grid.Cell(tbz, 7).Text)
                    writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                    writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)

                    writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                    writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                    writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                    writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)

                    writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                    ' Node of the bill at the row plus one, whose children become MetalNorm
                    ' elements.
                    tempnode1 = m_Root.FindNode(tbz + 1)
                    If tempnode1.Nodes.Count() > 0 Then
                        For m = 1 To tempnode1.Nodes.Count()
                            allnums = allnums + 1
                            tkz = tempnode1.Nodes(m).AbsIndex - 1
                            msg1 = Split(grid.Cell(tkz, 27).Text, ",")
                            writer.WriteStartElement("MetalNorm")
                            writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                            writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                            writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                            writer.WriteAttributeString("Unit", grid.Cell(tkz, 28).Text + grid.Cell(tkz, 10).Text)
                            writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)

                            writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                            writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                            writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                            writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)

                            writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                            msg1 = Split(grid.Cell(tkz, 31).Text, ",")
                            ' Resource groups of five again; a trailing partial group is covered
                            ' by the rounding of the bound.
                            For r = 0 To msg1.Length / 5 - 1
                                writer.WriteStartElement("NormResourceItem")
                                writer.WriteAttributeString("Code", msg1(r * 5 + 0))
                                writer.WriteAttributeString("Quantity", msg1(r * 5 + 2))
                                writer.WriteAttributeString("Rate", msg1(r * 5 + 3))
                                writer.WriteEndElement()
                            Next
                            writer.WriteEndElement()
                        Next
                    End If
                    writer.WriteEndElement()
            End Select
        Next
        ' Closes the head MetalTitle and then MetalTable.
        writer.WriteEndElement()
        writer.WriteEndElement()


        ' The measures section is walked by position only. The head (tag "4") and the next two
        ' levels are always written as MeasureNodeTitle elements, with no bill test, and the third
        ' level as MeasureNodeItem leaves.
        writer.WriteStartElement("MeasureNodeTable")
        ProgressBar1.Value = 70
        ListBox1.Items.Add("措施项目")
        Me.Refresh()
        For i = 2 To grid.Rows - 1
            ' The head is the first row whose column-21 tag is "4", as QD_CSXM set it; the head
            ' element carries Unit but no Quantity.
            If grid.Cell(i, 21).Tag = "4" Then
                writer.WriteStartElement("MeasureNodeTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(i, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(i, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(i, 6).Text)
                writer.WriteAttributeString("Unit", grid.Cell(i, 10).Text)
                writer.WriteAttributeString("Total", grid.Cell(i, 17).Text)
                writer.WriteAttributeString("Remark", grid.Cell(i, 20).Text)
                xmlNode = m_Root.FindNode(i + 1)
                Exit For
            End If
        Next
        ' The loop would run zero times anyway; with no children, only the head element is
        ' written.
        If xmlNode.Nodes.Count() > 0 Then
            For j = 1 To xmlNode.Nodes.Count()
                tbz = xmlNode.Nodes(j).AbsIndex - 1
                ' First-level measure titles carry Quantity, Price and SBPrice as well, read from
                ' the same columns as bills elsewhere.
                writer.WriteStartElement("MeasureNodeTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                ' xmlNode1 is looked up before the k loop reuses tbz for its children.
                xmlNode1 = m_Root.FindNode(tbz + 1)
                If xmlNode1.Nodes.Count() > 0 Then
                    For k = 1 To xmlNode1.Nodes.Count()
                        tbz = xmlNode1.Nodes(k).AbsIndex - 1
                        ' Second-level rows are also written as titles, whatever their content.
                        writer.WriteStartElement("MeasureNodeTitle")
                        writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                        writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                        writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                        writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                        writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                        writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                        writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                        writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                        writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                        writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                        xmlNode2 = m_Root.FindNode(tbz + 1)
                        ' Items under a second-level title are written only when that title has
                        ' m_Root children and the column-20 tag of the row after it is "1". Every
                        ' row the import adds gets tag 1 in column 20, so for imported data the
                        ' test comes down to having children.
                        If (xmlNode2.Nodes.Count() > 0) And (grid.Cell(tbz + 1, 20).Tag = "1") Then


                            For l = 1 To xmlNode2.Nodes.Count()
                                ' tkz is used only as a row index in this section, since no
                                ' classification is made here.
                                tkz = xmlNode2.Nodes(l).AbsIndex - 1
                                writer.WriteStartElement("MeasureNodeItem")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                writer.WriteAttributeString("Unit", grid.Cell(tkz, 10).Text)
                                writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)
                                writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                                writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                ' Each item is a leaf element closed right after its attributes.
                                writer.WriteEndElement()
                            Next
                        End If
                        ' Closes the second-level title, with its items, if any, inside it.
                        writer.WriteEndElement()

                    Next
                End If
                ' Closes the first-level title after all of its second-level titles.
                writer.WriteEndElement()
            Next
        End If
        ' Closes the head MeasureNodeTitle and then MeasureNodeTable.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' Same structure as the measures section, with Other element names and the head found by
        ' tag "5" from QD_QTQD.
        writer.WriteStartElement("OtherNodeTable")
        ProgressBar1.Value = 80
        ListBox1.Items.Add("其他项目")
        Me.Refresh()
        For i = 2 To grid.Rows - 1
            If grid.Cell(i, 21).Tag = "5" Then
                writer.WriteStartElement("OtherNodeTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(i, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(i, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(i, 6).Text)
                writer.WriteAttributeString("Unit", grid.Cell(i, 10).Text)
                writer.WriteAttributeString("Total", grid.Cell(i, 17).Text)
                writer.WriteAttributeString("Remark", grid.Cell(i, 20).Text)
                xmlNode = m_Root.FindNode(i + 1)
                Exit For
            End If
        Next
        ' With no children under the head, only the head element is written.
        If xmlNode.Nodes.Count() > 0 Then
            For j = 1 To xmlNode.Nodes.Count()
                ' First-level rows are written as OtherNodeTitle regardless of whether the import
                ' treated them as titles or leaves.
                tbz = xmlNode.Nodes(j).AbsIndex - 1
                writer.WriteStartElement("OtherNodeTitle")
                writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                ' xmlNode1 is looked up before tbz is reused for the children.
                xmlNode1 = m_Root.FindNode(tbz + 1)
                If xmlNode1.Nodes.Count() > 0 Then
                    For k = 1 To xmlNode1.Nodes.Count()
                        tbz = xmlNode1.Nodes(k).AbsIndex - 1
                        writer.WriteStartElement("OtherNodeTitle")
                        writer.WriteAttributeString("OrdCode", grid.Cell(tbz, 3).Text)
                        writer.WriteAttributeString("Code", grid.Cell(tbz, 5).Text)
                        writer.WriteAttributeString("Name", grid.Cell(tbz, 6).Text)
                        writer.WriteAttributeString("Unit", grid.Cell(tbz, 10).Text)
                        writer.WriteAttributeString("Quantity", grid.Cell(tbz, 12).Text)
                        writer.WriteAttributeString("Price", grid.Cell(tbz, 15).Text)
                        writer.WriteAttributeString("Total", grid.Cell(tbz, 17).Text)
                        writer.WriteAttributeString("SBPrice", grid.Cell(tbz, 16).Text)
                        writer.WriteAttributeString("SBTotal", grid.Cell(tbz, 18).Text)
                        writer.WriteAttributeString("Remark", grid.Cell(tbz, 20).Text)
                        xmlNode2 = m_Root.FindNode(tbz + 1)
                        ' Leaves under a second-level title are written only if it has children
                        ' and the next row's column-20 tag is "1", the value every imported row
                        ' has.
                        If (xmlNode2.Nodes.Count() > 0) And (grid.Cell(tbz + 1, 20).Tag = "1") Then
                            For l = 1 To xmlNode2.Nodes.Count()
                                tkz = xmlNode2.Nodes(l).AbsIndex - 1
                                writer.WriteStartElement("OtherNodeItem")
                                writer.WriteAttributeString("OrdCode", grid.Cell(tkz, 3).Text)
                                writer.WriteAttributeString("Code", grid.Cell(tkz, 5).Text)
                                writer.WriteAttributeString("Name", grid.Cell(tkz, 6).Text)
                                writer.WriteAttributeString("Unit", grid.Cell(tkz, 10).Text)
                                writer.WriteAttributeString("Quantity", grid.Cell(tkz, 12).Text)
                                writer.WriteAttributeString("Price", grid.Cell(tkz, 15).Text)
                                writer.WriteAttributeString("Total", grid.Cell(tkz, 17).Text)
                                writer.WriteAttributeString("SBPrice", grid.Cell(tkz, 16).Text)
                                writer.WriteAttributeString("SBTotal", grid.Cell(tkz, 18).Text)
                                writer.WriteAttributeString("Remark", grid.Cell(tkz, 20).Text)
                                writer.WriteEndElement()
                            Next
                        End If
                        ' Closes the second-level OtherNodeTitle.
                        writer.WriteEndElement()
                    Next
                End If
                writer.WriteEndElement()
            Next
        End If
        ' Closes the head OtherNodeTitle and then OtherNodeTable.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' The resource summary reads three grids in turn: FCLK.GRID1, FHNTK.BG_HNT and FJXK.GRID1.
        ' It includes only rows whose column-15 value is above zero.
        writer.WriteStartElement("ResourceSumTable")
        ProgressBar1.Value = 100
        ListBox1.Items.Add("工料机汇总")
        Me.Refresh()
        ' tbnum counts written items across all three grids, starting at 0. OrdCode therefore runs
        ' 1, 2, 3 … without restarting per grid: two qualifying rows in the first grid and one in
        ' the second give 1, 2 and 3.
        Dim tbnum As Int64
        Dim grid1 As FlexCell.Grid = FCLK.GRID1
        For i = 1 To grid1.Rows - 1
            ' Rows whose column-15 value is zero or below are left out.
            If grid1.Cell(i, 15).DoubleValue > 0 Then
                writer.WriteStartElement("ResourceSumItem")
                writer.WriteAttributeString("OrdCode", tbnum + 1)
                writer.WriteAttributeString("Code", grid1.Cell(i, 1).Text)
                writer.WriteAttributeString("Name", grid1.Cell(i, 2).Text)
                writer.WriteAttributeString("Spec", grid1.Cell(i, 3).Text)
                writer.WriteAttributeString("Unit", grid1.Cell(i, 4).Text)
                ' MaterialsBC and LimitedPrice come from DoubleValue, not Text, so they are
                ' written as the number converted to a string instead of as the grid's displayed
                ' text.
                writer.WriteAttributeString("MaterialsBC", grid1.Cell(i, 6).DoubleValue)
                writer.WriteAttributeString("LimitedPrice", grid1.Cell(i, 7).DoubleValue)
                writer.WriteAttributeString("Price", grid1.Cell(i, 8).Text)
                writer.WriteAttributeString("Rate", grid1.Cell(i, 9).Text)
                writer.WriteAttributeString("TaxPrice", grid1.Cell(i, 10).Text)
                writer.WriteAttributeString("Quantity", grid1.Cell(i, 15).Text)
                ' IsZc is "True" only when column 18 reads exactly "1"; any other text gives
                ' "False".
                If (grid1.Cell(i, 18).Text = "1") Then
                    writer.WriteAttributeString("IsZc", "True")
                Else
                    writer.WriteAttributeString("IsZc", "False")
                End If

                writer.WriteAttributeString("Remark", grid1.Cell(i, 25).Text)
                ' The number DM.gljfl returns for the code in column 1 picks ResourceType: 10
                ' gives 1; 20, 24, 40, 41 and 50 give 2; 21, 22, 23, 26, 27, 31, 32 and 33 give 5.
                ' Any other value matches no Case, so restype keeps the value from the previous
                ' written row, or 0 before the first match.
                Select Case (DM.gljfl(grid1.Cell(i, 1).Text))
                    Case 10
                        restype = 1
                    Case 20, 24, 40, 41, 50
                        restype = 2
                    Case 21, 22, 23, 26, 27, 31, 32, 33
                        restype = 5
                End Select
                writer.WriteAttributeString("ResourceType", restype)
                ' Incremented only for written rows, so skipped rows leave no gap in OrdCode.
                tbnum += 1
                writer.WriteEndElement()
            End If
        Next
        grid1 = Nothing
        ' The second grid continues the same numbering.
        grid1 = FHNTK.BG_HNT
        For i = 1 To grid1.Rows - 1
            If grid1.Cell(i, 15).DoubleValue > 0 Then
                writer.WriteStartElement("ResourceSumItem")
                writer.WriteAttributeString("OrdCode", tbnum + 1)
                writer.WriteAttributeString("Code", grid1.Cell(i, 1).Text)
                ' Name is read from column 3 in this grid, not column 2 as in the first grid.
                writer.WriteAttributeString("Name", grid1.Cell(i, 3).Text)
                ' Spec joins columns 4 to 7 with hyphens: "A", "B", "C" and "D" give "A-B-C-D".
                ' Empty columns still leave their hyphens, so only "A" gives "A---".
                writer.WriteAttributeString("Spec", (grid1.Cell(i, 4).Text & "-" & grid1.Cell(i, 5).Text) & "-" & grid1.Cell(i, 6).Text & "-" & grid1.Cell(i, 7).Text)
                writer.WriteAttributeString("Unit", grid1.Cell(i, 8).Text)
                writer.WriteAttributeString("MaterialsBC", grid1.Cell(i, 10).DoubleValue)
                writer.WriteAttributeString("LimitedPrice", "")
                writer.WriteAttributeString("Price", grid1.Cell(i, 8).Text)
                writer.WriteAttributeString("Rate", "")
                writer.WriteAttributeString("TaxPrice", "")
                writer.WriteAttributeString("Quantity", grid1.Cell(i, 15).Text)
                writer.WriteAttributeString("IsZc", "False")
                writer.WriteAttributeString("Remark", "")
                ' This grid's rows always get ResourceType "2" and IsZc "False", without
                ' consulting DM.gljfl.
                writer.WriteAttributeString("ResourceType", "2")
                ' Column 12 holds the item's components in groups of three: code, quantity, rate.
                ' Nine fields give 9 / 3 - 1 = 2, so three ResourceItem elements. An empty cell
                ' splits to one field, the bound rounds to -1, and none is written.
                msg1 = Split(grid1.Cell(i, 12).Text, ",")
                For r = 0 To msg1.Length / 3 - 1
                    writer.WriteStartElement("ResourceItem")
                    writer.WriteAttributeString("Code", msg1((r * 3) + 0))
                    writer.WriteAttributeString("Quantity", msg1((r * 3) + 1))
                    writer.WriteAttributeString("Rate", msg1((r * 3) + 2))
                    writer.WriteEndElement()
                Next
                tbnum += 1
                writer.WriteEndElement()
            End If
        Next
        grid1 = Nothing
        ' The third grid also continues the shared numbering; its rows always get ResourceType
        ' "4".
        grid1 = FJXK.GRID1
        For i = 1 To grid1.Rows - 1
            If grid1.Cell(i, 15).DoubleValue > 0 Then
                writer.WriteStartElement("ResourceSumItem")
                writer.WriteAttributeString("OrdCode", tbnum + 1)
                writer.WriteAttributeString("Code", grid1.Cell(i, 1).Text)
                writer.WriteAttributeString("Name", grid1.Cell(i, 2).Text)
                writer.WriteAttributeString("Spec", grid1.Cell(i, 3).Text)
                writer.WriteAttributeString("Unit", grid1.Cell(i, 4).Text)
                writer.WriteAttributeString("MaterialsBC", grid1.Cell(i, 6).DoubleValue)
                writer.WriteAttributeString("LimitedPrice", grid1.Cell(i, 7).DoubleValue)
                writer.WriteAttributeString("Price", grid1.Cell(i, 8).Text)
                writer.WriteAttributeString("Rate", "")
                writer.WriteAttributeString("TaxPrice", "")
                writer.WriteAttributeString("Quantity", grid1.Cell(i, 15).Text)
                writer.WriteAttributeString("IsZc", "False")
                writer.WriteAttributeString("Remark", "")

                writer.WriteAttributeString("ResourceType", "4")
                ' Column 11 is read only when it is not empty. It must then hold at least three
                ' comma-separated fields, or msg1(2) is out of range. AZCXF is the last field:
                ' the 安装拆卸费 in every mode (fourth of four, third of three).
                If grid1.Cell(i, 11).Text <> "" Then
                    msg1 = Split(grid1.Cell(i, 11).Text, ",")
                    ' The values become attributes of one YLFYItem element nested inside the
                    ' ResourceSumItem, written before any ResourceItem.
                    writer.WriteStartElement("YLFYItem")
                    writer.WriteAttributeString("JBZJF", msg1(0))
                    writer.WriteAttributeString("DXLF", msg1(1))
                    writer.WriteAttributeString("JCXXLF", msg1(2))
                    writer.WriteAttributeString("AZCXF", msg1(UBound(msg1)))
                    writer.WriteEndElement()
                End If
                ' Column 12 here holds code and quantity pairs, read only when the cell is not
                ' empty.
                If grid1.Cell(i, 12).Text <> "" Then
                    msg1 = Split(grid1.Cell(i, 12).Text, ",")
                    ' "a,1.5,b,2" splits into four fields, and 4 / 2 - 1 = 1, so two ResourceItem
                    ' elements with Code and Quantity and no Rate.
                    For r = 0 To msg1.Length / 2 - 1
                        writer.WriteStartElement("ResourceItem")
                        writer.WriteAttributeString("Code", msg1((r * 2) + 0))
                        writer.WriteAttributeString("Quantity", msg1((r * 2) + 1))
                        writer.WriteEndElement()
                    Next
                End If

                tbnum += 1
                writer.WriteEndElement()
            End If
        Next
        grid1 = Nothing
        ' Closes ResourceSumTable after all three grids have been written.
        writer.WriteEndElement()
        writer.Flush()
        Finally
        ' Finally closes the writer and its file on success and failure alike. An exception still
        ' propagates to Button2's handler and leaves a partly written file at the chosen path.
        writer.Close()
        End Try
        grid = Nothing


    End Sub
    ''' <summary>
    ''' Builds a sum expression from the column-43 numbers that cgqd assigned. For a bill row it
    ''' joins, in m_Root child order, the numbers of the children DEMC accepts; children numbered 3
    ''' and 4 give "(3)+(4)". It returns an empty string when the row is not a bill, when no child
    ''' is accepted, or when there is no m_Root node for the row.
    ''' </summary>
    Public Function GetCom_Formula(ARow As Integer) As String
        Dim xmlNode As Node
        Dim Num1 As Integer, Num2 As Integer
        Dim xmlNode1 As Node
        Dim Num3 As Double
        Dim Gldy As String = ""
        Dim grid As FlexCell.Grid
        grid = FXMQD.GridM

        Num1 = ARow
        ' A row whose column-23 text is "引用单价" and whose column-15 tag is non-zero refers to
        ' another row. The tag is compared with each row's column-2 tag, the identifier the import
        ' stores, and the first match supplies the children. Without a match, Num1 stays at ARow.
        If grid.Cell(ARow, 23).Text = "引用单价" And Val(grid.Cell(ARow, 15).Tag) <> 0 Then
            Num2 = grid.Cell(ARow, 15).Tag
            For i As Integer = 1 To grid.Rows - 1
                If Num2 = grid.Cell(i, 2).Tag Then
                    Num1 = i
                    Exit For
                End If
            Next i
        End If
        ' FindNode takes the row plus one, matching the row-to-node convention used by the export.
        xmlNode = m_Root.FindNode(Num1 + 1)
        If xmlNode Is Nothing Then
            Return Gldy
        End If

        ' The bill test is made on ARow itself, even when the children come from a referenced row.
        ' Columns 3, 6 and 12 must be non-empty, and DEMC must reject its column-23 text.
        If (grid.Cell(ARow, 3).Text <> "") And (grid.Cell(ARow, 6).Text <> "") And (grid.Cell(ARow, 12).Text <> "") And Not (DEMC(grid.Cell(ARow, 23).Text)) Then
            Num3 = grid.Cell(Num1, 12).DoubleValue
            For i As Integer = 1 To xmlNode.ChildrenCount()
                xmlNode1 = xmlNode.Nodes(i)
                ' Child slots that return Nothing are skipped rather than ending the loop.
                If xmlNode1 Is Nothing Then Continue For
                ' Only children DEMC accepts contribute; the others are passed over, so a bill
                ' with only rejected children yields "".
                If Not (DEMC(grid.Cell(xmlNode1.AbsIndex - 1, 23).Text)) Then Continue For
                If Gldy = "" Then
                    ' Every accepted child has a number after cgqd has run, since cgqd numbers
                    ' exactly the rows DEMC accepts. The first number opens the expression without
                    ' a leading plus.
                    Gldy = "(" & grid.Cell(xmlNode1.AbsIndex - 1, 43).Tag.ToString() & ")"
                Else
                    ' Later numbers are appended with "+", e.g. "(3)" followed by child 4 becomes
                    ' "(3)+(4)".
                    Gldy = Gldy & "+(" & grid.Cell(xmlNode1.AbsIndex - 1, 43).Tag.ToString() & ")"
                End If
            Next i
        Else
            ' A row that fails the bill test returns the empty string straight away.
            Return Gldy
        End If
        grid = Nothing
        Return Gldy
    End Function
End Class

' Edits one element of a chosen XML file across several grids, and looks up names for a nested
' list from an Access database. Button1 loads the file and lists the root's child names in Grid1.
' Picking one runs liet, which passes that element's A, B and C texts through Lglp into Grid2,
' Grid3 and Grid4. Button2 joins the grids back, stores them through Safer and saves. Grid2's
' third column holds a nested list that Grid2_Click shows in Grid5 and Button3 writes back.
' TextBox1 must hold the file path before any of these run.
Imports System.Xml
Imports FlexCell
Imports ADODB

Public Class ZDEHSK
    ''' <summary>
    ''' Shared by every handler. Button2 and liet reload it from TextBox1 each time, so they work on
    ''' the file as it is on disk. The resolver is cleared, so references to outside resources in
    ''' the file are not resolved on load.
    ''' </summary>
    Dim xmldoc As XmlDocument = New XmlDocument() With {.XmlResolver = Nothing}
    Dim nd As XmlNode = Nothing
    Dim ndx As XmlNode = Nothing
    Dim rtn As XmlNode
    ''' <summary>
    ''' cl opens CNN3 and CNN4 on each call and closes them at its end, so they are closed again
    ''' before the next call.
    ''' </summary>
    Dim CNN2 As ADODB.Connection = New ADODB.Connection
    Dim CNN3 As ADODB.Connection = New ADODB.Connection
    Dim CNN4 As ADODB.Connection = New ADODB.Connection

    ''' <summary>
    ''' Hides column 0 of Grid2 to Grid4, and turns column 2 of Grid2 and Grid3 into narrow
    ''' checkboxes headed "首选".
    ''' </summary>
    Private Sub ZDEHSK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With Grid2
            .Column(0).Visible = False
        End With

        With Grid3
            .Column(0).Visible = False
        End With
        With Grid4
            .Column(0).Visible = False
        End With
        With Grid2
            .Column(2).CellType = CellTypeEnum.CheckBox
            .Column(2).Width = 30
            .Cell(0, 2).Text = "首选"
        End With
        With Grid3
            .Column(2).CellType = CellTypeEnum.CheckBox
            .Column(2).Width = 30
            .Cell(0, 2).Text = "首选"
        End With
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, TextBox1 and Grid1 are left unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim thisFileOpen As New OpenFileDialog() '实例化文件窗口
        thisFileOpen.Title = "选择打开的工程"
        thisFileOpen.InitialDirectory = Application.StartupPath & "\定额库\"
        thisFileOpen.Filter = "garvidor(*.xml)|*.xml|all files(*.*)|*.*"
        thisFileOpen.FilterIndex = 1
        thisFileOpen.ShowReadOnly = True
        thisFileOpen.DefaultExt = "xml"
        If thisFileOpen.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = thisFileOpen.FileName
            xmldoc.Load(TextBox1.Text)
            Call IterateXmlNodes(xmldoc.DocumentElement)

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Per5 As String
        xmldoc.Load(TextBox1.Text)
        ' Row 0 is the header, so nothing is saved until a data row is selected.
        If Grid1.ActiveCell.Row < 1 Then Exit Sub
        ' The cell holds a child's LocalName, taken from IterateXmlNodes, and is used as a path
        ' relative to the root.
        nd = xmldoc.DocumentElement.SelectSingleNode(Grid1.ActiveCell.Text)
        If nd Is Nothing Then Exit Sub
        With Grid2


            ' Two rows (a,b,c) and (d,e,f) give "a│b│c│d│e│f". liet later splits this back into
            ' rows of three.
            Per5 = ""
            If .Rows > 0 Then
                For i = 1 To .Rows - 1
                    If Per5 = "" Then
                        Per5 = .Cell(i, 1).Text & "│" & .Cell(i, 2).Text & "│" & .Cell(i, 3).Text
                    Else
                        Per5 = Per5 & "│" & .Cell(i, 1).Text & "│" & .Cell(i, 2).Text & "│" & .Cell(i, 3).Text
                    End If
                Next
                ' The element must already have an A child. The joined string goes through Safer
                ' before it is stored.
                nd.SelectSingleNode("A").InnerText = Safer(Per5, mGetString_NMM)
            End If
        End With


        With Grid3


            Per5 = ""
            ' If only the header row remains, the old B text is kept rather than cleared.
            If .Rows > 1 Then
                For i = 1 To .Rows - 1

                    If Per5 = "" Then
                        Per5 = .Cell(i, 1).Text & "│" & .Cell(i, 2).Text & "│" & .Cell(i, 3).Text
                    Else
                        Per5 = Per5 & "│" & .Cell(i, 1).Text & "│" & .Cell(i, 2).Text & "│" & .Cell(i, 3).Text
                    End If
                Next
                nd.SelectSingleNode("B").InnerText = Safer(Per5, mGetString_NMM)
            End If
        End With



        With Grid4


            ' Grid4 has one data column, so its rows are joined with commas: rows "p" and "q" give
            ' "p,q".
            Per5 = ""
            If .Rows > 1 Then
                For i = 1 To .Rows - 1

                    If Per5 = "" Then
                        Per5 = .Cell(i, 1).Text
                    Else
                        Per5 = Per5 & "," & .Cell(i, 1).Text
                    End If

                Next
                nd.SelectSingleNode("C").InnerText = Safer(Per5, mGetString_NMM)
            End If
        End With
        ' Overwrites the file chosen in TextBox1.
        xmldoc.Save(TextBox1.Text)
        MsgBox("保存完成！")
    End Sub

    ''' <summary>
    ''' Resets Grid1 to its header row, then adds one row for each child node's LocalName. Redraw is
    ''' off during the fill and back on once it ends.
    ''' </summary>
    Private Sub IterateXmlNodes(ByVal father As XmlNode)
        With Grid1
            .AutoRedraw = False
            .Rows = 1
            For i = 1 To CShort(father.ChildNodes.Count)
                .AddItem(father.ChildNodes(i - 1).LocalName, True)
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Also bound to key events, so moving through Grid1 with the keyboard reloads the grids. Grid5
    ''' is emptied because it belonged to the previous item.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click, Grid1.KeyDown, Grid1.KeyUp
        liet()
        Grid5.Rows = 1
    End Sub
    Public Sub liet()
        Dim Per5 As String
        Dim Per1() As String
        Dim Per2() As String
        xmldoc.Load(TextBox1.Text)
        If Grid1.ActiveCell.Row > 0 Then
            nd = xmldoc.DocumentElement.SelectSingleNode(Grid1.ActiveCell.Text)

            ' Lglp is applied to each stored text, the reverse direction from the Safer call in
            ' Button2.
            Per5 = Lglp(nd.Item("A").InnerText, mGetString_NMM)

            Dim Per4 As String
            Per4 = Lglp(nd.Item("B").InnerText, mGetString_NMM)

            Dim Per6 As String
            Dim RES1() As String
            Per6 = Lglp(nd.Item("C").InnerText, mGetString_NMM)
            Dim k As Short, l As Short

            Per1 = Per5.Split("│".ToCharArray)
            Per2 = Per4.Split("│".ToCharArray)
            RES1 = Per6.Split(",".ToCharArray)

            With Grid2
                .Rows = 1
                If Per5 <> "" Then
                    ' The part count divided by three gives the row count: six parts give i = 0
                    ' and 1.
                    For i = 0 To Per1.Length / 3 - 1
                        .AddItem(Per1(i * 3) & vbTab & Per1(i * 3 + 1) & vbTab & Per1(i * 3 + 2), True)
                    Next
                End If
            End With
            With Grid3
                .Rows = 1
                If Per4 <> "" Then
                    For k = 0 To Per2.Length / 3 - 1
                        .AddItem(Per2(k * 3) & vbTab & Per2(k * 3 + 1) & vbTab & Per2(k * 3 + 2), True)
                    Next
                End If
            End With

            With Grid4
                .Rows = 1
                If Per6 <> "" Then
                    For l = 0 To RES1.Length - 1
                        .AddItem(RES1(l), True)
                    Next
                End If
            End With
        End If
    End Sub


    Private Sub ZDEHSK_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Each of the three group boxes gets one third of SplitContainer3's height.
        GroupBox1.Height = SplitContainer3.Height / 3
        GroupBox2.Height = SplitContainer3.Height / 3
        GroupBox3.Height = SplitContainer3.Height / 3
    End Sub

    Private Sub Grid2_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid2.Click
        Dim Per5 = Grid2.Cell(Grid2.ActiveCell.Row, 3).Text
        Dim RES1() As String
        Dim RES2() As String
        ' The cell holds segments split by "┆", each a comma list: "x,y,z┆p,q,r" gives two Grid5
        ' rows.
        RES1 = Per5.Split("┆".ToCharArray)

        With Grid5
            .Rows = 1
            If Per5 <> "" Then
            For i = 0 To RES1.Length - 1
                RES2 = RES1(i).Split(",".ToCharArray)
                ' Only the first three comma parts of a segment are shown. cl then fills column 4
                ' for every row.
                .AddItem(RES2(0) & vbTab & RES2(1) & vbTab & RES2(2), True)
            Next
            End If
            cl()
        End With

    End Sub
    Public Sub cl()
        ' A failing statement, such as a failed open or a field read with no matching record, is
        ' skipped, and the loop goes on to the next row.
        On Error Resume Next
        Dim Per10 As ADODB.Recordset = New ADODB.Recordset()

        CNN3.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & "浙江水利建筑.xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        '浙江造价数据库
        CNN4.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        '工程

        With Grid5
            For i = 1 To .Rows - 1
                ' The value from DM.gljfl for the code in column 1 chooses the table to search.
                ' Values outside both Case lists leave the row's column 4 untouched.
                Select Case DM.gljfl(.Cell(i, 1).Text)
                    Case 10, 20, 21, 22, 23, 24, 50
                        ' Single quotes are doubled so the code can sit inside the SQL string
                        ' literal.
                        strSQL = "select 名称,规格,单位 from  材料库   where   电算号='" & Replace(Trim(.Cell(i, 1).Text), "'", "''") & "'"
                        ' The one recordset is reused for every row, so it is closed before being
                        ' opened again.
                        If Per10.State = 1 Then
                            Per10.Close()
                        End If
                        Per10.Open(strSQL, CNN3)
                        ' Column 4 shows the name followed by the specification.
                        .Cell(i, 4).Text = Per10.Fields("名称").Value & Per10.Fields("规格").Value

                    Case 30, 31, 32, 33
                        strSQL = "select 名称,单位,规格 from  机械库   where   电算号='" & Replace(Trim(.Cell(i, 1).Text), "'", "''") & "'"

                        If Per10.State = 1 Then
                            Per10.Close()
                        End If
                        Per10.Open(strSQL, CNN3)

                        .Cell(i, 4).Text = Per10.Fields("名称").Value & Per10.Fields("规格").Value
                End Select
            Next
        End With
        Per10.Close()
        CNN3.Close()
        CNN4.Close()

    End Sub
    ''' <summary>
    ''' Does the reverse of Grid2_Click: Grid5 rows go back into column 3 of the current Grid2 row.
    ''' The change reaches the file only when Button2 saves.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Per3 As String

        With Grid5
            For i = 1 To .Rows - 1
                If i = 1 Then
                    Per3 = .Cell(i, 1).Text & "," & .Cell(i, 2).Text & "," & .Cell(i, 3).Text
                Else
                    Per3 = Per3 & "┆" & .Cell(i, 1).Text & "," & .Cell(i, 2).Text & "," & .Cell(i, 3).Text
                End If

            Next
        End With
        Grid2.Cell(Grid2.ActiveCell.Row, 3).Text = Per3
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' Shows the Lglp result of TextBox2 on every edit. Button4 applies Safer to TextBox3, so
        ' the two directions can be compared.
        TextBox3.Text = Lglp(TextBox2.Text, mGetString_NMM)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        TextBox4.Text = Safer(TextBox3.Text, mGetString_NMM)
    End Sub

    Private Sub 增加行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 增加行ToolStripMenuItem.Click
        ' Adds an empty row at the end, ready for the next save.
        Grid2.Rows += 1
    End Sub

    Private Sub 增加行ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 增加行ToolStripMenuItem1.Click
        ' Adds an empty row to Grid5, which Button3 then includes when writing back.
        Grid5.Rows += 1
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

    End Sub
End Class

' Moves project-list data between the tree grid FXMQD.GridM and two tables of a Jet database whose
' path is lj, in both directions. On load, each table is read into a fresh DataSet and bound to a
' FlexCell grid: td_ManageNode to Grid2, td_BudgetNode to Grid1. When lx is 2, the grids are then
' filled from GridM and written back through a command builder. Button3 rebuilds GridM from Grid1,
' and Button1 rebuilds it straight from the database with ADODB, one td_ManageNode id at a time.
' Tree depth and three-digit index codes convert both ways: a level-L node gets L-1 groups, and
' code length / 3 + 1 gives the level back.
Imports System.Data.OleDb
Imports ADODB
Imports System.Drawing.Printing
Imports System.Xml
Imports FlexCell

Public Class DZBS_OUT_QZ
    ''' <summary>
    ''' Path of the Jet database file; it is appended to every connection string in this class.
    ''' </summary>
    Public lj As String
    ''' <summary>
    ''' Load fills and saves both tables from GridM only when this is 2.
    ''' </summary>
    Public lx As Short
    ''' <summary>
    ''' Shared by GetDataSet and DataSave: each GetDataSet replaces both this adapter and myDataSet,
    ''' so a save writes through the adapter of the most recent load.
    ''' </summary>
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentRow As Integer
    Private intCurrentCol As Integer
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Reloaded from Stpath by each routine that needs the project id, so the id is read from the
    ''' file as it is at that call.
    ''' </summary>
    Dim xmldoc As New XmlDocument

    ''' <summary>
    ''' Order matters: the td_ManageNode save inside xmhzb must run before the second GetDataSet
    ''' call, because that call replaces the adapter and DataSet that DataSave uses.
    ''' </summary>
    Private Sub DZBS_QZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetDataSet("td_ManageNode", "mano_Idx")
        Grid2.SetDataBinding(myDataSet.Tables("td_ManageNode").DefaultView)
        Grid2.NullText = ""
        If lx = 2 Then
            xmhzb()
        End If

        GetDataSet("td_BudgetNode", "buno_IdxCode")
        Grid1.SetDataBinding(myDataSet.Tables("td_BudgetNode").DefaultView)
        Grid1.NullText = ""
        If lx = 2 Then
            xmqd()
        End If

    End Sub

    ''' <summary>
    ''' Builds the query by joining the table name and sort column into the SQL text, and fills a
    ''' new DataSet under the table's name. The adapter keeps this SELECT, so DataSave can derive
    ''' its commands from it after the connection is closed.
    ''' </summary>
    Private Sub GetDataSet(ByRef table As String, ByVal px As String)
        Dim myConnection As System.Data.OleDb.OleDbConnection
        myConnection = New System.Data.OleDb.OleDbConnection()
        myConnection.ConnectionString = "Provider = Microsoft.Jet.OLEDB.4.0; Data Source = " & lj
        myConnection.Open()
        myDataSet = New DataSet
        myDataAdapter = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM " & table & " order by " & px & " asc", myConnection)
        myDataAdapter.Fill(myDataSet, table)
        myConnection.Close()
    End Sub
    ''' <summary>
    ''' The command builder derives DELETE, UPDATE and INSERT from the adapter's SELECT, which needs
    ''' the table to return a key column. On success the DataSet and adapter are disposed, so
    ''' GetDataSet must run again before another save. On failure both are kept and the error text
    ''' is shown.
    ''' </summary>
    Private Sub DataSave(ByVal table As String)
        Dim c As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(myDataAdapter)
        myDataAdapter.DeleteCommand = c.GetDeleteCommand
        myDataAdapter.UpdateCommand = c.GetUpdateCommand
        myDataAdapter.InsertCommand = c.GetInsertCommand
        Try
            'The connection is automatically opened.
            myDataAdapter.Update(myDataSet.Tables(table))
        Catch exp As System.Exception
            c.Dispose()
            MsgBox(exp.ToString, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        c.Dispose()
        myDataSet.Dispose()
        myDataAdapter.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one root row of type 1 with code "001" and sequence 0, then one type-2 row per
    ''' level-2 node of GridM, numbered by j. For the second row j is 2, so its code is "001" &amp;
    ''' "001" = "001001" and its sequence is 1. Rows are addressed by j right after AddNew, which
    ''' assumes td_ManageNode started with no rows.
    ''' </summary>
    Private Sub xmhzb()
        Try
            Module1.j = 1
            xmldoc.Load(Stpath)
            Dim projectid As String = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID").InnerText
            With FXMQD.GridM
                Grid2.ListManager.AddNew()
                Grid2.Cell(1, 1).Text = projectid
                Grid2.Cell(1, 2).Text = "00000000-0000-0000-0000-000000000000"
                Grid2.Cell(1, 4).Text = "001"
                Grid2.Cell(1, 5).Text = j - 1
                Grid2.Cell(1, 7).Text = GetPValuebyCode("GCMC")
                Grid2.Cell(1, 8).Text = "1"
                Dim a As Node
                For Module1.i = 1 To .Rows - 1
                    ' Node numbering runs one ahead of the grid row, so grid row i is node i + 1.
                    a = m_Root.FindNode(Module1.i + 1)
                    If a.Level = 2 Then
                        j = j + 1
                        Grid2.ListManager.AddNew()
                        Grid2.Cell(j, 1).Text = projectid
                        Grid2.Cell(j, 2).Text = .Cell(Module1.i, 1).Tag
                        ' Each level-2 row points at the id held in the tag of GridM row 1.
                        Grid2.Cell(j, 3).Text = .Cell(1, 1).Tag
                        Grid2.Cell(j, 4).Text = "001" & Microsoft.VisualBasic.Format(j - 1, "000")
                        Grid2.Cell(j, 5).Text = j - 1
                        Grid2.Cell(j, 6).Text = .Cell(Module1.i, 3).Text
                        Grid2.Cell(j, 7).Text = .Cell(Module1.i, 6).Text
                        Grid2.Cell(j, 8).Text = "2"
                    End If
                Next Module1.i
            End With
            ' Commits the pending grid edit into the bound table so that Update sees the last row
            ' added.
            Grid2.EndCurrentEdit()
            DataSave("td_ManageNode") 'Save the data.
            MsgBox("项目汇总表已经生成", MsgBoxStyle.Exclamation)
        Catch er As Exception
            MsgBox(er.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each GridM row from row 2 onward into a td_BudgetNode row, then saves. A row is taken
    ''' only if it has an index or code and DEMC of column 23 is False. Column 2 takes qd, the tag
    ''' of the nearest level-2 row at or above; qd carries over between iterations for that reason.
    ''' </summary>
    Private Sub xmqd()
        Try
            xmldoc.Load(Stpath)
            Dim projectid As String = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID").InnerText
            Dim qd As String
            Module1.j = 0
            With Module4.FXMQD.GridM
                Dim a As Node
                ' Painting is off during the bulk fill and turned back on, with a Refresh, after
                ' the loop.
                Grid1.AutoRedraw = False
                For Module1.i = 2 To .Rows - 1
                    a = m_Root.FindNode(Module1.i + 1)
                    If a.Level = 2 Then
                        qd = .Cell(Module1.i, 1).Tag
                    End If
                    If .Cell(Module1.i, 3).Text + .Cell(Module1.i, 5).Text <> "" And DEMC(.Cell(Module1.i, 23).Text) = False Then
                        Grid1.ListManager.AddNew()

                        Module1.j = Module1.j + 1
                        Grid1.Cell(Module1.j, 1).Text = projectid
                        Grid1.Cell(Module1.j, 2).Text = qd
                        Grid1.Cell(Module1.j, 3).Text = .Cell(Module1.i, 1).Tag
                        If a.Level = 2 Then   '二级
                            Grid1.Cell(Module1.j, 4).Text = "00000000-0000-0000-0000-000000000000"
                        Else
                            ' The parent's AbsIndex minus one is its grid row, which inverts the i
                            ' + 1 offset used with FindNode.
                            Grid1.Cell(Module1.j, 4).Text = .Cell(a.Parent.AbsIndex - 1, 1).Tag
                        End If
                        If a.Level = 2 Then
                            ' A level-2 code is the key number alone; for example, key "N7" gives
                            ' "007".
                            Grid1.Cell(Module1.j, 5).Text = Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000")
                        Else
                            ' A node's code is its key number padded to three digits, with
                            ' ancestor numbers down to level 2 put in front. For example, a
                            ' level-4 node "N5" under "N2" under level-2 "N1" gives "001002005".
                            Dim idx As String = Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000")
                            Dim idxm As String = ""
                            For Module1.k = a.Level - 1 To 2 Step -1

                                ' Here a is moved up through the ancestors; it is not read again
                                ' before the next iteration reassigns it.
                                a = a.Parent
                                idxm = idxm.Insert(0, Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000"))
                            Next Module1.k

                            Grid1.Cell(Module1.j, 5).Text = idxm & idx
                        End If

                        Grid1.Cell(Module1.j, 6).Text = .Cell(Module1.i, 5).Text
                        Grid1.Cell(Module1.j, 7).Text = .Cell(Module1.i, 3).Text
                        If .Cell(Module1.i, 5).Text <> "" Then
                            ' Column 8 keeps at most the first 9 characters of the code.
                            Grid1.Cell(Module1.j, 8).Text = Microsoft.VisualBasic.Left(.Cell(Module1.i, 5).Text, 9)
                        End If

                        ' Type "2" marks rows with a unit, quantity or price filled; other rows
                        ' get "1".
                        If .Cell(Module1.i, 10).Text + .Cell(Module1.i, 12).Text + .Cell(Module1.i, 15).Text <> "" Then
                            Grid1.Cell(Module1.j, 9).Text = "2"
                        Else
                            Grid1.Cell(Module1.j, 9).Text = "1"
                        End If

                        Grid1.Cell(Module1.j, 10).Text = .Cell(Module1.i, 6).Text
                        Grid1.Cell(Module1.j, 11).Text = .Cell(Module1.i, 10).Text
                        Grid1.Cell(Module1.j, 12).Text = .Cell(Module1.i, 12).Text
                        Grid1.Cell(Module1.j, 13).Text = .Cell(Module1.i, 15).Text
                        Grid1.Cell(Module1.j, 14).Text = .Cell(Module1.i, 16).Text
                        Grid1.Cell(Module1.j, 15).Text = .Cell(Module1.i, 17).Text
                        Grid1.Cell(Module1.j, 16).Text = .Cell(Module1.i, 18).Text
                        ' GridM column 7 goes to Grid1 column 19; Grid1 columns 17 and 18 keep
                        ' whatever AddNew gave them.
                        Grid1.Cell(Module1.j, 19).Text = .Cell(Module1.i, 7).Text

                        Grid1.Cell(Module1.j, 20).Text = .Cell(Module1.i, 20).Text


                    End If
                Next Module1.i
                Grid1.AutoRedraw = True
                Grid1.Refresh()
            End With
            Grid1.EndCurrentEdit()
            ' Saves through the td_BudgetNode adapter created by the second GetDataSet call in
            ' Load.
            DataSave("td_BudgetNode") 'Save the data.
            MsgBox("项目清单表已经生成", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same mapping as xmqd for a GridM with a different column layout. The filter reads
    ''' columns 2, 3 and 15, column 2 gets the project id instead of a level-2 id, and the type test
    ''' reads columns 5 to 7. Unlike xmqd, it neither commits the edit nor saves.
    ''' </summary>
    Public Sub xz1()
        Try
            xmldoc.Load(Stpath)
            Dim projectid As String = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID").InnerText
            Dim qd As String
            Dim qdjl As String = ""
            Module1.j = 0
            With Module4.FXMQD.GridM
                Dim a As Node
                Grid1.AutoRedraw = False
                For Module1.i = 2 To .Rows - 1
                    a = m_Root.FindNode(Module1.i + 1)
                    If .Cell(Module1.i, 2).Text + .Cell(Module1.i, 3).Text <> "" And DEMC(.Cell(Module1.i, 15).Text) = False Then
                        Grid1.ListManager.AddNew()
                        Module1.j = Module1.j + 1
                        Grid1.Cell(Module1.j, 1).Text = projectid
                        Grid1.Cell(Module1.j, 2).Text = projectid
                        Grid1.Cell(Module1.j, 3).Text = .Cell(Module1.i, 1).Tag
                        If a.Level = 2 Then   '二级
                            Grid1.Cell(Module1.j, 4).Text = "00000000-0000-0000-0000-000000000000"
                        Else
                            Grid1.Cell(Module1.j, 4).Text = .Cell(a.Parent.AbsIndex - 1, 1).Tag
                        End If
                        If a.Level = 2 Then
                            Grid1.Cell(Module1.j, 5).Text = Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000")
                        Else
                            Dim idx As String = Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000")
                            Dim idxm As String = ""
                            For Module1.k = a.Level - 1 To 2 Step -1

                                a = a.Parent
                                idxm = idxm.Insert(0, Microsoft.VisualBasic.Format(Val(a.Key.Replace("N", "")), "000"))
                            Next Module1.k

                            ' Codes are built as in xmqd, so Button3 and drqd can recover each
                            ' level from the code length.
                            Grid1.Cell(Module1.j, 5).Text = idxm & idx
                        End If

                        Grid1.Cell(Module1.j, 6).Text = .Cell(Module1.i, 3).Text
                        Grid1.Cell(Module1.j, 7).Text = .Cell(Module1.i, 2).Text
                        If .Cell(Module1.i, 3).Text <> "" Then
                            Grid1.Cell(Module1.j, 8).Text = Microsoft.VisualBasic.Left(.Cell(Module1.i, 3).Text, 9)
                        End If

                        If .Cell(Module1.i, 5).Text + .Cell(Module1.i, 6).Text + .Cell(Module1.i, 7).Text <> "" Then
                            Grid1.Cell(Module1.j, 9).Text = "2"
                        Else
                            Grid1.Cell(Module1.j, 9).Text = "1"
                        End If

                        Grid1.Cell(Module1.j, 10).Text = .Cell(Module1.i, 4).Text
                        Grid1.Cell(Module1.j, 11).Text = .Cell(Module1.i, 5).Text
                        Grid1.Cell(Module1.j, 12).Text = .Cell(Module1.i, 6).Text
                        Grid1.Cell(Module1.j, 19).Text = .Cell(Module1.i, 7).Text

                        Grid1.Cell(Module1.j, 20).Text = .Cell(Module1.i, 12).Text


                    End If
                Next Module1.i
                Grid1.AutoRedraw = True
                Grid1.Refresh()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds GridM from Grid1. Rows are cut back to the header and row 1, the tag of row 1 takes
    ''' column 3 of the first Grid1 row, and each Grid1 row is appended. The three flags stay in
    ''' their loading state during the copy and are restored before XMQDJLS, Jllevel and CLstsx.Sxym
    ''' run.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        With FXMQD.GridM

            .AutoRedraw = False
            .Rows = 2
            .Cell(1, 1).Tag = Grid1.Cell(1, 3).Text
            For Module1.j = 1 To Grid1.Rows - 1
                .AddItem("", True)

                ' The level comes back from the code length: "001002" has 6 characters, and 6 / 3
                ' + 1 = 3, matching the level-3 node whose code was built from two three-digit
                ' groups.
                .Cell(.Rows - 1, 5).Tag = Grid1.Cell(Module1.j, 5).Text.Length / 3 + 1
                .Cell(.Rows - 1, 1).Tag = Grid1.Cell(Module1.j, 3).Text
                .Cell(.Rows - 1, 3).Text = Grid1.Cell(Module1.j, 7).Text
                .Cell(.Rows - 1, 5).Text = Grid1.Cell(Module1.j, 6).Text
                .Cell(.Rows - 1, 6).Text = Grid1.Cell(Module1.j, 10).Text
                .Cell(.Rows - 1, 10).Text = Grid1.Cell(Module1.j, 11).Text
                .Cell(.Rows - 1, 12).Text = Grid1.Cell(Module1.j, 12).Text
                .Cell(.Rows - 1, 20).Text = Grid1.Cell(Module1.j, 20).Text

            Next
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            XMQDJLS()
            Jllevel()
            CLstsx.Sxym()
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds GridM from the database. It collects every td_ManageNode id with mano_Type 2 in
    ''' mano_IdxCode order, then appends the td_BudgetNode rows of each id in buno_IdxCode order, so
    ''' rows stay grouped under their managing node.
    ''' </summary>
    Private Sub drqd()
        Dim myresult As String = ""
        Try

            strSQL = "SELECT * FROM td_ManageNode WHERE mano_Type=2 order by mano_IdxCode asc"
            ' State 1 is the ADODB open state; closing first lets a connection left open by an
            ' earlier failed run be opened again.
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source = " & lj)
            If RST.State = 1 Then RST.Close()
            RST.Open(strSQL, CNN)
            Do While Not (RST.EOF)
                ' Each id gets a leading comma, so element 0 of the split is empty and the loop
                ' starts at 1. With no type-2 rows myresult stays empty and no section is read.
                myresult = myresult & "," & RST.Fields("mano_ManageNodeID").Value
                RST.MoveNext()
            Loop
            RST.Close()
            CNN.Close()

            With FXMQD.GridM
                YNCX = False
                cxjsing = True
                YNsrdeh = False
                .AutoRedraw = False
                .Rows = 2
                .Cell(1, 1).Tag = Grid2.Cell(1, 1).Text
                Dim a() As String = myresult.Split(","c)
                For Module1.i = 1 To a.Length - 1
                    ' Single quotes in the id are doubled so the value stays one SQL string
                    ' literal.
                    strSQL = "Select * from td_BudgetNode WHERE buno_ManageNodeID='" & a(Module1.i).Replace("'", "''") & "' order by buno_IdxCode asc"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source = " & lj)
                    If RST.State = 1 Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Do While Not (RST.EOF)


                        .AddItem("", True)


                        .Cell(.Rows - 1, 5).Tag = RST.Fields("buno_IdxCode").Value.ToString.Length / 3 + 1
                        .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value
                        .Cell(.Rows - 1, 3).Text = IIf(IsDBNull(RST.Fields("buno_Idx").Value), "", RST.Fields("buno_Idx").Value)
                        .Cell(.Rows - 1, 5).Text = IIf(IsDBNull(RST.Fields("buno_Code").Value), "", RST.Fields("buno_Code").Value)
                        .Cell(.Rows - 1, 6).Text = IIf(IsDBNull(RST.Fields("buno_Name").Value), "", RST.Fields("buno_Name").Value)
                        .Cell(.Rows - 1, 10).Text = IIf(IsDBNull(RST.Fields("buno_Unit").Value), "", RST.Fields("buno_Unit").Value)
                        ' IIf evaluates both branches, so Val runs even for DBNull; Val of the
                        ' empty ToString gives 0 without error. A stored "12.50" shows as 12.5.
                        .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("buno_Amount").Value), "", Val(RST.Fields("buno_Amount").Value.ToString))
                        .Cell(.Rows - 1, 20).Text = IIf(IsDBNull(RST.Fields("buno_Memo").Value), "", RST.Fields("buno_Memo").Value)
                        RST.MoveNext()
                    Loop
                    RST.Close()
                    CNN.Close()

                Next
                ' XMQDJLS runs once with the flags still in their loading state and again after
                ' they are restored.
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

        Catch Ex As Exception
            MsgBox(Ex.ToString(), MsgBoxStyle.OkOnly)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs the database import into GridM.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        drqd()
    End Sub
End Class

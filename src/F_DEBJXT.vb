''' <summary>
''' Edits the quota records held in the 定额库 table of per-category Access .xdh files. ComboBox1 picks
''' the file, jzdsh lists its codes in ComboBox2, and cx loads the chosen record into the text boxes
''' and Grid1. Each grid row pairs a resource code in column 1 with a quantity in column 4, and cl
''' then fills in name and unit from the material or machine tables. xgbc writes edits back with
''' UPDATE, Button3 INSERTs a new record and Button2 DELETEs one, all keyed on the code in
''' ComboBox2. The resource list is stored as one comma-joined string spread over 工料机1, 工料机2 and
''' 工料机3, and deksj adds 工料机3 to the supplementary database when it is missing.
''' </summary>
Public Class F_DEBJXT
    ''' <summary>
    ''' Each name gets its own new connection. CNN2 serves cx, CNN3 holds the category file during
    ''' cl, and CNN4 is reused by jzdsh and cl for different files, so each of those calls must
    ''' close it before the next one opens it.
    ''' </summary>
    Dim CNN2, CNN3, CNN4 As New ADODB.Connection

    Public Sub New()
        InitializeComponent()
        ' loadme runs first so the category list and grid layout exist before any selection; deksj
        ' then makes sure the supplementary table can store a third resource chunk.
        loadme()
        deksj()
    End Sub

    Private Sub F_DEBJXT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, so O'K becomes
    ''' O''K.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

    Sub deksj()
        Try
            Dim s As String
            strSQL = "select * from 定额库"
            If CNN.State = 1 Then CNN.Close()
            If CNNBC.State = 1 Then CNNBC.Close()
            CNNBC.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            RST.Open(strSQL, CNNBC, 3, 3)
            ' Finding a column named 工料机3 means the table already has it, so the method returns
            ' without altering anything.
            For i = 0 To RST.Fields.Count - 1
                s = RST.Fields.Item(i).Name
                If s = "工料机3" Then
                    RST.Close()
                    Exit Sub
                End If
            Next


            ' Reached only when the column is absent; it holds the third chunk that xgbc and
            ' Button3 write.
            strSQL = "ALTER TABLE 定额库 ADD 工料机3 VARCHAR(250) NULL"
            If CNNBC.State = 1 Then CNNBC.Close()
            CNNBC.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            CNNBC.Execute(strSQL)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Sub loadme()
        On Error Resume Next
        On Error Resume Next
        Me.ComboBox1.Text = "请选择定额类别"
        Dim filesname() As String, driter As String

        ' Only files whose name ends in h are listed, with .xdh removed. A file X.xdh appears as
        ' X, and jzdsh, cx and the save buttons rebuild the path from that text.
        For Each driter In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\定额库\")
            filesname = driter.Split("\"c, "/"c)
            If Microsoft.VisualBasic.Right(filesname(filesname.Length - 1), 1) = "h" Then
                Me.ComboBox1.Items.Add(Replace(filesname(filesname.Length - 1), ".xdh", ""))
            End If
        Next

        With Grid1
            .AutoRedraw = False
            .SelectionMode = FlexCell.SelectionModeEnum.FreeSelection
            .BackColor1 = Color.FromArgb(&HE7, &HEB, &HF7)
            .BackColor2 = Color.FromArgb(&HEF, &HF3, &HFF)
            .GridColor = Color.FromArgb(&H94, &HBE, &HE7)
            .SelectionBorderColor = Color.FromArgb(&H1C, &H44, &HE6)
            .BackColorFixedSel = Color.FromArgb(&HAD, &HE6, &HEF)
            .DisplayFocusRect = False
            ' Column 0 has zero width and stays hidden. Columns 1 to 4 hold code, name, unit and
            ' quantity, with row 0 as the header and row 1 as the first data row.
            .Cols = 5
            .Rows = 2
            .Column(0).Width = 0
            .Column(1).Width = 80
            .Column(2).Width = 200
            .Column(3).Width = 60
            .Column(4).Width = 80

            .Cell(0, 1).Text = "电算号"
            .Cell(0, 2).Text = "项目名称"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "消耗量"
            .Column(3).Alignment = 10
            .Column(4).Alignment = 10
            .AutoRedraw = True

        End With
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        jzdsh()
        ' Only the 补充定额 category can receive new records through Button3.
        If ComboBox1.Text = "补充定额" Then
            Me.Button3.Enabled = True
        Else
            Me.Button3.Enabled = False
        End If
    End Sub
    Sub jzdsh()
        On Error Resume Next
        Dim rsy As New ADODB.Recordset
        strSQL = "select 电算号 from 定额库 "
        CNN4.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        ' ComboBox2 is cleared and refilled with every 电算号 read from the chosen file, which
        ' Button2 and Button3 rely on to show the changed list.
        Me.ComboBox2.Items.Clear()
        If rsy.State = 1 Then rsy.Close()
        rsy.Open(strSQL, CNN4)
        Do Until rsy.EOF
            Me.ComboBox2.Items.Add(rsy.Fields("电算号").Value)
            rsy.MoveNext()
        Loop
        rsy.Close()
        CNN4.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        cx()
    End Sub
    Sub cx()
        On Error Resume Next
        Dim rsy As New ADODB.Recordset

        Dim strcl() As Object
        Dim zj As String
        ' The code in ComboBox2 is trimmed before lookup, and only the first matching row is read.
        strSQL = "select * from 定额库 where 电算号='" & SqlText(Trim(Me.ComboBox2.Text)) & "'"
        CNN2.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        If rsy.State = 1 Then rsy.Close()
        rsy.Open(strSQL, CNN2)

        ' 章节 is kept for the 补充定额 case, where it names the category file whose material and
        ' machine tables describe this record's resources.
        zj = rsy.Fields("章节").Value
        Me.TextBox1.Text = rsy.Fields("名称").Value
        Me.TextBox2.Text = IIf(IsDBNull(rsy.Fields("工作内容").Value), "", rsy.Fields("工作内容").Value)
        Me.TextBox3.Text = IIf(IsDBNull(rsy.Fields("适用范围").Value), "", rsy.Fields("适用范围").Value)
        Me.ComboBox3.Text = rsy.Fields("单位").Value
        Me.TextBox4.Text = rsy.Fields("除数").Value
        Me.ComboBox4.Text = IIf(IsDBNull(rsy.Fields("取费类别").Value), "", rsy.Fields("取费类别").Value)
        With Grid1
            .AutoRedraw = False
            .Refresh()
            ' Resetting to two rows drops the previous record's lines, leaving the header and one
            ' empty row.
            .Rows = 2

            ' The three chunks are joined back in order and passed through Lglp before splitting,
            ' which gives code,quantity,code,quantity and so on.
            strcl = Split(Lglp(rsy.Fields("工料机1").Value & rsy.Fields("工料机2").Value & rsy.Fields("工料机3").Value, mGetString_NMM), ",")
            ' Items pair up. With six items the loop runs x = 0 to 2, putting items 0, 2 and 4 in
            ' column 1 and items 1, 3 and 5 in column 4 of rows 1 to 3. Each AddItem appends a
            ' row, so one blank row stays at the end.
            For x = 0 To strcl.Length / 2 - 1
                .Cell(x + 1, 1).Text = strcl(x * 2)
                .Cell(x + 1, 4).Text = strcl(x * 2 + 1)
                .AddItem("", True)
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        rsy.Close()
        CNN2.Close()
        ' Names and units are looked up only after the grid holds all codes, because cl walks
        ' every row.
        If ComboBox1.Text = "补充定额" Then
            cl(zj)
        Else
            cl(ComboBox1.Text)
        End If
    End Sub
    ''' <summary>
    ''' Fills columns 2 and 3 of each row from the code in column 1; dd names the category file used
    ''' for codes below 9000.
    ''' </summary>
    Sub cl(ByVal dd As String)
        On Error Resume Next
        Dim rsy2 As New ADODB.Recordset
        CNN3.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dd & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        CNN4.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
        For i = 1 To Grid1.Rows - 1
            ' If the value from DM.gljfl is 10, 20 to 24 or 50, the row reads the material table;
            ' 30 to 33 reads the machine table. Any other value leaves the row as it is.
            Select Case DM.gljfl(Grid1.Cell(i, 1).Text)
                Case 10, 20, 21, 22, 23, 24, 50
                    strSQL = "select 名称,规格,单位 from  材料库   where   电算号='" & SqlText(Trim(Grid1.Cell(i, 1).Text)) & "'"
                    If rsy2.State = 1 Then rsy2.Close()
                    ' The letter C is stripped before Val, so C9012 gives 9012 and is read from
                    ' the supplementary file, while 1050 is read from the category file dd.
                    If Val(Grid1.Cell(i, 1).Text.Replace("C", "")) >= 9000 Then
                        rsy2.Open(strSQL, CNN4)
                    Else
                        rsy2.Open(strSQL, CNN3)
                    End If
                    ' Name and spec are concatenated into one cell. A code with no matching row
                    ' raises an error on field access, which On Error Resume Next skips, leaving
                    ' that row's cells unchanged.
                    Grid1.Cell(i, 2).Text = rsy2.Fields("名称").Value & rsy2.Fields("规格").Value
                    Grid1.Cell(i, 3).Text = rsy2.Fields("单位").Value
                Case 30, 31, 32, 33
                    strSQL = "select 名称,单位,规格 from  机械库   where   电算号='" & SqlText(Trim(Grid1.Cell(i, 1).Text)) & "'"
                    If rsy2.State = 1 Then rsy2.Close()
                    If Val(Grid1.Cell(i, 1).Text.Replace("C", "")) >= 9000 Then
                        rsy2.Open(strSQL, CNN4)
                    Else
                        rsy2.Open(strSQL, CNN3)
                    End If
                    Grid1.Cell(i, 2).Text = rsy2.Fields("名称").Value & rsy2.Fields("规格").Value
                    Grid1.Cell(i, 3).Text = rsy2.Fields("单位").Value
            End Select
        Next
        rsy2.Close()
        CNN3.Close()
        CNN4.Close()
    End Sub
    Private Sub Grid1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        ' Keeps a single blank row at the bottom: a filled last row gets a new one, and a blank
        ' row above the last removes the extra one.
        If Grid1.Cell(Grid1.Rows - 1, 1).Text <> "" Then
            Grid1.AddItem("", True)
        End If
        If Grid1.Cell(Grid1.Rows - 2, 1).Text = "" Then
            Grid1.RemoveItem(Grid1.Rows - 1)
        End If

        ' For 补充定额 the category file comes from the first cell of FrmMAIN.Grid3, the same value
        ' Button3 stores as 章节, not from the record's 章节 that cx uses.
        Select Case ComboBox1.Text
            Case "补充定额"
                cl(FrmMAIN.Grid3.Cell(1, 1).Text)
            Case Else
                cl(ComboBox1.Text)
        End Select

    End Sub

    Private Sub Grid1_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        ' Ctrl+C is marked as handled so the grid's own handling of that key does not run.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

    Private Sub Grid1_KeyUp(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        ' Every key release runs cl again, so a typed code shows its name and unit straight away.
        Select Case ComboBox1.Text
            Case "补充定额"
                cl(FrmMAIN.Grid3.Cell(1, 1).Text)
            Case Else
                cl(ComboBox1.Text)
        End Select

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        xgbc()
    End Sub
    Sub xgbc()
        Dim strcl As String = ""
        Dim sa As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""

        Dim lstrlen As Short

        Try

            ' Collection stops at the first row with an empty code, so rows below a gap are not
            ' saved.
            For i = 1 To Grid1.Rows - 1
                If Grid1.Cell(i, 1).Text = "" Then
                    Exit For
                Else
                    sa = sa & "," & Grid1.Cell(i, 1).Text & "," & Grid1.Cell(i, 4).Text
                End If

            Next
            ' Drops the leading comma. With no filled rows the length is -1, so Right throws and
            ' the Catch reports it without writing anything.
            sa = Microsoft.VisualBasic.Right(sa, Len(sa) - 1)
            ' The list goes through Safer with the same key that cx later hands to Lglp when
            ' reading.
            sa = Safer(sa, mGetString_NMM)

            lstrlen = Len(sa)
            ' Splits into 254-character chunks for 工料机1 to 3. A 600-character string gives 1 to
            ' 254, 255 to 508 and 509 to 600 (92 characters); 300 characters give 254 and 46, with
            ' 工料机3 empty.
            If lstrlen > 508 Then
                s1 = Mid(sa, 1, 254)
                s2 = Mid(sa, 255, 254)
                s3 = Mid(sa, 509, lstrlen - 508)
            ElseIf lstrlen > 254 And lstrlen <= 508 Then
                s1 = Mid(sa, 1, 254)
                s2 = Mid(sa, 255, lstrlen - 254)
                s3 = ""
            ElseIf lstrlen <= 254 Then
                s1 = sa
                s2 = ""
                s3 = ""
            End If


            ' Every field is overwritten, including all three chunks, so a shorter list sets the
            ' unused chunks to empty strings.
            strSQL = ("update 定额库 set  名称='" & SqlText(Me.TextBox1.Text) & "',工作内容='" & SqlText(Me.TextBox2.Text) & "',适用范围='" & SqlText(Me.TextBox3.Text) & "', 单位='" & SqlText(Me.ComboBox3.Text) & "',除数='" & SqlText(Me.TextBox4.Text) & "',取费类别='" & SqlText(Me.ComboBox4.Text) & "',工料机1='" & SqlText(s1) & "',工料机2='" & SqlText(s2) & "',工料机3='" & SqlText(s3) & "' where 电算号='" & SqlText(ComboBox2.Text) & "'")
            If CNN.State = 1 Then CNN.Close()
            ' The file path is rebuilt from ComboBox1 at save time, so the record goes back to the
            ' file it was loaded from only if the category was not changed in between.
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            CNN.Execute(strSQL)
            If CNN.State = 1 Then CNN.Close()
            MsgBox("修改保存完毕", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim strcl As String = ""
        Dim sa As String = ""

        Dim a As Short
        ' MsgBoxStyle.OkOnly is zero, so the dialog is a plain Yes/No; any answer but Yes returns
        ' without touching the file.
        a = MsgBox("确认要删除行吗?", MsgBoxStyle.YesNo Or MsgBoxStyle.OkOnly, "系统提示")
        If a = vbYes Then
            strSQL = "DELETE FROM 定额库 where 电算号='" & SqlText(Me.ComboBox2.Text) & "'"
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            CNN.Execute(strSQL)
            If CNN.State = 1 Then CNN.Close()
            MsgBox("删除完毕", MsgBoxStyle.Information)
        Else
            Exit Sub
        End If
        ' Reloads the code list so the deleted code disappears from ComboBox2.
        Call jzdsh()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            strSQL = "Select 电算号 from 定额库"
            If RST.State = 1 Then RST.Close()
            RST.Open(strSQL, CNN)
            Dim x1, x2 As Double
            ' Finds the highest numeric code in the supplementary 定额库. x2 starts at 0, so codes
            ' 9001 and 9003 give 9003, and an empty table gives 0.
            Do Until RST.EOF
                x1 = Val(RST.Fields("电算号").Value)
                If Val(x1) > x2 Then
                    x2 = x1
                End If
                RST.MoveNext()
            Loop
            RST.Close()
            CNN.Close()

            Dim strcl As String = ""
            Dim sa As String = ""
            Dim s1 As String = ""
            Dim s2 As String = ""
            Dim s3 As String = ""

            Dim lstrlen As Short
            ' 除数 is required before anything is built or written.
            If TextBox4.Text = "" Then
                MsgBox("请输入定额计量", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Rows with no code, such as the trailing blank row kept by cx and Grid1_Click, are skipped.
            For i = 1 To Grid1.Rows - 1
                If Grid1.Cell(i, 1).Text <> "" Then strcl = strcl & "," & Grid1.Cell(i, 1).Text & "," & Grid1.Cell(i, 4).Text
            Next
            ' As in xgbc, an empty grid makes Right throw, and the Catch shows the message.
            strcl = Microsoft.VisualBasic.Right(strcl, Len(strcl) - 1)
            strcl = Safer(strcl, mGetString_NMM)

            ' Chunking matches xgbc so cx can rejoin the three parts.
            lstrlen = Len(strcl)
            If lstrlen > 508 Then
                s1 = Mid(strcl, 1, 254)
                s2 = Mid(strcl, 255, 254)
                s3 = Mid(strcl, 509, lstrlen - 508)
            ElseIf lstrlen > 254 And lstrlen <= 508 Then
                s1 = Mid(strcl, 1, 254)
                s2 = Mid(strcl, 255, lstrlen - 254)
                s3 = ""
            ElseIf lstrlen <= 254 Then
                s1 = strcl
                s2 = ""
                s3 = ""
            End If

            ' A blank code gets the next number after the maximum, for example 9004 after 9003; a
            ' typed code is used as it is, with no duplicate check here.
            If Me.ComboBox2.Text = "" Then Me.ComboBox2.Text = x2 + 1
            ' 除数 is stored as Val of the text, so 10 kg stores 10. 章节 takes the first cell of
            ' FrmMAIN.Grid3, which cx later uses to pick the file for resource names.
            strSQL = "INSERT INTO  定额库 (电算号,名称,工作内容,适用范围,单位,除数,取费类别,工料机1,工料机2,工料机3,章节) values ('" & _
    SqlText(Me.ComboBox2.Text) & "','" & SqlText(Me.TextBox1.Text) & "','" & SqlText(Me.TextBox2.Text) & "','" & SqlText(Me.TextBox3.Text) & "','" & SqlText(Me.ComboBox3.Text) & "','" & Val(Me.TextBox4.Text) & "','" & SqlText(Me.ComboBox4.Text) & "','" & SqlText(s1) & "','" & SqlText(s2) & "','" & SqlText(s3) & "','" & SqlText(FrmMAIN.Grid3.Cell(1, 1).Text) & "'); "
            If CNN.State = 1 Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst)
            CNN.Execute(strSQL)
            If CNN.State = 1 Then CNN.Close()
            MsgBox("新增保存完毕", MsgBoxStyle.Information)
            ' Refreshes ComboBox2 so the new code can be picked.
            jzdsh()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        F_DEBJCLJX.Show()
    End Sub

    Private Sub qjzbj(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        With Sender
            ' Handles the same KeyUp as Grid1_KeyUp and rewrites the active cell's text through
            ' ToDBC.
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub

    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        ' Picking a code loads its record at once, the same as pressing Button1.
        cx()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Grid1.Selection.InsertRows()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ' Moves the active row up by one position.
        Grid1.Row(Grid1.ActiveCell.Row).Position = Grid1.ActiveCell.Row - 1
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        ' Moves the active row down by one position.
        Grid1.Row(Grid1.ActiveCell.Row).Position = Grid1.ActiveCell.Row + 1
    End Sub

    Private Sub 候选ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 候选ToolStripMenuItem.Click
        On Error Resume Next
        ' Wraps the quantity in square brackets, which are then saved as part of the stored list.
        Grid1.Cell(Grid1.ActiveCell.Row, 4).Text = "[" & Grid1.Cell(Grid1.ActiveCell.Row, 4).Text & "]"
    End Sub

    Private Sub 启用ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 启用ToolStripMenuItem.Click
        On Error Resume Next
        ' Removes every [ and ] from the quantity, undoing 候选.
        Grid1.Cell(Grid1.ActiveCell.Row, 4).Text = Replace(Grid1.Cell(Grid1.ActiveCell.Row, 4).Text, "[", "")
        Grid1.Cell(Grid1.ActiveCell.Row, 4).Text = Replace(Grid1.Cell(Grid1.ActiveCell.Row, 4).Text, "]", "")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim dj As Short = 0
        xzcl(dj)
    End Sub
End Class

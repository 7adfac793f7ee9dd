''' <summary>
''' Shows the resources of one quota next to those of a second quota and derives a third consumption
''' column by linear interpolation between them. dejz opens the library named in TextBox4, reads the
''' quota in TextBox5 and lists each resource code with its B consumption, then fills in names and
''' units from the material or machinery table. dejza reads the quota in TextBox7 into column C,
''' matching rows by code. js computes column A from B, C and the values in TextBox1 to TextBox3.
''' Button1 passes code, name, unit and A to F_TQDE, so dejz and js must have run first.
''' </summary>
Public Class F_DENC
    Private Sub denc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        With Grid1
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            ' Columns: 0 resource code, 1 name, 2 unit, 3 B consumption, 4 C consumption, 5
            ' interpolated A consumption.
            .Cols = 6
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "名称"
            .Cell(0, 2).Text = "单位"
            .Cell(0, 3).Text = "B耗量"
            .Cell(0, 4).Text = "C耗量"
            .Cell(0, 5).Text = "A耗量"
            .Column(0).Width = 40
            .Column(1).Width = 200
            .Column(2).Width = 50
            .Column(3).Width = 60
            .Column(4).Width = 60
            .Column(5).Width = 50
            .SelectionMode = 3

        End With
    End Sub
    Public Sub dejz()
        On Error Resume Next
        Dim RS As New ADODB.Recordset
        Dim strSQL As String = ""
        strSQL = "select 工料机1,工料机2,名称  from 定额库 where 电算号='" & Replace(TextBox5.Text, "'", "''") & "'"
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & TextBox4.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RS.State = 1 Then RS.Close()
        RS.Open(strSQL, CNN)
        Me.Label7.Text = ""
        Grid1.Rows = 1
        ' Or makes this true whenever either flag is False, so an empty result is skipped only
        ' when both EOF and BOF are set.
        If Not RS.EOF = True Or Not RS.BOF = True Then
            Me.Label7.Text = RS.Fields("名称").Value
            Grid1.AutoRedraw = False
            Grid1.Refresh()
            ' Row 1 is created up front and AddItem appends one after each filled row, so the grid
            ' always ends with one empty row.
            Grid1.Rows = 2
            ' The decoded string alternates code and amount, e.g. "A1,2.5,B2,0.3" gives two rows.
            ' With an odd element count the last element is left unread, because the loop bound
            ' 5/2-1 = 1.5 stops after x = 1.
            Dim ars() As String = Split(Lglp(RS.Fields("工料机1").Value & RS.Fields("工料机2").Value, mGetString_NMM), ",")
            For x = 0 To ars.Length / 2 - 1
                ' An empty code ends the list, so trailing separators add no rows.
                If ars(x * 2) = "" Then Exit For
                Me.Grid1.Cell(x + 1, 0).Text = ars(x * 2)
                If TextBox4.Text = "浙江市政" Or TextBox4.Text = "浙江建筑" Then
                    ' For these two libraries the stored amount is scaled by 100 and kept to three
                    ' decimals, e.g. 0.0125 shows as "1.25" and 0.01 as "1.00".
                    Me.Grid1.Cell(x + 1, 3).Text = Format(Math.Round(Val(ars(x * 2 + 1)) * 100, 3), "0.00#")
                Else
                    Me.Grid1.Cell(x + 1, 3).Text = ars(x * 2 + 1)
                End If
                Grid1.AddItem("", True)
            Next
        End If
        RS.Close()
        CNN.Close()


        ' The second pass opens a fresh connection per row because the first connection was closed
        ' above. Under On Error Resume Next, a code with no matching record makes the field reads
        ' fail, so name and unit stay blank.
        For i = 1 To Me.Grid1.Rows - 1
            ' Category codes 10 and 20 to 24 are looked up in the material table and 30 to 33 in
            ' the machinery table. Any other category keeps an empty name and unit.
            Select Case DM.gljfl(Me.Grid1.Cell(i, 0).Text)
                Case 10, 20, 21, 22, 23, 24
                    strSQL = "select 名称,规格,单位 from  材料库   where   电算号='" & Replace(Trim(Grid1.Cell(i, 0).Text), "'", "''") & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & TextBox4.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RS.State = 1 Then RS.Close()
                    RS.Open(strSQL, CNN)
                    Grid1.Cell(i, 1).Text = RS.Fields("名称").Value & " " & IIf(IsDBNull(RS.Fields("规格").Value) = True, "", RS.Fields("规格").Value)
                    Grid1.Cell(i, 2).Text = RS.Fields("单位").Value
                    RS.Close()
                    CNN.Close()
                    ' Jumps straight to Next, which gives the same flow as leaving the Select.
                    GoTo 101
                Case 30, 31, 32, 33
                    strSQL = "select 名称,规格,单位 from  机械库   where   电算号='" & Replace(Trim(Grid1.Cell(i, 0).Text), "'", "''") & "'"
                    If CNN.State = 1 Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & TextBox4.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RS.State = 1 Then RS.Close()
                    RS.Open(strSQL, CNN)
                    Grid1.Cell(i, 1).Text = RS.Fields("名称").Value & " " & IIf(IsDBNull(RS.Fields("规格").Value) = True, "", RS.Fields("规格").Value)
                    Grid1.Cell(i, 2).Text = RS.Fields("单位").Value
                    RS.Close()
                    CNN.Close()
            End Select
101:
        Next
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
    Public Sub dejza()
        On Error Resume Next
        Dim bh As String
        Dim i As Short
        Dim RS As New ADODB.Recordset
        strSQL = "select 工料机1,工料机2,名称  from   定额库 where 电算号='" & Replace(TextBox7.Text, "'", "''") & "'"
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & TextBox4.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RS.State = 1 Then RS.Close()
        RS.Open(strSQL, CNN)
        Me.Label8.Text = ""
        ' The recordset is read without an EOF check. An unknown quota code therefore fails
        ' silently here and leaves Label8 empty.
        Me.Label8.Text = RS.Fields("名称").Value
        Dim ars() As Object
        ars = Split(Lglp(RS.Fields("工料机1").Value & RS.Fields("工料机2").Value, mGetString_NMM), ",")
        ' Each code of the second quota is written to column 4 of the first grid row with the same
        ' code. Codes that appear only in the second quota are dropped, and rows with no match
        ' keep an empty C.
        For x = 0 To ars.Length / 2 - 1
            bh = ars(x * 2)
            For i = 1 To Me.Grid1.Rows - 1
                If Me.Grid1.Cell(i, 0).Text = bh Then
                    ' The scaling test reads TextBox6 here, while the database path still comes
                    ' from TextBox4.
                    If TextBox6.Text = "浙江市政" Or TextBox6.Text = "浙江建筑" Then
                        Me.Grid1.Cell(i, 4).Text = Format(Math.Round(Val(ars(x * 2 + 1)) * 100, 3), "0.00#")
                    Else
                        Me.Grid1.Cell(i, 4).Text = ars(x * 2 + 1)
                    End If
                    Exit For
                End If
            Next
        Next
        RS.Close()
    End Sub
    Public Sub js()
        On Error Resume Next
        With Me.Grid1
            For i = 1 To .Rows - 1
                If Not .Cell(i, 0).Text = "" Then
                    ' Square brackets carry through only when both B and C are bracketed. They are
                    ' stripped in place first so DoubleValue reads the number, then put back
                    ' around B, C and A, so a second run brackets A again.
                    If InStr(1, .Cell(i, 3).Text, "[", CompareMethod.Binary) > 0 And InStr(1, .Cell(i, 4).Text, "[", CompareMethod.Binary) > 0 Then
                        .Cell(i, 3).Text = Replace(.Cell(i, 3).Text, "[", "", 1, -1, CompareMethod.Binary)
                        .Cell(i, 3).Text = Replace(.Cell(i, 3).Text, "]", "", 1, -1, CompareMethod.Binary)
                        .Cell(i, 4).Text = Replace(.Cell(i, 4).Text, "[", "", 1, -1, CompareMethod.Binary)
                        .Cell(i, 4).Text = Replace(.Cell(i, 4).Text, "]", "", 1, -1, CompareMethod.Binary)
                        ' A = B + (C - B) * (a - b) / (c - b), with a, b and c taken from
                        ' TextBox1, TextBox2 and TextBox3. For example, B = 2, C = 4, a = 15, b =
                        ' 10 and c = 20 gives 2 + 2 * 5 / 10 = 3.
                        .Cell(i, 5).Text = Math.Round(.Cell(i, 3).DoubleValue + ((.Cell(i, 4).DoubleValue - .Cell(i, 3).DoubleValue) * (Val(TextBox1.Text) - Val(TextBox2.Text)) / (Val(TextBox3.Text) - Val(TextBox2.Text))), 3) : .Cell(i, 5).Text = "[" & .Cell(i, 5).Text & "]"
                        .Cell(i, 3).Text = "[" & .Cell(i, 3).Text & "]"
                        .Cell(i, 4).Text = "[" & .Cell(i, 4).Text & "]"
                    Else
                        ' Same formula on bracket-stripped copies, so B and C keep any single
                        ' bracket they had and A is written without brackets. Empty cells count as
                        ' 0 through Val.
                        .Cell(i, 5).Text = Math.Round(Val(Replace(Replace(.Cell(i, 3).Text, "[", ""), "]", "")) + ((Val(Replace(Replace(.Cell(i, 4).Text, "[", ""), "]", "")) - Val(Replace(Replace(.Cell(i, 3).Text, "[", ""), "]", ""))) * (Val(TextBox1.Text) - Val(TextBox2.Text)) / (Val(TextBox3.Text) - Val(TextBox2.Text))), 3)
                    End If
                End If
            Next
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        With F_TQDE

            .ComboBox1.Text = Me.TextBox4.Text
            .TextBox1.Text = Me.TextBox5.Text
            .Grid1.Rows = 1
            ' The target grid is cut back to its header row before dejznc runs, so the rows copied
            ' below start at row 1.
            .Grid1.Range(1, 1, 1, 17).ClearAll()

        End With
        F_TQDE.dejznc()
        With Me.Grid1
            ' The loop includes the trailing empty row that dejz leaves, so F_TQDE receives one
            ' blank row too. Columns 7 and 17 are set to "1" on every row.
            For i = 1 To Me.Grid1.Rows - 1
                F_TQDE.Grid1.AddItem("", True)
                F_TQDE.Grid1.Cell(i, 1).Text = .Cell(i, 0).Text
                F_TQDE.Grid1.Cell(i, 2).Text = .Cell(i, 1).Text
                F_TQDE.Grid1.Cell(i, 3).Text = .Cell(i, 2).Text
                F_TQDE.Grid1.Cell(i, 6).Text = .Cell(i, 5).Text
                F_TQDE.Grid1.Cell(i, 17).Text = "1"
                F_TQDE.Grid1.Cell(i, 7).Text = "1"
            Next
        End With
        ' This form is disposed before jsdj and Show run on F_TQDE, so all copying has to finish
        ' first.
        Me.Close()
        Me.Dispose()
        F_TQDE.jsdj()
        F_TQDE.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Requiring b and c to differ keeps the denominator c - b in js from being zero. Empty
        ' fields are rejected because Val would read them as 0.
        If Me.TextBox1.Text = "" Or Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Val(Me.TextBox2.Text) = Val(Me.TextBox3.Text) Then MsgBox("请查看abc值输入是否正确", 64) : Exit Sub
        js()
    End Sub

    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        'e.Handled为true,防止表格接受键盘事件
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub
End Class

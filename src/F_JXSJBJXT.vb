' Edits records of the 机械库 table in a password-protected Jet database chosen in ComboBox2, showing
' one record at a time in Grid1. Load picks a grid layout file and fills ComboBox2 according to
' XTGZMS. Choosing a database lists its codes in ComboBox1, and picking one (or pressing Button1)
' calls CX to fill the grid. Button2 writes the grid back over that code, Button3 inserts it as a
' new JB-numbered record in the database at BCDEStpath, and Button5 deletes the code. Each
' database action opens the shared CNN connection and closes it before returning.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Xml
Public Class F_JXSJBJXT

    Private Sub F_JXSJBJXT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim rs As New ADODB.Recordset

        ' Redraw is switched off while the layout loads and columns 0 and 2 are hidden, then the
        ' grid is repainted once.
        With Me.Grid1
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\机械库编辑-浙水.flx")
            .SelectionMode = FlexCell.SelectionModeEnum.MultiCell
            .Column(2).Visible = False
            .Column(0).Visible = False
            .AutoRedraw = True
            .Refresh()
        End With

        ' The database names offered depend on the mode in XTGZMS; any other value leaves
        ' ComboBox2 empty.
        Select Case XTGZMS
            Case 1
                Me.ComboBox2.Items.Add("浙江水利建筑")
                Me.ComboBox2.Items.Add("补充定额")
            Case 2
                Me.ComboBox2.Items.Add("02部水建筑预算")
                Me.ComboBox2.Items.Add("02部水建筑概算")
                Me.ComboBox2.Items.Add("补充定额")
            Case 3
                Me.ComboBox2.Items.Add("04水电建筑预算")
        End Select


    End Sub

    ''' <summary>
    ''' Reloads the layout for the mode, then lists every machine in the chosen database as
    ''' "code-name-spec" in ComboBox1.
    ''' </summary>
    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        On Error Resume Next
        Select Case XTGZMS
            Case 1
                ' Mode 3 has no layout here, so the grid keeps the file already loaded.
                Me.Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\机械库编辑-浙水.flx")
            Case 2
                Me.Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\机械库编辑-部水.flx")
        End Select
        Me.Grid1.Column(2).Visible = False
        Me.ComboBox1.Items.Clear()

        strSQL = "select 电算号,名称,规格 from  机械库"
        If CNN.State = 1 Then CNN.Close()
        ' The database file is DEStpath plus the ComboBox2 text plus ".xdh", so the displayed name
        ' must match a file on disk.
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & Me.ComboBox2.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)
        ' If the open failed, RST is not open and the loop is skipped, leaving ComboBox1 empty.
        While RST.State = 1 AndAlso RST.EOF = False
            Me.ComboBox1.Items.Add(RST.Fields("电算号").Value & "-" & RST.Fields("名称").Value & "-" & RST.Fields("规格").Value)
            RST.MoveNext()
        End While
        RST.Close()
        CNN.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CX(Me.TextBox1.Text)
    End Sub

    ''' <summary>
    ''' Loads the record whose 电算号 equals TextBox1 into Grid1, so callers set TextBox1 before
    ''' calling.
    ''' </summary>
    Public Sub CX(ByVal S As String)
        On Error Resume Next
        Dim RST As New ADODB.Recordset
        Dim Dog As New Dog
        Dim China As String

        strSQL = "select * from  机械库   where 电算号='" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & Me.ComboBox2.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)

        China = mGetString_JXKMM()
        Dim Ary() As String
        ' Both cost fields are passed through Lglp with the mGetString_JXKMM string, then split on
        ' commas. The second field holds alternating name and value entries.
        Ary = Split(Lglp(RST.Fields("二类费用数据").Value, China), ",")
        Dim aaa() As String
        aaa = Split(Lglp(RST.Fields("一类费用数据").Value, China), ",")

        Select Case XTGZMS
            Case 1


                ' Mode 1 layout: rows 1-3 hold name, spec and unit, rows 4-7 the four first-class
                ' values, and from row 8 the second-class pairs, with names in column 2 and values
                ' in column 3.
                With Me.Grid1
                    ' Rows 1 to 15 are cleared first so a record with fewer pairs leaves none of
                    ' the previous machine's values.
                    .Range(1, 2, 15, 3).ClearText()
                    .Cell(1, 3).Text = RST.Fields("名称").Value
                    .Cell(2, 3).Text = RST.Fields("规格").Value
                    .Cell(3, 3).Text = RST.Fields("单位").Value
                    .Cell(4, 3).Text = aaa(0)
                    .Cell(5, 3).Text = aaa(1)
                    .Cell(6, 3).Text = aaa(2)
                    .Cell(7, 3).Text = aaa(3)
                    ' Each pair fills one row. For example, six items give i from 0 to 2, filling
                    ' rows 8 to 10.
                    For i = 0 To Ary.Length / 2 - 1
                        .Cell(8 + i, 2).Text = Ary(i * 2)
                        .Cell(8 + i, 3).Text = Ary(1 + i * 2)
                    Next i
                End With

            Case 2, 3


                With Me.Grid1
                    ' Modes 2 and 3 use three first-class values in rows 4-6 and start the pairs
                    ' at row 7, so rows 1 to 14 are cleared.
                    .Range(1, 2, 14, 3).ClearText()
                    .Cell(1, 3).Text = RST.Fields("名称").Value
                    .Cell(2, 3).Text = RST.Fields("规格").Value
                    .Cell(3, 3).Text = RST.Fields("单位").Value
                    .Cell(4, 3).Text = aaa(0)
                    .Cell(5, 3).Text = aaa(1)
                    .Cell(6, 3).Text = aaa(2)
                    For i = 0 To Ary.Length / 2 - 1
                        .Cell(7 + i, 2).Text = Ary(i * 2)
                        .Cell(7 + i, 3).Text = Ary(1 + i * 2)
                    Next i
                End With

        End Select


        RST.Close()
        CNN.Close()
    End Sub

    ''' <summary>
    ''' Puts the code, the part before the first "-", in TextBox1, then loads it through CX. This
    ''' relies on codes containing no hyphen.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        On Error Resume Next
        Dim Ary()

        Ary = Split(Me.ComboBox1.Text, "-")
        Me.TextBox1.Text = Ary(0)
        CX(Ary(0))
    End Sub

    ''' <summary>
    ''' Saves the grid over the record whose code is in TextBox1, in the database chosen in
    ''' ComboBox2.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim F2 As String
        Dim s As String
        Dim Dog As New Dog
        Dim China As String

        China = mGetString_JXKMM()
        Dim Snone As String


        With Me.Grid1
            Select Case XTGZMS
                Case 1
                    Snone = .Cell(4, 3).Text & "," & .Cell(5, 3).Text & "," & .Cell(6, 3).Text & "," & .Cell(7, 3).Text
                    Snone = Safer(Snone, China)
                    ' All eight pair rows are written, empty ones included, so the stored string
                    ' always has sixteen comma-separated fields before Safer is applied.
                    For i = 0 To 7
                        If i = 0 Then
                            F2 = .Cell(8 + i, 2).Text & "," & .Cell(8 + i, 3).Text
                        Else
                            F2 = F2 & "," & .Cell(8 + i, 2).Text & "," & .Cell(8 + i, 3).Text
                        End If
                    Next
                Case 2, 3
                    Snone = .Cell(4, 3).Text & "," & .Cell(5, 3).Text & "," & .Cell(6, 3).Text
                    Snone = Safer(Snone, China)
                    ' In modes 2 and 3, seven pair rows starting at row 7 are written the same
                    ' way.
                    For i = 0 To 6
                        If i = 0 Then
                            F2 = .Cell(7 + i, 2).Text & "," & .Cell(7 + i, 3).Text
                        Else
                            F2 = F2 & "," & .Cell(7 + i, 2).Text & "," & .Cell(7 + i, 3).Text
                        End If
                    Next
            End Select
        End With

        F2 = Safer(F2, China)

        strSQL = "update 机械库 set  名称='" & Replace(Me.Grid1.Cell(1, 3).Text, "'", "''") & "'" & _
                ",规格='" & Replace(Me.Grid1.Cell(2, 3).Text, "'", "''") & "'" & _
                ",单位='" & Replace(Me.Grid1.Cell(3, 3).Text, "'", "''") & "'" & _
                ",一类费用数据='" & Replace(Snone, "'", "''") & "'" & _
                ",二类费用数据='" & Replace(F2, "'", "''") & "'" & _
        " where 电算号='" & Replace(Me.TextBox1.Text, "'", "''") & "'"

        ' Clearing first means that only errors raised while saving decide which message is shown.
        Err.Clear()
        If CNN.State <> 1 Then
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & Me.ComboBox2.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        End If
        CNN.Execute(strSQL)
        CNN.Close()

        ' Under Resume Next a failed Execute does not stop the method, so Err.Number is the only
        ' sign of failure.
        If Err.Number <> 0 Then
            MsgBox("修改保存失败！", MsgBoxStyle.Exclamation)
        Else
            MsgBox("修改保存完毕", MsgBoxStyle.Information)
        End If


    End Sub

    ''' <summary>
    ''' Inserts the grid as a new record in the database at BCDEStpath, whatever database ComboBox2
    ''' shows.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim file As String = Application.StartupPath & "\SETTING\SYSTEM\设置.xml"
        Dim node As XmlNode = Nothing
        Dim doc As New XmlDocument
        Dim F2 As String
        Dim YOU As New Dog
        doc.Load(file)
        Dim China As String

        China = mGetString_JXKMM()
        Dim Snone As String


        ' The starting number comes from the 补充材料设置/补充机械 node of the settings XML.
        Dim MAX As Double = doc.DocumentElement.SelectSingleNode("补充材料设置").SelectSingleNode("补充机械").InnerText
        strSQL = "select 电算号 from 机械库 "
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)
        While RST.EOF = False
            ' The number is the highest of the setting and every existing code with "JB" removed.
            ' For example, setting 100 and codes JB5 and JB120 give 120, so the new code is JB121.
            If Val(Replace(RST.Fields("电算号").Value, "JB", "")) > MAX Then
                MAX = Val(Replace(RST.Fields("电算号").Value, "JB", ""))
            End If
            RST.MoveNext()
        End While
        RST.Close()
        CNN.Close()



        With Me.Grid1
            Select Case XTGZMS
                Case 1
                    Snone = .Cell(4, 3).Text & "," & .Cell(5, 3).Text & "," & .Cell(6, 3).Text & "," & .Cell(7, 3).Text
                    Snone = Safer(Snone, China)
                    For i = 0 To 7
                        ' Unlike Button2, pairs stop at the first empty name cell, so trailing
                        ' blank rows are not stored.
                        If .Cell(8 + i, 2).Text = "" Then Exit For
                        If i = 0 Then
                            F2 = .Cell(8 + i, 2).Text & "," & .Cell(8 + i, 3).Text
                        Else
                            F2 = F2 & "," & .Cell(8 + i, 2).Text & "," & .Cell(8 + i, 3).Text
                        End If
                    Next
                Case 2, 3
                    Snone = .Cell(4, 3).Text & "," & .Cell(5, 3).Text & "," & .Cell(6, 3).Text
                    Snone = Safer(Snone, China)
                    For i = 0 To 6
                        If .Cell(7 + i, 2).Text = "" Then Exit For
                        If i = 0 Then
                            F2 = .Cell(7 + i, 2).Text & "," & .Cell(7 + i, 3).Text
                        Else
                            F2 = F2 & "," & .Cell(7 + i, 2).Text & "," & .Cell(7 + i, 3).Text
                        End If
                    Next
            End Select

            F2 = Safer(F2, China)

            ' Text fields have single quotes doubled so that they fit inside the SQL string
            ' literals.
            strSQL = "INSERT INTO 机械库 (电算号,名称,规格,单位,一类费用数据,二类费用数据) values ('JB" & MAX + 1 & "','" & Replace(.Cell(1, 3).Text, "'", "''") _
                                                & "','" & Replace(.Cell(2, 3).Text, "'", "''") _
                                                & "','" & Replace(.Cell(3, 3).Text, "'", "''") _
                                                & "','" & Replace(Snone, "'", "''") _
                                                & "','" & Replace(F2, "'", "''") & "'); "

        End With

        If CNN.State = 1 Then CNN.Close()
        ' This handler has no Resume Next, so a failed open or insert raises an error instead of
        ' showing the completion message.
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        CNN.Execute(strSQL)

        CNN.Close()

        MsgBox("新增保存完毕", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Deletes the record whose code is in TextBox1 from the database chosen in ComboBox2 and
    ''' reports the outcome through Err.Number.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error Resume Next
        strSQL = "DELETE FROM 机械库 where 电算号='" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & Me.ComboBox2.Text & ".xdh" & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        CNN.Execute(strSQL)
        CNN.Close()
        If Err.Number <> 0 Then
            MsgBox("删除失败！", MsgBoxStyle.Exclamation)
        Else
            MsgBox("删除完毕", MsgBoxStyle.Information)
        End If
    End Sub


    ''' <summary>
    ''' After each key release, the active cell's text is passed through ToDBC and written back.
    ''' </summary>
    Private Sub qjzbj(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyUp
        With Sender
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)

        End With

    End Sub

    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        ' Ctrl+C is marked handled, so the grid does not process it.
        If e.Control And e.KeyCode = Windows.Forms.Keys.C Then e.Handled = True
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The form is closed and then disposed, so it cannot be shown again.
        Me.Close()
        Me.Dispose()
    End Sub

End Class

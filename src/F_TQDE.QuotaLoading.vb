' Loads a quota item, keyed by the code in TextBox1, from the Jet database and XML file of the
' library chosen in ComboBox1, and spreads it over the form's text boxes and grids. dejz replaces
' the current item. It fills the description boxes, the note grid Grid3, the unit and divisor
' cells of Grid2, the fee category in ComboBox4 and the resource rows of Grid1, then recalculates
' through jzbz and jzxs. dejza adds another item to what is already shown, joining texts with "+"
' and putting its resource rows under the existing ones. Both share the CNN connection and rst
' recordset, and hold xg False while loading.
Imports ADODB
Imports System.Xml
Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox

    Public Sub dejz()
        ' Errors from here on are skipped, not raised. The only explicit check is Err.Number after
        ' the recordset opens, which also catches a failed connection open, since Err keeps its
        ' value until cleared.
        On Error Resume Next
        Dim chd, CHDa, chdb As XmlNode
        Dim dom As New System.Xml.XmlDocument
        CHDa = Nothing
        chdb = Nothing
        ' Unless Dog.f1 equals 1, the method only shows a message asking for the hardware key and
        ' loads nothing.
        If Dog.f1 <> 1 Then
            MsgBox("当前没有检测到加密狗，请插入加密狗")
            Exit Sub
        End If
        ' xg stays False during the load and is set back to True only at the end of the
        ' found-record path; the early exits leave it False.
        xg = False
        Dim STR As String = ""
        ' Single quotes in the code are doubled so the typed value stays inside the SQL string
        ' literal.
        STR = "select * from 定额库 where 电算号='" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        ' CNN and rst are shared, so a connection or recordset left open by an earlier call is
        ' closed before reopening.
        If CNN.State = 1 Then
            CNN.Close()
        End If
        ' The database file is named after the selected library: DEStpath, then ComboBox1.Text,
        ' then .xdh.
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;" & _
                 "Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
        If rst.State = 1 Then
            rst.Close()
        End If
        rst.Open(STR, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        If Err.Number <> 0 Then
            Exit Sub
        End If
        ' A record exists unless the recordset is at both BOF and EOF.
        If (Not rst.EOF) Or (Not rst.BOF) Then
            Me.TextBox2.Text = CStr(rst.Fields("名称").Value)
            Me.TextBox4.Text = IIf(IsDBNull(rst.Fields("工作内容").Value), "", rst.Fields("工作内容").Value)
            Me.TextBox5.Text = IIf(IsDBNull(rst.Fields("适用范围").Value), "", rst.Fields("适用范围").Value)
            Me.TextBox13.Text = IIf(IsDBNull(rst.Fields("章节").Value), "", rst.Fields("章节").Value)
            ' The notes XML sits in a folder and file both named after the library, and the item's
            ' element is named DEH followed by the code.
            dom.Load(Application.StartupPath & "\定额库\" & Me.ComboBox1.Text & "\" & Me.ComboBox1.Text & ".xml")
            chd = dom.DocumentElement.SelectSingleNode("DEH" & Me.TextBox1.Text)
            Grid3.Rows = 6
            ' The five note cells are blanked first, so if the DEH node is missing the skipped
            ' errors leave them empty rather than holding the previous item's notes.
            Grid3.Cell(1, 1).Text = ""
            Grid3.Cell(2, 1).Text = ""
            Grid3.Cell(3, 1).Text = ""
            Grid3.Cell(4, 1).Text = ""
            Grid3.Cell(5, 1).Text = ""
            If chd.ChildNodes.Count > 0 Then
                ' Entries A to C go through Lglp with mGetString_NMM before display; D and E are
                ' shown as stored.
                Grid3.Cell(1, 1).Text = Lglp(chd.Item("A").InnerText, mGetString_NMM)
                Grid3.Cell(2, 1).Text = Lglp(chd.Item("B").InnerText, mGetString_NMM)
                Grid3.Cell(3, 1).Text = Lglp(chd.Item("C").InnerText, mGetString_NMM)
                Grid3.Cell(4, 1).Text = chd.Item("D").InnerText
                Grid3.Cell(5, 1).Text = chd.Item("E").InnerText
            Else
                Grid3.Cell(1, 1).Text = ""
                Grid3.Cell(2, 1).Text = ""
                Grid3.Cell(3, 1).Text = ""
                Grid3.Cell(4, 1).Text = ""
                Grid3.Cell(5, 1).Text = ""
            End If

            ' The code is shown with the multiplier DEXS when it is not 1, e.g. code 1-5 with DEXS
            ' 2 gives 1-5×2.
            If DEXS = 1 Then
                TextBox3.Text = Me.TextBox1.Text
            Else
                TextBox3.Text = Me.TextBox1.Text & "×" & DEXS
            End If

            ' Every listed XTGZMS mode puts the unit in Grid2 cell (12,3); any other mode leaves
            ' that cell unchanged.
            Select Case XTGZMS
                Case 1, 3, 4
                    Grid2.Cell(12, 3).Text = rst.Fields("单位").Value
                Case 2, 5
                    Grid2.Cell(12, 3).Text = rst.Fields("单位").Value
            End Select
            ' For the four listed libraries the F_FLXZ dialog always opens. Otherwise, with
            ' FrmMAIN.CheckBox1 checked, the fee category comes from the record. In mode 1 it is
            ' prefixed with the first two characters of the GCDJ parameter, e.g. GCDJ "PQxyz" and
            ' category "K" give "PQK".
            Select Case ComboBox1.Text
                Case "浙江建筑", "浙江市政", "浙江安装", "浙江园林"
                    F_FLXZ.ShowDialog()
                Case Else
                    If FrmMAIN.CheckBox1.Checked = True Then
                        Select Case XTGZMS
                            Case 1
                                ComboBox4.Text = Strings.Left(GetPValuebyCode("GCDJ"), 2) & IIf(IsDBNull(rst.Fields("取费类别").Value), "", rst.Fields("取费类别").Value)
                            Case 2, 3, 4, 5
                                ComboBox4.Text = IIf(IsDBNull(rst.Fields("取费类别").Value), "", rst.Fields("取费类别").Value)
                        End Select
                    Else
                        F_FLXZ.ShowDialog()
                    End If
            End Select
            ' On tab 4 of FrmMAIN.TabControl3 the category is forced to 不计费, overriding any dialog
            ' choice.
            If FrmMAIN.TabControl3.SelectedIndex = 4 Then
                ComboBox4.Text = "不计费"
            End If
            'grid1 
            Grid1.AutoRedraw = False
            Grid1.Refresh()
            ' Rows = 1 keeps only the header row, so the resource list is rebuilt from scratch.
            Grid1.Rows = 1
            Dim tmpstr() As Object
            ' The three resource fields are joined in order and passed through Lglp together,
            ' giving a comma list of code, quantity pairs. For example, A,1.25,B,[0.5] gives two
            ' rows.
            tmpstr = Split(Lglp(rst.Fields("工料机1").Value & rst.Fields("工料机2").Value & rst.Fields("工料机3").Value, mGetString_NMM), ",")
            For x = 0 To tmpstr.Length / 2 - 1
                Grid1.AddItem("", True)
                Grid1.Cell(x + 1, 1).Text = tmpstr(x * 2)
                ' A bracketed quantity is shown bare in column 5. In column 6 it is multiplied by
                ' DEXS, rounded to three places and rebracketed: [0.5] with DEXS 2 gives 0.5 and
                ' [1.00].
                If InStr(1, tmpstr(x * 2 + 1), "[") > 0 Then
                    Grid1.Cell(x + 1, 5).Text = Replace(Replace(tmpstr(x * 2 + 1), "[", ""), "]", "")
                    Grid1.Cell(x + 1, 6).Text = "[" & Format(CSng(FormatNumber(Val(Replace(Replace(tmpstr(x * 2 + 1), "[", ""), "]", "")) * Val(DEXS), 3, TriState.True, TriState.False, TriState.False)), "0.00#") & "]"

                Else
                    Grid1.Cell(x + 1, 5).Text = Format(CSng(tmpstr(x * 2 + 1)), "0.0##")
                    ' Unbracketed quantities are scaled by DEXS unless DM.gljfl returns one of the
                    ' listed values for the code. For example, 1.25 with DEXS 2 gives 2.5, but
                    ' stays 1.25 for those values.
                    Select Case DM.gljfl(tmpstr(x * 2))
                        Case 21, 22, 23, 27, 31, 32, 33
                            Grid1.Cell(x + 1, 6).Text = Format(CSng(FormatNumber(Val(tmpstr(x * 2 + 1)), 3, TriState.True, TriState.False, TriState.False)), "0.0##")
                        Case Else
                            Grid1.Cell(x + 1, 6).Text = Format(CSng(FormatNumber(Val(tmpstr(x * 2 + 1)) * DEXS, 3, TriState.True, TriState.False, TriState.False)), "0.0##")
                    End Select
                End If
                Grid1.Cell(x + 1, 17).Text = 1
                Grid1.Cell(x + 1, 7).Text = 1
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            ' TextBox7 takes the JDXS parameter on tab 3 and 1 on tab 4; other tabs keep its
            ' value, though modes 2 and 5 below set it to JDXS anyway.
            If FrmMAIN.TabControl3.SelectedIndex = 3 Then
                TextBox7.Text = GetPValuebyCode("JDXS")
            ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                TextBox7.Text = "1"
            End If

            ' Val turns the divisor field into a number, so empty text gives 0. Modes 2 and 5 also
            ' fill Grid2 cell (7,4) from the GCSJ parameter.
            Select Case XTGZMS
                Case 1, 3, 4
                    Grid2.Cell(12, 5).Text = Val(rst.Fields("除数").Value)
                Case 2, 5
                    TextBox7.Text = GetPValuebyCode("JDXS")
                    Grid2.Cell(7, 4).Text = GetPValuebyCode("GCSJ")
                    Grid2.Cell(12, 5).Text = Val(rst.Fields("除数").Value)
            End Select
            If FrmMAIN.CheckBox2.Checked = True Then
                CLCLXZ.dejzcl(ComboBox1.Text)
            End If
        Else
            ' For an unknown code, column 3 of the current TQDErow in FXMQD.GridM is cleared. The
            ' method then exits with xg still False; the next call closes the open CNN and rst.
            MsgBox("对不起，该定额号不存在", MsgBoxStyle.Information)
            FXMQD.GridM.Cell(TQDErow, 3).Text = ""
            Exit Sub
        End If
        rst.Close()
        CNN.Close()
        ' xg is restored and jzbz and jzxs run only after every grid holds the new item.
        xg = True
        jzbz()
        jzxs()
    End Sub
    ''' <summary>
    ''' Adds the item whose code is now in TextBox1 to the loaded one, using the same query and XML
    ''' lookup as dejz but without the Dog.f1 check.
    ''' </summary>
    Public Sub dejza(ByVal DEH As String)
        On Error Resume Next
        Dim chd, CHDa, chdb As XmlNode
        Dim dom As New System.Xml.XmlDocument
        CHDa = Nothing
        chdb = Nothing
        Dim STR As String = ""
        xg = False
        STR = "select * from  定额库 where 电算号='" & Replace(Me.TextBox1.Text, "'", "''") & "'"
        If CNN.State = 1 Then
            CNN.Close()
        End If
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;" & _
                 "Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
        If rst.State = 1 Then
            rst.Close()
        End If
        rst.Open(STR, CNN, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
        If Err.Number <> 0 Then
            Exit Sub
        End If
        If (Not rst.EOF) Or (Not rst.BOF) Then
            ' Name, work content and scope are appended after a +, so item B added to A reads A+B.
            ' TextBox13, ComboBox4 and Grid2 are left as dejz set them.
            TextBox2.Text = TextBox2.Text & "+" & rst.Fields("名称").Value
            Me.TextBox4.Text = Me.TextBox4.Text & "+" & IIf(IsDBNull(rst.Fields("工作内容").Value), "", rst.Fields("工作内容").Value)
            Me.TextBox5.Text = Me.TextBox5.Text & "+" & IIf(IsDBNull(rst.Fields("适用范围").Value), "", rst.Fields("适用范围").Value)
            dom.Load(Application.StartupPath & "\定额库\" & Me.ComboBox1.Text & "\" & Me.ComboBox1.Text & ".xml")
            chd = dom.DocumentElement.SelectSingleNode("DEH" & Me.TextBox1.Text)
            ' Grid3 is replaced, not merged, so it shows only the notes of the item added last.
            Grid3.Rows = 6
            Grid3.Cell(1, 1).Text = ""
            Grid3.Cell(2, 1).Text = ""
            Grid3.Cell(3, 1).Text = ""
            Grid3.Cell(4, 1).Text = ""
            Grid3.Cell(5, 1).Text = ""
            If chd.ChildNodes.Count > 0 Then
                Grid3.Cell(1, 1).Text = Lglp(chd.Item("A").InnerText, mGetString_NMM)
                Grid3.Cell(2, 1).Text = Lglp(chd.Item("B").InnerText, mGetString_NMM)
                Grid3.Cell(3, 1).Text = Lglp(chd.Item("C").InnerText, mGetString_NMM)
                Grid3.Cell(4, 1).Text = chd.Item("D").InnerText
                Grid3.Cell(5, 1).Text = chd.Item("E").InnerText
            Else
                Grid3.Cell(1, 1).Text = ""
                Grid3.Cell(2, 1).Text = ""
                Grid3.Cell(3, 1).Text = ""
                Grid3.Cell(4, 1).Text = ""
                Grid3.Cell(5, 1).Text = ""
            End If
            ' TextBox3 grows the same way, e.g. 1-5 followed by 2-3 with DEXS 2 gives 1-5+2-3×2.
            If DEXS = 1 Then
                TextBox3.Text = TextBox3.Text & "+" & TextBox1.Text
            Else
                TextBox3.Text = TextBox3.Text & "+" & TextBox1.Text & "×" & DEXS
            End If
            'grid1 
            Grid1.AutoRedraw = False
            Grid1.Refresh()
            ' Grid1 is not reset here. Each AddItem puts a row at the bottom, and Grid1.Rows - 1
            ' addresses that new row.
            Dim tmpstr() As Object
            tmpstr = Split(Lglp(rst.Fields("工料机1").Value & rst.Fields("工料机2").Value & rst.Fields("工料机3").Value, mGetString_NMM), ",")
            For x = 0 To tmpstr.Length / 2 - 1
                Grid1.AddItem("", True)
                Grid1.Cell(Grid1.Rows - 1, 1).Text = tmpstr(x * 2)
                ' Column 5 keeps the quantity text as stored, brackets included.
                Grid1.Cell(Grid1.Rows - 1, 5).Text = tmpstr(x * 2 + 1)
                ' Unlike dejz, bracketed quantities here also keep the base value for the listed
                ' DM.gljfl values, and all results use the format 0.00#. For example, 1.25 with
                ' DEXS 2 gives 2.50.
                Select Case DM.gljfl(tmpstr(x * 2))
                    Case 21, 22, 23, 27, 31, 32, 33
                        If InStr(1, tmpstr(x * 2 + 1), "[") > 0 Then
                            Grid1.Cell(Grid1.Rows - 1, 6).Text = "[" & Format(CSng(FormatNumber(Val(Replace(Replace(tmpstr(x * 2 + 1), "[", ""), "]", "")), 3, TriState.True, TriState.False, TriState.False)), "0.00#") & "]"
                        Else
                            Grid1.Cell(Grid1.Rows - 1, 6).Text = Format(CSng(FormatNumber(Val(tmpstr(x * 2 + 1)), 3, TriState.True, TriState.False, TriState.False)), "0.00#")
                        End If
                    Case Else
                        If InStr(1, tmpstr(x * 2 + 1), "[") > 0 Then
                            Grid1.Cell(Grid1.Rows - 1, 6).Text = "[" & Format(CSng(FormatNumber(Val(Replace(Replace(tmpstr(x * 2 + 1), "[", ""), "]", "")) * Val(DEXS), 3, TriState.True, TriState.False, TriState.False)), "0.00#") & "]"

                        Else
                            Grid1.Cell(Grid1.Rows - 1, 6).Text = Format(CSng(FormatNumber(Val(Replace(Replace(tmpstr(x * 2 + 1), "[", ""), "]", "")) * Val(DEXS), 3, TriState.True, TriState.False, TriState.False)), "0.00#")
                        End If

                End Select
                Grid1.Cell(Grid1.Rows - 1, 17).Text = 1
                Grid1.Cell(Grid1.Rows - 1, 7).Text = 1
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
        Else
            ' An unknown code only shows the message: the FXMQD row is not cleared, and execution
            ' falls through to close rst and CNN.
            MsgBox("对不起，该定额号不存在", MsgBoxStyle.Information)
        End If
        rst.Close()
        CNN.Close()
        xg = True
        ' Only jzxs runs here, not jzbz.
        jzxs()
    End Sub
End Class

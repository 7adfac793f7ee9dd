''' <summary>
''' A calculator form that evaluates a quantity expression, picks a scaling factor from three
''' dropdowns and multiplies the two. Load restores a saved record from the active row of the grid
''' chosen by FrmMAIN.TabControl3 (index 3 or 4), or else seeds the expression from column 12. Every
''' text or dropdown change reruns js, which evaluates TextBox1 into TextBox2, calls change to set
''' the factor in TextBox3, and writes the product to TextBox4. Button1 stores the inputs back into
''' column 38 of the same row, writes the result to column 12, and closes the form.
''' </summary>
Public Class GSGCLBDS

    Public Sub change()

        ' The factor is chosen by ComboBox3, then ComboBox1, then ComboBox2. If any text matches
        ' no branch, TextBox3 keeps its previous value, and js then multiplies by that old factor,
        ' or by 0 if TextBox3 is empty.
        If ComboBox3.Text = "永久建筑物" Then
            If ComboBox1.Text = "可行性研究" Then     '可研
                If ComboBox2.Text = "钢筋混凝土" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "混凝土20万m3以上" Or ComboBox2.Text = "土石方开挖50万m3以上" Or ComboBox2.Text = "土石方填筑50万m3以上" Then
                    TextBox3.Text = "1.03"
                ElseIf ComboBox2.Text = "混凝土10-20万m3" Then
                    ' This band interpolates linearly from 1.10 at 100000 down to 1.03 at 200000,
                    ' using the quantity that js has just written to TextBox2. For 120000: 1.1 -
                    ' 0.07 * 0.2 = 1.086, which rounds to 1.09. The quantity is not clamped, so
                    ' values outside the band extrapolate past either end.
                    TextBox3.Text = Math.Round(1.1 - (1.1 - 1.03) * (Val(TextBox2.Text) - 100000) / 100000, 2)
                ElseIf ComboBox2.Text = "混凝土10万m3以下" Or ComboBox2.Text = "土石方开挖20万m3以下" Or ComboBox2.Text = "土石方填筑20万m3以下" Then
                    TextBox3.Text = "1.10"
                ElseIf ComboBox2.Text = "土石方开挖20-50万m3" Or ComboBox2.Text = "土石方填筑20-50万m3" Then
                    ' Same interpolation over the 200000 to 500000 band. For 260000: 60000 /
                    ' 300000 = 0.2, so 1.1 - 0.014 = 1.086, which rounds to 1.09.
                    TextBox3.Text = Math.Round(1.1 - (1.1 - 1.03) * (Val(TextBox2.Text) - 200000) / 300000, 2)
                ElseIf ComboBox2.Text = "钢筋" Or ComboBox2.Text = "钢材" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "灌浆" Then
                    TextBox3.Text = "1.15"
                End If
            ElseIf ComboBox1.Text = "初步设计" Then   '初设
                If ComboBox2.Text = "钢筋混凝土" Then
                    TextBox3.Text = "1.03"
                ElseIf ComboBox2.Text = "混凝土20万m3以上" Or ComboBox2.Text = "土石方开挖50万m3以上" Or ComboBox2.Text = "土石方填筑50万m3以上" Then
                    TextBox3.Text = "1.01"
                ElseIf ComboBox2.Text = "混凝土10-20万m3" Then
                    TextBox3.Text = Math.Round(1.05 - (1.05 - 1.01) * (Val(TextBox2.Text) - 100000) / 100000, 2)
                ElseIf ComboBox2.Text = "混凝土10万m3以下" Or ComboBox2.Text = "土石方开挖20万m3以下" Or ComboBox2.Text = "土石方填筑20万m3以下" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "土石方开挖20-50万m3" Or ComboBox2.Text = "土石方填筑20-50万m3" Then
                    TextBox3.Text = Math.Round(1.05 - (1.05 - 1.01) * (Val(TextBox2.Text) - 200000) / 300000, 2)
                ElseIf ComboBox2.Text = "钢筋" Or ComboBox2.Text = "钢材" Then
                    TextBox3.Text = "1.03"
                ElseIf ComboBox2.Text = "灌浆" Then
                    TextBox3.Text = "1.10"
                End If
            End If
        ElseIf ComboBox3.Text = "临时建筑物" Then
            If ComboBox1.Text = "可行性研究" Then    '可研
                If ComboBox2.Text = "钢筋混凝土" Then
                    TextBox3.Text = "1.10"
                ElseIf ComboBox2.Text = "混凝土20万m3以上" Or ComboBox2.Text = "土石方开挖50万m3以上" Or ComboBox2.Text = "土石方填筑50万m3以上" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "混凝土10-20万m3" Then
                    TextBox3.Text = Math.Round(1.15 - (1.15 - 1.05) * (Val(TextBox2.Text) - 100000) / 100000, 2)
                ElseIf ComboBox2.Text = "混凝土10万m3以下" Or ComboBox2.Text = "土石方开挖20万m3以下" Or ComboBox2.Text = "土石方填筑20万m3以下" Then
                    TextBox3.Text = "1.15"
                ElseIf ComboBox2.Text = "土石方开挖20-50万m3" Or ComboBox2.Text = "土石方填筑20-50万m3" Then
                    TextBox3.Text = Math.Round(1.15 - (1.15 - 1.05) * (Val(TextBox2.Text) - 200000) / 300000, 2)
                ElseIf ComboBox2.Text = "钢筋" Or ComboBox2.Text = "钢材" Then
                    TextBox3.Text = "1.10"
                ElseIf ComboBox2.Text = "灌浆" Then
                    TextBox3.Text = "1.00"
                End If
            ElseIf ComboBox1.Text = "初步设计" Then   '初设
                If ComboBox2.Text = "钢筋混凝土" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "混凝土20万m3以上" Or ComboBox2.Text = "土石方开挖50万m3以上" Or ComboBox2.Text = "土石方填筑50万m3以上" Then
                    TextBox3.Text = "1.03"
                ElseIf ComboBox2.Text = "混凝土10-20万m3" Then
                    TextBox3.Text = Math.Round(1.1 - (1.1 - 1.03) * (Val(TextBox2.Text) - 100000) / 100000, 2)
                ElseIf ComboBox2.Text = "混凝土10万m3以下" Or ComboBox2.Text = "土石方开挖20万m3以下" Or ComboBox2.Text = "土石方填筑20万m3以下" Then
                    TextBox3.Text = "1.10"
                ElseIf ComboBox2.Text = "土石方开挖20-50万m3" Or ComboBox2.Text = "土石方填筑20-50万m3" Then
                    TextBox3.Text = Math.Round(1.1 - (1.1 - 1.03) * (Val(TextBox2.Text) - 200000) / 300000, 2)
                ElseIf ComboBox2.Text = "钢筋" Or ComboBox2.Text = "钢材" Then
                    TextBox3.Text = "1.05"
                ElseIf ComboBox2.Text = "灌浆" Then
                    TextBox3.Text = "1.0"
                End If
            End If
        ElseIf ComboBox3.Text = "金属结构" Then
            ' For this category, a factor is set only when ComboBox2 is "钢材". Any other material
            ' leaves TextBox3 unchanged.
            If ComboBox1.Text = "可行性研究" And ComboBox2.Text = "钢材" Then '可研
                TextBox3.Text = "1.15"
            ElseIf ComboBox1.Text = "初步设计" And ComboBox2.Text = "钢材" Then   '初设
                TextBox3.Text = "1.10"
            End If
        End If
    End Sub

    Public Sub js()
        ' With On Error Resume Next, a failing statement is skipped. If ComputeRPN throws, gclDP
        ' keeps its default of 0.
        On Error Resume Next
        Dim gcl As Double
        Dim gclDP As Double
        Dim kjws As Short
        ' Full-width parentheses are converted to ASCII ones before the expression is evaluated.
        gclDP = SimpleRPN.ComputeRPN(TextBox1.Text.Replace("（", "(").Replace("）", ")"))
        ' The NumericUpDown value sets how many decimals the final product is rounded to.
        kjws = Val(NumericUpDown1.Value)
        gcl = FormatNumber(gclDP, 3)
        ' TextBox2 must be written before change() runs, because the interpolated bands read the
        ' quantity from TextBox2.
        TextBox2.Text = gcl
        change()
        ' The product is rounded to kjws decimals, converted to Single, and shown with two or
        ' three decimals. For a quantity of 120000, a factor of 1.09 and kjws = 2, this gives
        ' 130800, shown as "130800.00".
        TextBox4.Text = Format(CSng(FormatNumber(gcl * Val(TextBox3.Text), kjws)), "0.00#")

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        js()
    End Sub

    Private Sub Co(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged, ComboBox2.SelectedIndexChanged, ComboBox1.SelectedIndexChanged
        js()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim a() As String
        Dim SAYS As String
        ' Column 38 holds segments separated by ┊. Only the first three are kept; the fourth is
        ' rebuilt from this form.
        a = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 38).Text.Split(CType("┊", Char))
        ' The field order here must match the b(0) to b(7) indices read in Load. Line breaks are
        ' removed from the expression, and any │ or ┊ inside a field would shift those indices.
        SAYS = ComboBox3.Text & "│" & ComboBox1.Text & "│" & ComboBox2.Text & "│" & Replace(TextBox1.Text, vbNewLine, "") & "│" & TextBox2.Text & "│" & TextBox3.Text & "│" & NumericUpDown1.Value & "│" & TextBox4.Text

        If FrmMAIN.TabControl3.SelectedIndex = 3 Then
            ' An empty expression clears the saved fourth segment and leaves column 12 untouched.
            If TextBox1.Text = "" Then
                FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 38).Text = a(0) & "┊" & a(1) & "┊" & a(2) & "┊"
            Else
                FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 38).Text = a(0) & "┊" & a(1) & "┊" & a(2) & "┊" & SAYS
                ' Column 12 receives the computed result, the same column Load falls back to for a
                ' fresh expression.
                FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text = TextBox4.Text
            End If
        ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
            If TextBox1.Text = "" Then
                FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 38).Text = a(0) & "┊" & a(1) & "┊" & a(2) & "┊"
            Else
                FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 38).Text = a(0) & "┊" & a(1) & "┊" & a(2) & "┊" & SAYS
                FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 12).Text = TextBox4.Text
            End If
        End If
        ' The form closes whether or not either tab branch ran.
        Close()
    End Sub

    Private Sub GSGCLBDS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Dim a() As String, b() As String
        If FrmMAIN.TabControl3.SelectedIndex = 3 Then
            If FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 38).Text <> "" Then
                a = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 38).Text.Split(CType("┊", Char))
                ' The fourth ┊ segment is the │-separated record that Button1 writes.
                b = a(3).Split(CType("│", Char))
                ' Each assignment to a dropdown or to TextBox1 fires Co or TextChanged and reruns
                ' js, so TextBox2 to TextBox4 are recomputed before the saved values overwrite
                ' them.
                ComboBox3.Text = b(0)
                ComboBox1.Text = b(1)
                ComboBox2.Text = b(2)
                TextBox1.Text = b(3)
                TextBox2.Text = b(4)
                TextBox3.Text = b(5)
                NumericUpDown1.Value = b(6)
                TextBox4.Text = b(7)
            Else
                ' With no saved record, the existing column 12 value becomes the starting
                ' expression.
                TextBox1.Text = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text
            End If
        ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
            If FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 38).Text <> "" Then
                a = FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 38).Text.Split(CType("┊", Char))
                b = a(3).Split(CType("│", Char))
                ComboBox3.Text = b(0)
                ComboBox1.Text = b(1)
                ComboBox2.Text = b(2)
                TextBox1.Text = b(3)
                TextBox2.Text = b(4)
                TextBox3.Text = b(5)
                NumericUpDown1.Value = b(6)
                TextBox4.Text = b(7)
            Else
                TextBox1.Text = FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 12).Text
            End If
        End If
        ' This final recompute replaces the restored TextBox2 to TextBox4 with values derived from
        ' the restored inputs. Only a factor whose dropdown combination matches no branch survives
        ' as saved.
        js()
    End Sub


End Class

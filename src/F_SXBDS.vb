' Dialog for editing a calculation formula attached to a grid row, previewing its rounded value
' and writing it back. With qdlx = 2 it works on the active row of FCLK.GRID1 and stores
' "formula┆decimals" in the column GRID_COL returns. With qdlx = 1 it uses FXMQD.GridM or
' FJCDJ.GridM, chosen by FrmMAIN.TabControl3 tab 3 or 4, and edits only the first "┊" section of
' column 38. Cell references move between saved "<tag,colIndex>", shown "<行row,header>" and
' evaluated cell text through EXCELDQ. Load fills the controls, JS refreshes Label4 on every edit,
' and Button1_Click saves, calls ffcx and closes.
Imports System.Text.RegularExpressions


Public Class F_SXBDS
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Load and JS act only on 1 or 2, while Button1_Click sends any value other than 2 down the
    ''' qdlx = 1 path.
    ''' </summary>
    Public qdlx As Short = 1   '1 就是清单
    ''' <summary>
    ''' Row being edited, taken from the active cell in Load; in mode 1 Button1_Click writes back to
    ''' this row even if the active cell has moved since.
    ''' </summary>
    Dim dqrow As Short
    Dim kr() As String
    Dim XTA() As String

    ''' <summary>
    ''' Saved form of the formula (the first section's text before "┆"), converted to the shown form
    ''' before it goes into TextBox1.
    ''' </summary>
    Dim sjj As String

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        Call JS()
    End Sub
    Private Sub TextBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Call JS()
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Call JS()
    End Sub


    Private Sub F_SXBDS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' BDSEXCEL is raised in Load and cleared here, and also before the tab-3 write in
        ' Button1_Click.
        BDSEXCEL = False
    End Sub

    Private Sub F_SXBDS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Failing statements are skipped one by one; for example a stored value with no "┆" leaves
        ' parts(1) out of range, so the decimals keep their designer value.
        On Error Resume Next
        BDSEXCEL = True
        Dim sections() As String, parts() As String
        Select Case qdlx
            Case 2
                dqrow = FCLK.GRID1.ActiveCell.Row
                ' Cell text is "formula┆decimals", e.g. "A*2┆3" gives formula "A*2" and 3
                ' decimals; an empty first part empties TextBox1.
                parts = FCLK.GRID1.Cell(dqrow, GRID_COL("材料计算式数据")).Text.Split("┆")
                If Not parts(0) = "" Then
                    If parts.Length = 2 Then
                        TextBox1.Text = parts(0)
                        NumericUpDown1.Value = parts(1)
                    ElseIf parts.Length = 1 Then
                        TextBox1.Text = parts(0)
                    End If
                Else
                    TextBox1.Text = ""
                End If
            Case 1
                If FrmMAIN.TabControl3.SelectedIndex = 3 Then
                    dqrow = FXMQD.GridM.ActiveCell.Row
                    ' Column 38 holds three "┊"-separated sections; the first is
                    ' "savedFormula┆decimals", and Button1_Click keeps the other two as they are.
                    sections = FXMQD.GridM.Cell(dqrow, 38).Text.Split("┊")
                    If Not sections(0) = "" Then
                        parts = sections(0).Split("┆")
                        If parts.Length = 2 Then
                            sjj = parts(0)
                        ElseIf parts.Length = 1 Then
                            sjj = parts(0)
                        End If
                    Else
                        sjj = ""
                    End If
                    ' Converts saved "<tag,colIndex>" references to the readable "<行row,header>"
                    ' form; assigning Text raises TextChanged, so JS runs here before the decimals
                    ' are set.
                    TextBox1.Text = EXCELDQ(sjj, "FY", 1)
                    ' When the first section was empty, parts is Nothing or has no index 1, and
                    ' this line is skipped.
                    NumericUpDown1.Value = parts(1)

                ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                    dqrow = FJCDJ.GridM.ActiveCell.Row
                    sections = FJCDJ.GridM.Cell(dqrow, 38).Text.Split("┊")
                    If Not sections(0) = "" Then
                        parts = sections(0).Split("┆")
                        If parts.Length = 2 Then
                            sjj = parts(0)
                        ElseIf parts.Length = 1 Then
                            sjj = parts(0)
                        End If
                    Else
                        sjj = ""
                    End If
                    ' Same as tab 3 but resolving rows against FJCDJ.GridM (YM = 2).
                    TextBox1.Text = EXCELDQ(sjj, "FY", 2)
                    NumericUpDown1.Value = parts(1)
                End If
        End Select
        If Mod_QDMS = "1" Then
            ' The keyword context menu is offered only when Mod_QDMS is "1".
            TextBox1.ContextMenuStrip = ContextMenuStrip1
        End If
        ' Final recompute, now that both the formula and the decimals are loaded.
        Call JS()
    End Sub
    ''' <summary>
    ''' Recomputes the preview in Label4; if a step fails, that assignment is skipped and result
    ''' keeps 0, so the label shows 0 rather than an error.
    ''' </summary>
    Sub JS()
        On Error Resume Next
        Dim result As Double
        Dim rounded As Double
        Select Case qdlx
            Case 2
                result = SimpleRPN.ComputeRPN(TextBox1.Text.Trim)
            Case 1
                Select Case FrmMAIN.TabControl3.SelectedIndex
                    Case 3
                        ' Tab 3 chain: RGF, CLF and JXF become SZJ_RG, SZJ_CL and SZJ_JX, then
                        ' WZFZ and QBL (with the active row) run, EXCELDQ "JS" swaps references
                        ' for cell text, and the RPN value is formatted to the chosen decimals
                        ' with a leading zero, no digit grouping and no parentheses.
                        result = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ( _
                        QBL(WZFZ(TextBox1.Text.Trim.Replace("RGF", SZJ_RG).Replace("CLF", SZJ_CL).Replace("JXF", SZJ_JX)), FXMQD.GridM.ActiveCell.Row), "JS", 1)), _
                        Convert.ToInt32(NumericUpDown1.Value), TriState.True, TriState.False, TriState.False)
                    Case 4
                        ' Tab 4 chain omits the RGF/CLF/JXF replacement and QBL, and resolves
                        ' references against FJCDJ.GridM.
                        result = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(TextBox1.Text.Trim), "JS", 2)), Convert.ToInt32(NumericUpDown1.Value), TriState.True, TriState.False, TriState.False)
                End Select
        End Select

        ' Rounds again to the current decimals so both modes show the same precision; e.g. 3.14159
        ' with 2 decimals shows 3.14.
        Dim newValue As Short = Val(NumericUpDown1.Value)
        rounded = FormatNumber(result, newValue)
        Label4.Text = rounded
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim parts() As String
        Select Case qdlx
            Case 2
                dqrow = FCLK.GRID1.ActiveCell.Row
                parts = FCLK.GRID1.Cell(dqrow, GRID_COL("材料计算式数据")).Text.Split("┆")
                ' An empty formula clears the cell; otherwise formula and decimals are stored and
                ' the preview text goes to column 8.
                If TextBox1.Text = "" Then
                    FCLK.GRID1.Cell(dqrow, GRID_COL("材料计算式数据")).Text = ""
                Else
                    FCLK.GRID1.Cell(dqrow, GRID_COL("材料计算式数据")).Text = TextBox1.Text & "┆" & NumericUpDown1.Value
                    FCLK.GRID1.Cell(dqrow, 8).Text = Label4.Text
                End If
            Case Else
                If FrmMAIN.TabControl3.SelectedIndex = 3 Then
                    BDSEXCEL = False
                    With FXMQD.GridM
                        ' Guarantees three sections so parts(1) and parts(2) below are in range;
                        ' an empty cell becomes "┊┊".
                        If .Cell(dqrow, 38).Text = "" Then
                            .Cell(dqrow, 38).Text = "┊┊"
                        End If
                        parts = .Cell(dqrow, 38).Text.Split("┊")
                        If TextBox1.Text = "" Then
                            ' Clearing the formula empties only the first section and keeps the
                            ' other two.
                            .Cell(dqrow, 38).Text = "┊" & parts(1) & "┊" & parts(2)
                        Else
                            ' Stores the saved form, e.g. "<行3,数量>*2" becomes "<A12,5>*2" when row
                            ' 3's column-2 Tag is "A12" and 数量 heads column 5; on reload the row
                            ' is found by that Tag, not by position.
                            .Cell(dqrow, 38).Text = EXCELDQ(TextBox1.Text, "SAVE", 1) & "┆" & NumericUpDown1.Value & "┊" & parts(1) & "┊" & parts(2)
                            ' Column 12 gets the value JS previews, but QBL here receives dqrow
                            ' instead of the active row.
                            .Cell(dqrow, 12).Text = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ( _
                                            QBL(WZFZ(TextBox1.Text.Replace("RGF", SZJ_RG).Replace("CLF", SZJ_CL).Replace("JXF", SZJ_JX)), dqrow), "JS", 1)), _
                                            Convert.ToInt32(NumericUpDown1.Value), TriState.True, TriState.False, TriState.False)
                        End If
                        .Cell(dqrow, 12).SetFocus()
                    End With
                ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                    With FJCDJ.GridM
                        If .Cell(dqrow, 38).Text = "" Then
                            .Cell(dqrow, 38).Text = "┊┊"
                        End If
                        parts = .Cell(dqrow, 38).Text.Split("┊")
                        If TextBox1.Text = "" Then
                            .Cell(dqrow, 38).Text = "┊" & parts(1) & "┊" & parts(2)
                        Else
                            .Cell(dqrow, 38).Text = EXCELDQ(TextBox1.Text, "SAVE", 2) & "┆" & NumericUpDown1.Value & "┊" & parts(1) & "┊" & parts(2)
                            .Cell(dqrow, 12).Text = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ( _
                                            WZFZ(TextBox1.Text), "JS", 2)), _
                                            Convert.ToInt32(NumericUpDown1.Value), TriState.True, TriState.False, TriState.False)
                        End If
                        .Cell(dqrow, 12).SetFocus()
                    End With
                End If
        End Select
        ' ffcx runs after every branch, including the empty-formula ones, before the dialog
        ' closes.
        Call ffcx()
        Me.Close()
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        JS()
    End Sub

    ''' <summary>
    ''' Rewrites every "&lt;...&gt;" token in Str through one of six match evaluators: LX picks the
    ''' conversion (FY, JS or SAVE) and YM picks the grid (1 for FXMQD.GridM, any other value for
    ''' FJCDJ.GridM). An unknown LX returns Str unchanged.
    ''' </summary>
    Public Function EXCELDQ(ByVal Str As String, ByRef LX As String, ByRef YM As Short) As String
        On Error Resume Next
        Dim REG As Regex
        REG = New Regex("<[^>]*>", RegexOptions.Multiline)
        Select Case LX
            Case "FY"
                If YM = 1 Then
                    Str = REG.Replace(Str, AddressOf DYGFY_xmqd)
                Else
                    Str = REG.Replace(Str, AddressOf DYGFY_jcdj)
                End If
            Case "JS"
                If YM = 1 Then
                    Str = REG.Replace(Str, AddressOf DYGJS_xmqd)
                Else
                    Str = REG.Replace(Str, AddressOf DYGJS_jcdj)
                End If
            Case "SAVE"
                If YM = 1 Then
                    Str = REG.Replace(Str, AddressOf DYGBC_xmqd)
                Else
                    Str = REG.Replace(Str, AddressOf DYGBC_jcdj)
                End If
        End Select
        Return Str
    End Function

    Function DYGFY_xmqd(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Token "<tag,colIndex>" is split at the comma; rows start at 1 because row 0 holds
        ' headers. The first row whose column-2 Tag matches gives "<行row,header>". With no match
        ' or a non-numeric index, the token becomes empty and drops out of the text.
        Dim parts() As String = m.Value.Split(",")
        With FXMQD.GridM
            For i As Short = 1 To .Rows - 1
                If .Cell(i, 2).Tag = Replace(parts(0), "<", "") Then
                    strReturn = "<行" & i & "," & .Cell(0, CInt(parts(1).Replace(">", ""))).Text & ">"
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function
    Function DYGFY_jcdj(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Same conversion as DYGFY_xmqd, searching FJCDJ.GridM.
        Dim parts() As String = m.Value.Split(",")
        With FJCDJ.GridM
            For i As Short = 1 To .Rows - 1
                If .Cell(i, 2).Tag = Replace(parts(0), "<", "") Then
                    strReturn = "<行" & i & "," & .Cell(0, CInt(parts(1).Replace(">", ""))).Text & ">"
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function
    Function DYGJS_xmqd(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Token "<行row,header>" resolves to the text at that row in the first column (from 1)
        ' whose row-0 text equals header; e.g. "<行3,数量>" yields row 3's text under 数量. An
        ' unmatched header yields an empty string.
        Dim parts() As String = m.Value.Split(",")
        With FXMQD.GridM
            For i As Short = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(parts(1), ">", "") Then
                    strReturn = .Cell(CInt(parts(0).Replace("<行", "")), i).Text
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function
    Function DYGJS_jcdj(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Same lookup as DYGJS_xmqd, reading FJCDJ.GridM.
        Dim parts() As String = m.Value.Split(",")
        With FJCDJ.GridM
            For i As Short = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(parts(1), ">", "") Then
                    strReturn = .Cell(CInt(parts(0).Replace("<行", "")), i).Text
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function
    Function DYGBC_xmqd(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Inverse of DYGFY_xmqd: "<行row,header>" becomes "<tag,colIndex>" from the row's column-2
        ' Tag and the index of the first matching header.
        Dim parts() As String = m.Value.Split(",")
        With FXMQD.GridM
            For i As Short = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(parts(1), ">", "") Then
                    strReturn = "<" & .Cell(CInt(parts(0).Replace("<行", "")), 2).Tag & "," & i & ">"
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function
    Function DYGBC_jcdj(ByVal m As Match) As String
        On Error Resume Next
        Dim strReturn As String = ""
        ' Same conversion as DYGBC_xmqd, using FJCDJ.GridM.
        Dim parts() As String = m.Value.Split(",")
        With FJCDJ.GridM
            For i As Short = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(parts(1), ">", "") Then
                    strReturn = "<" & .Cell(CInt(parts(0).Replace("<行", "")), 2).Tag & "," & i & ">"
                    Exit For
                End If
            Next
        End With
        Return strReturn
    End Function

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Each menu item appends its fixed keyword at the end of the text, not at the caret; the
        ' Text change raises TextChanged, which recomputes the preview.
        TextBox1.AppendText("YZSFBHJ")
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        TextBox1.AppendText("SBFHJ")
    End Sub

    Private Sub 其他临时工程基数ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 其他临时工程基数ToolStripMenuItem.Click
        TextBox1.AppendText("LSGCJS")
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        TextBox1.AppendText("JDJS")
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        TextBox1.AppendText("JZGCHJ")
    End Sub
End Class

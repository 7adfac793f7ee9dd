' Builds a per-percentage adjustment table from the rows of one of three other forms' grids,
' picked by lx ("zc" reads F_TQDE, "d1" reads FXMQD, "d2" reads FJCDJ). Load copies the qualifying
' rows in, and choosing a percentage in ComboBox1 recomputes column 6 from column 4 and fills in a
' kszbh row. Button1 then writes column 6 back to the same source grid by matching codes and lets
' that form recalculate or save. lx must be assigned before the form is shown, because Load passes
' it straight to qdlx.
Imports System.Windows.Forms.SendKeys
Public Class FMSHNT
    ''' <summary>
    ''' Source selector read by both Load and Button1_Click; any value other than "zc", "d1" or "d2"
    ''' leaves the grid empty and makes Apply only close the form.
    ''' </summary>
    Public lx As String

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            ' Redraw is suspended while the layout file is loaded and set up, then turned back on
            ' with one Refresh, so the grid paints only once.
            .AutoRedraw = False
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\" & "埋石砼.FLX")
            .SelectionMode = CType(3, FlexCell.SelectionModeEnum)
            .DisplayFocusRect = False
            If RunOnVista Then .FixedRowColStyle = CType(2, FlexCell.FixedRowColStyleEnum)
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loading rows here rather than in the constructor lets the caller set lx between New and
    ''' Show.
    ''' </summary>
    Private Sub FMSHNT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call qdlx(lx)
    End Sub
    ''' <summary>
    ''' Rebuilds this grid from the chosen source grid, skipping the source header row. Each kept
    ''' row copies source columns 1, 2, 3, 6 and 7 into columns 1 to 5 here, so column 4 holds the
    ''' source column-6 value and column 6 stays free for the computed result. With On Error Resume
    ''' Next, a failing statement is skipped and the loop goes on.
    ''' </summary>
    Sub qdlx(ByVal lx As String)
        On Error Resume Next
        Select Case lx
            Case "zc"
                With Grid1
                    .AutoRedraw = False
                    ' Setting Rows to 1 keeps only the header row, so reloading never duplicates
                    ' entries.
                    .Rows = 1
                    For i = 1 To F_TQDE.Grid1.Rows - 1
                        Select Case DM.gljfl(F_TQDE.Grid1.Cell(i, 1).Text)
                            Case 10
                                ' When XTGZMS is 2, only the "C0004" row of category 10 is taken;
                                ' in any other mode every category-10 row is taken.
                                If XTGZMS = 2 Then
                                    If F_TQDE.Grid1.Cell(i, 1).Text = "C0004" Then .AddItem(F_TQDE.Grid1.Cell(i, 1).Text & vbTab & F_TQDE.Grid1.Cell(i, 2).Text & vbTab & F_TQDE.Grid1.Cell(i, 3).Text & vbTab & F_TQDE.Grid1.Cell(i, 6).Text & vbTab & F_TQDE.Grid1.Cell(i, 7).Text)
                                Else
                                    .AddItem(F_TQDE.Grid1.Cell(i, 1).Text & vbTab & F_TQDE.Grid1.Cell(i, 2).Text & vbTab & F_TQDE.Grid1.Cell(i, 3).Text & vbTab & F_TQDE.Grid1.Cell(i, 6).Text & vbTab & F_TQDE.Grid1.Cell(i, 7).Text)
                                End If

                            ' Category 40 and 50 rows are always copied; rows in other categories
                            ' are left out.
                            Case 40, 50
                                .AddItem(F_TQDE.Grid1.Cell(i, 1).Text & vbTab & F_TQDE.Grid1.Cell(i, 2).Text & vbTab & F_TQDE.Grid1.Cell(i, 3).Text & vbTab & F_TQDE.Grid1.Cell(i, 6).Text & vbTab & F_TQDE.Grid1.Cell(i, 7).Text)
                        End Select
                    Next i
                    .AutoRedraw = True
                    .Refresh()
                End With
            ' Same filtering as the "zc" branch, reading FXMQD's grid instead.
            Case "d1"
                With Grid1
                    .AutoRedraw = False
                    .Rows = 1
                    For i = 1 To FXMQD.Grid1.Rows - 1
                        Select Case DM.gljfl(FXMQD.Grid1.Cell(i, 1).Text)
                            Case 10
                                If XTGZMS = 2 Then
                                    If FXMQD.Grid1.Cell(i, 1).Text = "C0004" Then .AddItem(FXMQD.Grid1.Cell(i, 1).Text & vbTab & FXMQD.Grid1.Cell(i, 2).Text & vbTab & FXMQD.Grid1.Cell(i, 3).Text & vbTab & FXMQD.Grid1.Cell(i, 6).Text & vbTab & FXMQD.Grid1.Cell(i, 7).Text)
                                Else
                                    .AddItem(FXMQD.Grid1.Cell(i, 1).Text & vbTab & FXMQD.Grid1.Cell(i, 2).Text & vbTab & FXMQD.Grid1.Cell(i, 3).Text & vbTab & FXMQD.Grid1.Cell(i, 6).Text & vbTab & FXMQD.Grid1.Cell(i, 7).Text)
                                End If
                            Case 40, 50
                                .AddItem(FXMQD.Grid1.Cell(i, 1).Text & vbTab & FXMQD.Grid1.Cell(i, 2).Text & vbTab & FXMQD.Grid1.Cell(i, 3).Text & vbTab & FXMQD.Grid1.Cell(i, 6).Text & vbTab & FXMQD.Grid1.Cell(i, 7).Text)

                        End Select
                    Next i
                    .AutoRedraw = True
                    .Refresh()

                End With
            ' Same filtering again, reading FJCDJ's grid.
            Case "d2"
                With Grid1
                    .AutoRedraw = False
                    .Rows = 1
                    For i = 1 To FJCDJ.Grid1.Rows - 1
                        Select Case DM.gljfl(FJCDJ.Grid1.Cell(i, 1).Text)
                            Case 10
                                If XTGZMS = 2 Then
                                    If FJCDJ.Grid1.Cell(i, 1).Text = "C0004" Then .AddItem(FJCDJ.Grid1.Cell(i, 1).Text & vbTab & FJCDJ.Grid1.Cell(i, 2).Text & vbTab & FJCDJ.Grid1.Cell(i, 3).Text & vbTab & FJCDJ.Grid1.Cell(i, 6).Text & vbTab & FJCDJ.Grid1.Cell(i, 7).Text)
                                Else
                                    .AddItem(FJCDJ.Grid1.Cell(i, 1).Text & vbTab & FJCDJ.Grid1.Cell(i, 2).Text & vbTab & FJCDJ.Grid1.Cell(i, 3).Text & vbTab & FJCDJ.Grid1.Cell(i, 6).Text & vbTab & FJCDJ.Grid1.Cell(i, 7).Text)
                                End If

                            Case 40, 50
                                .AddItem(FJCDJ.Grid1.Cell(i, 1).Text & vbTab & FJCDJ.Grid1.Cell(i, 2).Text & vbTab & FJCDJ.Grid1.Cell(i, 3).Text & vbTab & FJCDJ.Grid1.Cell(i, 6).Text & vbTab & FJCDJ.Grid1.Cell(i, 7).Text)

                        End Select
                    Next i
                    .AutoRedraw = True
                    .Refresh()

                End With
        End Select

    End Sub

    ''' <summary>
    ''' Marking Ctrl+C as handled stops the grid from processing its own copy keystroke.
    ''' </summary>
    Private Sub Grid1_KeyDown(Sender As Object, e As KeyEventArgs) Handles Grid1.KeyDown
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes column 6 of every row from column 4 for the chosen percentage. Category 10 adds a
    ''' fixed amount that depends on both the percentage and XTGZMS, and categories 40 and 50 are
    ''' scaled down by the percentage. For example, at "5%" with XTGZMS 1, a category-10 value of 20
    ''' becomes 23.3, and a category-40 value of 2 becomes 1.9.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        On Error Resume Next
        With Grid1
            Dim bfb As Double
            Dim zzzybl As Double
            ' A text outside the six listed options changes no rows, so zzzybl stays 0.
            Select Case ComboBox1.Text
                Case "5%"
                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                ' If XTGZMS is neither 1 nor 2, category-10 rows keep their old
                                ' column-6 value.
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 24)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 3.3)
                                End Select
                            Case 40
                                ' Only the column-4 value of the last category-40 row scanned
                                ' survives the loop. It is the base for the kszbh quantity
                                ' computed below, and it stays 0 when there is no such row.
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.95
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.95
                        End Select
                    Next i
                Case "10%"
                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 32)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 4.4)
                                End Select
                            Case 40
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.9
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.9
                        End Select

                    Next i
                Case "15%"
                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 42.4)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 5.8)
                                End Select
                            Case 40
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.85
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.85
                        End Select
                    Next i
                Case "20%"
                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 56.8)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 7.8)
                                End Select
                            Case 40
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.8
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.8
                        End Select
                    Next i
                Case "25%"
                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 56.8)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 10.7)
                                End Select
                            Case 40
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.75
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.75
                        End Select
                    Next i
                Case "30%"

                    For i = 1 To .Rows - 1
                        Select Case DM.gljfl(.Cell(i, 1).Text)
                            Case 10
                                Select Case XTGZMS
                                    Case 2
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 56.8)
                                    Case 1
                                        .Cell(i, 6).Text = (.Cell(i, 4).DoubleValue + 14.8)
                                End Select
                            Case 40
                                zzzybl = .Cell(i, 4).DoubleValue
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.7
                            Case 50
                                .Cell(i, 6).Text = .Cell(i, 4).DoubleValue * 0.7
                        End Select
                    Next i

            End Select
            ' The code of the row that receives the computed quantity depends on XTGZMS: "C0622"
            ' in mode 1 and "C0444" in mode 2.
            Dim kszbh As String
            Select Case XTGZMS
                Case 1
                    kszbh = "C0622"
                Case 2
                    kszbh = "C0444"
            End Select
            Dim YNKS As Boolean
            Dim DZS As Double
            For i = 1 To .Rows - 1
                ' Removes the percent sign, so "10%" converts to 10.
                bfb = Replace(ComboBox1.Text, "%", "")
                ' Quantity is base × percent / 100 × 1.67, rounded to three decimals. For example,
                ' a base of 2 at "10%" gives 2 × 10 / 100 × 1.67 = 0.334.
                DZS = FormatNumber(zzzybl * bfb / 100 * 1.67, 3)
                ' Only the first row whose code matches is updated, because the loop exits there.
                If .Cell(i, 1).Text = kszbh Then
                    .Cell(i, 6).Text = DZS
                    YNKS = True
                    Exit For
                End If
            Next i
            ' When no kszbh row exists yet, one is appended with the quantity in column 6. Column
            ' 4 is left empty and column 5 is set to 1, so this row is never rescaled by a later
            ' percentage change.
            If YNKS = False Then .AddItem(kszbh & vbTab & "块石" & vbTab & "m3" & vbTab & "" & vbTab & "1" & vbTab & DZS)
        End With
    End Sub

    ''' <summary>
    ''' Pushes column 6 back into the source grid chosen by lx, matching on the column-1 code. A
    ''' matched source row gets only its column 6 overwritten; an unmatched code gets a new source
    ''' row with the code, the value, and 1 in columns 7 and 17. The form then closes and disposes
    ''' itself in every case.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim YN02 As Boolean = False
        Select Case lx
            Case "zc"
                With Grid1
                    For i = 1 To .Rows - 1
                        YN02 = False
                        ' Linear search with Exit For, so only the first source row with an equal
                        ' code is updated.
                        For j = 1 To F_TQDE.Grid1.Rows - 1
                            If .Cell(i, 1).Text = F_TQDE.Grid1.Cell(j, 1).Text Then
                                F_TQDE.Grid1.Cell(j, 6).Text = .Cell(i, 6).Text
                                YN02 = True
                                Exit For
                            End If
                        Next j
                        If YN02 = False Then
                            ' For F_TQDE the last row is reused when its code cell is empty; a new
                            ' row is added only when that cell is filled.
                            If Not F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 1).Text = "" Then F_TQDE.Grid1.AddItem("")
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 1).Text = .Cell(i, 1).Text
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 6).Text = .Cell(i, 6).Text
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 7).Text = 1
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 17).Text = 1
                            F_TQDE.Grid1.Cell(F_TQDE.Grid1.Rows - 1, 1).SetFocus()
                        End If
                    Next i
                    ' Appends the main form's ComboBox1 text to TextBox3 only when the last three
                    ' characters differ from it, so applying repeatedly with a three-character
                    ' value does not keep stacking it.
                    If Strings.Right(F_TQDE.TextBox3.Text, 3) <> FrmMAIN.ComboBox1.Text Then F_TQDE.TextBox3.AppendText(FrmMAIN.ComboBox1.Text)
                    F_TQDE.Button10.Focus()
                    ' Focusing and clicking Button10 hands control to F_TQDE to process the rows
                    ' just written.
                    F_TQDE.Button10.PerformClick()

                End With
            Case "d1"
                With Grid1
                    ' xg is cleared while rows are written and set back to True just before save
                    ' is called, so it is False throughout the cell edits.
                    FXMQD.xg = False
                    For i = 1 To .Rows - 1
                        YN02 = False
                        For j = 1 To FXMQD.Grid1.Rows - 1
                            If .Cell(i, 1).Text = FXMQD.Grid1.Cell(j, 1).Text Then
                                FXMQD.Grid1.Cell(j, 6).Text = .Cell(i, 6).Text
                                YN02 = True
                                Exit For
                            End If
                        Next j
                        If YN02 = False Then
                            ' Unlike the "zc" branch, a new row is always appended, even when the
                            ' last row is blank.
                            FXMQD.Grid1.AddItem("")
                            FXMQD.Grid1.Cell(FXMQD.Grid1.Rows - 1, 1).Text = .Cell(i, 1).Text
                            FXMQD.Grid1.Cell(FXMQD.Grid1.Rows - 1, 6).Text = .Cell(i, 6).Text
                            FXMQD.Grid1.Cell(FXMQD.Grid1.Rows - 1, 7).Text = 1
                            FXMQD.Grid1.Cell(FXMQD.Grid1.Rows - 1, 17).Text = 1
                        End If
                    Next i
                End With
                ' Same suffix rule as the "zc" branch, applied to FXMQD.TextBox1.
                If Strings.Right(FXMQD.TextBox1.Text, 3) <> FrmMAIN.ComboBox1.Text Then FXMQD.TextBox1.AppendText(FrmMAIN.ComboBox1.Text)
                FXMQD.xg = True
                YNsrdeh = False
                ' YNsrdeh is False for exactly the duration of the save call. Save receives the
                ' current top row and active cell, so it can be told where the user was.
                FXMQD.save(FXMQD.Grid1.TopRow, FXMQD.Grid1.ActiveCell.Row, FXMQD.Grid1.ActiveCell.Col)
                YNsrdeh = True
            ' Mirrors the "d1" branch for FJCDJ, except there is no text-box suffix step and the
            ' save happens inside the With block.
            Case "d2"
                With Grid1
                    FJCDJ.xg = False
                    For i = 1 To .Rows - 1
                        YN02 = False
                        For j = 1 To FJCDJ.Grid1.Rows - 1
                            If .Cell(i, 1).Text = FJCDJ.Grid1.Cell(j, 1).Text Then
                                FJCDJ.Grid1.Cell(j, 6).Text = .Cell(i, 6).Text
                                YN02 = True
                                Exit For
                            End If
                        Next j
                        If YN02 = False Then
                            FJCDJ.Grid1.AddItem("")
                            FJCDJ.Grid1.Cell(FJCDJ.Grid1.Rows - 1, 1).Text = .Cell(i, 1).Text
                            FJCDJ.Grid1.Cell(FJCDJ.Grid1.Rows - 1, 6).Text = .Cell(i, 6).Text
                            FJCDJ.Grid1.Cell(FJCDJ.Grid1.Rows - 1, 7).Text = 1
                            FJCDJ.Grid1.Cell(FJCDJ.Grid1.Rows - 1, 17).Text = 1
                        End If
                    Next i
                    FJCDJ.xg = True
                    YNsrdeh = False
                    FJCDJ.save(FJCDJ.Grid1.TopRow, FJCDJ.Grid1.ActiveCell.Row, FJCDJ.Grid1.ActiveCell.Col)
                    YNsrdeh = True

                End With
        End Select
        ' Closing and disposing right away means this instance cannot be reused; a new form has to
        ' be created for the next adjustment.
        Me.Close()
        Me.Dispose()
    End Sub
End Class

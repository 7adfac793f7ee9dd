''' <summary>
''' The form lets the user pick a code from one of two lookup grids and write it into the active row
''' of F_DEBJXT.Grid1. On load, Grid1 is copied from FCLK.GRID1, Grid2 from FJXK.GRID1, and both
''' combo boxes list the library files in the startup folder's 定额库 directory. Choosing a file
''' reloads a grid with every row of 材料库 or 机械库 from that file, while the buttons reload it with
''' only rows whose 名称 contains the text box text. All four loaders share CNN, RST, strSQL and k,
''' closing any open connection before reopening it. Double-clicking a row copies its column 0 into
''' column 1 of the target's active row, then closes this form.
''' </summary>
Public Class F_DEBJCLJX


    Private Sub F_DEBJCLJX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing step, such as an unreadable source grid, is skipped silently and loading
        ' carries on with the next line.
        On Error Resume Next
        Dim JK As String
        Dim ss() As String
        With Grid1
            ' Redraw stays off while cells are filled and is turned back on after Refresh, so the
            ' grid paints once.
            .AutoRedraw = False

            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow

            .Cols = 4
            ' Row 0 is the header, so rows 1 to Rows-1 mirror the source; source columns 1–4 land
            ' in columns 0–3 here, and source column 0 is not copied. A source with only a header
            ' row leaves the loop with nothing to do.
            .Rows = FCLK.GRID1.Rows

            .Column(0).Width = 60
            .Column(1).Width = 160
            .Column(2).Width = 120
            .Column(3).Width = 30
            .Column(3).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .ExtendLastCol = True
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "项目名称规格"
            .Cell(0, 2).Text = "单位"
            For i = 1 To FCLK.GRID1.Rows - 1
                .Cell(i, 0).Text = FCLK.GRID1.Cell(i, 1).Text
                .Cell(i, 1).Text = FCLK.GRID1.Cell(i, 2).Text
                .Cell(i, 2).Text = FCLK.GRID1.Cell(i, 3).Text
                .Cell(i, 3).Text = FCLK.GRID1.Cell(i, 4).Text
            Next i
            .Refresh()
            .AutoRedraw = True
        End With
        With Grid2
            .AutoRedraw = False

            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .SelectionMode = FlexCell.SelectionModeEnum.ByRow

            .Cols = 4
            .Rows = FJXK.GRID1.Rows

            .Column(0).Width = 60
            .Column(1).Width = 160
            .Column(2).Width = 120
            .Column(3).Width = 30
            .Column(3).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .ExtendLastCol = True
            .Cell(0, 0).Text = "电算号"
            .Cell(0, 1).Text = "项目名称规格"
            .Cell(0, 2).Text = "单位"
            For i = 1 To FJXK.GRID1.Rows - 1
                .Cell(i, 0).Text = FJXK.GRID1.Cell(i, 1).Text
                .Cell(i, 1).Text = FJXK.GRID1.Cell(i, 2).Text
                .Cell(i, 2).Text = FJXK.GRID1.Cell(i, 3).Text
                .Cell(i, 3).Text = FJXK.GRID1.Cell(i, 4).Text
            Next i
            .Refresh()
            .AutoRedraw = True
        End With
        ' Each path is split on both slash kinds and the last piece is the file name. Names ending
        ' in "h" are kept with ".xdh" removed, e.g. "ABC.xdh" is listed as "ABC"; the loaders
        ' later add ".xdh" back when building the data source.
        For Each JK In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\定额库\")
            ss = JK.Split("\"c, "/"c)
            If Microsoft.VisualBasic.Right(ss(ss.Length - 1), 1) = "h" Then
                ComboBox1.Items.Add(Replace(ss(ss.Length - 1), ".xdh", ""))
                ComboBox2.Items.Add(Replace(ss(ss.Length - 1), ".xdh", ""))
            End If

        Next
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            With Grid1
                .AutoRedraw = False
                ' Two rows leave the header plus one blank row. Each record fills row k and
                ' AddItem appends a blank row, so 3 matches end with 5 rows, the last one empty;
                ' no matches leave only the header and the blank row.
                .Rows = 2
                ' Single quotes are doubled so the typed text stays inside the literal; with % on
                ' both sides, "钢" becomes LIKE '%钢%' and matches 名称 containing it anywhere.
                strSQL = "Select * from 材料库 WHERE 名称 LIKE '%" & Replace(TextBox1.Text, "'", "''") & "%'"
                ' State 1 is an open connection. CNN is shared with the other loaders, and ADO
                ' raises an error when Open is called on a connection that is already open.
                If CNN.State = 1 Then
                    CNN.Close()
                End If
                ' The file is DEStpath plus the chosen combo text plus ".xdh", opened through Jet
                ' with the password held in mGetString_mSst.
                CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
                ' Leaving here still runs Finally, which turns redraw back on.
                If CNN.State = 0 Then Exit Sub
                RST.Open(strSQL, CNN)
                If RST.State = 0 Then Exit Sub
                k = 1
                Do While RST.EOF = False
                    ' A null field becomes an empty string so every cell gets text.
                    .Cell(k, 0).Text = IIf(IsDBNull(RST.Fields("电算号").Value), "", RST.Fields("电算号").Value)
                    .Cell(k, 1).Text = IIf(IsDBNull(RST.Fields("名称").Value), "", RST.Fields("名称").Value)
                    .Cell(k, 2).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                    .Cell(k, 3).Text = IIf(IsDBNull(RST.Fields("单位").Value), "", RST.Fields("单位").Value)
                    k = k + 1
                    .AddItem("", True)
                    RST.MoveNext()
                Loop
                ' The recordset and connection are closed only while the connection is still open.
                If CNN.State = 1 Then
                    RST.Close()
                    CNN.Close()
                End If
                .Refresh()
                .AutoRedraw = True
            End With
        Catch ex As Exception
            MsgBox(ex.ToString())
        Finally
            ' Redraw is restored whether the fill finished, left early or raised an exception that
            ' was shown in the message box.
            Grid1.AutoRedraw = True
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as Button1, but searches 机械库 using TextBox3 and ComboBox2, and fills Grid2.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
        With Grid2
            .AutoRedraw = False
            .Rows = 2
            strSQL = "Select * from 机械库 WHERE 名称 LIKE '%" & Replace(TextBox3.Text, "'", "''") & "%'"
            If CNN.State = 1 Then
                CNN.Close()
            End If
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox2.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
            If CNN.State = 0 Then Exit Sub
            RST.Open(strSQL, CNN)
            If RST.State = 0 Then Exit Sub
            k = 1
            Do While RST.EOF = False
                .Cell(k, 0).Text = IIf(IsDBNull(RST.Fields("电算号").Value), "", RST.Fields("电算号").Value)
                .Cell(k, 1).Text = IIf(IsDBNull(RST.Fields("名称").Value), "", RST.Fields("名称").Value)
                .Cell(k, 2).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                .Cell(k, 3).Text = IIf(IsDBNull(RST.Fields("单位").Value), "", RST.Fields("单位").Value)
                k = k + 1
                .AddItem("", True)
                RST.MoveNext()
            Loop
            If CNN.State = 1 Then
                RST.Close()
                CNN.Close()
            End If
            .Refresh()
            .AutoRedraw = True
        End With
        Catch ex As Exception
            MsgBox(ex.ToString())
        Finally
            Grid2.AutoRedraw = True
        End Try
    End Sub

    Private Sub Grid1_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.DoubleClick
        On Error Resume Next

        ' Row 0 of the target grid is its header, so only a data row receives the 电算号 from column
        ' 0 of the row clicked here.
        If F_DEBJXT.Grid1.ActiveCell.Row <> 0 Then
            F_DEBJXT.Grid1.Cell(F_DEBJXT.Grid1.ActiveCell.Row, 1).Text = Grid1.Cell(Grid1.ActiveCell.Row, 0).Text
        Else
            MsgBox("请选择要替换的行", MsgBoxStyle.Information)
        End If
        ' The form closes and is disposed in both branches, even after the message about choosing
        ' a row.
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Same as Grid1_DoubleClick, but takes the value from Grid2.
    ''' </summary>
    Private Sub Grid2_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.DoubleClick
        On Error Resume Next

        If F_DEBJXT.Grid1.ActiveCell.Row > 0 Then
            F_DEBJXT.Grid1.Cell(F_DEBJXT.Grid1.ActiveCell.Row, 1).Text = Grid2.Cell(Grid2.ActiveCell.Row, 0).Text
        Else
            MsgBox("请选择要替换的行", MsgBoxStyle.Information)
        End If
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' One handler serves both grids; marking Ctrl+C as handled keeps the grid from acting on that
    ''' keystroke.
    ''' </summary>
    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown, Grid2.KeyDown
        If e.Control = True And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads every material row from the newly chosen file into Grid1. Errors show no message:
    ''' Catch only restores redraw, refreshes the grid and clears Err.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        Try
            With Grid1
                .AutoRedraw = False
                .Rows = 2
                strSQL = "Select 电算号,名称,规格,单位 from 材料库"
                If CNN.State = 1 Then
                    CNN.Close()
                End If
                CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
                If CNN.State = 0 Then Exit Sub
                RST.Open(strSQL, CNN)
                If RST.State = 0 Then Exit Sub
                k = 1
                Do While RST.EOF = False
                    .Cell(k, 0).Text = IIf(IsDBNull(RST.Fields("电算号").Value), "", RST.Fields("电算号").Value)
                    .Cell(k, 1).Text = IIf(IsDBNull(RST.Fields("名称").Value), "", RST.Fields("名称").Value)
                    .Cell(k, 2).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                    .Cell(k, 3).Text = IIf(IsDBNull(RST.Fields("单位").Value), "", RST.Fields("单位").Value)
                    k = k + 1
                    .AddItem("", True)
                    RST.MoveNext()
                Loop
                ' The recordset is closed before the connection it was opened on.
                RST.Close()
                CNN.Close()
                .AutoRedraw = True
                .Refresh()
            End With
        Catch ex As Exception
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ComboBox1_SelectedValueChanged, reading 机械库 into Grid2 from the file chosen in
    ''' ComboBox2.
    ''' </summary>
    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        Try
            With Grid2
                .AutoRedraw = False
                .Rows = 2
                strSQL = "Select 电算号,名称,规格,单位 from 机械库"
                If CNN.State = 1 Then
                    CNN.Close()
                End If
                CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox2.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst)
                If CNN.State = 0 Then Exit Sub
                RST.Open(strSQL, CNN)
                If RST.State = 0 Then Exit Sub
                k = 1
                Do While RST.EOF = False
                    .Cell(k, 0).Text = IIf(IsDBNull(RST.Fields("电算号").Value), "", RST.Fields("电算号").Value)
                    .Cell(k, 1).Text = IIf(IsDBNull(RST.Fields("名称").Value), "", RST.Fields("名称").Value)
                    .Cell(k, 2).Text = IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                    .Cell(k, 3).Text = IIf(IsDBNull(RST.Fields("单位").Value), "", RST.Fields("单位").Value)
                    k = k + 1
                    .AddItem("", True)
                    RST.MoveNext()
                Loop
                RST.Close()
                CNN.Close()
                .AutoRedraw = True
                .Refresh()
            End With
        Catch ex As Exception
            Grid2.AutoRedraw = True
            Grid2.Refresh()
            Err.Clear()
        End Try
    End Sub
End Class

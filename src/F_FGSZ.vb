Imports System.Xml

Public Class F_FGSZ

    ''' <summary>
    ''' Shared by ComboBox1_SelectedIndexChanged and Button2_Click, each of which reloads the
    ''' selected scheme file into it before use.
    ''' </summary>
    Private xmldoc As New XmlDocument()
    ''' <summary>
    ''' J1YS to J5YS receive the ARGB integers read from nodes L1 to L5 when a scheme is selected.
    ''' </summary>
    Dim J1YS As Integer
    Dim J2YS As Integer
    Dim J3YS As Integer
    Dim J4YS As Integer
    Dim J5YS As Integer
    Dim J6YS As Integer
    Dim J10YS As Integer

    Private Sub F_FGSZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ComboBox1.Items.Clear()
        Dim StrArr() As String
        ' Each file in the scheme folder whose name ends in "xml" (a case-sensitive check) is
        ' listed by its name with ".xml" removed.
        For Each FFF As String In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\SETTING\SYSTEM\配色方案\方案列表\")
            StrArr = FFF.Split("\"c, "/"c)
            If Microsoft.VisualBasic.Right(StrArr(StrArr.Length - 1), 3) = "xml" Then
                ComboBox1.Items.Add(Replace(StrArr(StrArr.Length - 1), ".xml", ""))
            End If
        Next
        ' Setting Text to the first item selects it, so the scheme loads through
        ' SelectedIndexChanged. If the folder has no XML files, Items(0) fails, On Error Resume
        ' Next skips it, and the list stays empty.
        ComboBox1.Text = ComboBox1.Items(0)
    End Sub

    Private Sub Grid1_ButtonClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ButtonClickEventArgs) Handles Grid1.ButtonClick
        On Error Resume Next
        ' A cancelled dialog leaves the row's colour unchanged.
        If ColorDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim YSID As Integer
        Dim ysm As String
        ysm = ColorDialog1.Color.ToString
        If ysm <> Nothing Then
            ' ToArgb packs alpha into the high byte, so opaque red becomes -65536, and FromArgb
            ' restores it. Columns 1 through the last column of the clicked row are painted, which
            ' includes column 4, the column Button2_Click saves.
            YSID = ColorDialog1.Color.ToArgb
            Grid1.Range(e.Row, 1, e.Row, Grid1.Cols - 1).BackColor = Drawing.Color.FromArgb(YSID)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' The file is reloaded first so that its other content is kept and only L1 to L5 are
            ' overwritten.
            xmldoc.Load(Application.StartupPath & "\SETTING\SYSTEM\配色方案\方案列表\" & ComboBox1.Text & ".xml")
            ' Only rows 1 to 5 are saved, each as the column-4 back colour in ARGB integer text.
            ' Font sizes in column 5 are not written.
            xmldoc.DocumentElement.SelectSingleNode("L1").InnerText = Grid1.Cell(1, 4).BackColor.ToArgb
            xmldoc.DocumentElement.SelectSingleNode("L2").InnerText = Grid1.Cell(2, 4).BackColor.ToArgb
            xmldoc.DocumentElement.SelectSingleNode("L3").InnerText = Grid1.Cell(3, 4).BackColor.ToArgb
            xmldoc.DocumentElement.SelectSingleNode("L4").InnerText = Grid1.Cell(4, 4).BackColor.ToArgb
            xmldoc.DocumentElement.SelectSingleNode("L5").InnerText = Grid1.Cell(5, 4).BackColor.ToArgb
            xmldoc.Save(Application.StartupPath & "\SETTING\SYSTEM\配色方案\方案列表\" & ComboBox1.Text & ".xml")
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        ' Column 5 holds a row's font size, and any value below 9 is raised to 9, so entering 7
        ' stores "9". The size is then applied to columns 1 to 3 of that row, and rows outside 1
        ' to 7 are ignored.
        If e.Col = 5 Then
            If e.Col = 5 Then
                If Grid1.Cell(e.Row, 5).DoubleValue < 9 Then
                    Grid1.Cell(e.Row, 5).Text = "9"
                End If
            End If
            If e.Row = 1 Then
                Grid1.Range(1, 1, 1, 3).FontSize = Grid1.Cell(1, 5).Text
            ElseIf e.Row = 2 Then
                Grid1.Range(2, 1, 2, 3).FontSize = Grid1.Cell(2, 5).Text
            ElseIf e.Row = 3 Then
                Grid1.Range(3, 1, 3, 3).FontSize = Grid1.Cell(3, 5).Text
            ElseIf e.Row = 4 Then
                Grid1.Range(4, 1, 4, 3).FontSize = Grid1.Cell(4, 5).Text
            ElseIf e.Row = 5 Then
                Grid1.Range(5, 1, 5, 3).FontSize = Grid1.Cell(5, 5).Text
            ElseIf e.Row = 6 Then
                Grid1.Range(6, 1, 6, 3).FontSize = Grid1.Cell(6, 5).Text
            ElseIf e.Row = 7 Then
                Grid1.Range(7, 1, 7, 3).FontSize = Grid1.Cell(7, 5).Text
            End If
        End If
    End Sub
    Private Sub Grid1_ComboDropDown(ByVal Sender As Object, ByVal e As FlexCell.Grid.ComboDropDownEventArgs) Handles Grid1.ComboDropDown
        On Error Resume Next
        ' The offered sizes of 9 to 14 start at the same minimum that CellChange enforces.
        With Grid1.ComboBox(0)
            .Items.Add("9")
            .Items.Add("10")
            .Items.Add("11")
            .Items.Add("12")
            .Items.Add("13")
            .Items.Add("14")
        End With
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        ' The form is closed and disposed before CLstsx.Sxym is called.
        Me.Close()
        Me.Dispose()
        Call CLstsx.Sxym()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim iniPath As String
        Dim BJNhg As String

        ' The chosen scheme name is recorded under section "选定的方案", key "MC", in a text file in
        ' the startup folder.
        iniPath = Application.StartupPath & "\风格方案.TXT"

        CLIniF = New CLASS_DUINI
        BJNhg = ComboBox1.Text
        Call CLIniF.WriteINI("选定的方案", "MC", BJNhg, iniPath)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            ' L1 to L5 are converted implicitly to Integer, so non-numeric text throws and is
            ' shown in the message box.
            xmldoc.Load(Application.StartupPath & "\SETTING\SYSTEM\配色方案\方案列表\" & ComboBox1.Text & ".xml")
            J1YS = xmldoc.DocumentElement.SelectSingleNode("L1").InnerText
            J2YS = xmldoc.DocumentElement.SelectSingleNode("L2").InnerText
            J3YS = xmldoc.DocumentElement.SelectSingleNode("L3").InnerText
            J4YS = xmldoc.DocumentElement.SelectSingleNode("L4").InnerText
            J5YS = xmldoc.DocumentElement.SelectSingleNode("L5").InnerText
            With Grid1
                ' Opening the layout file resets the grid, so the scheme colours must be painted
                ' afterwards. Otherwise they would be overwritten.
                .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\风格设置.FLX")
                .SelectionBorderColor = Drawing.Color.FromArgb(28, 68, 230)
                .BackColorFixedSel = Drawing.Color.FromArgb(173, 230, 239)
                .Range(1, 1, 1, 4).BackColor = Drawing.Color.FromArgb(J1YS)
                .Range(2, 1, 2, 4).BackColor = Drawing.Color.FromArgb(J2YS)
                .Range(3, 1, 3, 4).BackColor = Drawing.Color.FromArgb(J3YS)
                .Range(4, 1, 4, 4).BackColor = Drawing.Color.FromArgb(J4YS)
                .Range(5, 1, 5, 4).BackColor = Drawing.Color.FromArgb(J5YS)
            End With
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
End Class

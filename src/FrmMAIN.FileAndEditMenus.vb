' Handles the main form's file menu (new, open, save, save as, save as template, exit, recent
' files) and its edit actions for inserting and deleting rows. Opening goes from dkgc, which
' offers to save the open project, to DKGC_dhk, which picks a file, sets Stpath, calls dk.h,
' updates the recent-file list and selects the first tab. Stpath holds the current project path
' and Stpath1 keeps the previous one so that a cancel or error can restore it. Row commands choose
' their target grid from TabControl3.SelectedIndex and from whichever tab-strip button is checked,
' then call zjtjjd, cljd or scjd, or the grid's own insert and delete methods.
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

#Region "自定义函数"

    ''' <summary>
    ''' Gets its text by decoding a fixed UTF-8 byte array with Encoding.UTF8.GetString. The other
    ''' mGetString helpers in this region follow the same pattern.
    ''' </summary>
    Private Function mGetString_mSsdtsw() As String
        Dim B1() As Byte = {228, 189, 160, 230, 152, 175, 230, 179, 168, 229, 134, 140, 231, 148, 168, 230, _
          136, 183, 0}
        Dim utf8String As String = System.Text.Encoding.UTF8.GetString(B1)
        Return utf8String
    End Function

    Private Function mGetString_mStsw() As String
        Dim mED_STR() As Byte = {232, 175, 183, 230, 143, 146, 229, 133, 165, 229, 138, 160, 229, 175, 134, 231, _
                                 139, 151, 239, 188, 140, 229, 144, 166, 229, 136, 153, 230, 136, 144, 230, 158, _
                                 156, 229, 176, 134, 228, 184, 141, 232, 131, 189, 229, 174, 140, 229, 133, 168, _
                                 229, 175, 188, 229, 135, 186, 239, 188, 129, 0}
        Dim mED_STR_Stringe_New As String = System.Text.Encoding.UTF8.GetString(mED_STR)
        Return mED_STR_Stringe_New
    End Function

    Private Function mGetString_SHIYONGMOSHI() As String
        '使用模式
        Dim mED_SHIYONGMOSHI() As Byte = {232, 175, 149, 231, 148, 168, 230, 168, 161, 229, 188, 143, 0}
        Dim mED_SHIYONGMOSHI_New As String = System.Text.Encoding.UTF8.GetString(mED_SHIYONGMOSHI)
        Return mED_SHIYONGMOSHI_New
    End Function

    Private Function mGetString_jmg() As String
        Dim B1() As Byte = {230, 178, 161, 230, 156, 137, 230, 163, 128, 230, 181, 139, 229, 136, 176, 229, _
                            138, 160, 229, 175, 134, 231, 139, 151, 239, 188, 129, 232, 175, 183, 230, 143, _
                            146, 229, 133, 165, 229, 138, 160, 229, 175, 134, 231, 139, 151, 239, 188, 129, _
                            229, 144, 166, 229, 136, 153, 232, 189, 175, 228, 187, 182, 230, 151, 160, 230, _
                            179, 149, 232, 191, 144, 232, 161, 140, 239, 188, 129, 0}
        Dim mED_ERR As String = System.Text.Encoding.UTF8.GetString(B1)
        Return mED_ERR
    End Function

    ''' <summary>
    ''' Public, unlike the other helpers here, so code outside this form can call it.
    ''' </summary>
    Public Function mGetString_ERR1000() As String
        '错误代码：1000时的一段提示
        Dim B1() As Byte = {233, 148, 153, 232, 175, 175, 228, 187, 163, 231, 160, 129, 239, 188, 154, 49, 48, 48, 48, 0}
        Dim mED_ERR As String = System.Text.Encoding.UTF8.GetString(B1)
        Return mED_ERR
    End Function

#End Region
#Region "新建工程"
    '新建工程

    Private Sub 新建工程ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新建工程ToolStripMenuItem.Click, ToolStripSplitButton1.Click

        ' Selects the page at index 1 before ShowDialog, so the modal dialog opens on that page.
        F_KSCK.TabControl1.SelectTab(1)
        F_KSCK.ShowDialog()
    End Sub
#End Region

#Region "打开工程"
    '打开工程
    Private Sub 打开工程ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开工程ToolStripMenuItem.Click, ToolStripButton2.Click
        ' Type 1 gives the .qzp filter and default extension in DKGC_dhk. The handler below passes
        ' 2 for .hyp files.
        dkgc(1)

    End Sub


#End Region
    Private Sub 打开华宇工程ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 打开华宇工程ToolStripMenuItem.Click
        dkgc(2)
    End Sub

    Sub dkgc(ByVal Atype As Integer)
        '打开工程
        Dim X As Int16

        ' Any error jumps to the empty label, so a failed save ends quietly with no message.
        On Error GoTo ERR1000
        ' Len returns 0 for Nothing as well as for an empty string, so with no project open the
        ' file dialog appears at once without a save prompt.
        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)
            If X = vbYes Then
                ' Saving runs before DKGC_dhk changes Stpath, so baocun works while the old
                ' project's path is still current.
                Call CLBCGC.baocun()
                Call DKGC_dhk(Atype)
            Else
                Call DKGC_dhk(Atype)
            End If
        Else
            Call DKGC_dhk(Atype)
        End If
        Exit Sub
ERR1000:
    End Sub
    '打开工程
    Sub DKGC_dhk(ByVal Atype As Integer)
        On Error GoTo ERR1000
        Dim a As Double, Freal As Boolean
        ' Keeps the previous path. A cancelled or empty choice, or any error, copies it back into
        ' Stpath.
        Stpath1 = Stpath
        Dim strFilleName As New OpenFileDialog
        strFilleName.Title = "选择打开的工程"
        strFilleName.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\工程文件\"
        ' An Atype other than 1 or 2 matches no case, so Filter and DefaultExt keep the dialog's
        ' defaults.
        Select Case Atype
            Case 1
                strFilleName.Filter = "garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
            Case 2
                strFilleName.Filter = "华宇造价(*.hyp)|*.hyp|all files(*.*)|*.*"
        End Select
        strFilleName.FilterIndex = 1
        strFilleName.ShowReadOnly = True
        Select Case Atype
            Case 1
                strFilleName.DefaultExt = "qzp"
            Case 2
                strFilleName.DefaultExt = "hyp"
        End Select
        ' On Cancel nothing changes and Stpath keeps its old value.
        If strFilleName.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Stpath is assigned before dk.h is called, so the chosen file is already the current
            ' path when dk.h runs.
            Stpath = strFilleName.FileName
            If Len(Stpath) > 0 Then
                dk.h()
                ' Only a result above 5 triggers a fresh read of the list and a scan of its five
                ' slots. Any other result is passed straight to UpdateRecentFiles.
                a = InRecentFiles(strFilleName.FileName)
                If a > 5 Then
                    Call ReadRecentFiles()

                    Dim i As Int16
                    ' Checks LSJL slots 0 to 4 for an exact match of the path. A match moves the
                    ' entry with UpdateRecentFiles, and no match adds it with WriteRecentFiles.
                    For i = 0 To 4
                        If Stpath = LSJL(i) Then Freal = True
                    Next
                    If Freal Then
                        UpdateRecentFiles(a)
                    Else
                        WriteRecentFiles(Stpath)
                    End If

                Else
                    UpdateRecentFiles(a)
                End If
                ' After loading, shows the first page of TabControl3.
                Call TabControl3.SelectTab(0)
            Else
                Stpath = Stpath1
            End If

        End If
        Exit Sub
ERR1000:
        ' Restores the previous path first, so a failed open leaves the earlier project as
        ' current, then reports Err.Description.
        Stpath = Stpath1
        MsgBox("打开工程失败：" & Err.Description, MsgBoxStyle.Exclamation, "系统提示")
    End Sub
    '打开工程在APP起动时起动
    Sub DKGC_zj()
        '打开工程
        On Error GoTo ERR1000
        Dim a As Double, Freal As Boolean
        ' Same load and recent-file logic as DKGC_dhk, but it takes the path already in Stpath
        ' instead of showing a dialog. Errors jump to an empty label and end with no message.
        If Len(Stpath) > 0 Then

            dk.h()

            a = InRecentFiles(Stpath)
            If a > 5 Then
                Call ReadRecentFiles()
                Dim i As Int16
                For i = 0 To 4
                    If Stpath = LSJL(i) Then Freal = True
                Next
                If Freal Then
                    UpdateRecentFiles(a)
                Else
                    WriteRecentFiles(Stpath)
                End If
            Else
                UpdateRecentFiles(a)
            End If
            Call TabControl3.SelectTab(0)
        Else
            ' With no path set, copies Stpath1 back into Stpath.
            Stpath = Stpath1
        End If
        Exit Sub
ERR1000:

    End Sub
#Region "保存工程"
    '保存工程
    Private Sub 保存工程ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存工程ToolStripMenuItem.Click, ToolStripButton3.Click
        ' Saves first and only then calls CLstsx.Sxym, so Sxym runs after the write.
        Call CLBCGC.baocun()
        Call CLstsx.Sxym()
    End Sub
#End Region

#Region "另存工程"
    '另存工程
    Private Sub 另存工程ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 另存工程ToolStripMenuItem.Click
        Dim strFilleName As SaveFileDialog, myXmlDoc As New Xml.XmlDocument
        On Error GoTo ERR1000
        ' Keeps the old path. Any error, including the Load of an empty path when no project is
        ' open, restores it in the handler.
        Stpath1 = Stpath
        strFilleName = New SaveFileDialog
        strFilleName.Title = "选择另存路径"
        strFilleName.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\"
        strFilleName.Filter = "浙江水利(*.qzp)|*.qzp|all files(*.*)|*.*"
        strFilleName.FilterIndex = 1
        strFilleName.OverwritePrompt = True

        strFilleName.DefaultExt = "qzp"

        If strFilleName.ShowDialog() = Windows.Forms.DialogResult.OK Then


            Stpath = strFilleName.FileName
            If Len(Stpath) > 0 Then
                ' Creates the new file by loading the current project as XML and saving it under
                ' the new name. Stpath already points at the new file, so baocun then writes the
                ' in-memory state there.
                myXmlDoc.Load(Stpath1)
                myXmlDoc.Save(Stpath)
                Call CLBCGC.baocun()

            Else
                ' An empty file name puts the old path back.
                Stpath = Stpath1
            End If


        End If
        Exit Sub
ERR1000:
        Stpath = Stpath1
        MsgBox("另存工程失败：" & Err.Description, MsgBoxStyle.Exclamation, "系统提示")

    End Sub
#End Region

#Region "另存为模板"
    '另存为模板
    Private Sub ToolStripMenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem47.Click
        ' There is no On Error handler in this method, so an exception from the dialog, Load or
        ' Save goes to the caller.
        Dim strFilleName As SaveFileDialog, myXmlDoc As New Xml.XmlDocument

        Stpath1 = Stpath
        strFilleName = New SaveFileDialog
        strFilleName.Title = "保存为模板"
        ' The start folder is built from the text of RJCSGRID cell (10, 2), placed between SYSTEM
        ' and 新建工程 under the startup directory.
        strFilleName.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\SYSTEM\" & RJCSGRID.Cell(10, 2).Text & "\新建工程\"
        strFilleName.Filter = "浙江水利(*.qzp)|*.qzp|all files(*.*)|*.*"
        strFilleName.FilterIndex = 1
        strFilleName.OverwritePrompt = True
        strFilleName.DefaultExt = "qzp"
        If strFilleName.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Tests the open project, not the chosen file. With no project open nothing is
            ' written, and Stpath never changes, so the current project stays open.
            If Len(Stpath) > 0 Then
                myXmlDoc.Load(Stpath1)
                myXmlDoc.Save(strFilleName.FileName)

            End If


        End If
    End Sub

#End Region

    Private Sub ToolStripMenuItem58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem58.Click
        MMCT.ShowDialog()
    End Sub

    '退出程序
    Private Sub 退出系统ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 退出系统ToolStripMenuItem.Click
        ' Reads GBLX after the modal dialog closes. 1 saves and closes, 2 closes without saving,
        ' and 0 or any other value leaves the form open.
        F_GBDHK.ShowDialog()
        If GBLX = 1 Then
            Call CLBCGC.baocun()
            Me.Close()
        ElseIf GBLX = 2 Then
            Me.Close()
        ElseIf GBLX = 0 Then

        End If

    End Sub
#Region "菜单或工具条中的最近文件打开"
    '菜单项中的最近文件 A1
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        ' The menu item's Text is used directly as the project path. Unlike DKGC_dhk, this does
        ' not update the recent-file list or switch tabs.
        On Error GoTo gcfex
        Dim X As Int16


        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)

            If X = vbYes Then
                Call CLBCGC.baocun()
                ' Stpath changes only after baocun returns, so the save goes to the project being
                ' left, not the one being opened.
                Stpath = ToolStripMenuItem6.Text
                dk.h()
            Else
                Stpath = ToolStripMenuItem6.Text
                dk.h()
            End If
        Else
            Stpath = ToolStripMenuItem6.Text
            dk.h()
        End If
        Exit Sub
gcfex:
    End Sub
    '菜单项中的最近文件A2
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        ' Same flow as the first recent-file item, taking the path from ToolStripMenuItem7.Text.
        On Error GoTo gcfex
        Dim X As Int16

        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)
            If X = vbYes Then
                Call CLBCGC.baocun()
                Stpath = ToolStripMenuItem7.Text
                dk.h()
            Else
                Stpath = ToolStripMenuItem7.Text
                dk.h()
            End If
        Else
            Stpath = ToolStripMenuItem7.Text
            dk.h()
        End If
        Exit Sub
gcfex:
    End Sub
    '菜单项中的最近文件A3
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        ' Same flow, with the path from ToolStripMenuItem8.Text.
        On Error GoTo gcfex
        Dim X As Int16

        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)
            If X = vbYes Then
                Call CLBCGC.baocun()
                Stpath = ToolStripMenuItem8.Text
                dk.h()
            Else
                Stpath = ToolStripMenuItem8.Text
                dk.h()
            End If
        Else
            Stpath = ToolStripMenuItem8.Text
            dk.h()
        End If
        Exit Sub
gcfex:
    End Sub
    '菜单项中的最近文件
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        ' Same flow, with the path from ToolStripMenuItem9.Text.
        On Error GoTo gcfex
        Dim X As Int16

        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)
            If X = vbYes Then
                Call CLBCGC.baocun()
                Stpath = ToolStripMenuItem9.Text
                dk.h()
            Else
                Stpath = ToolStripMenuItem9.Text
                dk.h()
            End If
        Else
            Stpath = ToolStripMenuItem9.Text
            dk.h()
        End If
        Exit Sub
gcfex:
    End Sub
    '菜单项中的最近文件A5
    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        ' Same flow, with the path from ToolStripMenuItem10.Text.
        On Error GoTo gcfex
        Dim X As Int16

        If Len(Stpath) > 0 Then
            X = MsgBox("当前有工程文件,需要保存吗?", MsgBoxStyle.YesNo)
            If X = vbYes Then
                Call CLBCGC.baocun()
                Stpath = ToolStripMenuItem10.Text
                dk.h()
            Else
                Stpath = ToolStripMenuItem10.Text
                dk.h()
            End If
        Else
            Stpath = ToolStripMenuItem10.Text
            dk.h()
        End If
        Exit Sub
gcfex:
    End Sub
#End Region
#Region "插入行"

    Private Sub irToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles irToolStripMenuItem.Click
        On Error GoTo Err1000
        ' Non-numeric input, or Cancel, which returns an empty string, makes Int raise an error,
        ' and the method ends at Err1000 without inserting anything. For example, entering 3 on
        ' tab 1 adds three rows to the end of BG_FL.
        Dim s As Integer = Int(InputBox("输入要插入的行数", "请输入行数", "1"))

        ' Tabs 3 to 6 hand the count to zjtjjd. Tabs 0, 2 and 7 do nothing.
        Select Case TabControl3.SelectedIndex
            Case 0

            Case 1
                FFLK.BG_FL.Rows = FFLK.BG_FL.Rows + s
            Case 2

            Case 3
                Call zjtjjd(s)
            Case 4
                Call zjtjjd(s)
            Case 5
                Call zjtjjd(s)
            Case 6

                Call zjtjjd(s)

            Case 7

        End Select
' A successful run also reaches this label and then ends, since the label has no statements.
Err1000:
    End Sub

    Private Sub ToolStripMenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem25.Click
        On Error GoTo Err1000
        ' Same count prompt and error handling as the handler above.
        Dim s As Integer = Int(InputBox("输入要插入的行数", "请输入行数", "1"))

        Select Case TabControl3.SelectedIndex
            Case 0

            Case 1
                FFLK.BG_FL.Rows = FFLK.BG_FL.Rows + s
            Case 2
                ' On tab 2 the count is ignored, and the checked strip button picks the grid whose
                ' selection gets the inserted rows.
                If TabStripButton1.Checked = True Then

                    FCLK.GRID1.Selection.InsertRows()

                ElseIf TabStripButton6.Checked = True Then

                    FFJK.BG_FJJS.Selection.InsertRows()

                ElseIf TabStripButton7.Checked = True Then

                    FSJK.BG_SJJS.Selection.InsertRows()

                End If
            Case 3

                ' The second argument of cljd depends on the tab: tab 3 passes 0, tab 5 passes 1,
                ' tab 4 passes 2 and tab 6 passes 3.
                cljd(s, 0)

            Case 4

                cljd(s, 2)

            Case 5
                ' On tab 5, insertion only goes ahead when column 9 of Grid9's active row reads
                ' "1" or "2".
                If Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "1" Or Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "2" Then
                    Call cljd(s, 1)
                End If
            Case 6

                cljd(s, 3)

            Case 7

        End Select
Err1000:
    End Sub
#End Region

    Private Sub 查找清单ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查找清单ToolStripMenuItem.Click
        ' Show, not ShowDialog, so the search window stays open beside the main form.
        F_QDCZ.Show()
    End Sub

    Private Sub ToolStripMenuItem79_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem79.Click
        ' Runs whatever FXMQD's own menu item does, by simulating a click on it.
        FXMQD.ToolStripMenuItem77.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        ' With Resume Next, a failing statement is skipped and the next one runs, so no error
        ' reaches the user.
        On Error Resume Next
        FXMQD.GridM.Selection.Locked = True
        Dim S As Boolean

        Dim strarry() As String

        With Grid5
            If .Rows > 1 Then
                For i = 1 To .Rows - 1
                    ' Each Grid5 entry has the form "(value,col)". Removing the brackets and
                    ' splitting on the comma leaves the value in strarry(0). For example,
                    ' "(A12,7)" gives "A12".
                    strarry = .Cell(i, 1).Text.Replace("(", "").Replace(")", "").Split(",")

                    If strarry(0) = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 25).Text Then
                        S = True

                    End If
                Next
            End If

            ' Adds an entry only when no existing entry has the same column 25 value, so one row
            ' of GridM is recorded at most once, whatever column was active.
            If S = False Then
                .AddItem("(" & FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 25).Text & "," & FXMQD.GridM.ActiveCell.Col & ")", True)
            End If

        End With
    End Sub

    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
        On Error Resume Next
        ' Reverses ToolStripMenuItem12: unlocks the selection and removes the Grid5 entries whose
        ' value matches column 25 of GridM's active row.
        FXMQD.GridM.Selection.Locked = False
        Dim strarry() As String
        With Grid5
            For i = 1 To .Rows - 1
                strarry = .Cell(i, 1).Text.Replace("(", "").Replace(")", "").Split(",")

                If strarry(0) = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 25).Text Then

                    .Row(i).Delete()
                End If
            Next
        End With
    End Sub

    Private Sub ToolStripMenuItem68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem68.Click
        UNLOCK.un(Stpath)
    End Sub

    Private Sub ToolStripMenuItem69_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem69.Click
        ' Forms shown with ShowDialog are not disposed when they close, so Dispose releases this
        ' one once the dialog returns.
        With New PLSZJSKTBM
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub charuhang(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.ButtonClick
        ' Inserts a single row on the current page. Errors are skipped, not reported.
        On Error Resume Next
        Select Case TabControl3.SelectedIndex
            Case 0

            Case 1

                ' Inserts one row just below the active row, not at the selection.
                FFLK.BG_FL.InsertRow(FFLK.BG_FL.ActiveCell.Row + 1, 1)

            Case 2
                If TabStripButton1.Checked = True Then

                    FCLK.GRID1.Selection.InsertRows()

                ElseIf TabStripButton2.Checked = True Then

                    FJXK.GRID1.Selection.InsertRows()

                ElseIf TabStripButton6.Checked = True Then

                    FFJK.BG_FJJS.Selection.InsertRows()

                ElseIf TabStripButton7.Checked = True Then

                    FSJK.BG_SJJS.Selection.InsertRows()

                End If


            Case 3
                Dim row As Integer

                row = FXMQD.GridM.ActiveCell.Row

                ' On tab 3, a row whose column 22 Tag evaluates to 1 blocks the insert.
                If FXMQD.GridM.Cell(row, 22).Tag IsNot Nothing And Val(FXMQD.GridM.Cell(row, 22).Tag) = 1 Then
                    Exit Sub
                End If
                Call zjtjjd(1)

            Case 4

                Call zjtjjd(1)
            Case 5
                If TabStripButton9.Checked = True Then
                    Call zjtjjd(1)

                ElseIf TabStripButton11.Checked = True Then

                    FJGCL.Grid1.Selection.InsertRows()
                ElseIf TabStripButton12.Checked = True Then

                    FJGJX.Grid1.Selection.InsertRows()
                ElseIf TabStripButton13.Checked = True Then

                    FJRG.Grid1.Selection.InsertRows()
                    ' After inserting, rebuilds the lock on every row: rows with column 3 Tag "1"
                    ' stay locked and all others, including the new rows, become editable. Refresh
                    ' then redraws the grid.
                    With FJRG.Grid1
                        For i = 1 To .Rows - 1
                            If .Cell(i, 3).Tag = "1" Then

                                .Row(i).Locked = True

                            Else

                                .Row(i).Locked = False
                            End If
                        Next
                        .Refresh()
                    End With

                End If
            Case 6

                Call zjtjjd(1)
            Case 7

        End Select
    End Sub


    ''' <summary>
    ''' One-row version of the count-based insert. It uses the same cljd arguments per tab, plus 4
    ''' for the KZJSH grid.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        On Error Resume Next
        Select Case TabControl3.SelectedIndex
            Case 0

            Case 1

                FFLK.BG_FL.Selection.InsertRows()

            Case 2
                If TabStripButton1.Checked = True Then

                    FCLK.GRID1.Selection.InsertRows()

                ElseIf TabStripButton6.Checked = True Then

                    FFJK.BG_FJJS.Selection.InsertRows()

                ElseIf TabStripButton7.Checked = True Then

                    FSJK.BG_SJJS.Selection.InsertRows()

                End If

            Case 3

                cljd(1, 0)

            Case 4

                cljd(1, 2)
            Case 5
                If TabStripButton9.Checked = True Then

                    If Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "1" Or Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "2" Then
                        Call cljd(1, 1)
                    End If


                End If

            Case 6
                If TabStripButton10.Checked = True Then

                    cljd(1, 3)

                ElseIf TabStripButton16.Checked = True Then
                    ' The KZJSH grid gets a row only when it already has more than 4 rows.
                    If KZJSH.Grid1.Rows > 4 Then
                        cljd(1, 4)
                    End If

                End If
            Case 7

        End Select
    End Sub

    Private Sub shangchuhang(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click, 删除一行ToolStripMenuItem.Click
        On Error Resume Next

        Dim X As Int16, MSSTR As String = ""

        ' The confirmation text depends on the page: tab 2 has its own wording for the
        ' machine-shift and concrete libraries.
        If TabControl3.SelectedIndex = 2 Then
            If TabStripButton2.Checked = True Then
                MSSTR = "确认要删除当前的机械台班吗？"
            ElseIf TabStripButton3.Checked = True Then
                MSSTR = "确认要删除当前的混凝土吗？"
            Else
                MSSTR = "确认要删除当前行吗?"
            End If

        Else
            MSSTR = "确认要删除当前行吗?"
        End If

        X = MsgBox(MSSTR, MsgBoxStyle.YesNo, "系统提示")

        ' The Yes branch is empty and No leaves the method, so only a confirmed delete reaches the
        ' Select below.
        If X = vbYes Then


        Else
            Exit Sub
        End If
        Select Case TabControl3.SelectedIndex
            Case 0

            Case 1

                FFLK.BG_FL.Selection.DeleteByRow()

            Case 2
                If TabStripButton1.Checked = True Then
                    '材料库
                    If FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, GRID_COL("招标材料GUID")).Text <> "" Then
                        Exit Sub
                    End If
                    FCLK.GRID1.Selection.DeleteByRow()

                ElseIf TabStripButton2.Checked = True Then
                    '机械台班库
                    If FJXK.GRID1.Selection.FirstRow > 54 Then
                        FJXK.GRID1.Selection.DeleteByRow()
                    End If
                ElseIf TabStripButton3.Checked Then
                    '混凝土库
                    FHNTK.BG_HNT.Selection.DeleteByRow()

                ElseIf TabStripButton6.Checked = True Then
                    '费率库
                    FFJK.BG_FJJS.Selection.DeleteByRow()

                ElseIf TabStripButton7.Checked = True Then
                    '省市库
                    FSJK.BG_SJJS.Selection.DeleteByRow()

                End If
            Case 3


                scjd(0)

            Case 4

                scjd(2)
            Case 5
                If TabStripButton9.Checked = True Then

                    '删除人工数量
                    If Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "2" Or Grid9.Cell(Grid9.ActiveCell.Row, 9).Text = "3" Then
                        scjd(1)
                    Else
                        MsgBox("不能删除")
                    End If
                ElseIf TabStripButton11.Checked = True Then

                    FJGCL.Grid1.Selection.DeleteByRow()
                    ' After deleting, the grid is kept at 2 or more rows, its header plus one data
                    ' row. FJRG below follows the same rule.
                    If FJGCL.Grid1.Rows = 1 Then FJGCL.Grid1.Rows = 2

                ElseIf TabStripButton12.Checked = True Then

                    ' Rows 3 and above the active row are never deleted here, and the grid is kept
                    ' at 4 or more rows.
                    If FJGJX.Grid1.ActiveCell.Row > 3 Then

                        FJGJX.Grid1.Selection.DeleteByRow()

                        If FJGJX.Grid1.Rows = 3 Then FJGJX.Grid1.Rows = 4

                    End If
                ElseIf TabStripButton13.Checked = True Then

                    FJRG.Grid1.Selection.DeleteByRow()
                    If FJRG.Grid1.Rows = 1 Then FJRG.Grid1.Rows = 2

                End If
            Case 6

                If TabStripButton10.Checked = True Then

                    scjd(3)

                ElseIf TabStripButton16.Checked = True Then
                    scjd(4)
                End If
            Case 7
                ' Grid3 is unlocked only for the delete. Because errors are skipped by Resume
                ' Next, the relock still runs if the delete fails.
                Grid3.Locked = False
                Grid3.Selection.DeleteByRow()
                Grid3.Locked = True
        End Select
    End Sub

End Class

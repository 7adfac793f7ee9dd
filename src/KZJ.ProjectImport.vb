' Event handlers of the KZJ form: they steer the GridM grid from tree nodes, lock a row, open
' dialogs, and push a TreeView4 entry into the hidden F_TQDE form through a fixed chain of its
' methods. The file also opens a .qzp project: it loads it into the shared xmldoc, checks a
' password and a version number, and passes the file to a new DRYYXM window. Module3.SoKEY is
' swapped for the length of that open and restored on each exit after the save point. GLJFL maps a
' lettered code to an integer group.
Option Explicit On
Imports FlexCell
Imports System.Xml

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Private Sub TreeView3_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView3.AfterSelect
        With Me.GridM
            ' The node's Tag is used as a grid row number, so it must convert to an integer. The
            ' grid scrolls that row to the top and selects its column 0.
            .TopRow = e.Node.Tag
            .Range(e.Node.Tag, 0, e.Node.Tag, 0).SelectCells()
        End With
    End Sub

    Private Sub DomainUpDown1_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DomainUpDown1.SelectedItemChanged
        ' Every change of the selected item reruns dh().
        dh()
    End Sub

    Private Sub ToolStripMenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem30.Click
        With Me.GridM
            ' FrmMAIN's menu item runs first, and only then is the active row marked.
            FrmMAIN.ToolStripMenuItem37.PerformClick()

            ' The flag is the string "True" in column 30's Tag. Columns 1 to Cols-1 are locked and
            ' column 0 stays editable.
            .Cell(.ActiveCell.Row, 30).Tag = "True"
            .Row(.ActiveCell.Row).Height = 13
            .Range(.ActiveCell.Row, 1, .ActiveCell.Row, .Cols - 1).Locked = True
            .Refresh()
        End With
    End Sub

    Private Sub ToolStripMenuItem_xmtz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_xmtz.Click
        QZ_BillInd.ShowDialog()
    End Sub

    Private Sub TreeView4_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView4.NodeMouseDoubleClick
        ' With errors ignored, a failing step does not stop the handler, so YNsrdeh is still set
        ' back to True at the end.
        On Error Resume Next
        Dim dz As Integer
        Dim Node As Node
        Dim RN As New Windows.Forms.TreeNode
        ' YNsrdeh stays False while the entry is applied. It is restored on the early exit and at
        ' the end.
        YNsrdeh = False

        dqdemc = ComboBox1.Text
        ' Only node texts that contain "→" do anything.
        If InStr(1, e.Node.Text, "→") <> 0 Then
            Dim hdhjds As String
            ' The first four characters of column 5 in the active row pick the quota name. "5001"
            ' and "5002" each force a fixed name into both dqdemc and F_TQDE; any other prefix
            ' copies ComboBox1.
            hdhjds = Microsoft.VisualBasic.Left(GridM.Cell(GridM.ActiveCell.Row, 5).Text, 4)
            If hdhjds = "5001" Then
                dqdemc = "浙江水利建筑"
                F_TQDE.ComboBox1.Text = "浙江水利建筑"
            ElseIf hdhjds = "5002" Then
                dqdemc = "浙江水利安装"
                F_TQDE.ComboBox1.Text = "浙江水利安装"
            Else
                dqdemc = ComboBox1.Text
                F_TQDE.ComboBox1.Text = ComboBox1.Text
            End If
            Dim TQDEJS() As String
            ' Index 0 is the text before the first arrow. For example, "A→B" sends "A" to
            ' F_TQDE.TextBox1.
            TQDEJS = Split(e.Node.Text, "→")
            TQDEMS = 2
            F_TQDE.TextBox1.Text = TQDEJS(0)
            ' F_TQDE is never shown here. Its methods are called directly below.
            F_TQDE.Visible = False
            With Me.GridM
                ' Row 1 and above are skipped.
                If .ActiveCell.Row > 1 Then
                    dz = .ActiveCell.Row
                    ' The tree node is looked up by the active row plus one. If none exists, the
                    ' flag is restored and nothing changes.
                    Node = m_Root.FindNode(.ActiveCell.Row + 1)
                    If Node Is Nothing Then
                        YNsrdeh = True
                        Exit Sub
                    End If
                    Call cljd(1, 0)

                    ' The target is the row just above the AbsIndex of the node's last visible
                    ' child. TQDErow records that same row before F_TQDE runs dejz, jsdj and
                    ' baocun in that order.
                    .Cell(Node.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                    TQDErow = Node.FindLastVisibleChildNode.AbsIndex - 1
                    F_TQDE.dejz()
                    F_TQDE.jsdj()
                    F_TQDE.baocun()
                    dibude(.ActiveCell.Row)
                    ' dz holds the row that was active on entry, so focus returns there. The grid
                    ' click handling then reruns for that cell.
                    .Cell(dz, 6).SetFocus()
                    GridM_Click(.ActiveCell, Nothing)
                End If
            End With

        End If
        YNsrdeh = True
    End Sub

    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        FPGWS.ShowDialog()
    End Sub


    Private Sub ToolStripMenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem23.Click
        KFCDSZ.ShowDialog()
    End Sub


    Friend WithEvents Button2 As New System.Windows.Forms.Button With {.Text = "材料分类"}
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Shows the Tag of column 41 in the active row.
        MsgBox(Me.GridM.Cell(Me.GridM.ActiveCell.Row, 41).Tag)
    End Sub


    ''' <summary>
    ''' Both menu items open a project this way.
    ''' </summary>
    Private Sub ToolStripMenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem34.Click, ToolStripMenuItem37.Click
        ' DRYCS is created even when the file dialog is cancelled.
        Dim DRYCS As New DRYYXM

        Dim fd As OpenFileDialog = New OpenFileDialog()
        Dim lsversion As Short
        Dim lSoffice_yf As String = ""
        fd.Title = "选择打开的工程"
        fd.InitialDirectory = Application.StartupPath & "\"
        fd.Filter = "garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
        fd.FilterIndex = 1
        fd.ShowReadOnly = True
        fd.DefaultExt = "qzp"
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Clearing the resolver keeps Load from fetching external resources referenced by the
            ' file.
            xmldoc.XmlResolver = Nothing
            Try
                xmldoc.Load(fd.FileName)
                ' A file that cannot be read, or lacks 文件保存说明/密码, ends the open here.
                lSoffice_yf = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("密码").InnerText
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                Exit Sub
            End Try
            ' OKEYB saves the current key. Every exit from here on (rejected password, too-new
            ' version, or success) puts it back.
            Dim OKEYB As String = Module3.SoKEY
            If lSoffice_yf <> "" Then
                ' With a stored password, YZMM is built from it by Lglp and Dialogmm is shown
                ' modally. With none, SoKEY is switched to key2 instead.
                YZMM = Lglp(lSoffice_yf, mGetString_mStrsmmmm())
                Dialogmm.ShowDialog()
            Else
                Module3.SoKEY = key2
            End If
            ' In the no-password branch mmzqyf is not set here, so it keeps whatever value it
            ' already had.
            If mmzqyf = False Then
                Module3.SoKEY = OKEYB
                Exit Sub
            End If
            ' lsversion is a Short and this line is outside the Try. Non-numeric text, or text
            ' beyond the Short range, raises an error here.
            lsversion = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText
            ' Files above 241 are refused. For example, 242 is rejected and 241 opens.
            If lsversion > 241 Then
                Module3.SoKEY = OKEYB
                MsgBox("当前打开的工程文件版本太高，请升级擎洲水利造价软件后再打开。", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            DRYCS.Show()
            ' The window sits 650 pixels left of the screen's right edge, at the top, and 15
            ' pixels shorter than FrmMAIN.
            DRYCS.Left = My.Computer.Screen.Bounds.Width - 650
            DRYCS.Top = 0
            DRYCS.Height = FrmMAIN.Height - 15
            DRYCS.drwbdj(fd.FileName)
            Module3.SoKEY = OKEYB
        End If
    End Sub
End Class

''' <summary>
''' Groups a code by its first letter and its number. No branch matches an empty string.
''' </summary>
Public Class GLJFL

    ''' <summary>
    ''' Replace strips every copy of the letter and Val reads the leading number. When no branch
    ''' matches, the function returns 0. C and B share one table except that B41 gives 27; J and L
    ''' are identical, and anything other than 1 to 6 gives 30. For example, "C15" falls between the
    ''' listed values and gives 0, while "C35" gives 24.
    ''' </summary>
    Public Function gljfl(ByVal s As String) As Integer
        Dim tiaojianshu As Long
        If Microsoft.VisualBasic.Left(s, 1) = "C" Then
            tiaojianshu = Val(Replace(s, "C", ""))
            If tiaojianshu >= 1 And tiaojianshu <= 9 Then
                Return 10
            ElseIf tiaojianshu = 10 Then
                Return 11
            ElseIf tiaojianshu = 20 Then
                Return 21
            ElseIf tiaojianshu = 21 Then
                Return 22
            ElseIf tiaojianshu = 25 Then
                Return 22
            ElseIf tiaojianshu = 26 Then
                Return 22
            ElseIf tiaojianshu = 23 Or tiaojianshu = 24 Then
                Return 23
            ElseIf tiaojianshu >= 30 And tiaojianshu <= 39 Then
                Return 24
            ElseIf tiaojianshu = 98 Then
                Return 25
            ElseIf tiaojianshu = 40 Then
                Return 26
            ElseIf tiaojianshu >= 100 And tiaojianshu < 200 Then
                Return 20
            ElseIf tiaojianshu >= 200 And tiaojianshu < 300 Then
                Return 50
            ElseIf tiaojianshu >= 300 Or tiaojianshu = 99 Then
                Return 20
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "J" Then
            tiaojianshu = Val(Replace(s, "J", ""))
            If tiaojianshu = 1 Then
                Return 31
            ElseIf tiaojianshu = 2 Or tiaojianshu = 3 Then
                Return 32
            ElseIf tiaojianshu = 4 Then
                Return 33
            ElseIf tiaojianshu = 5 Then
                Return 34
            ElseIf tiaojianshu = 6 Then
                Return 35
            ElseIf tiaojianshu >= 100 Then
                Return 30
            Else
                Return 30
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "H" Then
            Return 40
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "T" Then
            Return 41
        ElseIf LCase(Microsoft.VisualBasic.Left(s, 1)) = "g" Then
            tiaojianshu = Val(Replace(LCase(s), "g", ""))
            ' Above 998 no branch matches, giving 0.
            If tiaojianshu >= 2 And tiaojianshu <= 399 Then
                Return 2
            ElseIf tiaojianshu > 399 And tiaojianshu <= 998 Then
                Return 3
            ElseIf tiaojianshu < 2 Then '单进单落
                Return 1
            End If
        ElseIf LCase(Microsoft.VisualBasic.Left(s, 1)) = "s" Then
            tiaojianshu = Val(Replace(LCase(s), "s", ""))
            ' For example, s7000 lies in 6001 to 8000 and gives 30, while s9000 gives 20.
            If (tiaojianshu >= 12 And tiaojianshu <= 6000) Or (tiaojianshu > 8000) Then
                Return 20
            ElseIf tiaojianshu > 6000 And tiaojianshu <= 8000 Then  '自落
                Return 30
            ElseIf tiaojianshu < 12 Then  '单进单落
                Return 10
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "D" Then
            tiaojianshu = Val(Replace(s, "D", ""))
            ' D6 to D99 match nothing, giving 0.
            If tiaojianshu >= 100 Then
                Return 20
            ElseIf tiaojianshu <= 5 Then  '单进单落
                Return 10
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "K" Then
            tiaojianshu = Val(Replace(s, "K", ""))
            ' K values from 14000 to 20000, and 1000 or less, give 0.
            If tiaojianshu > 1000 And tiaojianshu < 14000 Then
                Return 30
            ElseIf tiaojianshu > 20000 Then
                Return 39
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "B" Then
            tiaojianshu = Val(Replace(s, "B", ""))
            If tiaojianshu >= 1 And tiaojianshu <= 9 Then
                Return 10
            ElseIf tiaojianshu = 10 Then
                Return 11
            ElseIf tiaojianshu = 20 Then
                Return 21
            ElseIf tiaojianshu = 21 Then
                Return 22
            ElseIf tiaojianshu = 25 Then
                Return 22
            ElseIf tiaojianshu = 26 Then
                Return 22
            ElseIf tiaojianshu = 23 Or tiaojianshu = 24 Then
                Return 23
            ElseIf tiaojianshu >= 30 And tiaojianshu <= 39 Then
                Return 24
            ElseIf tiaojianshu = 98 Then
                Return 25
            ElseIf tiaojianshu = 40 Then
                Return 26
            ElseIf tiaojianshu = 41 Then
                Return 27
            ElseIf tiaojianshu >= 100 And tiaojianshu < 200 Then
                Return 20
            ElseIf tiaojianshu >= 200 And tiaojianshu < 300 Then
                Return 50
            ElseIf tiaojianshu >= 300 Or tiaojianshu = 99 Then
                Return 20
            End If
        ElseIf Microsoft.VisualBasic.Left(s, 1) = "L" Then
            tiaojianshu = Val(Replace(s, "L", ""))
            If tiaojianshu = 1 Then
                Return 31
            ElseIf tiaojianshu = 2 Or tiaojianshu = 3 Then
                Return 32
            ElseIf tiaojianshu = 4 Then
                Return 33
            ElseIf tiaojianshu = 5 Then
                Return 34
            ElseIf tiaojianshu = 6 Then
                Return 35
            ElseIf tiaojianshu >= 100 Then
                Return 30
            Else
                Return 30
            End If

        End If
    End Function
End Class

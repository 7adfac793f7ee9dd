''' <summary>
''' 工程解锁：MMCT 把加密后的密码放在 RJCSGRID(8,2)，保存时写进工程文件的"密码"并用它加密数据。
''' un 核对密码后清掉这个锁，再把工程保存一遍，文件就没有密码了。
''' </summary>
Public Class UNLOCKED

    Public Sub un(ByVal lj As String)
        If lj = "" Then MsgBox("请先打开工程。", vbInformation) : Exit Sub
        If FrmMAIN.RJCSGRID.Cell(8, 2).Text = "" Then MsgBox("当前工程没有设置密码。", vbInformation) : Exit Sub
        TextBox1.Text = ""
        If ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If TextBox1.Text <> Lglp(FrmMAIN.RJCSGRID.Cell(8, 2).Text, mGetString_mStrsmmmm()) Then
            MsgBox("密码不对，不能解锁。", vbExclamation)
            Exit Sub
        End If
        FrmMAIN.RJCSGRID.Cell(8, 2).Text = ""
        MM = ""
        Stpath = lj
        CLBCGC.baocun()
        MsgBox("工程已经解锁。", vbInformation)
    End Sub
End Class

' Implements a rich-text editor form whose toolbar buttons format, edit, print and insert images
' into the printable rich text box RichTextBoxPrintCtrl1. Font style, family and size changes
' share one pattern: a selection of at most one character with a single font is set directly, and
' any other selection is copied as RTF into a hidden RichTextBox, changed one character at a time
' and written back. Printing keeps the character index reached so far in checkPrint, which
' BeginPrint resets to 0 and each PrintPage call advances. Indent buttons step SelectionIndent by
' IndentIncrementFraction.
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports RichTextBoxPrintCtrl
Public Class BZSM
    ''' <summary>
    ''' Index of the first character not yet printed; each PrintPage starts from it.
    ''' </summary>
    Private checkPrint As Integer 'Used for printing
    ''' <summary>
    ''' Amount added to or taken from SelectionIndent per indent click, in the pixel units that
    ''' property uses.
    ''' </summary>
    Private IndentIncrementFraction As Short = 5
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Resetting here makes each print or preview run start from the first character, not where
        ' the last run stopped.
        checkPrint = 0
    End Sub
    ''' <summary> 改变所选文本的字体样式 </summary>
    Private Sub ChangeFontStyle(ByVal style As FontStyle)

        ' Only one of the three single styles is accepted; Regular (0) or a combination such as
        ' Bold Or Italic throws.
        If style <> FontStyle.Bold And style <> FontStyle.Italic And style <> FontStyle.Underline Then
            Throw New InvalidProgramException("字体格式错误")
        Else

            Dim selectstart, length As Integer

            ' Off-screen box that holds a copy of the selected RTF, so per-character edits happen
            ' away from the visible control and are written back in one assignment.
            Dim tmpRichTextBox As New RichTextBox

            ' 选择文本在要设置的文本中的位置 
            selectstart = RichTextBoxPrintCtrl1.SelectionStart
            ' 选择文本的长度 
            length = RichTextBoxPrintCtrl1.SelectionLength

            ' Always 0, because the hidden box holds only the selected text, which starts at index
            ' 0 there.
            Dim FontGetStart As Integer = 0

            ' selfont保存的是选择文本的字体 
            Dim selFont As Font = RichTextBoxPrintCtrl1.SelectionFont
            ' 如果字体只有一种那么直接设置
            If length <= 1 AndAlso (selFont IsNot Nothing) Then
                ' Toggle: if the font already has the style, Xor clears it; for example
                ' Bold|Italic with style Bold gives Italic.
                If (style = FontStyle.Bold AndAlso selFont.Bold) _
                    OrElse (style = FontStyle.Italic AndAlso selFont.Italic) _
                    OrElse (style = FontStyle.Underline AndAlso selFont.Underline) Then
                    ' Xor removes the bit here because this branch is reached only when the style
                    ' bit is already set.
                    RichTextBoxPrintCtrl1.SelectionFont = New Font(selFont, selFont.Style Xor style)
                Else
                    If (style = FontStyle.Bold AndAlso Not selFont.Bold) _
                         OrElse (style = FontStyle.Italic AndAlso Not selFont.Italic) _
                         OrElse (style = FontStyle.Underline AndAlso Not selFont.Underline) Then
                        ' Reached only when the bit is clear, so Or turns the style on.
                        RichTextBoxPrintCtrl1.SelectionFont = New Font(selFont, selFont.Style Or style)


                    End If
                End If
            Else
                ' 否则一个一个设置 
                tmpRichTextBox.Rtf = RichTextBoxPrintCtrl1.SelectedRtf
                ' In the hidden box the selection starts at 0, so length - 1 is its last
                ' character; that character's font decides whether the style is added or removed
                ' for the whole selection.
                tmpRichTextBox.Select(length - 1, 1)

                ' fontTmp保存选择文本最后一个字符的字体 
                Dim fontTmp As Font = CType(tmpRichTextBox.SelectionFont.Clone(), Font)


                ' Example: selecting "ab" with only "b" bold and clicking Bold makes both
                ' characters non-bold, because the last character was bold.
                For i As Integer = 0 To length - 1
                    tmpRichTextBox.Select(FontGetStart + i, 1)

                    ' When the last character has the style, the style is removed from each
                    ' character. Otherwise the style is added with Or.
                    If (style = FontStyle.Bold AndAlso fontTmp.Bold) _
                                 OrElse (style = FontStyle.Italic AndAlso fontTmp.Italic) _
                                 OrElse (style = FontStyle.Underline AndAlso fontTmp.Underline) Then
                        ' And Not clears only the given bit, leaving each character's other styles
                        ' and its own font as they were.
                        tmpRichTextBox.SelectionFont = New Font(tmpRichTextBox.SelectionFont, tmpRichTextBox.SelectionFont.Style And Not style)
                    Else
                        If (style = FontStyle.Bold AndAlso Not fontTmp.Bold) _
                             OrElse (style = FontStyle.Italic AndAlso Not fontTmp.Italic) _
                             OrElse (style = FontStyle.Underline AndAlso Not fontTmp.Underline) Then
                            tmpRichTextBox.SelectionFont = New Font(tmpRichTextBox.SelectionFont, tmpRichTextBox.SelectionFont.Style Or style)

                        End If
                    End If
                Next

                ' Selecting the whole hidden text lets its SelectedRtf carry every edited
                ' character back.
                tmpRichTextBox.Select(FontGetStart, length)

                ' 设置新的文本的格式 
                RichTextBoxPrintCtrl1.SelectedRtf = tmpRichTextBox.SelectedRtf
                ' Writing SelectedRtf replaces the selection in the visible control; reselecting
                ' the same range lets further clicks act on the same text.
                RichTextBoxPrintCtrl1.Select(selectstart, length)
            End If
            ' The hidden box is disposed on both branches once its content is no longer needed.
            tmpRichTextBox.Dispose()
        End If
    End Sub
    ''' <summary> 设置字体 </summary>
    Private Sub ChangeFont(ByVal fontName As String)
        ' Only the empty string is rejected here; any other name is passed to the Font
        ' constructor.
        If fontName = String.Empty Then
            Throw New Exception("字体名称参数错误，不能为空")
        End If
        Dim selectstart, length As Integer

        ' tmpRichTextBox用于暂存所选内容 
        Dim tmpRichTextBox As New RichTextBox

        ' 选择文本在要设置的文本中的位置 
        selectstart = RichTextBoxPrintCtrl1.SelectionStart
        ' 选择文本的长度 
        length = RichTextBoxPrintCtrl1.SelectionLength

        ' Always 0, since the hidden box contains just the selection.
        Dim fontGetStart As Integer = 0

        ' selfont保存的是选择文本的字体 
        Dim selFont As Font = RichTextBoxPrintCtrl1.SelectionFont
        ' 如果字体只有一种那么直接设置
        If length <= 1 AndAlso (selFont IsNot Nothing) Then
            ' Keeps the current size and style and replaces only the family.
            RichTextBoxPrintCtrl1.SelectionFont = New Font(fontName, selFont.Size, selFont.Style)

        Else
            ' 否则一个一个设置 
            tmpRichTextBox.Rtf = RichTextBoxPrintCtrl1.SelectedRtf
            ' When the selection mixes fonts, SelectionFont is Nothing, so each character is
            ' rebuilt from its own size and style with the new family.
            For i As Integer = 0 To length - 1
                tmpRichTextBox.Select(fontGetStart + i, 1)
                ' Each character keeps its own size and style; only the family changes.
                tmpRichTextBox.SelectionFont = New Font(fontName, tmpRichTextBox.SelectionFont.Size, tmpRichTextBox.SelectionFont.Style)

            Next
            ' Selects all of the hidden text so its SelectedRtf holds every changed character.
            tmpRichTextBox.Select(fontGetStart, length)

            ' 设置新的文本的格式 
            RichTextBoxPrintCtrl1.SelectedRtf = tmpRichTextBox.SelectedRtf
            ' Restores the user's original selection after the replacement.
            RichTextBoxPrintCtrl1.Select(selectstart, length)

            ' 设置文本焦点 
            RichTextBoxPrintCtrl1.Focus()
        End If
        ' Disposed after either branch.
        tmpRichTextBox.Dispose()
    End Sub
    ''' <summary> 设置字号 </summary>
    Private Sub ChangeFontSize(ByVal fontSize As Single)
        ' Zero or negative sizes throw InvalidProgramException. The size buttons never pass one.
        If fontSize <= 0.0 Then
            Throw New InvalidProgramException("字号参数错误，不能小于等于0.0")
        End If
        Dim selectstart, length As Integer

        ' TempRichTextBox用于暂存所选内容 
        Dim TempRichTextBox As New RichTextBox

        ' 选择文本在要设置的文本中的位置 
        selectstart = RichTextBoxPrintCtrl1.SelectionStart
        ' 选择文本的长度 
        length = RichTextBoxPrintCtrl1.SelectionLength

        ' Always 0; the hidden box starts with the selected text.
        Dim fontGetStart As Integer = 0

        ' selfont保存的是选择文本的字体 
        Dim selFont As Font = RichTextBoxPrintCtrl1.SelectionFont
        ' 如果字体只有一种那么直接设置
        If length <= 1 AndAlso (selFont IsNot Nothing) Then

            ' Keeps the family and style and sets only the size.
            RichTextBoxPrintCtrl1.SelectionFont = New Font(selFont.Name, fontSize, selFont.Style)


        Else
            ' 否则一个一个设置 
            TempRichTextBox.Rtf = RichTextBoxPrintCtrl1.SelectedRtf
            ' Each character is rebuilt with its own family and style at the new size, so mixed
            ' fonts stay mixed and only the size becomes uniform.
            For i As Integer = 0 To length - 1
                TempRichTextBox.Select(fontGetStart + i, 1)
                TempRichTextBox.SelectionFont = New Font(TempRichTextBox.SelectionFont.Name, fontSize, TempRichTextBox.SelectionFont.Style)

            Next

            ' Selecting the whole hidden text lets its SelectedRtf carry every resized character
            ' back.
            TempRichTextBox.Select(fontGetStart, length)

            ' 设置新的文本的格式 
            RichTextBoxPrintCtrl1.SelectedRtf = TempRichTextBox.SelectedRtf

            ' Reselects the same range so the next size click applies to the same text.
            RichTextBoxPrintCtrl1.Select(selectstart, length)

            ' 设置文本焦点 
            RichTextBoxPrintCtrl1.Focus()
        End If
        ' Disposed after either branch.
        TempRichTextBox.Dispose()
    End Sub
    ''' <summary> 插入图片 </summary>
    Private Sub InsertImage()
        Dim ImgOFD As New OpenFileDialog
        Dim img As Bitmap

        ' Limits the dialog to bitmap, GIF and JPEG files.
        ImgOFD.Filter = "所有图片(*.bmp,*.gif,*.jpg)|*.bmp;*.gif;*jpg"
        ImgOFD.Title = "选择图片"

        If ImgOFD.ShowDialog() = DialogResult.OK Then

            Dim sPath As String = ImgOFD.FileName

            ' Empty or blank paths end the method without touching the clipboard.
            If sPath Is Nothing Then
                Exit Sub
            End If
            If sPath.Trim().Length = 0 Then
                Exit Sub
            End If
            Try
                ' Loading the file can fail on unreadable or non-image files; the Catch below
                ' reports this and leaves the document unchanged.
                img = New Bitmap(sPath)

                ' The image is inserted by placing it on the clipboard and pasting it as a bitmap,
                ' which replaces whatever the clipboard held before.
                Clipboard.SetDataObject(img, True)
                Dim df As DataFormats.Format = DataFormats.GetFormat((DataFormats.Bitmap))

                ' Pasting happens only if the control accepts the bitmap format.
                If RichTextBoxPrintCtrl1.CanPaste(df) Then
                    RichTextBoxPrintCtrl1.Paste(df)
                End If
                ' The bitmap is disposed once the paste has run.
                img.Dispose()
            Catch ex As Exception
                MessageBox.Show("图片插入失败。" & ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' To handle the PrintPage at the PrintDocument
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">return System.Drawing.Printing.PrintPageEventArgs </param>
    ''' <remarks></remarks>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Prints from checkPrint up to the end of the text; the returned index becomes the start
        ' for the next page.
        checkPrint = RichTextBoxPrintCtrl1.Print(checkPrint, RichTextBoxPrintCtrl1.TextLength, e)
        ' Check for more pages
        If checkPrint < RichTextBoxPrintCtrl1.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        '打印预览
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click
        '打印
        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Prints only after the dialog returns OK; PrintDocument1 then raises BeginPrint and
            ' PrintPage as shown above.
            PrintDocument1.Print()
        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        PageSetupDialog1.ShowDialog()
    End Sub

    Private Sub ToolStripButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        '设置字体
        Try
            ' SelectionFont is Nothing when the selection mixes fonts, so the dialog opens preset
            ' only when there is one font.
            If RichTextBoxPrintCtrl1.SelectionFont IsNot Nothing Then
                FontDialog1.Font = RichTextBoxPrintCtrl1.SelectionFont
            Else
                FontDialog1.Font = Nothing
            End If
            FontDialog1.ShowApply = True

            If FontDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Applies the chosen font to the whole selection, replacing any mixed family, size
                ' and style.
                RichTextBoxPrintCtrl1.SelectionFont = FontDialog1.Font
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        '设置字体颜色
        Try
            ' The dialog is preset to the control's overall ForeColor, not the selection's color.
            ColorDialog1.Color = RichTextBoxPrintCtrl1.ForeColor
            If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Only the selected text's color changes; cancelling leaves it unchanged.
                RichTextBoxPrintCtrl1.SelectionColor = ColorDialog1.Color
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.Click
        '加粗
        ChangeFontStyle(FontStyle.Bold)
    End Sub

    Private Sub ToolStripButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        '倾斜
        ChangeFontStyle(FontStyle.Italic)
    End Sub

    Private Sub ToolStripButton27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton27.Click
        '下划线
        ChangeFontStyle(FontStyle.Underline)
    End Sub

    Private Sub ToolStripButton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton28.Click
        '放大
        If RichTextBoxPrintCtrl1.SelectionFont IsNot Nothing Then ChangeFontSize(RichTextBoxPrintCtrl1.SelectionFont.Size + 1)
    End Sub

    ''' <summary>
    ''' At size 1 or below nothing changes, since ChangeFontSize rejects sizes of 0 or less.
    ''' </summary>
    Private Sub ToolStripButton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton29.Click
        '缩小
        If RichTextBoxPrintCtrl1.SelectionFont IsNot Nothing AndAlso RichTextBoxPrintCtrl1.SelectionFont.Size - 1 > 0 Then ChangeFontSize(RichTextBoxPrintCtrl1.SelectionFont.Size - 1)
    End Sub

    Private Sub ToolStripButton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton30.Click
        '左对齐
        RichTextBoxPrintCtrl1.SelectionAlignment = HorizontalAlignment.Left
    End Sub


    Private Sub ToolStripButton31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton31.Click
        '居中
        RichTextBoxPrintCtrl1.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub ToolStripButton32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton32.Click
        '右对齐
        RichTextBoxPrintCtrl1.SelectionAlignment = HorizontalAlignment.Right
    End Sub

    Private Sub ToolStripButton33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton33.Click
        '撤销
        Try
            ' Undo runs only when CanUndo reports something to undo.
            If RichTextBoxPrintCtrl1.CanUndo = True Then
                RichTextBoxPrintCtrl1.Undo()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton34.Click
        '恢复撤销
        Try
            ' Redo runs only when CanRedo reports something to redo.
            If RichTextBoxPrintCtrl1.CanRedo = True Then
                RichTextBoxPrintCtrl1.Redo()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton35.Click
        '增加缩进量
        Try
            With RichTextBoxPrintCtrl1
                ' Each click adds IndentIncrementFraction (5) to the left indent of the selected
                ' paragraphs.
                .SelectionIndent += IndentIncrementFraction
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton36.Click
        '减少缩进量
        Try
            ' The guard keeps the indent from going below 0; for example an indent of 3 is left
            ' unchanged because 3 is less than 5.
            If RichTextBoxPrintCtrl1.SelectionIndent >= Me.IndentIncrementFraction Then
                With RichTextBoxPrintCtrl1
                    .SelectionIndent -= IndentIncrementFraction
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton37.Click
        '剪切
        Try
            ' Cut removes the selection and puts it on the clipboard; errors are shown in a
            ' message box.
            RichTextBoxPrintCtrl1.Cut()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton38.Click
        '复制
        Try
            ' Copies the selection to the clipboard and leaves the text unchanged.
            RichTextBoxPrintCtrl1.Copy()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub

    Private Sub ToolStripButton39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton39.Click
        '粘贴
        Try
            ' Pastes clipboard content at the caret, replacing any selection.
            RichTextBoxPrintCtrl1.Paste()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error")
        End Try
    End Sub
End Class

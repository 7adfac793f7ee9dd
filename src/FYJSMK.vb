' Computes three engineering fees (survey and design, bid agency, and supervision) from rate
' tables loaded into three grids. It appends each worked calculation as text to a matching rich
' text box. On load, each grid reads its table file. One toolbar button per fee then reads the
' combo boxes, radio buttons and text boxes, looks up or accumulates table values, and writes out
' the steps and the result. Other buttons preview or print each text box through its own print
' document, and all three documents share the checkPrint position that each BeginPrint resets to
' 0.
Imports System.Math

Public Class FYJSMK

    ''' <summary>
    ''' Character offset where the next printed page starts, shared by the three print documents and
    ''' reset at the start of each job.
    ''' </summary>
    Private checkPrint As Integer
    Private IndentIncrementFraction As Short = 5


    Private Sub FYJSMK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each grid loads its table from a file under the application folder, and the fee handlers
        ' below read these tables by row and column.
        Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\勘察设计费.FLX")
        Grid2.OpenFile(Application.StartupPath + "\FLEXGRID\招标代理费.FLX")
        Grid3.OpenFile(Application.StartupPath + "\FLEXGRID\监理费.FLX")
    End Sub
    '勘察设计费计算
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        '工程类别调整系数
        Dim radioXS1, radioXS3 As Double
        ' Combo text matching no case leaves the coefficient at 0, which makes the final fee 0.
        Select Case ToolStripComboBox1.Text
            Case "风力发电、其他水利工程"
                radioXS1 = 0.8
            Case "火电工程"
                radioXS1 = 1
            Case "核电常规岛、水电、水库、送变电工程"
                radioXS1 = 1.2
        End Select
        '复杂调整系数
        Dim radioXS2 As Double
        Select Case ToolStripComboBox2.Text
            Case "Ⅰ级"
                radioXS2 = 0.85
            Case "Ⅱ级"
                radioXS2 = 1
            Case "Ⅲ级"
                radioXS2 = 1.15
        End Select
        '附加系数
        If RadioButton1.Checked = True Then
            radioXS3 = 0.85
        ElseIf RadioButton2.Checked = True Then
            radioXS3 = 0.25
        ElseIf RadioButton3.Checked = True Then
            radioXS3 = 1.3
        ElseIf RadioButton4.Checked = True Then
            radioXS3 = 0.7
        ElseIf RadioButton5.Checked = True Then
            radioXS3 = 1
        End If
        '增加与初设合并项系数
        If CheckBox1.Checked = True Then
            ' The merge surcharge scales the extra coefficient by 1.1 and rounds it to 3 places,
            ' so for example 0.85 becomes 0.935.
            radioXS3 = Round(radioXS3 * 1.1, 3)
        End If


        ' jicheng holds the base fee read from Grid1. The report lines below are appended to the
        ' text already in the box, so repeated clicks accumulate.
        Dim jicheng As Double
        ' Finds the first row whose investment (column 1) is at least the entered amount; if no
        ' row qualifies, the loop ends with i at Rows - 1. Val turns non-numeric text into 0.
        For i = 1 To Grid1.Rows - 2
            If Grid1.Cell(CShort(i), 1).DoubleValue >= Val(ToolStripTextBox1.Text) Then
                Exit For
            End If
        Next
        ' Linearly interpolates the base fee (column 2) between rows i-1 and i, rounded to 3
        ' places. For example, rows (200, 9) and (500, 20.9) with an input of 300 give 9 + 11.9 ×
        ' 100 / 300 = 12.967.
        jicheng = Round(Grid1.Cell(i - 1, 2).DoubleValue + (Grid1.Cell(CShort(i), 2).DoubleValue - Grid1.Cell(i - 1, 2).DoubleValue) * (Val(ToolStripTextBox1.Text) - Grid1.Cell(i - 1, 1).DoubleValue) / (Grid1.Cell(CShort(i), 1).DoubleValue - Grid1.Cell(i - 1, 1).DoubleValue), 3)

        '工程总投资
        RichTextBoxPrintCtrl1.Text += vbCr + "本工程总投资约  " + ToolStripTextBox1.Text + "万元" + vbCr
        '专业调整系数
        RichTextBoxPrintCtrl1.Text += vbCr & "本工程专业调整系数  " & radioXS1 & vbCr
        '复杂调整系数
        RichTextBoxPrintCtrl1.Text += vbCr & "本工程复杂调整系数  " & radioXS2 & vbCr
        '附加调整系数
        RichTextBoxPrintCtrl1.Text += vbCr & "本工程附加调整系数  " & radioXS3 & vbCr
        '勘察设计费计算基数
        RichTextBoxPrintCtrl1.Text += vbCr & "本工程勘察设计取费基数  " & jicheng & vbCr
        '勘察设计费
        RichTextBoxPrintCtrl1.Text += vbCr & "本工程勘察设计费=" & "" & jicheng & "×" & radioXS1 & "×" & radioXS2 & "×" & radioXS3 & "=" & Round(jicheng * radioXS1 * radioXS2 * radioXS3, 3) & "万元"

    End Sub
    '勘察设计费打印1
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' The preview renders through PrintDocument1, whose handlers below reset and advance
        ' checkPrint.
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Restarts from the first character, so a second preview or print does not continue from
        ' where the previous job stopped.
        checkPrint = 0
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Print renders the characters from checkPrint onward that fit on this page and returns
        ' where the next page starts. Comparing that position with TextLength decides whether
        ' another page is requested.
        checkPrint = RichTextBoxPrintCtrl1.Print(checkPrint, _
        RichTextBoxPrintCtrl1.TextLength, e)

        ' Check for more pages
        If checkPrint < RichTextBoxPrintCtrl1.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        '勘察设计费打印2
        PrintDialog1.Document = PrintDocument1
        ' Printing happens only when the user confirms the dialog.
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub
    '计算招标代理费
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Dim zongjia, baofei As Double
        zongjia = 0
        baofei = 0
        Dim jisuanji As Double
        ' Searches the brackets by their upper bound (column 2). Amounts of 100 or less are forced
        ' into the first bracket by setting i to 1 before leaving the loop. Otherwise i is the
        ' first bracket whose upper bound reaches the amount, or Rows - 1 if none does.
        For i = 1 To Grid2.Rows - 2
            If Val(ToolStripTextBox2.Text) <= 100 Then
                i = 1
                Exit For
            End If
            If Grid2.Cell(CShort(i), 2).DoubleValue >= Val(ToolStripTextBox2.Text) Then
                Exit For
            End If
        Next
        Dim j As Short
        ' j selects the rate column for the chosen category: 3 for goods, 4 for services, 5 for
        ' works. Unmatched text leaves it at 0.
        Select Case ToolStripComboBox4.Text
            Case "工程"
                j = 5
            Case "服务"
                j = 4
            Case "货物"
                j = 3
        End Select

        RichTextBoxPrintCtrl2.Text += vbCr
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程招标代理费计算基数：  " + ToolStripTextBox2.Text + "万元" + vbCr
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程招标代理费计算类别：  " + ToolStripComboBox4.Text + vbCr

        '代理费计算
        baofei = 0
        ' Cumulative bracket sum: each bracket before i is charged in full, from its lower bound
        ' (column 1) to its upper bound, and bracket i only up to the entered amount, each times
        ' the category rate. For example, brackets 0–100 at 0.01 and 100–500 at 0.007 with an
        ' input of 300 give 1 + 1.4 = 2.4.
        For Module1.j = 1 To i
            If Module1.j = i Then
                jisuanji = Val(ToolStripTextBox2.Text)
            Else
                jisuanji = Grid2.Cell(CShort(Module1.j), 2).DoubleValue

            End If
            zongjia = Round((jisuanji - Grid2.Cell(CShort(Module1.j), 1).DoubleValue) * Grid2.Cell(CShort(Module1.j), CInt(j)).DoubleValue, 3)
            baofei += zongjia

            ' The printed line shows the cells' display text, while the sum uses their numeric
            ' values.
            RichTextBoxPrintCtrl2.Text += vbCr + "(" + jisuanji.ToString() + "－" + CStr(Grid2.Cell(CShort(Module1.j), 1).Text) + ")*" + CStr(Grid2.Cell(CShort(Module1.j), CInt(j)).Text) + "=" + CStr(zongjia)
        Next

        RichTextBoxPrintCtrl2.Text += vbCr
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程标准招标代理费为：  " + CStr(baofei) + vbCr
        '浮动系数取样
        Dim fudongxishu As Double
        ' Scope percentage is 100 for the full process and 30 for bill preparation only; any other
        ' text leaves it at 0.
        Select Case ToolStripComboBox5.Text
            Case "全过程"
                fudongxishu = 100
            Case "编标的"
                fudongxishu = 30
        End Select
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程招标代理费计算范围：  " + ToolStripComboBox5.Text + "，范围系数为：" + CStr(fudongxishu) + "%" + vbCr
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程招标代理费浮动系数：  " + ToolStripTextBox3.Text + "%" + vbCr
        ' Final fee = standard fee × scope % × floating %, so for example 2.4 × 30% × 80% = 0.576.
        RichTextBoxPrintCtrl2.Text += vbCr + "本工程招标代理费结果：  " + CStr(baofei) + "×" + CStr(fudongxishu) + "%" + " ×" + ToolStripTextBox3.Text + "%" + " =" + CStr(Round(baofei * fudongxishu / 100 * Val(ToolStripTextBox3.Text) / 100, 3)) + vbCr
    End Sub
    '招标代理费打印1
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' Shares PrintPreviewDialog1 with the other fees; only the assigned document changes.
        PrintPreviewDialog1.Document = PrintDocument2
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument2_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument2.BeginPrint
        ' Resets the shared offset so this document prints from its first character.
        checkPrint = 0
    End Sub

    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Same paging as the design fee, measured against RichTextBoxPrintCtrl2's text.
        checkPrint = RichTextBoxPrintCtrl2.Print(checkPrint, _
        RichTextBoxPrintCtrl2.TextLength, e)

        ' Check for more pages
        If checkPrint < RichTextBoxPrintCtrl2.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub
    '招标代理费打印2
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        PrintDialog1.Document = PrintDocument2
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintDocument2.Print()
        End If
    End Sub
    '计算监理费
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click

        '工程类别调整系数
        Dim radioXS1 As Double
        ' These project-type coefficients differ from the design fee's, and two texts map to 1.
        Select Case ToolStripComboBox3.Text
            Case "风力发电、其他水利工程"
                radioXS1 = 0.9
            Case "火电工程", "火电工程、送变电工程"
                radioXS1 = 1
            Case "水电、水库工程"
                radioXS1 = 1.2
        End Select
        '复杂调整系数
        Dim radioXS2 As Double
        Select Case ToolStripComboBox6.Text
            Case "Ⅰ级"
                radioXS2 = 0.85
            Case "Ⅱ级"
                radioXS2 = 1
            Case "Ⅲ级"
                radioXS2 = 1.15
        End Select

        Dim jicheng As Double
        ' Same row search and interpolation as the design fee, here against Grid3.
        For i = 1 To Grid3.Rows - 2
            If Grid3.Cell(CShort(i), 1).DoubleValue >= Val(ToolStripTextBox4.Text) Then
                Exit For
            End If
        Next

        jicheng = Round(Grid3.Cell(i - 1, 2).DoubleValue + (Grid3.Cell(CShort(i), 2).DoubleValue - Grid3.Cell(i - 1, 2).DoubleValue) * (Val(ToolStripTextBox4.Text) - Grid3.Cell(i - 1, 1).DoubleValue) / (Grid3.Cell(CShort(i), 1).DoubleValue - Grid3.Cell(i - 1, 1).DoubleValue), 3)
        ' Scales the interpolated base by the percentage entered in ToolStripTextBox5, so a base
        ' of 12.967 at 80 becomes 10.3736. This value is not rounded again before display.
        jicheng = jicheng * Val(ToolStripTextBox5.Text) / 100
        '工程总投资
        RichTextBoxPrintCtrl3.Text += vbCr + "本工程总投资约  " + ToolStripTextBox4.Text + "万元" + vbCr
        '专业调整系数
        RichTextBoxPrintCtrl3.Text += vbCr & "本工程专业调整系数  " & radioXS1 & vbCr
        '复杂调整系数
        RichTextBoxPrintCtrl3.Text += vbCr & "本工程复杂调整系数  " & radioXS2 & vbCr
        '监理费计算基数
        RichTextBoxPrintCtrl3.Text += vbCr & "本工程监理费取费基数  " & jicheng & vbCr
        '监理费
        RichTextBoxPrintCtrl3.Text += vbCr & "本工程监理费=" & "" & jicheng & "×" & radioXS1 & "×" & radioXS2 & "=" & Round(jicheng * radioXS1 * radioXS2, 3) & "万元"
    End Sub
    '监理费打印
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ' Preview renders the supervision text through PrintDocument3.
        PrintPreviewDialog1.Document = PrintDocument3
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument3_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument3.BeginPrint
        ' Resets the shared offset so this document prints from its first character.
        checkPrint = 0
    End Sub

    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage
        ' Same paging as the other fees, measured against RichTextBoxPrintCtrl3's text.
        checkPrint = RichTextBoxPrintCtrl3.Print(checkPrint, _
        RichTextBoxPrintCtrl3.TextLength, e)

        ' Check for more pages
        If checkPrint < RichTextBoxPrintCtrl3.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub
End Class

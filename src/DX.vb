' Turns a money amount into written Chinese uppercase form, such as 1005 becoming 壹仟零伍元整. DaXie
' rounds the amount to two decimals and builds the jiao and fen text first. It then prepends the
' integer digits from right to left, each with its place unit and group marker, and appends 整 when
' the text does not end in a fen digit.
Imports ADODB


Public Class DX

    Public Function DaXie(ByVal txtJE As Double) As String
        On Error GoTo Labelerr
        Dim danwei, lx, Num, unit, n As String
        Dim IntegerPart, FloatPart As String
        Dim w, iLen, iLenF, ii As Long
        Dim strJE As String
        ' Rounding to two decimals puts the dot three characters from the end, which the splits
        ' below rely on.
        strJE = Trim(Format(txtJE, "##0.00"))
        danwei = "仟佰拾万仟佰拾亿仟佰拾万仟佰拾元"
        lx = "角分"
        Num = "玖捌柒陆伍肆叁贰壹"
        ' Amounts that round to zero, such as 0.004, return 零元整 directly.
        If strJE = 0 Then
            DaXie = "零元整"
            Exit Function
        End If
        IntegerPart = Mid(strJE, 1, Len(strJE) - 3)
        FloatPart = Mid(strJE, Len(IntegerPart) + 2, 2)
        unit = ""
        If Val(FloatPart) <> 0 Then
            iLenF = Len(FloatPart)
            For ii = iLenF To 1 Step -1
                n = Mid(FloatPart, ii, 1)
                If n <> 0 Then
                    unit = Mid(lx, ii, 1) & unit
                    ' Num runs from nine down to one, so digit n sits at position 10 minus n; for
                    ' example, 1 maps to 壹.
                    unit = Mid(Num, Len(Num) - n + 1, 1) & unit
                Else
                    ' A zero jiao before a non-zero fen becomes 零, so 0.05 gives 零伍分.
                    If ii = 1 Then unit = "零" & unit
                End If
            Next
        End If
        ' w counts places from the right and picks 拾, 佰 or 仟 from the end of danwei.
        w = 0
        If Val(IntegerPart) <> 0 Then
            unit = "元" & unit
            iLen = Len(IntegerPart)
            For ii = iLen To 1 Step -1
                If Len(IntegerPart) - ii = 4 Then
                    If Val(Mid(IntegerPart, Len(IntegerPart) - 4, 1)) = 0 And Mid(unit, 1, 1) <> "零" And Mid(unit, 1, 1) <> "元" Then
                        unit = "零" & unit
                    End If
                    ' Above eight digits, the 万 marker is dropped when its four digits are all
                    ' zero.
                    If Len(IntegerPart) >= 9 Then
                        If Val(Mid(IntegerPart, Len(IntegerPart) - 7, 4)) <> 0 Then
                            unit = "万" & unit
                        Else
                            unit = unit
                        End If
                    Else
                        unit = "万" & unit
                    End If
                ElseIf Len(IntegerPart) - ii = 8 Then
                    If Val(Mid(IntegerPart, Len(IntegerPart) - 8, 1)) = 0 And Mid(unit, 1, 1) <> "零" And Mid(unit, 1, 1) <> "元" Then
                        unit = "零" & unit
                    End If
                    unit = "亿" & unit
                ElseIf Len(IntegerPart) - ii = 12 Then
                    If Val(Mid(IntegerPart, Len(IntegerPart) - 12, 1)) = 0 And Mid(unit, 1, 1) <> "零" And Mid(unit, 1, 1) <> "元" Then
                        unit = "零" & unit
                    End If
                    unit = "万" & unit
                End If
                n = Mid(IntegerPart, ii, 1)
                ' The units digit gets no place character because 元 is already there. Digits on a
                ' group boundary take the 万 or 亿 marker added just above.
                If n <> 0 Then
                    If ii = Len(IntegerPart) Then
                        unit = Mid(Num, Len(Num) - n + 1, 1) & unit
                    ElseIf Len(IntegerPart) - ii <> 4 And Len(IntegerPart) - ii <> 8 And Len(IntegerPart) - ii <> 12 Then
                        unit = Mid(danwei, Len(danwei) - w, 1) & unit
                        unit = Mid(Num, Len(Num) - n + 1, 1) & unit
                    Else
                        unit = Mid(Num, Len(Num) - n + 1, 1) & unit
                    End If
                Else
                    ' A run of zeros collapses to one 零, and no 零 is written directly before 元, 万
                    ' or 亿.
                    If Mid(unit, 1, 1) <> "元" And Mid(unit, 1, 1) <> "万" And Mid(unit, 1, 1) <> "亿" Then
                        If Mid(unit, 1, 1) <> "零" Then unit = "零" & unit
                    End If
                End If
                w = w + 1
            Next
        End If
        If Right(Trim(unit), 1) <> "分" Then
            DaXie = unit & "整"
            Exit Function
        End If
        DaXie = unit
        Exit Function
' On an error, the text built so far is returned after the message.
Labelerr:    MsgBox("你输入的数字太长或者格式错误.", vbInformation)
        DaXie = unit
    End Function
End Class

''' <summary>
''' 四则运算求值：算式先转成逆波兰式（RPN）再计算。支持 + - * / ^、括号、负号、小数和百分号，
''' 也认全角括号、方括号、×、÷ 和开头的"="；数字里的千位逗号和空格略去。算式不对时抛出异常。
''' </summary>
Public Class SimpleRPN

    Public Shared Function ComputeRPN(ByVal bds As String) As Double
        Dim s As String = bds.Replace(" ", "").Replace(",", "").Replace("（", "(").Replace("）", ")").Replace("[", "(").Replace("]", ")").Replace("×", "*").Replace("÷", "/")
        If s.StartsWith("=") Then s = s.Substring(1)
        If s = "" Then Return 0
        Dim sc As New List(Of String)
        Dim fh As New Stack(Of String)
        Dim qy As String = "("
        Dim i As Integer = 0, j As Integer
        Dim c As String
        While i < s.Length
            c = s.Substring(i, 1)
            If Char.IsDigit(s, i) Or c = "." Then
                j = i
                While j < s.Length AndAlso (Char.IsDigit(s, j) Or s.Substring(j, 1) = ".")
                    j += 1
                End While
                sc.Add(s.Substring(i, j - i))
                i = j
                qy = "n"
                Continue While
            ElseIf c = "%" And qy = "n" Then
                sc.Add("100") : sc.Add("/")
            ElseIf (c = "-" Or c = "+") And (qy = "(" Or qy = "o") Then
                If c = "-" Then fh.Push("~")
            ElseIf c = "+" Or c = "-" Or c = "*" Or c = "/" Or c = "^" Then
                If qy <> "n" Then Throw New FormatException("算式错误：" & bds)
                While fh.Count > 0 AndAlso fh.Peek <> "(" AndAlso (YXJ(fh.Peek) > YXJ(c) Or (YXJ(fh.Peek) = YXJ(c) And c <> "^"))
                    sc.Add(fh.Pop)
                End While
                fh.Push(c)
                qy = "o"
            ElseIf c = "(" Then
                fh.Push(c)
                qy = "("
            ElseIf c = ")" And qy = "n" Then
                While fh.Count > 0 AndAlso fh.Peek <> "("
                    sc.Add(fh.Pop)
                End While
                If fh.Count = 0 Then Throw New FormatException("括号不配对：" & bds)
                fh.Pop()
            Else
                Throw New FormatException("算式错误：" & bds)
            End If
            i += 1
        End While
        If qy <> "n" Then Throw New FormatException("算式不完整：" & bds)
        While fh.Count > 0
            If fh.Peek = "(" Then Throw New FormatException("括号不配对：" & bds)
            sc.Add(fh.Pop)
        End While

        Dim zhi As New Stack(Of Double)
        Dim a, b As Double
        For Each t As String In sc
            Select Case t
                Case "~"
                    zhi.Push(-zhi.Pop)
                Case "+", "-", "*", "/", "^"
                    b = zhi.Pop : a = zhi.Pop
                    Select Case t
                        Case "+" : zhi.Push(a + b)
                        Case "-" : zhi.Push(a - b)
                        Case "*" : zhi.Push(a * b)
                        Case "/" : zhi.Push(a / b)
                        Case "^" : zhi.Push(Math.Pow(a, b))
                    End Select
                Case Else
                    zhi.Push(Double.Parse(t, Globalization.CultureInfo.InvariantCulture))
            End Select
        Next
        Return zhi.Pop
    End Function

    ''' <summary>
    ''' 运算符优先级：负号低于乘方、高于乘除。
    ''' </summary>
    Private Shared Function YXJ(ByVal ys As String) As Integer
        Select Case ys
            Case "+", "-" : Return 1
            Case "*", "/" : Return 2
            Case "~" : Return 3
            Case Else : Return 4
        End Select
    End Function
End Class

' Fills template strings by replacing each <…> tag through a MatchEvaluator, taking values from
' the project grids, the Grid8 code table and the notes text box, and strips {…} groups in WZFZ.
' CGXTR/CGTH serve the formatted text, EXCEL/DYG read FXMQD.GridM and EXCEL_JCDJ/DYGJCDJ read
' FJCDJ.GridM; DYG and DYGJCDJ share the module-level loop counter y. QBL puts a parent row's
' column-12 value in place of Q in a formula.
Imports System.Text.RegularExpressions

Module Module2
    Public exlx As Short

#Region "测工格式化文本"
    ''' <summary>
    ''' The pattern runs from &lt; to the next &gt;, so "&lt;A&gt;&lt;B&gt;" yields two tags, each
    ''' replaced by what CGTH returns.
    ''' </summary>
    Function CGXTR(ByVal Str As String) As String
        On Error Resume Next

        Dim Pat As String = "<[^>]*>"
        Dim myRegex As New Regex(Pat, RegexOptions.Multiline)
        myRegex = New Regex(Pat)
        Dim myEvaluator As New MatchEvaluator(AddressOf CGTH)
        Str = myRegex.Replace(Str, myEvaluator)
        CGXTR = Str

    End Function
    ''' <summary>
    ''' hh splits ComboBox2 on "-", so "01-Road" gives hh(1) = "Road" for &lt;FBMC&gt;. When DFA is
    ''' "YES", &lt;GCMC&gt; and &lt;HTBH&gt; read columns 6 and 20 of the FXMQD row numbered by
    ''' ComboBox4's text before its first "-".
    ''' </summary>
    Function CGTH(ByVal m As Match) As String
        On Error Resume Next

        Dim dd As String = ""
        Dim hh() As String = FCGXT.ComboBox2.Text.Split("-")

        If DFA = "YES" Then
            Select Case m.Value
                Case "<GCMC>"
                    dd = FXMQD.GridM.Cell(FCGXT.ComboBox4.Text.Split("-").GetValue(0), 6).Text
                Case "<HTBH>"
                    dd = FXMQD.GridM.Cell(FCGXT.ComboBox4.Text.Split("-").GetValue(0), 20).Text
                Case "<BZSM>"
                    dd = FBZSM.RichTextBoxPrintCtrl1.Text
                Case Else
                    With FrmMAIN.Grid8
                        ' A tag whose bracketless name is in Grid8 column 3 becomes column 2's
                        ' text and ends the scan; an unmatched tag stays as itself, but with only
                        ' a header row the loop never runs and the tag becomes empty.
                        For i = 1 To .Rows - 1
                            If m.Value = "<FBMC>" Then
                                dd = hh(1)
                            ElseIf .Cell(i, 3).Text <> "" And "<" & .Cell(i, 3).Text & ">" = m.Value Then
                                dd = .Cell(i, 2).Text
                                Exit For
                            Else
                                dd = m.Value
                            End If
                        Next
                    End With
            End Select
            CGTH = dd
            Exit Function
        End If

        Select Case m.Value
            Case "<BBBT>"
                ' Only "1.05" and "1.08" for JDXS pick a title; any other value leaves the tag
                ' empty.
                Dim xs As String = GetPValuebyCode("JDXS")
                If xs = "1.05" Then
                    dd = "总概算表"
                ElseIf xs = "1.08" Then
                    dd = "总估算表"
                End If
            Case "<BZSM>"
                dd = FBZSM.RichTextBoxPrintCtrl1.Text
            Case Else
                With FrmMAIN.Grid8
                    For i = 1 To .Rows - 1
                        If m.Value = "<FBMC>" Then
                            dd = hh(1)
                        ElseIf .Cell(i, 3).Text <> "" And "<" & .Cell(i, 3).Text & ">" = m.Value Then
                            dd = .Cell(i, 2).Text
                            Exit For
                        Else
                            dd = m.Value
                        End If
                    Next
                End With
        End Select
        CGTH = dd
    End Function
#End Region

#Region "EXCEL"
    Function EXCEL(ByVal Str As String) As String
        On Error Resume Next

        Dim Pat As String = "<[^>]*>"
        Dim myRegex As New Regex(Pat, RegexOptions.Multiline)
        myRegex = New Regex(Pat)
        Dim myEvaluator As New MatchEvaluator(AddressOf DYG)
        Str = myRegex.Replace(Str, myEvaluator)
        EXCEL = Str

    End Function
    Dim y As Short
    ''' <summary>
    ''' Tags have the form &lt;rowtag,col&gt;: "&lt;R7,6&gt;" returns column 6 of the first row
    ''' whose column-2 Tag is "R7"; no match returns an empty string.
    ''' </summary>
    Function DYG(ByVal m As Match) As String
        On Error Resume Next

        Dim dd As String = ""
        Dim list() As String = m.Value.Split(",")
        With FXMQD.GridM

            For y = 1 To .Rows - 1
                If .Cell(y, 2).Tag = Replace(list(0), "<", "") Then
                    dd = .Cell(y, Replace(list(1), ">", "")).Text
                    Exit For
                End If
            Next
        End With
        DYG = dd
    End Function

    ''' <summary>
    ''' Grid row B maps to tree node B + 1; that node's parent gives the row whose column-12 value
    ''' replaces every Q, so "Q*2" with 3.5 becomes "3.5*2". Errors go to a message box and the
    ''' result is Nothing.
    ''' </summary>
    Public Function QBL(ByVal A As String, ByVal B As Short) As String
        Try
            Dim SL As Double = 0
            Dim BB As String = ""

            Dim DR As Node = m_Root.FindNode(B + 1)
            Dim PR As Node = DR.Parent
            SL = FXMQD.GridM.Cell(PR.AbsIndex - 1, 12).DoubleValue
            BB = A.Replace("Q", SL)
            QBL = BB
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Function
        End Try

    End Function

#End Region

#Region "定额标准EXCEL"
    Function EXCEL_JCDJ(ByVal Str As String) As String
        On Error Resume Next

        Dim Pat As String = "<[^>]*>"
        Dim myRegex As New Regex(Pat, RegexOptions.Multiline)
        myRegex = New Regex(Pat)
        Dim myEvaluator As New MatchEvaluator(AddressOf DYGJCDJ)
        Str = myRegex.Replace(Str, myEvaluator)
        EXCEL_JCDJ = Str

    End Function
    Function DYGJCDJ(ByVal m As Match) As String
        On Error Resume Next

        Dim dd As String = ""
        Dim list() As String = m.Value.Split(",")
        With FJCDJ.GridM

            For y = 1 To .Rows - 1
                If .Cell(y, 2).Tag = Replace(list(0), "<", "") Then
                    dd = .Cell(y, Replace(list(1), ">", "")).Text
                    Exit For
                End If
            Next
        End With
        DYGJCDJ = dd
    End Function
#End Region

#Region "玩转方正"
    ''' <summary>
    ''' Each match is removed once from the current string; "a{x}b" becomes "ab", while "{a{b}c}"
    ''' only loses "{b}" and becomes "{ac}".
    ''' </summary>
    Function WZFZ(ByVal Str As String) As String

        Dim Pat As String = "{[^{}]*}"
        Dim myRegex As New Regex(Pat, RegexOptions.Multiline)
        If myRegex.IsMatch(Str) Then
            Dim myMatches As MatchCollection = myRegex.Matches(Str)
            Dim myMatch As Match
            Dim ggg As String
            For Each myMatch In myMatches
                ggg = myMatch.Value
                Str = Replace(Str, ggg, "", 1, 1)
            Next
        End If

        WZFZ = Str

    End Function
#End Region

End Module

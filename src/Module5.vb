' Lookups over the shared material, concrete and machinery grids, plus text and logging helpers.
' Each CG lookup scans column 1 for a code and joins chosen cells of the first matching row with
' ┆, returning Nothing when no row matches. GRID_COL lets the material lookups find columns by
' their header text. xzcl proposes the next supplementary material code from the database, the
' grid and the settings file, then opens the editing dialog.
Option Strict Off
Option Explicit On
Module Module5
    Public CGCLCXS1 As String
    Public CGCLCXS2 As String
    Public CGCLCXS3 As String

    Public cxsj As String

    '计算全角转半角
    Public Function ToDBC(ByVal input As String) As String
        Dim c As Char() = input.ToCharArray()
        For i As Integer = 0 To c.Length - 1
            If AscW(c(i)) = 12288 Then
                c(i) = CType(" ", Char)
                Continue For
            End If
            If AscW(c(i)) > 65280 AndAlso AscW(c(i)) < 65375 Then
                c(i) = CType(ChrW(AscW(c(i)) - 65248), Char)
            End If
        Next
        Return New String(c)
    End Function

    Public SFTODBC As Boolean = True

    '公用程序
    Public setpath As String = Application.StartupPath + "\SETTING\SYSTEM\设置.xml"

    Public xzcldsh As String


    ''' <summary>
    ''' Appends XWSM as one line to 错误.txt beside the executable, using the fixed file number 3,
    ''' which must not already be open.
    ''' </summary>
    Public Sub BUGJL()
        FileOpen(3, System.Windows.Forms.Application.StartupPath & "\错误.txt", OpenMode.Append)
        PrintLine(3, XWSM)
        FileClose(3)
    End Sub


    ''' <summary>
    ''' Returns the first column, from 1 on, whose row-0 header matches the name exactly; with no
    ''' match the result stays 0.
    ''' </summary>
    Function GRID_COL(ByVal COLNAME As String) As Short
        Dim G As Short
        With FCLK.GRID1
            For G = 1 To .Cols - 1
                If .Cell(0, G).Text = COLNAME Then
                    GRID_COL = G
                    Exit For
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' The 11 fields are columns 2 to 6 and 8, then the columns headed 材料分类, 原代号, 用量 and 备注, with
    ''' column 7 last. A missing header makes GRID_COL return 0, so column 0 is read in its place.
    ''' </summary>
    Public Function CGCLCX(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CGCLCX = Nothing
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = input Then
                    CGCLCX = .Cell(i, 2).Text + "┆" + .Cell(i, 3).Text + "┆" + .Cell(i, 4).Text + "┆" + .Cell(i, 5).Text + "┆" + .Cell(i, 6).Text + "┆" _
                    + .Cell(i, 8).Text + "┆" + .Cell(i, GRID_COL("材料分类")).Text + "┆" + .Cell(i, GRID_COL("原代号")).Text + "┆" _
                    + .Cell(i, GRID_COL("用量")).Text + "┆" + .Cell(i, GRID_COL("备注")).Text + "┆" + .Cell(i, 7).Text
                    Exit For
                End If
            Next
        End With
    End Function


    Public Function CGHNTCX(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CGHNTCX = Nothing
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Only this lookup trims the stored code before comparing. Its 8 fields are
                ' columns 2-3 and 4-6, each joined with hyphens, then 8 to 11, 7 and 16.
                If .Cell(i, 1).Text.Trim = input Then
                    CGHNTCX = .Cell(i, 2).Text + "-" + .Cell(i, 3).Text + "┆" _
                    + .Cell(i, 4).Text + "-" + .Cell(i, 5).Text + "-" + .Cell(i, 6).Text + "┆" _
                    + .Cell(i, 8).Text + "┆" + .Cell(i, 9).Text + "┆" + .Cell(i, 10).Text + "┆" + .Cell(i, 11).Text + "┆" + .Cell(i, 7).Text + "┆" + .Cell(i, 16).Text
                    Exit For
                End If
            Next
        End With
    End Function

    Public Function CGHNTFY(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CGHNTFY = Nothing
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = input Then
                    ' 13 fields: columns 2 to 13, then 16.
                    CGHNTFY = .Cell(i, 2).Text + "┆" _
                    + .Cell(i, 3).Text + "┆" + .Cell(i, 4).Text + "┆" + .Cell(i, 5).Text + "┆" + .Cell(i, 6).Text + "┆" + .Cell(i, 7).Text + "┆" _
                    + .Cell(i, 8).Text + "┆" + .Cell(i, 9).Text + "┆" + .Cell(i, 10).Text + "┆" + .Cell(i, 11).Text + "┆" + .Cell(i, 12).Text + "┆" + .Cell(i, 13).Text + "┆" + .Cell(i, 16).Text
                    Exit For
                End If
            Next
        End With
    End Function

    Public Function CGJXCX(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CGJXCX = Nothing
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = input Then
                    ' 8 fields: columns 2 to 6, 8, 16 and 17.
                    CGJXCX = .Cell(i, 2).Text + "┆" + .Cell(i, 3).Text + "┆" + .Cell(i, 4).Text + "┆" + .Cell(i, 5).Text + "┆" + .Cell(i, 6).Text + "┆" + .Cell(i, 8).Text + "┆" + .Cell(i, 16).Text + "┆" + .Cell(i, 17).Text
                    Exit For
                End If
            Next
        End With
    End Function

    Public Function CGJXFY(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CGJXFY = Nothing
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = input Then
                    ' Four fields, columns 9 to 12, from the same rows that CGJXCX reads.
                    CGJXFY = .Cell(i, 9).Text + "┆" + .Cell(i, 10).Text + "┆" + .Cell(i, 11).Text + "┆" + .Cell(i, 12).Text
                    Exit For
                End If
            Next
        End With
    End Function

    Public Sub xzcl(ByRef lx As Int16)
        On Error Resume Next
        Dim ssttext As String
        Dim xmlDoc As System.Xml.XmlDocument
        Dim cx As Double
        Dim b As Double
        Dim cb As Double
        cx = 0
        cb = 0
        Dim node As System.Xml.XmlNode = Nothing
        Dim newstr As Double


        xmlDoc = New System.Xml.XmlDocument

        newstr = 0

        If CNN.State = 1 Then CNN.Close()
        ' From here a database error jumps to DbFail, which closes the connection, shows the
        ' message and leaves without opening the dialog.
        On Error GoTo DbFail
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        strSQL = "Select 电算号 from 材料库"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)
        Do While Not RST.EOF
            ' Val stops at the first non-digit, so C105 counts as 105 and a non-numeric code
            ' counts as 0.
            b = Val(Replace(RST.Fields("电算号").Value, "C", ""))
            If b > cx Then cx = b
            RST.MoveNext()
        Loop
        RST.Close()
        CNN.Close()
        ' Errors are ignored again, so a missing settings file or node leaves the floor at 0.
        On Error Resume Next

        xmlDoc.Load(setpath)

        node = xmlDoc.DocumentElement.SelectSingleNode("补充材料设置").SelectSingleNode("补充材料")
        ssttext = node.InnerText
        newstr = Val(ssttext)

        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text.IndexOf("C", 1) <> 0 Then


                    If Val(.Cell(i, 1).Text.Replace("C", "")) > cb Then cb = Val(.Cell(i, 1).Text.Replace("C", ""))
                End If
            Next

        End With

        ' cx becomes the higher of the database's and the grid's largest numbers.
        If cb > cx Then cx = cb


        F_CLJGXG.lx = lx


        With FCLK.GRID1
            ' The larger of the settings floor and one past the highest code wins. With 110 as the
            ' highest, a floor of 200 gives C200 and a floor of 100 gives C111. Because + binds
            ' tighter than &, cx + 1 is added before the C is attached.
            If cx < newstr Then
                F_CLJGXG.Grid1.Cell(1, 1).Text = "C" & newstr

            ElseIf cx >= newstr Then
                F_CLJGXG.Grid1.Cell(1, 1).Text = "C" & cx + 1
            End If
            F_CLJGXG.CheckBox1.Enabled = True
            F_CLJGXG.ShowDialog()
        End With
        Exit Sub
DbFail:
        If CNN.State = 1 Then CNN.Close()
        MsgBox(Err.Description)


    End Sub
    Public Function CLHX(ByVal input As String) As String
        On Error Resume Next
        Dim i As Short
        CLHX = ""
        ' Category 20 or 50 reads the material column headed 其他, and 30 reads machinery column 14.
        ' Any other category, or no matching row, returns an empty string.
        Select Case DM.gljfl(input)
            Case 20, 50
                With FCLK.GRID1
                    For i = 1 To .Rows - 1
                        If .Cell(i, 1).Text = input Then
                            CLHX = .Cell(i, GRID_COL("其他")).Text
                            Exit For
                        End If
                    Next
                End With
            Case 30
                With FJXK.GRID1
                    For i = 1 To .Rows - 1
                        If .Cell(i, 1).Text = input Then
                            CLHX = .Cell(i, 14).Text
                            Exit For
                        End If
                    Next
                End With

        End Select

    End Function
End Module

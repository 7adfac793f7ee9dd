' Scans the FlexCell grids of two forms from the bottom upward to find a boundary row and stores
' it in the shared CGLASTROW field for later code to read. Each scan tests column 23 with DEMC,
' and some scans also test column 12 and the row below. LASTROWDBD limits its scan to the child
' rows of one tree node. The two Rows-2 scans depend on the CheckBox4 setting of FCGXT.
Option Strict On
Imports FlexCell
Imports ADODB
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the node from the last LASTROWDBD lookup, so it stays set after that call returns.
    ''' </summary>
    Dim objNode As Node

    Public Sub LASTROW()

        '获取当前打开已使用的最后一行
        On Error Resume Next
        With FXMQD.GridM
            ' Starts at the bottom row and stops at row 1; if no row passes DEMC, CGLASTROW ends
            ' at 0.
            CGLASTROW = CShort(.Rows - 1)
            Do While CGLASTROW >= 1
                If DEMC(.Cell(CGLASTROW, 23).Text) Then
                    Exit Do
                End If
                CGLASTROW = CShort(CGLASTROW - 1)
            Loop
        End With

    End Sub

    Public Sub LASTROWDBD(ByVal kmax As Short)

        '被订表最后一行
        On Error Resume Next
        With FXMQD.GridM
            ' The rows searched run from kmax+1 to kmax+ChildrenCount. For example, kmax=5 with 3
            ' children scans rows 8, 7 and 6, and leaves CGLASTROW at 5 if none match.
            objNode = m_Root.FindNode(kmax + 1)
            Dim kk As Short = CShort(kmax + objNode.ChildrenCount)
            Dim mm As Short = CShort(kmax + 1)
            CGLASTROW = kk
            Do While (CGLASTROW >= mm)
                If DEMC(.Cell(CGLASTROW, 23).Text) = True Or .Cell(CGLASTROW, 23).Text = "引用单价" Then
                    Exit Do
                End If
                CGLASTROW = CShort(CGLASTROW - 1)
            Loop
        End With

    End Sub

    Public Sub JCLASTROW()

        '获取当前打开已使用的最后一行
        On Error Resume Next
        With FJCDJ.GridM
            CGLASTROW = CShort(.Rows - 1)
            Do While CGLASTROW >= 1
                If DEMC(.Cell(CGLASTROW, 23).Text) Then
                    Exit Do
                End If
                CGLASTROW = CShort(CGLASTROW - 1)
            Loop
        End With

    End Sub

    Public Sub QDLASTROW()
        '获取当前打开已使用的最后一行
        On Error Resume Next
        With FXMQD.GridM
            ' Starts one row above the bottom because each test also reads row CGLASTROW+1. For
            ' example, Rows=10 first compares row 8 with row 9.
            CGLASTROW = CShort(.Rows - 2)
            Do While CGLASTROW >= 1
                ' When checked, a row whose column 23 reads "引用单价" also ends the scan.
                If FCGXT.CheckBox4.Checked = True Then
                    If .Cell(CGLASTROW, 23).Text = "引用单价" Or _
                        (DEMC(.Cell(CGLASTROW, 23).Text) = False And .Cell(CGLASTROW, 12).Text <> "" And DEMC(.Cell(CGLASTROW + 1, 23).Text) = True) Then
                        Exit Do
                    Else
                        CGLASTROW = CShort(CGLASTROW - 1)
                    End If
                Else
                    If DEMC(.Cell(CGLASTROW, 23).Text) = False And .Cell(CGLASTROW, 12).Text <> "" And DEMC(.Cell(CGLASTROW + 1, 23).Text) = True Then
                        Exit Do
                    End If
                    CGLASTROW = CShort(CGLASTROW - 1)
                End If
            Loop
        End With

    End Sub

    Public Sub JCQDLASTROW()

        '获取当前打开已使用的最后一行
        On Error Resume Next
        With FJCDJ.GridM
            ' Uses the same Rows-2 start and next-row test as QDLASTROW, but on the FJCDJ grid.
            CGLASTROW = CShort(.Rows - 2)
            Do While CGLASTROW >= 1
                If DEMC(.Cell(CGLASTROW, 23).Text) = False And .Cell(CGLASTROW, 12).Text <> "" And DEMC(.Cell(CGLASTROW + 1, 23).Text) = True Then
                    Exit Do
                End If
                CGLASTROW = CShort(CGLASTROW - 1)
            Loop
        End With

    End Sub

    ''' <summary>
    ''' Returns text decoded from a fixed UTF-8 byte array; its final zero byte becomes a trailing
    ''' null character.
    ''' </summary>
    Private Function mGetString_mSjmg() As String
        mGetString_mSjmg = System.Text.Encoding.UTF8.GetString(New Byte() { _
            &HE5, &HBD, &H93, &HE5, &H89, &H8D, _
            &HE6, &HB2, &HA1, &HE6, &H9C, &H89, _
            &HE6, &HA3, &H80, &HE6, &HB5, &H8B, _
            &HE5, &H88, &HB0, &HE5, &H8A, &HA0, _
            &HE5, &HAF, &H86, &HE7, &H8B, &H97, _
            &HEF, &HBC, &H81, &HE8, &HAF, &HB7, _
            &HE4, &HBF, &H9D, &HE5, &HAD, &H98, _
            &HE5, &H90, &H8E, &HEF, &HBC, &H8C, _
            &HE6, &H8F, &H92, &HE5, &H85, &HA5, _
            &HE5, &H8A, &HA0, &HE5, &HAF, &H86, _
            &HE7, &H8B, &H97, &HE9, &H87, &H8D, _
            &HE6, &H96, &HB0, &HE6, &H89, &H93, _
            &HE5, &HBC, &H80, &HEF, &HBC, &H81, _
            &H0})
    End Function

End Class

Imports System.Text

Module Module_edit
    Function AddStringValue(ByVal A As String, ByVal m_String As String, ByVal I As Integer) As String


        Dim m_StringSplit() As String
        Dim n_StringSplit() As String
        Dim k, G As Integer
        m_StringSplit = Split(A, ",")

        AddStringValue = ""
        If m_StringSplit.Length = 0 Then

        Else
            For k = 0 To m_StringSplit.Length - 1

                ' Empty fields become "0" and Val turns non-numeric text into 0, so each written
                ' field is a number.
                n_StringSplit = Split(m_StringSplit(k), "|")
                If n_StringSplit.Length = 1 Then
                    For G = 0 To I
                        If G < I Then
                            If n_StringSplit(0) = "" Then
                                n_StringSplit(0) = "0"
                            End If

                            AddStringValue = AddStringValue & Val(n_StringSplit(0)) & "|"
                        Else
                            AddStringValue = AddStringValue & m_String & ","
                        End If
                    Next
                Else
                    For G = 0 To n_StringSplit.Length - 1
                        If G < I Then
                            If n_StringSplit(G) = "" Then
                                n_StringSplit(G) = "0"
                            End If

                            AddStringValue = AddStringValue & Val(n_StringSplit(G)) & "|"
                        End If
                        If G = n_StringSplit.Length - 1 Then
                            If G <> I Then
                                AddStringValue = AddStringValue & ","
                            Else
                                AddStringValue = AddStringValue & m_String & ","
                            End If
                        End If
                    Next

                End If
            Next
        End If
        Return AddStringValue

    End Function
    ''' <summary>
    ''' Adds two comma lists element by element over the length of M_Value, treating missing or
    ''' non-numeric entries as 0. "1,2,3" plus "10,20" gives "11,22,3,", with a trailing comma.
    ''' </summary>
    Function Addvalue(ByVal M_Value As String, ByVal N_Values As String) As String

        Dim sum, value As Double
        Dim m_result As StringBuilder = New StringBuilder()
        Addvalue = ""
        For m_count = 0 To M_Value.Split(",").Length - 1
            Dim layer = M_Value.Split(",")(m_count)
            ' Positions beyond the end of N_Values add 0, so the result always has as many entries
            ' as M_Value.
            If m_Count >= N_Values.Split(",").Length Then
                value = 0
            Else
                value = Val(N_Values.Split(",")(m_Count))
            End If
            sum = Val(layer) + value
            m_result.Append(sum)
            m_result.Append(",")
        Next
        Return m_result.ToString()
    End Function
End Module

' Holds public state for use with qzhd.dll on top of qzhd, and adds three helpers. One widens a
' string into a zero-padded byte buffer, one checks that qzhd.dll sits in the startup folder, and
' one reads the lock number from the 锁号 node of the system settings XML.
Imports System.Management
Public Class Dog
    ' The entry points of qzhd.dll (f1 … f26, SearchDog …) come from its stand-in, stubs/Dongle/qzhd.vb.
    Inherits qzhd

    Public MogBytes As Integer = 0
    Public MogDZ As Integer = 1
    Public gogDZ As Integer = 1
    Public DogCascade As Integer = 0
    Public NewCascade As Integer = 0
    Public DogMWQ As Integer = 0
    Public NewPassword As Integer = 0
    Public DogResult As Integer = 0
    Public CurrentNu As Integer = 0
    Public DogData(199) As Byte
    Public gsju(199) As Byte
    Public RetCod As Integer = 0
    Public dogCode As String

    ''' <summary>
    ''' Each byte from the Default encoding goes to an even index with a zero after it; the upper
    ''' bound is 2 * str.Length, so "AB" gives 65,0,66,0,0.
    ''' </summary>
    Function GetstrtoByteArray(ByVal str As String, ByVal CharCount As Integer) As Byte()
        Dim retbytes(2 * str.Length) As Byte
        Dim mybytes
        Dim i As Integer
        mybytes = System.Text.Encoding.Default.GetBytes(str)
        For i = 0 To mybytes.Length - 1
            retbytes(2 * i) = mybytes(i)
            retbytes(2 * i + 1) = 0
        Next
        Return retbytes
    End Function

    Public Function dogfileExist() As Boolean
        Dim I As String
        ' Dir returns the matching file name or an empty string, and LCase makes the comparison
        ' ignore case.
        I = Dir(Application.StartupPath & "\qzhd.dll")
        If LCase(I) = "qzhd.dll" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetDogCode() As String
        On Error Resume Next
        Dim SettingFile As String = Application.StartupPath & "\SETTING\SYSTEM\设置.xml"
        Dim IOxml As New Xml.XmlDocument
        IOxml.Load(SettingFile)
        If IOxml.DocumentElement.SelectSingleNode("锁号") Is Nothing Then
            Return ""
        End If
        GetDogCode = IOxml.DocumentElement.SelectSingleNode("锁号").InnerText
    End Function
End Class

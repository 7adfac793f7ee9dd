' Loads the code from NetDog.GetDogCode into TextBox1, lets Button2 replace it with DOGNUMBER, and
' on Button1 saves the box's text as 锁号 under the root of the settings XML, then closes.
Imports System.Xml

Public Class BDSH
    '设置当前锁的SN
    Private setpath As String = Application.StartupPath & "\SETTING\SYSTEM\设置.xml"

    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        TextBox1.Text = NetDog.GetDogCode()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Path_Xml As XmlDocument
        Dim ELE As XmlElement
        Dim parentNode As XmlNode = Nothing
        Path_Xml = New XmlDocument
        Path_Xml.Load(setpath)
        ' Load and Save are unguarded, so a missing or malformed file raises an error. 锁号 is
        ' created only when absent and overwritten otherwise, so it never appears twice.
        If Path_Xml.DocumentElement.SelectSingleNode("锁号") Is Nothing Then
            ELE = Path_Xml.CreateElement("锁号")
            ELE.InnerText = TextBox1.Text
            Path_Xml.DocumentElement.AppendChild(ELE)
        Else
            Path_Xml.DocumentElement.SelectSingleNode("锁号").InnerText = TextBox1.Text
        End If
        Path_Xml.Save(setpath)
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DOGN()
        ' DOGNUMBER is read only after DOGN() has run.
        TextBox1.Text = DOGNUMBER
    End Sub
End Class

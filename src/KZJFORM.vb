Imports System.Web
Imports System.Management

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

#Region "设计器生成的代码"

#Region "Windows 窗体设计器生成的代码"

#End Region



#End Region
End Class

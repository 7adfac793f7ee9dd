''' <summary>
''' Shared settings with no initial values; DefaultFont stays Nothing until assigned.
''' </summary>
Public Class PublicValue
    ''' <summary>
    ''' 默认字体，宋体
    ''' </summary>
    Public Shared DefaultFont As String
    ''' <summary>
    ''' 是否为Vista系统，由于清单水平超出能力有限，如果无法使用floxcell，桌面环境将切换回以前的winform桌面控件
    ''' </summary>
    Public Shared RunOnVista As Boolean
End Class

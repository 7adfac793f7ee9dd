' Manages links between quota database files (.xdh) in the 定额库 folder under the application's
' startup folder. Jlljb visits four destination files in a fixed order. For each file that exists
' it asks FindLinkDataBaseTable about each table name (材料库 and 机械库, plus 混凝土库 for the two 02部
' files) and calls AddLinkDataBaseTable with the source file when the answer is False. DELljb
' visits the same files and tables and calls DeleteLinkDataBaseTable for each. Every helper builds
' a Jet 4.0 OLE DB connection string from path, security flag and password, then opens and closes
' an ADODB connection.
Option Strict Off
Option Explicit On
Imports ADODB
Module Acclink
    '联接库编程指南
    '----------------------联接库编程指南----------------------
    '这个函数是用于在创建定额库时联接相应的材料库和机械库的，
    '当选择了安装定额时，在相应的材料库和机械库中，可以直接
    '查询到"浙江建筑.XDH"中设置好的相应的材料预算价格和设
    '备租赁价格。这样查询出来的就是设置好的价格，而不是默认
    '地价格。如果要为一个定额库增添联接的空间，可以将下述三
    '个函数复制默认的函数，将其中的文件名改成用户所需的定额
    '库的名称以及材料库、机械库的名称，以使用户可以按照当地
    '的市场价格来立刻换算当前所花的钱。
    Sub Jlljb()
        ' One Try covers all four files, so an exception from any Open stops the remaining files
        ' and tables; earlier calls are not undone.
        Try
            Dim sDataBase As String

            ' StartupPath has no trailing separator, so the literal supplies the backslash, giving
            ' StartupPath\定额库\浙江水利安装.xdh.
            sDataBase = Application.StartupPath & "\定额库\浙江水利安装.xdh"

            ' Only the destination file's existence is checked; the source path handed to
            ' AddLinkDataBaseTable is not checked here.
            If (My.Computer.FileSystem.FileExists(sDataBase)) Then

                '创建与"浙江水利建筑.xdh"的"材料库"的链接
                If (FindLinkDataBaseTable(sDataBase, "材料库", False, mGetString_mSst()) = False) Then
                    ' Argument order is destination path, destination table, security flag,
                    ' destination password, source path, source table, source password; both sides
                    ' use the same table name and the same mGetString_mSst() value.
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\浙江水利安装.xdh", "材料库", False, mGetString_mSst(), Application.StartupPath & "\定额库\浙江水利建筑.xdh", "材料库", mGetString_mSst())
                End If

                '创建与"浙江水利建筑.xdh"的"机械库"的链接
                If (FindLinkDataBaseTable(sDataBase, "机械库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\浙江水利安装.xdh", "机械库", False, mGetString_mSst(), Application.StartupPath & "\定额库\浙江水利建筑.xdh", "机械库", mGetString_mSst())
                End If
            End If

            ' This file and 02部水安装预算 each handle three tables (adding 混凝土库), while the two 浙江
            ' files handle two.
            sDataBase = Application.StartupPath & "\定额库\02部水建预补充.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '创建与"02部水建筑预算.xdh"的"材料库"的链接
                If (FindLinkDataBaseTable(sDataBase, "材料库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "材料库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "材料库", mGetString_mSst())
                End If

                '创建与"02部水建筑预算.xdh"的"机械库"的链接
                If (FindLinkDataBaseTable(sDataBase, "机械库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "机械库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "机械库", mGetString_mSst())
                End If

                '创建与"02部水建筑预算.xdh"的"混凝土库"的链接
                If (FindLinkDataBaseTable(sDataBase, "混凝土库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "混凝土库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "混凝土库", mGetString_mSst())
                End If
            End If

            ' Both 02部 destination files take 02部水建筑预算.xdh as the source.
            sDataBase = Application.StartupPath & "\定额库\02部水安装预算.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '创建与"02部水建筑预算.xdh"的"材料库"的链接
                If (FindLinkDataBaseTable(sDataBase, "材料库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "材料库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "材料库", mGetString_mSst())
                End If

                '创建与"02部水建筑预算.xdh"的"机械库"的链接
                If (FindLinkDataBaseTable(sDataBase, "机械库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "机械库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "机械库", mGetString_mSst())
                End If

                '创建与"02部水建筑预算.xdh"的"混凝土库"的链接
                If (FindLinkDataBaseTable(sDataBase, "混凝土库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "混凝土库", False, mGetString_mSst(), Application.StartupPath & "\定额库\02部水建筑预算.xdh", "混凝土库", mGetString_mSst())
                End If
            End If

            ' Unlike the 水利 pair, 浙江建筑 takes its source tables from 浙江市政.xdh.
            sDataBase = Application.StartupPath & "\定额库\浙江建筑.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '创建与"浙江市政.xdh"的"材料库"的链接
                If (FindLinkDataBaseTable(sDataBase, "材料库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\浙江建筑.xdh", "材料库", False, mGetString_mSst(), Application.StartupPath & "\定额库\浙江市政.xdh", "材料库", mGetString_mSst())
                End If

                '创建与"浙江市政.xdh"的"机械库"的链接
                If (FindLinkDataBaseTable(sDataBase, "机械库", False, mGetString_mSst()) = False) Then
                    AddLinkDataBaseTable(Application.StartupPath & "\定额库\浙江建筑.xdh", "机械库", False, mGetString_mSst(), Application.StartupPath & "\定额库\浙江市政.xdh", "机械库", mGetString_mSst())
                End If
            End If
        Catch ex As Exception
            ' Only the message is shown and the sub then returns normally, so a caller cannot tell
            ' that linking stopped part way.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Jlljb's file and table list, but calls DeleteLinkDataBaseTable for every table of an
    ''' existing file without asking FindLinkDataBaseTable first.
    ''' </summary>
    Sub DELljb()
        Try
            Dim sDataBase As String

            ' The same destination paths as in Jlljb; a file added to one sub needs matching
            ' entries in the other.
            sDataBase = Application.StartupPath & "\定额库\浙江水利安装.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '删除与"浙江水利安装.xdh"的"材料库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\浙江水利安装.xdh", "材料库", False, mGetString_mSst())

                '删除与"浙江水利安装.xdh"的"机械库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\浙江水利安装.xdh", "机械库", False, mGetString_mSst())
            End If

            sDataBase = Application.StartupPath & "\定额库\02部水建预补充.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '删除与"02部水建预补充.xdh"的"材料库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "材料库", False, mGetString_mSst())

                '删除与"02部水建预补充.xdh"的"机械库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "机械库", False, mGetString_mSst())

                '删除与"02部水建预补充.xdh"的"混凝土库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水建预补充.xdh", "混凝土库", False, mGetString_mSst())
            End If


            sDataBase = Application.StartupPath & "\定额库\02部水安装预算.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '删除与"02部水安装预算.xdh"的"材料库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "材料库", False, mGetString_mSst())

                '删除与"02部水安装预算.xdh"的"机械库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "机械库", False, mGetString_mSst())

                '删除与"02部水安装预算.xdh"的"混凝土库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\02部水安装预算.xdh", "混凝土库", False, mGetString_mSst())
            End If


            sDataBase = Application.StartupPath & "\定额库\浙江建筑.xdh"

            If (My.Computer.FileSystem.FileExists(sDataBase)) Then
                '删除与"浙江建筑.xdh"的"材料库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\浙江建筑.xdh", "材料库", False, mGetString_mSst())

                '删除与"浙江建筑.xdh"的"机械库"的链接
                DeleteLinkDataBaseTable(Application.StartupPath & "\定额库\浙江建筑.xdh", "机械库", False, mGetString_mSst())
            End If
        Catch ex As Exception
            ' As in Jlljb, one failure skips all later deletions and is reported only by message
            ' box.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the destination database with the given flag and password and closes it again; with no
    ''' handler here, a failed Open surfaces to the caller.
    ''' </summary>
    Function InfoLinkDataBaseTable(ByVal DesDataBasePathName As String, ByVal Security As Boolean, ByVal PassWord As String) As String
        '联接数据库的属性信息

        Dim mDataBase As Connection

        mDataBase = New Connection

        ' An empty password omits the Jet OLEDB:Database Password clause entirely instead of
        ' sending an empty value.
        If (PassWord = "") Then
            ' CStr turns the flag into "True" or "False"; with False and no password the string
            ' ends in ";Persist Security Info=False".
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security))
        Else
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security) & ";Jet OLEDB:Database Password=" & PassWord)
        End If
        ' No connection is kept between calls; every helper opens and closes its own.
        mDataBase.Close()
    End Function

    ''' <summary>
    ''' Opens the destination database with the same connection string pattern, so a missing file or
    ''' wrong password raises here, inside Jlljb's Try.
    ''' </summary>
    Function FindLinkDataBaseTable(ByVal DesDataBasePathName As String, ByVal DesDataTableName As String, ByVal Security As Boolean, ByVal PassWord As String) As Boolean
        '查找数据库中联接表

        Dim mDataBase As New Connection

        ''''连接数据库'''''
        If (PassWord = "") Then
            ' Same string as InfoLinkDataBaseTable builds for an empty password.
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security))
        Else
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security) & ";Jet OLEDB:Database Password=" & PassWord)
        End If
        mDataBase.Close()

    End Function

    ''' <summary>
    ''' The connection is opened on the destination database, using the destination password rather
    ''' than SourcePassword.
    ''' </summary>
    Function AddLinkDataBaseTable(ByVal DesDataBasePathName As String, ByVal DesDataTableName As String, ByVal Security As Boolean, ByVal PassWord As String, ByVal SourceDataBasePathName As String, ByVal SourceDataTableName As String, ByVal SourcePassword As String) As Boolean
        '加入数据库中联接表
        'DesDataTableName：设置联接数据表的表名
        'SourceDataTableName：设置联接数据表的表名

        Dim mDataBase As New Connection
        ''''连接数据库'''''
        If (PassWord = "") Then
            ' An empty PassWord gives the plain string; any other value is appended after "Jet
            ' OLEDB:Database Password=".
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security))

        Else
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security) & ";Jet OLEDB:Database Password=" & PassWord)

        End If
        ' Closed before returning, like the other helpers.
        mDataBase.Close()
    End Function

    ''' <summary>
    ''' Opens and closes the destination database in the same way as AddLinkDataBaseTable; DELljb
    ''' relies on it raising on failure to reach its message box.
    ''' </summary>
    Function DeleteLinkDataBaseTable(ByVal DesDataBasePathName As String, ByVal DesDataTableName As String, ByVal Security As Boolean, ByVal PassWord As String) As Boolean

        Dim mDataBase As New Connection
        ''''连接数据库'''''
        If (PassWord = "") Then
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security))

        Else
            ' The password is concatenated as is, so a value containing a semicolon would split
            ' the connection string.
            mDataBase.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DesDataBasePathName & ";Persist Security Info=" & CStr(Security) & ";Jet OLEDB:Database Password=" & PassWord)

        End If
        mDataBase.Close()

    End Function
End Module

' Stand-in for ADODB (COM) and the Jet/ACE engine behind it: the same objects over SQLite through Mono.Data.Sqlite.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.ADODB
    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum DataTypeEnum
        adInteger = 3
        adDouble = 5
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    ' Jet 连接串（Provider=…;Data Source=…;Extended Properties='…'）的解析与数据库文件的打开，ADODB 与 OleDb 共用。
    Friend NotInheritable Class JetLJ
        ' 把连接串拆成 键(小写)→值；值可用单引号或双引号括起（内含分号）。
        Shared Function JXLJC(ByVal ljc As String) As Dictionary(Of String, String)
            Dim zd As New Dictionary(Of String, String)
            Dim i As Integer = 0
            Do While i < ljc.Length
                Dim dh As Integer = ljc.IndexOf("="c, i)
                If dh < 0 Then Exit Do
                Dim j As String = ljc.Substring(i, dh - i).Trim().ToLower()
                i = dh + 1
                Do While i < ljc.Length AndAlso ljc(i) = " "c
                    i += 1
                Loop
                Dim z As String
                If i < ljc.Length AndAlso (ljc(i) = "'"c OrElse ljc(i) = """"c) Then
                    Dim w As Integer = ljc.IndexOf(ljc(i), i + 1)
                    If w < 0 Then w = ljc.Length
                    z = ljc.Substring(i + 1, w - i - 1)
                    i = ljc.IndexOf(";"c, w)
                Else
                    Dim w As Integer = ljc.IndexOf(";"c, i)
                    z = If(w < 0, ljc.Substring(i), ljc.Substring(i, w - i)).Trim()
                    i = w
                End If
                zd(j) = z
                If i < 0 Then Exit Do
                i += 1
            Loop
            Return zd
        End Function

        ' 连接串所指的文件：原样找不到时把 '\' 换成 '/'（Mono 下的真实路径）。
        Shared Function WJLJ(ByVal ljc As String) As String
            Dim zd = JXLJC(ljc)
            Dim lj As String = ""
            If zd.ContainsKey("data source") Then lj = zd("data source").Trim()
            If Not File.Exists(lj) AndAlso File.Exists(lj.Replace("\", "/")) Then lj = lj.Replace("\", "/")
            If Not File.Exists(lj) Then Throw New FileNotFoundException("找不到文件 '" & lj & "'。", lj)
            Return lj
        End Function

        ' 打开 SQLite 文件（Jet 的数据库密码不用）。
        Shared Function DKSQLite(ByVal ljc As String) As SqliteConnection
            Dim b As New SqliteConnectionStringBuilder()
            b.DataSource = WJLJ(ljc)
            b.FailIfMissing = True
            b.SyncMode = SynchronizationModes.Off
            b.DefaultTimeout = 30
            Dim cn As New SqliteConnection(b.ToString())
            cn.Open()
            Return cn
        End Function
    End Class

    Public Class Connection
        Friend Cn As SqliteConnection
        ' 在此连接上打开着的记录集：关闭连接时一并关闭（ADO 如此）。
        Friend JLJ As New List(Of Recordset)
        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As Integer
            Get
                Return If(Cn Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If Cn IsNot Nothing Then Throw New InvalidOperationException("对象打开时，不允许操作。")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Cn = JetLJ.DKSQLite(Me.ConnectionString)
        End Sub

        Public Sub Close()
            If Cn Is Nothing Then Throw New InvalidOperationException("对象关闭时，不允许操作。")
            For Each rs In JLJ.ToArray()
                rs.Close()
            Next
            Cn.Close()
            Cn = Nothing
        End Sub

        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            RecordsAffected = rs.ZX(Me, CommandText, Nothing, CursorTypeEnum.adOpenForwardOnly)
            Return rs
        End Function
    End Class

    Public Interface _Recordset
    End Interface

    ' 记录集：打开时把结果读全（Jet 静态游标那样），只读。
    Public Class Recordset
        Implements _Recordset
        Friend LM As New List(Of String)
        Friend HS As New List(Of Object())
        Friend WZ As Integer
        Private kq As Boolean
        Private lj As Connection
        Private yb As CursorTypeEnum
        Public ReadOnly Property Fields As Fields

        Public Sub New()
            Fields = New Fields(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(kq, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If TypeOf Source Is Command Then
                Dim ml As Command = Source
                ZX(ml.ActiveConnection, ml.CommandText, ml.Parameters, CursorType)
            Else
                ZX(ActiveConnection, CStr(Source), Nothing, CursorType)
            End If
        End Sub

        ' 执行 SQL；有结果列时记录集打开，否则（INSERT/UPDATE…）保持关闭。返回受影响的行数。
        Friend Function ZX(ByVal lj As Connection, ByVal sql As String, ByVal cs As Parameters, ByVal lx As CursorTypeEnum) As Integer
            If kq Then Throw New InvalidOperationException("对象打开时，不允许操作。")
            If lj Is Nothing OrElse lj.Cn Is Nothing Then Throw New InvalidOperationException("连接无法用于执行此操作。在此上下文中它可能已被关闭或无效。")
            LM.Clear()
            HS.Clear()
            WZ = 0
            yb = lx
            Using ml As New SqliteCommand(sql, lj.Cn)
                If cs IsNot Nothing Then
                    For Each c As Parameter In cs.LB
                        ml.Parameters.Add(New SqliteParameter() With {.Value = If(c.Value Is Nothing, DBNull.Value, c.Value)})
                    Next
                End If
                Using dq = ml.ExecuteReader()
                    If dq.FieldCount = 0 Then Return dq.RecordsAffected
                    For i = 0 To dq.FieldCount - 1
                        LM.Add(dq.GetName(i))
                    Next
                    Do While dq.Read()
                        Dim h(dq.FieldCount - 1) As Object
                        For i = 0 To dq.FieldCount - 1
                            Try
                                h(i) = dq.GetValue(i)
                            Catch ex As FormatException
                                ' 日期列里存的不是 ISO 格式的文本（如 2024/1/2）：原样给文本。
                                h(i) = dq.GetString(i)
                            End Try
                        Next
                        HS.Add(h)
                    Loop
                End Using
            End Using
            kq = True
            Me.lj = lj
            lj.JLJ.Add(Me)
            Return -1
        End Function

        Friend Sub JC()
            If Not kq Then Throw New InvalidOperationException("对象关闭时，不允许操作。")
        End Sub

        Public Sub Close()
            JC()
            kq = False
            If lj IsNot Nothing Then lj.JLJ.Remove(Me)
            lj = Nothing
            LM.Clear()
            HS.Clear()
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                JC()
                Return WZ >= HS.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                JC()
                Return WZ < 0 OrElse HS.Count = 0
            End Get
        End Property

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("BOF 或 EOF 中有一个为真，或者当前记录已被删除，所需的操作要求一个当前的记录。")
            WZ += 1
        End Sub

        ' 向前游标（未指定时即是）不知道行数，像 Jet 一样给 -1。
        Public ReadOnly Property RecordCount As Integer
            Get
                JC()
                Return If(yb <= CursorTypeEnum.adOpenForwardOnly, -1, HS.Count)
            End Get
        End Property
    End Class

    Public Class Fields
        Private rs As Recordset

        Friend Sub New(ByVal r As Recordset)
            rs = r
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                rs.JC()
                Return rs.LM.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                rs.JC()
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = rs.LM.FindIndex(Function(m) String.Equals(m, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Else
                    i = CInt(Index)
                End If
                If i < 0 OrElse i >= rs.LM.Count Then Throw New IndexOutOfRangeException("在对应所需名称或序数的集合中，未找到项目 '" & CStr(Index) & "'。")
                Return New Field(rs, i)
            End Get
        End Property
    End Class

    Public Class Field
        Private rs As Recordset
        Private xh As Integer

        Friend Sub New(ByVal r As Recordset, ByVal i As Integer)
            rs = r
            xh = i
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return rs.LM(xh)
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                If rs.EOF OrElse rs.BOF Then Throw New InvalidOperationException("BOF 或 EOF 中有一个为真，或者当前记录已被删除，所需的操作要求一个当前的记录。")
                Return rs.HS(rs.WZ)(xh)
            End Get
        End Property

        ' rs!名称 直接赋给文本时取其值（F_CLXZXT）。
        Public Shared Widening Operator CType(ByVal f As Field) As String
            Return CStr(f.Value)
        End Operator
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object
    End Class

    ' 参数按加入的顺序对应 SQL 里的 ?。
    Public Class Parameters
        Friend LB As New List(Of Parameter)

        Public Sub Append(ByVal Object1 As Object)
            LB.Add(Object1)
        End Sub
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = 0, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing) As Recordset
            Dim rs As New Recordset
            RecordsAffected = rs.ZX(ActiveConnection, CommandText, Parameters, CursorTypeEnum.adOpenForwardOnly)
            Return rs
        End Function
    End Class
End Namespace

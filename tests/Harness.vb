' Test harness: the program's forms live on one UI thread with a message loop; each test runs its steps there
' through UI.Run, and a timer on that thread answers the modal dialogs (message boxes included) that open.
Imports System.Threading
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("garvidor.Tests.ByName", "garvidor.Tests")>
<Assembly: TestCaseOrderer("garvidor.Tests.ByName", "garvidor.Tests")>

''' <summary>
''' The tests share the program's forms, one after another; xunit's own order follows a hash of the folder the
''' tests are built in, so they run by name instead, the same on every machine.
''' </summary>
Public Class ByName
    Implements ITestCollectionOrderer, Sdk.ITestCaseOrderer

    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of Abstractions.ITestCollection)) As IEnumerable(Of Abstractions.ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function

    Public Function OrderTestCases(Of T As Abstractions.ITestCase)(ByVal cases As IEnumerable(Of T)) As IEnumerable(Of T) Implements Sdk.ITestCaseOrderer.OrderTestCases
        Return cases.OrderBy(Function(c) c.TestMethod.Method.Name, StringComparer.Ordinal)
    End Function
End Class

Public Module UI
    Private ctx As Control
    ''' <summary>Answers for the next modal dialogs, in order; each gets the dialog and closes it.</summary>
    Public ReadOnly Answers As New Queue(Of Action(Of Form))
    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)

    Private Sub Ensure()
        If ctx IsNot Nothing Then Return
        LinkProgramFolder()
        Dim ready As New ManualResetEvent(False)
        Dim th As New Thread(Sub()
                                 ctx = New Control()
                                 ctx.CreateControl()
                                 Dim t As New System.Windows.Forms.Timer With {.Interval = 150}
                                 AddHandler t.Tick, AddressOf Answer
                                 t.Start()
                                 ready.Set()
                                 Application.Run()
                             End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.IsBackground = True
        th.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>
    ''' Under dotnet test the program's Application.StartupPath is the test host's folder, not the build output:
    ''' link the program folder's data (src/app, copied beside the tests) there, as it sits beside garvidor.exe.
    ''' </summary>
    Private Sub LinkProgramFolder()
        Dim bin = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Dim host = Application.StartupPath
        If bin = host Then Return
        Dim names = IO.Directory.GetDirectories(bin).Concat(IO.Directory.GetFiles(bin, "*.TXT")).Concat({IO.Path.Combine(bin, "qzhd.dll")})
        For Each name In names
            Process.Start("ln", "-sfn """ & name & """ """ & IO.Path.Combine(host, IO.Path.GetFileName(name)) & """").WaitForExit()
        Next
    End Sub

    ''' <summary>Runs a test's steps on the UI thread and hands back what they threw.</summary>
    Public Sub Run(ByVal steps As Action)
        Ensure()
        If Not ctx.InvokeRequired Then
            steps()
            Return
        End If
        Dim fault As Exception = Nothing
        Dim done = ctx.BeginInvoke(New Action(Sub()
                                                  Try
                                                      steps()
                                                  Catch ex As Exception
                                                      fault = ex
                                                  End Try
                                              End Sub))
        ' A step that never returns fails its test instead of holding up the whole run.
        If Not done.AsyncWaitHandle.WaitOne(120000) Then Throw New TimeoutException("The UI thread did not return in 120 s.")
        If fault IsNot Nothing Then Throw New Exception(fault.Message, fault)
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim text = MessageText(f)
            If text IsNot Nothing Then Messages.Add(text)
            If Answers.Count > 0 Then
                Answers.Dequeue()(f)
            Else
                f.DialogResult = If(text IsNot Nothing, DialogResult.OK, DialogResult.Cancel)
                f.Close()
            End If
            Return
        Next
    End Sub

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in a field), else Nothing.</summary>
    Public Function MessageText(ByVal f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fld Is Nothing Then Return Nothing
        Return CStr(fld.GetValue(f))
    End Function

    ''' <summary>Starts the main window behind the dongle check once, as My.Application does, and returns it.</summary>
    Public Function Main() As garvidor.FrmMAIN
        Dim m As garvidor.FrmMAIN = Nothing
        Run(Sub()
                garvidor.qzhd.Present = True
                m = garvidor.My.MyProject.Forms.FrmMAIN
                If Not m.Visible Then m.Show()
            End Sub)
        Return m
    End Function

    ''' <summary>
    ''' Starts the main window, copies the shipped sample project (SYSTEM\[01]浙江水利\示例工程\示例工程.qzp) to a
    ''' fresh temp path and opens it as 打开工程 does (Stpath, then dk.h → DKGC.MSBEL); returns that path.
    ''' </summary>
    Public Function OpenSample() As String
        Main()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-" & Guid.NewGuid().ToString("N") & ".qzp")
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "SYSTEM", "[01]浙江水利", "示例工程", "示例工程.qzp"), path)
        Run(Sub()
                garvidor.Stpath = path
                garvidor.dk.h()
                If Not garvidor.XMQDmovel Then Throw New Exception("示例工程 did not open: " & String.Join(" / ", Messages))
            End Sub)
        Return path
    End Function

    ''' <summary>
    ''' 新建工程 as the user goes through it: picks the 工作模式 folder and its template (the first row where none is
    ''' named) in F_KSCK and saves the copy at a fresh temp path, which the program opens; returns that path.
    ''' </summary>
    Public Function NewProject(ByVal mode As String, Optional ByVal template As String = Nothing) As String
        Dim m = Main()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "garvidor-" & Guid.NewGuid().ToString("N") & ".qzp")
        Answers.Enqueue(Sub(f) f.BeginInvoke(Sub()
                                                 Dim k = DirectCast(f, garvidor.F_KSCK)
                                                 k.TreeView1.SelectedNode = k.TreeView1.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = mode)
                                                 k.Grid1.Cell(If(template Is Nothing, 1, Enumerable.Range(1, k.Grid1.Rows - 1).First(Function(r) k.Grid1.Cell(r, 1).Text = template)), 1).SetFocus()
                                                 Answers.Enqueue(Pick(path))
                                                 k.Button2.PerformClick()
                                             End Sub))
        Run(Sub() m.新建工程ToolStripMenuItem.PerformClick())
        Return path
    End Function

    ''' <summary>
    ''' Answers the file dialog now open (alone or over another dialog) with the path lj: types it and clicks its
    ''' open/save button; where the dialog isn't open yet, it answers the next one.
    ''' </summary>
    Public Function Pick(ByVal lj As String) As Action(Of Form)
        Return Sub(f)
                   Dim g = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                   Dim fd = g.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(g)
                   If fd Is Nothing Then Answers.Enqueue(Pick(lj)) : Return
                   Dim t = GetType(FileDialog)
                   CType(t.GetField("fileNameComboBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fd), ComboBox).Text = lj
                   CType(t.GetField("openSaveButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fd), Button).PerformClick()
               End Sub
    End Function
End Module

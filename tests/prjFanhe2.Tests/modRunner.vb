' Runs every Public Sub of the test modules on the UI thread (under Xvfb), answers the program's
' message boxes, input boxes and modal forms, and ends with "N passed, N failed".
Module modRunner
    '服务器：stubs/里的饭否替身，及额度很小的另一个
    Public Const sStub As String = "http://127.0.0.1:18080/"
    Public Const sStubLimited As String = "http://127.0.0.1:18081/"
    '见到的消息框文字
    Public lstMsg As New List(Of String)
    '待用的回答：DialogResult给消息框，String给输入框，Action(Of Form)给其它模态窗口
    Public qAnswers As New Queue(Of Object)
    ''' <summary>
    ''' Forms already answered by doAnswer. Each modal form is handled once, even if it stays open,
    ''' and Main disposes all of them at the end; the list is never cleared between tests.
    ''' </summary>
    Private lstHandled As New List(Of Form)

    ''' <summary>
    ''' WinForms forms, modal dialogs and the Tick timer need a single-threaded UI thread.
    ''' </summary>
    <STAThread>
    Sub Main(ByVal args() As String)
        ' Exceptions raised on the UI thread while messages are pumped, such as in event handlers
        ' run by DoEvents, are recorded as messages instead of ending the run, so the next Check
        ' or WaitFor timeout shows them.
        AddHandler Application.ThreadException, Sub(s, e) lstMsg.Add("EXCEPTION: " & e.Exception.Message)
        ' Tick runs on the UI thread whenever messages are pumped, including inside a modal
        ' dialog's own loop, so doAnswer can close a dialog that the test method is blocked in.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, AddressOf doAnswer
        t.Start()
        Dim iPassed As Integer, iFailed As Integer
        ' Tests are the public methods declared directly on types whose names start with "test"
        ' and named J or R, two digits and an underscore, such as J07_Backup, run in name order;
        ' helpers like Login or Backup don't match.
        For Each m In GetType(modRunner).Assembly.GetTypes.Where(Function(x) x.Name.StartsWith("test")).SelectMany(Function(x) x.GetMethods.Where(Function(y) y.DeclaringType Is x And y.Name Like "[JR]##_*")).OrderBy(Function(x) x.Name)
            ' An optional argument keeps only methods whose names contain it, e.g. "J07" runs
            ' J07_Backup alone.
            If args.Length > 0 AndAlso Not m.Name.Contains(args(0)) Then Continue For
            ' Reset per test so LastMsg and leftover answers don't leak into the next one.
            lstMsg.Clear()
            qAnswers.Clear()
            Try
                m.Invoke(Nothing, Nothing)
                iPassed += 1
                Console.WriteLine("PASS " & m.Name)
            Catch ex As Exception
                iFailed += 1
                ' Invoke wraps a test's exception in TargetInvocationException; the innermost one
                ' carries the real message.
                Do While ex.InnerException IsNot Nothing
                    ex = ex.InnerException
                Loop
                ' Failed checks print only their message; any other exception adds its stack
                ' trace.
                Console.WriteLine("FAIL " & m.Name & ": " & ex.Message & If(TypeOf ex Is CheckException, "", vbLf & ex.ToString))
            End Try
        Next
        '先销毁已关闭的对话框，否则Mono在退出时销毁它们会出错
        For Each f As Form In lstHandled
            f.Dispose()
        Next
        Console.WriteLine(iPassed & " passed, " & iFailed & " failed")
        ' Any failure gives exit code 1. Environment.Exit ends the process even though forms still
        ' exist.
        Environment.Exit(If(iFailed = 0, 0, 1))
    End Sub

    ''' <summary>
    ''' The failure text appends every message box text seen in the current test, joined with " | ".
    ''' </summary>
    Public Sub Check(ByVal b As Boolean, ByVal sWhat As String)
        If Not b Then Throw New CheckException(sWhat & " (messages: " & String.Join(" | ", lstMsg) & ")")
    End Sub

    '处理消息，直到条件成立
    Public Sub WaitFor(ByVal f As Func(Of Boolean), Optional ByVal iSeconds As Integer = 30)
        Dim d As Date = Now.AddSeconds(iSeconds)
        Do Until f()
            If Now > d Then Throw New Exception("timed out (messages: " & String.Join(" | ", lstMsg) & ")")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Function LastMsg() As String
        Return If(lstMsg.Count = 0, "", lstMsg.Last)
    End Function

    '私有成员
    Public Function GetField(ByVal o As Object, ByVal sName As String) As Object
        ' Only the object's runtime type is searched, so private fields of base classes are not
        ' found; an unknown name fails on the Nothing result.
        Return o.GetType.GetField(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
    End Function

    Public Function CallPrivate(ByVal o As Object, ByVal sName As String, ByVal ParamArray a() As Object) As Object
        ' Takes the first non-public instance method with that name and argument count, so
        ' overloads with equal counts are not told apart.
        Return o.GetType.GetMethods(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            First(Function(m) m.Name = sName And m.GetParameters.Length = a.Length).Invoke(o, a)
    End Function

    '在窗口自己的线程上关闭（消息框可能来自后台线程）
    Private Sub doClose(ByVal f As Form, ByVal r As DialogResult)
        ' BeginInvoke queues the close, so doAnswer returns before the dialog actually closes.
        f.BeginInvoke(New Action(Sub()
                                     f.DialogResult = r
                                     f.Close()
                                 End Sub))
    End Sub

    ''' <summary>
    ''' Forms with a private msgbox_text field are treated as message boxes, forms with a TextBox as
    ''' input boxes; other modal forms are answered only by a queued Action.
    ''' </summary>
    Private Sub doAnswer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not f.Visible Or Not f.Modal Or lstHandled.Contains(f) Then Continue For
            lstHandled.Add(f)
            Dim fld = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Peek, not Dequeue: an answer is consumed only if it fits this kind of dialog,
            ' otherwise it waits for the next one.
            Dim a As Object = If(qAnswers.Count > 0, qAnswers.Peek, Nothing)
            If fld IsNot Nothing Then
                lstMsg.Add(fld.GetValue(f))
                ' With no DialogResult queued, the first button's result is used, e.g. OK on an OK
                ' box or Yes on a Yes/No box.
                If TypeOf a Is DialogResult Then qAnswers.Dequeue() Else a = CType(GetField(f, "buttons"), Button())(0).DialogResult
                doClose(f, a)
            ElseIf TypeOf a Is Action(Of Form) Then
                qAnswers.Dequeue()
                ' The Action gets the form on its own thread and must close it itself.
                f.BeginInvoke(a, f)
            ElseIf f.Controls.OfType(Of TextBox).Any Then
                If TypeOf a Is String Then qAnswers.Dequeue()
                ' A queued string is typed and confirmed with OK; without one the box is cancelled
                ' with empty text.
                f.Controls.OfType(Of TextBox).First.Text = If(TypeOf a Is String, a, "")
                doClose(f, If(TypeOf a Is String, DialogResult.OK, DialogResult.Cancel))
            End If
        Next
    End Sub
End Module

''' <summary>
''' Marks assertion failures so Main prints no stack trace for them.
''' </summary>
Public Class CheckException
    Inherits Exception
    Public Sub New(ByVal s As String)
        MyBase.New(s)
    End Sub
End Class

' The stand-in brick writes on the one standard output, and Windows Forms wants one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reads what the stand-in brick writes on standard output while a test runs.
''' </summary>
Friend NotInheritable Class RcxOutput
    Implements IDisposable

    Private ReadOnly _console As IO.TextWriter = Console.Out
    Private ReadOnly _writer As New IO.StringWriter()

    Public Sub New()
        Console.SetOut(_writer)
    End Sub

    ''' <summary>
    ''' The lines written since the last call.
    ''' </summary>
    Public Function Take() As String()
        Dim lines As String() = _writer.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        _writer.GetStringBuilder().Clear()
        Return lines
    End Function

    ''' <summary>
    ''' The motor powers written since the last call, as "A 8, C -8".
    ''' </summary>
    Public Function Motors() As String
        Return String.Join(", ", Take().Where(Function(l) l.StartsWith("RCX motor ")).Select(Function(l) l.Substring(10).Replace(" power", "")))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(_console)
    End Sub
End Class

Friend Module Gui
    ''' <summary>
    ''' Runs a control's protected On… method, as Windows Forms does when the event arrives.
    ''' </summary>
    Public Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, New Object() {e})
    End Sub

    ''' <summary>
    ''' Runs one tick of the form's timer.
    ''' </summary>
    Public Sub Tick(ByVal form As Form)
        Dim components As ComponentModel.IContainer = form.GetType().GetField("components", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)
        Dim timer As Timer = components.Components.OfType(Of Timer)().Single()
        GetType(Timer).GetMethod("OnTick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(timer, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs a message loop; once it is idle, takes the test's steps and closes every window,
    ''' which ends the loop.
    ''' </summary>
    Public Sub RunThenClose(ByVal run As Action, ByVal steps As Action)
        Dim failure As Exception = Nothing
        Dim idle As EventHandler = Nothing
        idle = Sub(sender, e)
                   RemoveHandler Application.Idle, idle
                   Try
                       steps()
                   Catch ex As Exception
                       failure = ex
                   End Try
                   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                       form.Close()
                   Next
               End Sub
        AddHandler Application.Idle, idle
        run()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub
End Module

''' <summary>
''' Runs each sample program's entry point and, once its message loop is idle, records the visible
''' window's title and visible control types. It then closes the windows to end the program and
''' checks the link lines the program wrote.
''' </summary>
Public Class StartTests
    <Theory>
    <InlineData(GetType(RemoteControlSampleVB.RemoteControlForm), "RCX Remote Control: Label", True)>
    <InlineData(GetType(MusicSampleVB.MusicForm), "MusicForm: PianoControl", False)>
    Public Sub ProgramShowsItsWindowAndEndsWhenItCloses(ByVal part As Type, ByVal window As String, ByVal closesLink As Boolean)
        Using rcx As New RcxOutput()
            Dim shown As String = Nothing
            RunThenClose(Sub() part.Assembly.EntryPoint.Invoke(Nothing, Nothing),
                         Sub()
                             Dim form As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Visible)
                             shown = form.Text & ": " & String.Join(" ", form.Controls.Cast(Of Control)().Where(Function(c) c.Visible).Select(Function(c) c.GetType().Name))
                         End Sub)

            Assert.Equal(window, shown)
            ' The first line must open the link, and only the remote control must end by closing
            ' it.
            Dim lines As String() = rcx.Take()
            Assert.Equal("RCX link opened on Usb1", lines.First())
            Assert.Equal(closesLink, lines.Last() = "RCX link closed")
        End Using
    End Sub
End Class

''' <summary>
''' Presses arrow keys on the remote-control form and ticks its timer, checking after each tick the
''' motor powers written to standard output and which direction picture shows. Keys are released
''' after each step, so the next step starts with none held.
''' </summary>
Public Class RemoteControlTests
    <Fact>
    Public Sub ArrowKeysDriveTheMotorsOnTheNextTick()
        Using rcx As New RcxOutput(), form As New RemoteControlSampleVB.RemoteControlForm()
            form.Show()
            ' Drops what showing the form wrote.
            rcx.Take()
            ' Reading the state takes the output, so each call sees only what was written since
            ' the last; for Up it reads "A 8, C 8: _upPictureBox".
            Dim state As Func(Of String) = Function() rcx.Motors() & ": " & String.Join(" ", form.Controls.OfType(Of PictureBox)().Where(Function(p) p.Visible).Select(Function(p) p.Name))
            Dim steps = {
                Tuple.Create({Keys.Up}, "A 8, C 8: _upPictureBox"),
                Tuple.Create({Keys.Up, Keys.Left}, "A 0, C 8: _upLeftPictureBox"),
                Tuple.Create({Keys.Up, Keys.Right}, "A 8, C 0: _upRightPictureBox"),
                Tuple.Create({Keys.Down}, "A -8, C -8: _downPictureBox"),
                Tuple.Create({Keys.Down, Keys.Left}, "A 0, C -8: _downLeftPictureBox"),
                Tuple.Create({Keys.Down, Keys.Right}, "A -8, C 0: _downRightPictureBox"),
                Tuple.Create({Keys.Left}, "A -8, C 8: _leftPictureBox"),
                Tuple.Create({Keys.Right}, "A 8, C -8: _rightPictureBox"),
                Tuple.Create(New Keys() {}, "A 0, C 0: "),
                Tuple.Create({Keys.Space}, ": ")}
            For Each [step] In steps
                For Each key In [step].Item1
                    Raise(form, "OnKeyDown", New KeyEventArgs(key))
                Next
                Tick(form)
                Assert.Equal([step].Item2, state())
                ' A held key, Up with Right among them, does not resend the same powers.
                Tick(form)
                ' Keeps the text from the colon on, so for Up the check is ": _upPictureBox" with
                ' no motor line.
                Assert.Equal([step].Item2.Substring([step].Item2.IndexOf(":"c)), state())
                For Each key In [step].Item1
                    Raise(form, "OnKeyUp", New KeyEventArgs(key))
                Next
            Next
        End Using
    End Sub
End Class

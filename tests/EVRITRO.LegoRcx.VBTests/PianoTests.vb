Public Class PianoTests
    Private Shared Function Tone(ByVal frequency As Integer) As String
        Return "RCX tone " & frequency & " Hz for 20"
    End Function

    ''' <summary>
    ''' Opens the piano window and returns what the brick is told while play runs on its keys.
    ''' </summary>
    Private Shared Function Played(ByVal play As Action(Of UserControl)) As String()
        Using rcx As New RcxOutput(), form As New MusicSampleVB.MusicForm()
            form.Show()
            rcx.Take()
            play(form.Controls.OfType(Of UserControl)().Single())
            Return rcx.Take()
        End Using
    End Function

    <Fact>
    Public Sub ClickOnAKeyPlaysItsNote()
        Dim tones As String() = Played(
            Sub(piano)
                Dim whiteKey As Double = piano.Width / 52
                Dim low As Integer = piano.Height - 5, top As Integer = 5
                ' At so many white keys from the left edge: the first key, across A4 (the 29th),
                ' the right third of A4's top, the left third of B4's top and of C5's top.
                For Each click In {Tuple.Create(0.5, low), Tuple.Create(28.1, low), Tuple.Create(28.5, low), Tuple.Create(28.9, low),
                                   Tuple.Create(28.9, top), Tuple.Create(29.1, top), Tuple.Create(30.1, top)}
                    Raise(piano, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, CInt(Fix(whiteKey * click.Item1)), click.Item2, 0))
                Next
            End Sub)

        Assert.Equal({Tone(28), Tone(440), Tone(440), Tone(440), Tone(466), Tone(466), Tone(523)}, tones)
    End Sub

    <Fact>
    Public Sub TypingPlaysTheTwoKeyboardRows()
        Dim tones As String() = Played(
            Sub(piano)
                For Each key In {Keys.Q, Keys.D2, Keys.OemCloseBrackets, Keys.D3, Keys.Z, Keys.Space}
                    Raise(piano, "OnKeyDown", New KeyEventArgs(key))
                Next
            End Sub)

        Assert.Equal({Tone(440), Tone(466), Tone(1319)}, tones)
    End Sub
End Class

' Draws a keyboard of 52 white keys and turns mouse clicks and key presses into PianoKeyPressed
' events. Paint and MouseDown share one geometry: each white key is a fifty-second of the width,
' and black keys fill the top three quarters, running from two thirds into one white key to a
' third into the next. MouseDown builds a note name from that geometry and parses it, while
' KeyDown maps fixed keys straight to notes.
Imports EVRITRO.LegoRcx

Public Class PianoControl

  Public Sub New()
    InitializeComponent()
  End Sub

#Region " Raise any notes chosen by the user "

  ' "X Key Pressed" Event Variables'
  Public Event PianoKeyPressed As PianoKeyPressedEventHandler
	' End "X Key Pressed" Event Variables
	Private Sub PianoControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
		' White index counts from 0 at the left, and tone 0 is A, so ToChar(65 + tone) gives the
		' letter; the +5 makes the octave number rise at each C. Example: a width of 1040 gives
		' keys 20 wide, and x=75 is index 3, octave (3+5)\7=1, tone 3, letter D.
		Dim WhiteWidth As Single = CType(Me.Width / 52, Single)
		Dim WhiteIndex As Integer = CType(Fix(e.X / WhiteWidth), Integer)
		Dim WhiteOctave As Integer = (WhiteIndex + 5) \ 7
		Dim WhiteTone As Integer = WhiteIndex Mod 7
		Dim PianoKey As String

		' Only the upper three quarters can hit a black key; octave 8 is reached only by the last
		' key, C8, which has no black neighbour.
		If (e.Y) < (Me.Height * 3) / 4 And WhiteOctave < 8 Then
			Dim OffsetInWhite As Integer = CType(Fix(e.X Mod WhiteWidth), Integer)
			' The right third lies under the black key after this one, named as this key's sharp;
			' B and E have none and give the white note. With x=75 the offset is 15, above 13.3,
			' so the name is D1Sharp.
			If OffsetInWhite > WhiteWidth * 2 / 3 Then
				Select Case WhiteTone
					Case 0, 2, 3, 5, 6
						PianoKey = String.Format("{0}{1}Sharp", System.Convert.ToChar(65 + WhiteTone) _
							, WhiteOctave)
					Case Else
						PianoKey = String.Format("{0}{1}", System.Convert.ToChar(65 + WhiteTone) _
							, WhiteOctave)
				End Select
			ElseIf OffsetInWhite < WhiteWidth * 1 / 3 And (WhiteOctave > 0 Or WhiteTone > 0) Then
				' The left third sits under the previous black key, named as this key's flat; C and
				' F have none and give the white note. Octave 0, tone 0 skips this.
				Select Case WhiteTone
					Case 0, 1, 3, 4, 6
						PianoKey = String.Format("{0}{1}Flat", System.Convert.ToChar(65 + WhiteTone) _
							, WhiteOctave)
					Case Else
						PianoKey = String.Format("{0}{1}", System.Convert.ToChar(65 + WhiteTone) _
							, WhiteOctave)
				End Select
			Else
				PianoKey = String.Format("{0}{1}", System.Convert.ToChar(65 + WhiteTone) _
					, WhiteOctave)
			End If
		Else
			PianoKey = String.Format("{0}{1}", System.Convert.ToChar(65 + WhiteTone) _
				, WhiteOctave)
		End If
		' The built name must match an RcxNote member, or Enum.Parse throws an ArgumentException.
		Dim key As RcxNote = CType([Enum].Parse(GetType(RcxNote), PianoKey), RcxNote)

    ' Raise 1 KeyPressed event'
    RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(key))
    ' Raise 1 KeyPressed event
  End Sub
  Private Sub PianoControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Letter-row keys (Q to P and the brackets) give white notes and number-row keys (digits,
    ' minus, plus) give the black notes between them, from A4 to E6; other keys raise nothing.
    Select Case e.KeyCode

      Case Keys.Q
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.A4))
      Case Keys.D2
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.ASharp4))
      Case Keys.W
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.B4))
      Case Keys.E
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.C5))
      Case Keys.D4
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.CSharp5))
      Case Keys.R
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.D5))
      Case Keys.D5
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.DSharp5))
      Case Keys.T
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.E5))
      Case Keys.Y
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.F5))
      Case Keys.D7
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.FSharp5))
      Case Keys.U
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.G5))
      Case Keys.D8
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.GSharp5))
      Case Keys.I
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.A5))
      Case Keys.D9
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.ASharp5))
      Case Keys.O
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.B5))
      Case Keys.P
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.C6))
      Case Keys.OemMinus

        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.CSharp6))

      Case Keys.OemOpenBrackets
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.D6))
      Case Keys.Oemplus
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.DSharp6))
      Case Keys.OemCloseBrackets
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(RcxNote.E6))
    End Select
  End Sub

#End Region
#Region " Draw the piano keys "
  Private Sub PianoControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    Dim WhiteWidth As Single = CType(Me.Width / 52, Single)
    e.Graphics.FillRectangle(Brushes.White, 0, 0, Me.Width - 1, Me.Height - 1)
    e.Graphics.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)
    For WhiteIndex As Integer = 0 To 52
      e.Graphics.DrawLine(Pens.Black, WhiteWidth * WhiteIndex, 0, WhiteWidth * WhiteIndex, Me.Height)
      If WhiteIndex <> 51 Then
        ' Here tone 0 is C, unlike the A-based tone in MouseDown; cases 0, 1, 3, 4, 5 are C, D, F,
        ' G, A, the white keys followed by a black one, and index 51 (C8) is skipped.
        Select Case (WhiteIndex + 5) Mod 7
          Case 0, 1, 3, 4, 5
            e.Graphics.FillRectangle(Brushes.Black, WhiteWidth * WhiteIndex + WhiteWidth * 2 / 3, 0, WhiteWidth * 2 / 3, CInt(Me.Height * 3 / 4))
        End Select
      End If
    Next
  End Sub
#End Region
#Region " Redraw the control whenever it is resized "
        Private Sub PianoControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    ' Invalidate makes Paint run again, which recomputes the key width from the new size.
    Me.Invalidate()

  End Sub
#End Region
End Class

''' <summary>
''' Carries the chosen note to PianoKeyPressed handlers; the note is fixed at construction.
''' </summary>
Public Class PianoKeyPressedEventArgs

  Private _key As RcxNote
  Public ReadOnly Property Key() As RcxNote
    Get
      Return _key
    End Get
  End Property
  Public Sub New(ByVal key As RcxNote)
    _key = key
  End Sub
End Class

#Region " Piano Key Found Event Definitions "
'Declare Events'
Public Delegate Sub PianoKeyPressedEventHandler(ByVal sender As Object, ByVal e As PianoKeyPressedEventArgs)
#End Region

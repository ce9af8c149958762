' Drives motor A and motor C of an RCX from the arrow keys on a Windows form. The key down and key
' up handlers only record which arrows are held, in four flags. A timer tick reads those flags,
' picks one of nine movement cases, sets both motor powers and shows the matching arrow picture
' while hiding the others. Motor powers are written only when they differ from the case's target,
' so a held key does not resend the same setting on every tick.
Imports EVRITRO.LegoRcx

''' <summary>
''' Represents the Form used to control the RCX.
''' </summary>
Partial Public Class RemoteControlForm
    Inherits System.Windows.Forms.Form

    Private _rcx As Rcx
    ''' <summary>
    ''' Magnitude for every nonzero motor setting; reverse uses its negation, so with 8 the reverse
    ''' power is -8.
    ''' </summary>
    Private _rcxPower As Integer = 8
    ''' <summary>
    ''' These flags are set by KeyDown, cleared by KeyUp and read only by the timer tick, which
    ''' turns them into motor commands.
    ''' </summary>
    Private _leftDown As Boolean = False
    Private _rightDown As Boolean = False
    Private _upDown As Boolean = False
    Private _downDown As Boolean = False

    ''' <summary>
    ''' The main entry point for the Form.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(My.Forms.RemoteControlForm)
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Passing Nothing matches no picture box, so every arrow starts hidden.
        ShowArrow(Nothing)
        _rcx = New Rcx
        'Add any initialization after the InitializeComponents() call
    End Sub

    ''' <summary>
    ''' Sets if an arrow should be displayed or not.
    ''' </summary>
    ''' <param name="pictureBoxControl"></param>
    Private Sub ShowArrow(ByVal pictureBoxControl As PictureBox)
        ' Only direct children of the form are visited, so a picture box nested inside another
        ' container is neither shown nor hidden.
        For Each someControl As Control In Me.Controls
            If TypeOf (someControl) Is PictureBox Then
                If someControl Is pictureBoxControl Then
                    someControl.Show()
                Else
                    someControl.Hide()
                End If
            End If
        Next
    End Sub

    Private Sub RemoteControlForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Any other key leaves all four flags unchanged.
        Select Case e.KeyCode
            Case Keys.Left
                _leftDown = True
            Case Keys.Right
                _rightDown = True
            Case Keys.Up
                _upDown = True
            Case Keys.Down
                _downDown = True
        End Select

    End Sub

    Private Sub RemoteControlForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.Left
                _leftDown = False
            Case Keys.Right
                _rightDown = False
            Case Keys.Up
                _upDown = False
            Case Keys.Down
                _downDown = False
        End Select

    End Sub

    ''' <summary>
    ''' Up is checked before Down, and both before Left or Right alone; for example, Up, Down and
    ''' Left held together give the up-left case.
    ''' </summary>
    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        If _upDown Then
            ' A turn while moving stops one motor and drives the other: up-left gives A 0 and C 8.
            If _leftDown Then
                ' The check compares the current powers with the target, so the arrow and powers
                ' are set once when the case changes.
                If _rcx.MotorA.Power <> 0 Or _rcx.MotorC.Power <> _rcxPower Then
                    ShowArrow(_upLeftPictureBox)
                    _rcx.MotorA.Power = 0
                    _rcx.MotorC.Power = _rcxPower
                End If
            ElseIf _rightDown Then
                If _rcx.MotorA.Power <> _rcxPower Or _rcx.MotorC.Power <> 0 Then
                    ShowArrow(_upRightPictureBox)
                    _rcx.MotorA.Power = _rcxPower
                    _rcx.MotorC.Power = 0
                End If
            Else
                If _rcx.MotorA.Power <> _rcxPower Or _rcx.MotorC.Power <> _rcxPower Then
                    ShowArrow(_upPictureBox)
                    _rcx.MotorA.Power = _rcxPower
                    _rcx.MotorC.Power = _rcxPower
                End If
            End If
        ElseIf _downDown Then
            If _leftDown Then
                If _rcx.MotorA.Power <> 0 Or _rcx.MotorC.Power <> -_rcxPower Then
                    ShowArrow(_downLeftPictureBox)
                    _rcx.MotorA.Power = 0
                    _rcx.MotorC.Power = -_rcxPower
                End If
            ElseIf _rightDown Then
                If _rcx.MotorA.Power <> -_rcxPower Or _rcx.MotorC.Power <> 0 Then
                    ShowArrow(_downRightPictureBox)
                    _rcx.MotorA.Power = -_rcxPower
                    _rcx.MotorC.Power = 0
                End If
            Else
                If _rcx.MotorA.Power <> -_rcxPower Or _rcx.MotorC.Power <> -_rcxPower Then
                    ShowArrow(_downPictureBox)
                    _rcx.MotorA.Power = -_rcxPower
                    _rcx.MotorC.Power = -_rcxPower
                End If
            End If
        ElseIf _leftDown Then
            ' Left alone spins in place, with A at -8 and C at 8; Right mirrors this.
            If _rcx.MotorA.Power <> -_rcxPower Or _rcx.MotorC.Power <> _rcxPower Then
                ShowArrow(_leftPictureBox)
                _rcx.MotorA.Power = -_rcxPower
                _rcx.MotorC.Power = _rcxPower
            End If
        ElseIf _rightDown Then
            If _rcx.MotorA.Power <> _rcxPower Or _rcx.MotorC.Power <> -_rcxPower Then
                ShowArrow(_rightPictureBox)
                _rcx.MotorA.Power = _rcxPower
                _rcx.MotorC.Power = -_rcxPower
            End If
        Else
            ' With no arrow held, both motors stop and all arrows are hidden, once after the last
            ' key is released.
            If _rcx.MotorA.Power <> 0 Or _rcx.MotorC.Power <> 0 Then
                ShowArrow(Nothing)
                _rcx.MotorA.Power = 0
                _rcx.MotorC.Power = 0
            End If
        End If
    End Sub
End Class

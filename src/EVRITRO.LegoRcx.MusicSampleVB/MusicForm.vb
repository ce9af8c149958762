' Opens a connection to an RCX on the first USB port when the window is built, then plays the
' matching frequency for every note the embedded piano control reports.
Imports EVRITRO.LegoRcx

Public Class MusicForm
  Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

	Private _rcx As Rcx


	<System.STAThread()> _
	Public Shared Sub Main()
		System.Windows.Forms.Application.Run(New MusicForm())
	End Sub

	Public Sub New()
		InitializeComponent()

		_rcx = New Rcx()
		_rcx.Connect(RcxPort.Usb1)
	End Sub

#End Region

#Region " Indicate the current RCX tone "
	Private Sub PianoControl1_PianoKeyPressed(ByVal sender As Object, ByVal e As PianoKeyPressedEventArgs) Handles PianoControl1.PianoKeyPressed

		_rcx.PlayTone(RcxNoteConverter.ConvertToFrequency(e.Key), 20)
  End Sub
#End Region
End Class

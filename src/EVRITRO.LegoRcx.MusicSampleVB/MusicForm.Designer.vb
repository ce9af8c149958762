Partial Class MusicForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PianoControl1 As PianoControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PianoControl1 = New PianoControl
        Me.SuspendLayout()
        '
        'PianoControl1
        '
        Me.PianoControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PianoControl1.Location = New System.Drawing.Point(0, 0)
        Me.PianoControl1.Name = "PianoControl1"
        Me.PianoControl1.Size = New System.Drawing.Size(664, 70)
        Me.PianoControl1.TabIndex = 0
        '
        'MusicForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 70)
        Me.Controls.Add(Me.PianoControl1)
        Me.Name = "MusicForm"
        Me.Text = "MusicForm"
        Me.ResumeLayout(False)

    End Sub

End Class

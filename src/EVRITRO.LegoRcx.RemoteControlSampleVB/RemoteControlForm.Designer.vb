Partial Public Class RemoteControlForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Responsible for disposing this Form.
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        '
        'Close the connection to the Rcx
        '
        _rcx.Dispose()

        '
        'Default Designer code for dispose
        '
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RemoteControlForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me._upPictureBox = New System.Windows.Forms.PictureBox
        Me._downPictureBox = New System.Windows.Forms.PictureBox
        Me._leftPictureBox = New System.Windows.Forms.PictureBox
        Me._rightPictureBox = New System.Windows.Forms.PictureBox
        Me._upRightPictureBox = New System.Windows.Forms.PictureBox
        Me._downRightPictureBox = New System.Windows.Forms.PictureBox
        Me._downLeftPictureBox = New System.Windows.Forms.PictureBox
        Me._upLeftPictureBox = New System.Windows.Forms.PictureBox
        Me._timer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Use the arrow keys on the keyboard to control the RCX."
        '
        '_upPictureBox
        '
        Me._upPictureBox.Image = CType(resources.GetObject("_upPictureBox.Image"), System.Drawing.Image)
        Me._upPictureBox.Location = New System.Drawing.Point(119, 61)
        Me._upPictureBox.Name = "_upPictureBox"
        Me._upPictureBox.Size = New System.Drawing.Size(52, 52)
        Me._upPictureBox.TabIndex = 1
        Me._upPictureBox.TabStop = False
        '
        '_downPictureBox
        '
        Me._downPictureBox.Image = CType(resources.GetObject("_downPictureBox.Image"), System.Drawing.Image)
        Me._downPictureBox.Location = New System.Drawing.Point(119, 178)
        Me._downPictureBox.Name = "_downPictureBox"
        Me._downPictureBox.Size = New System.Drawing.Size(52, 52)
        Me._downPictureBox.TabIndex = 1
        Me._downPictureBox.TabStop = False
        '
        '_leftPictureBox
        '
        Me._leftPictureBox.Image = CType(resources.GetObject("_leftPictureBox.Image"), System.Drawing.Image)
        Me._leftPictureBox.Location = New System.Drawing.Point(60, 120)
        Me._leftPictureBox.Name = "_leftPictureBox"
        Me._leftPictureBox.Size = New System.Drawing.Size(52, 52)
        Me._leftPictureBox.TabIndex = 1
        Me._leftPictureBox.TabStop = False
        '
        '_rightPictureBox
        '
        Me._rightPictureBox.Image = CType(resources.GetObject("_rightPictureBox.Image"), System.Drawing.Image)
        Me._rightPictureBox.Location = New System.Drawing.Point(177, 119)
        Me._rightPictureBox.Name = "_rightPictureBox"
        Me._rightPictureBox.Size = New System.Drawing.Size(52, 52)
        Me._rightPictureBox.TabIndex = 1
        Me._rightPictureBox.TabStop = False
        '
        '_upRightPictureBox
        '
        Me._upRightPictureBox.Image = CType(resources.GetObject("_upRightPictureBox.Image"), System.Drawing.Image)
        Me._upRightPictureBox.Location = New System.Drawing.Point(159, 76)
        Me._upRightPictureBox.Name = "_upRightPictureBox"
        Me._upRightPictureBox.Size = New System.Drawing.Size(56, 56)
        Me._upRightPictureBox.TabIndex = 1
        Me._upRightPictureBox.TabStop = False
        '
        '_downRightPictureBox
        '
        Me._downRightPictureBox.Image = CType(resources.GetObject("_downRightPictureBox.Image"), System.Drawing.Image)
        Me._downRightPictureBox.Location = New System.Drawing.Point(159, 159)
        Me._downRightPictureBox.Name = "_downRightPictureBox"
        Me._downRightPictureBox.Size = New System.Drawing.Size(56, 56)
        Me._downRightPictureBox.TabIndex = 1
        Me._downRightPictureBox.TabStop = False
        '
        '_downLeftPictureBox
        '
        Me._downLeftPictureBox.Image = CType(resources.GetObject("_downLeftPictureBox.Image"), System.Drawing.Image)
        Me._downLeftPictureBox.Location = New System.Drawing.Point(75, 159)
        Me._downLeftPictureBox.Name = "_downLeftPictureBox"
        Me._downLeftPictureBox.Size = New System.Drawing.Size(56, 56)
        Me._downLeftPictureBox.TabIndex = 1
        Me._downLeftPictureBox.TabStop = False
        '
        '_upLeftPictureBox
        '
        Me._upLeftPictureBox.Image = CType(resources.GetObject("_upLeftPictureBox.Image"), System.Drawing.Image)
        Me._upLeftPictureBox.Location = New System.Drawing.Point(76, 76)
        Me._upLeftPictureBox.Name = "_upLeftPictureBox"
        Me._upLeftPictureBox.Size = New System.Drawing.Size(56, 56)
        Me._upLeftPictureBox.TabIndex = 1
        Me._upLeftPictureBox.TabStop = False
        '
        '_timer
        '
        Me._timer.Enabled = True
        '
        'RemoteControlForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me._downRightPictureBox)
        Me.Controls.Add(Me._upRightPictureBox)
        Me.Controls.Add(Me._upLeftPictureBox)
        Me.Controls.Add(Me._downLeftPictureBox)
        Me.Controls.Add(Me._upPictureBox)
        Me.Controls.Add(Me._downPictureBox)
        Me.Controls.Add(Me._leftPictureBox)
        Me.Controls.Add(Me._rightPictureBox)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "RemoteControlForm"
        Me.Text = "RCX Remote Control"
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _upPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _downPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _leftPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _rightPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _upRightPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _downRightPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _downLeftPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _upLeftPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _timer As System.Windows.Forms.Timer
End Class

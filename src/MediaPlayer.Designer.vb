Partial Class MediaPlayer

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MediaPlayer))
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.TimerMediaTime = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSeekDelay = New System.Windows.Forms.Timer(Me.components)
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(0, 0)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(304, 150)
        Me.AxWindowsMediaPlayer1.TabIndex = 0
        '
        'TimerMediaTime
        '
        Me.TimerMediaTime.Interval = 30
        '
        'TimerSeekDelay
        '
        Me.TimerSeekDelay.Interval = END_SEEK_DELAY
        '
        'MediaPlayer
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.Size = New System.Drawing.Size(304, 150)
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents TimerMediaTime As System.Windows.Forms.Timer
    Friend WithEvents TimerSeekDelay As System.Windows.Forms.Timer

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MediaPlayerBar
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DurationLabel = New System.Windows.Forms.Label()
        Me.CurrentLabel = New System.Windows.Forms.Label()
        Me.TimerCursorLocation = New System.Windows.Forms.Timer(Me.components)
        Me.StopButton = New System.Windows.Forms.Button()
        Me.PlayButton = New System.Windows.Forms.Button()
        Me.IconMute = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerPanelVisibility = New System.Windows.Forms.Timer(Me.components)
        Me.TimerOpacity = New System.Windows.Forms.Timer(Me.components)
        Me.SliderBarAudio = New SliderBar()
        Me.SliderBarVideo = New SliderBar()
        Me.SuspendLayout()
        '
        'DurationLabel
        '
        Me.DurationLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DurationLabel.Location = New System.Drawing.Point(440, 8)
        Me.DurationLabel.Name = "DurationLabel"
        Me.DurationLabel.Size = New System.Drawing.Size(50, 13)
        Me.DurationLabel.TabIndex = 97
        Me.DurationLabel.Text = "00:00:00"
        Me.DurationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrentLabel
        '
        Me.CurrentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CurrentLabel.AutoSize = True
        Me.CurrentLabel.Location = New System.Drawing.Point(5, 8)
        Me.CurrentLabel.Name = "CurrentLabel"
        Me.CurrentLabel.Size = New System.Drawing.Size(49, 13)
        Me.CurrentLabel.TabIndex = 98
        Me.CurrentLabel.Text = "00:00:00"
        Me.CurrentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerCursorLocation
        '
        Me.TimerCursorLocation.Enabled = True
        Me.TimerCursorLocation.Interval = 10
        '
        'StopButton
        '
        Me.StopButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StopButton.BackgroundImage = Global.My.Resources.Resources.PlayerStop
        Me.StopButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.StopButton.Location = New System.Drawing.Point(36, 26)
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Size = New System.Drawing.Size(24, 24)
        Me.StopButton.TabIndex = 4
        Me.StopButton.UseVisualStyleBackColor = True
        '
        'PlayButton
        '
        Me.PlayButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlayButton.BackgroundImage = Global.My.Resources.Resources.PlayerPlay
        Me.PlayButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlayButton.Location = New System.Drawing.Point(6, 26)
        Me.PlayButton.Name = "PlayButton"
        Me.PlayButton.Size = New System.Drawing.Size(24, 24)
        Me.PlayButton.TabIndex = 3
        Me.PlayButton.UseVisualStyleBackColor = True
        '
        'IconMute
        '
        Me.IconMute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IconMute.BackgroundImage = Global.My.Resources.Resources.Sound
        Me.IconMute.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.IconMute.Location = New System.Drawing.Point(103, 26)
        Me.IconMute.Name = "IconMute"
        Me.IconMute.Size = New System.Drawing.Size(24, 24)
        Me.IconMute.TabIndex = 103
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'TimerPanelVisibility
        '
        Me.TimerPanelVisibility.Enabled = True
        Me.TimerPanelVisibility.Interval = 3000
        '
        'TimerOpacity
        '
        Me.TimerOpacity.Interval = 50
        '
        'SliderBarAudio
        '
        Me.SliderBarAudio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SliderBarAudio.BackColor = System.Drawing.Color.Transparent
        Me.SliderBarAudio.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.SliderBarAudio.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SliderBarAudio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(123, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.SliderBarAudio.Location = New System.Drawing.Point(128, 28)
        Me.SliderBarAudio.Minimum = 0
        Me.SliderBarAudio.Name = "SliderBarAudio"
        Me.SliderBarAudio.Size = New System.Drawing.Size(100, 18)
        Me.SliderBarAudio.TabIndex = 101
        Me.SliderBarAudio.TickColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.SliderBarAudio.TickHeight = 4
        Me.SliderBarAudio.ToolTipText = ""
        Me.SliderBarAudio.TrackerColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.SliderBarAudio.TrackerSize = New System.Drawing.Size(14, 14)
        Me.SliderBarAudio.TrackLineColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.SliderBarAudio.Value = 0
        '
        'SliderBarVideo
        '
        Me.SliderBarVideo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SliderBarVideo.BackColor = System.Drawing.Color.Transparent
        Me.SliderBarVideo.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.SliderBarVideo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SliderBarVideo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(123, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.SliderBarVideo.Location = New System.Drawing.Point(60, 4)
        Me.SliderBarVideo.Minimum = 0
        Me.SliderBarVideo.Name = "SliderBarVideo"
        Me.SliderBarVideo.Size = New System.Drawing.Size(372, 20)
        Me.SliderBarVideo.TabIndex = 100
        Me.SliderBarVideo.TickColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.SliderBarVideo.TickHeight = 4
        Me.SliderBarVideo.ToolTipText = ""
        Me.SliderBarVideo.TrackerColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.SliderBarVideo.TrackerSize = New System.Drawing.Size(16, 16)
        Me.SliderBarVideo.TrackLineColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.SliderBarVideo.Value = 0
        '
        'MediaPlayerBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(495, 54)
        Me.Controls.Add(Me.IconMute)
        Me.Controls.Add(Me.SliderBarAudio)
        Me.Controls.Add(Me.SliderBarVideo)
        Me.Controls.Add(Me.CurrentLabel)
        Me.Controls.Add(Me.DurationLabel)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.PlayButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MediaPlayerBar"
        Me.Opacity = Global.MediaPlayerBar.PANEL_OPACITY
        Me.ShowInTaskbar = False
        Me.Text = "MediaPlayerBar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PlayButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents DurationLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentLabel As System.Windows.Forms.Label
    Friend WithEvents SliderBarVideo As SliderBar
    Friend WithEvents SliderBarAudio As SliderBar
    Friend WithEvents TimerCursorLocation As System.Windows.Forms.Timer
    Private WithEvents IconMute As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TimerPanelVisibility As System.Windows.Forms.Timer
    Friend WithEvents TimerOpacity As System.Windows.Forms.Timer
End Class

Partial Class DialogConversionProgress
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogConversionProgress))
        Me.LabelCurrent = New System.Windows.Forms.Label()
        Me.ExportBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.LabelInfo = New System.Windows.Forms.Label()
        Me.PictureBoxDeviceConnectionStatus = New System.Windows.Forms.PictureBox()
        Me.ProgressBar1 = New ProgressBarText()
        CType(Me.PictureBoxDeviceConnectionStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelCurrent
        '
        Me.LabelCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCurrent.AutoEllipsis = True
        Me.LabelCurrent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCurrent.ForeColor = System.Drawing.Color.Black
        Me.LabelCurrent.Location = New System.Drawing.Point(15, 64)
        Me.LabelCurrent.Name = "LabelCurrent"
        Me.LabelCurrent.Size = New System.Drawing.Size(428, 13)
        Me.LabelCurrent.TabIndex = 142
        Me.LabelCurrent.Text = "?"
        Me.LabelCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExportBackgroundWorker
        '
        Me.ExportBackgroundWorker.WorkerSupportsCancellation = True
        '
        'LabelInfo
        '
        Me.LabelInfo.AutoSize = True
        Me.LabelInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelInfo.ForeColor = System.Drawing.Color.Black
        Me.LabelInfo.Location = New System.Drawing.Point(72, 14)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(15, 16)
        Me.LabelInfo.TabIndex = 143
        Me.LabelInfo.Text = "?"
        Me.LabelInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBoxDeviceConnectionStatus
        '
        Me.PictureBoxDeviceConnectionStatus.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBoxDeviceConnectionStatus.BackgroundImage = Global.My.Resources.Resources.Update_128
        Me.PictureBoxDeviceConnectionStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBoxDeviceConnectionStatus.Location = New System.Drawing.Point(15, 9)
        Me.PictureBoxDeviceConnectionStatus.Name = "PictureBoxDeviceConnectionStatus"
        Me.PictureBoxDeviceConnectionStatus.Size = New System.Drawing.Size(42, 42)
        Me.PictureBoxDeviceConnectionStatus.TabIndex = 144
        Me.PictureBoxDeviceConnectionStatus.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProgressBar1.ForeColor = System.Drawing.Color.Black
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 91)
        Me.ProgressBar1.MarqueeAnimationSpeed = 10
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(428, 21)
        Me.ProgressBar1.TabIndex = 141
        '
        'DialogConversionProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(455, 140)
        Me.Controls.Add(Me.PictureBoxDeviceConnectionStatus)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.LabelCurrent)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogConversionProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DialogProgress"
        CType(Me.PictureBoxDeviceConnectionStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelCurrent As Label
    Friend WithEvents ProgressBar1 As ProgressBarText
    Friend WithEvents ExportBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents LabelInfo As Label
    Friend WithEvents PictureBoxDeviceConnectionStatus As System.Windows.Forms.PictureBox
End Class

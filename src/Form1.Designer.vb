<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    'Peut être modifié à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelConnected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDownloadFileName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBarDownload = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabelDownloadSpeed = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelTrackManager1 = New PanelTrackManager()
        Me.PanelDataPerf1 = New PanelDataPerf()
        Me.PanelVideoPerf1 = New PanelVideoPerf()
        Me.ToolStripPanels = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonTrackManager = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataPerf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonVideoPerf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPanels.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelConnected, Me.ToolStripStatusLabelDownloadFileName, Me.ToolStripProgressBarDownload, Me.ToolStripStatusLabelDownloadSpeed})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 526)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1084, 22)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelConnected
        '
        Me.ToolStripStatusLabelConnected.Name = "ToolStripStatusLabelConnected"
        Me.ToolStripStatusLabelConnected.Size = New System.Drawing.Size(604, 17)
        Me.ToolStripStatusLabelConnected.Spring = True
        Me.ToolStripStatusLabelConnected.Text = "Status connexion 3DMS"
        Me.ToolStripStatusLabelConnected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabelDownloadFileName
        '
        Me.ToolStripStatusLabelDownloadFileName.Name = "ToolStripStatusLabelDownloadFileName"
        Me.ToolStripStatusLabelDownloadFileName.Size = New System.Drawing.Size(193, 17)
        Me.ToolStripStatusLabelDownloadFileName.Text = "Dimanche 25 decembre 2016 16h40"
        Me.ToolStripStatusLabelDownloadFileName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripProgressBarDownload
        '
        Me.ToolStripProgressBarDownload.Name = "ToolStripProgressBarDownload"
        Me.ToolStripProgressBarDownload.Size = New System.Drawing.Size(200, 16)
        '
        'ToolStripStatusLabelDownloadSpeed
        '
        Me.ToolStripStatusLabelDownloadSpeed.AutoSize = False
        Me.ToolStripStatusLabelDownloadSpeed.Name = "ToolStripStatusLabelDownloadSpeed"
        Me.ToolStripStatusLabelDownloadSpeed.Size = New System.Drawing.Size(70, 17)
        Me.ToolStripStatusLabelDownloadSpeed.Text = "1000 Kb/s"
        Me.ToolStripStatusLabelDownloadSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelTrackManager1
        '
        Me.PanelTrackManager1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTrackManager1.Location = New System.Drawing.Point(0, 0)
        Me.PanelTrackManager1.Name = "PanelTrackManager1"
        Me.PanelTrackManager1.Size = New System.Drawing.Size(1084, 526)
        Me.PanelTrackManager1.TabIndex = 5
        '
        'PanelDataPerf1
        '
        Me.PanelDataPerf1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDataPerf1.Name = "PanelDataPerf1"
        Me.PanelDataPerf1.TabIndex = 6
        Me.PanelDataPerf1.Visible = False
        '
        'PanelVideoPerf1
        '
        Me.PanelVideoPerf1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelVideoPerf1.Name = "PanelVideoPerf1"
        Me.PanelVideoPerf1.TabIndex = 8
        Me.PanelVideoPerf1.Visible = False
        '
        'ToolStripPanels
        '
        Me.ToolStripPanels.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripPanels.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPanels.ImageScalingSize = New System.Drawing.Size(40, 40)
        Me.ToolStripPanels.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonTrackManager, Me.ToolStripButtonDataPerf, Me.ToolStripButtonVideoPerf})
        Me.ToolStripPanels.Name = "ToolStripPanels"
        Me.ToolStripPanels.TabIndex = 9
        '
        'ToolStripButtonTrackManager
        '
        Me.ToolStripButtonTrackManager.Checked = True
        Me.ToolStripButtonTrackManager.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonTrackManager.Image = Global.My.Resources.Resources.Track_40
        Me.ToolStripButtonTrackManager.Name = "ToolStripButtonTrackManager"
        Me.ToolStripButtonTrackManager.Text = "Circuits"
        '
        'ToolStripButtonDataPerf
        '
        Me.ToolStripButtonDataPerf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataPerf.Image = Global.My.Resources.Resources.Analisys_40
        Me.ToolStripButtonDataPerf.Name = "ToolStripButtonDataPerf"
        Me.ToolStripButtonDataPerf.Text = "Analyse"
        '
        'ToolStripButtonVideoPerf
        '
        Me.ToolStripButtonVideoPerf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonVideoPerf.Image = Global.My.Resources.Resources.Movie_40
        Me.ToolStripButtonVideoPerf.Name = "ToolStripButtonVideoPerf"
        Me.ToolStripButtonVideoPerf.Text = "Vidéo"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1084, 548)
        Me.Controls.Add(Me.PanelTrackManager1)
        Me.Controls.Add(Me.PanelDataPerf1)
        Me.Controls.Add(Me.PanelVideoPerf1)
        Me.Controls.Add(Me.ToolStripPanels)
        Me.Controls.Add(Me.StatusStrip1)
        Me.DoubleBuffered = True
        Me.Icon = Global.My.Resources.Resources.TrackManager
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "Form1"
        Me.Text = "Microsoft® Visual Studio® 2010"
        Me.ToolStripPanels.ResumeLayout(False)
        Me.ToolStripPanels.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTrackManager1 As PanelTrackManager
    Friend WithEvents PanelDataPerf1 As PanelDataPerf
    Friend WithEvents PanelVideoPerf1 As PanelVideoPerf
    Friend WithEvents ToolStripPanels As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonTrackManager As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDataPerf As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonVideoPerf As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelConnected As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelDownloadFileName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBarDownload As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabelDownloadSpeed As System.Windows.Forms.ToolStripStatusLabel

End Class

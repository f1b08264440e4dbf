<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PanelVideoPerf
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PanelVideoPerf))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveToFavourites = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemVideoPlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemVideoStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemVideoRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemView = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemViewFullscreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemToolsDeviceManagement = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHorizon = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemRecordFrame = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.GaugeUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerCursorShow = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.SplitPanelHorizontal1 = New SplitPanelHorizontal()
        Me.TreeViewExplorerMotionFile1 = New TreeViewExplorerMotionFile()
        Me.MediaPlayer1 = New MediaPlayer()
        Me.TableLayoutPanelToolStrip = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStripVideo = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonVideoFile1 = New ToolStripButtonVideoFile()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonExplorerMap1 = New ToolStripButtonExplorerMap()
        Me.ToolStripButtonChronoType1 = New ToolStripButtonChronoType()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonGauge1 = New ToolStripButtonGauge()
        Me.SynchroVideo1 = New SynchroVideo()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitPanelHorizontal1.Panel1.SuspendLayout()
        Me.SplitPanelHorizontal1.Panel2.SuspendLayout()
        Me.SplitPanelHorizontal1.SuspendLayout()
        Me.TableLayoutPanelToolStrip.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStripVideo.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFile, Me.ToolStripMenuItemVideo, Me.ToolStripMenuItemView, Me.ToolStripMenuItemDebug, Me.ToolStripMenuItemHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItemFile
        '
        Me.ToolStripMenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFileOpen, Me.toolStripSeparator1, Me.ToolStripMenuItemFileSave, Me.ToolStripMenuItemFileSaveAs, Me.ToolStripMenuItemFileSaveToFavourites, Me.ToolStripSeparator4, Me.ToolStripMenuItemFileExit})
        Me.ToolStripMenuItemFile.Name = "ToolStripMenuItemFile"
        Me.ToolStripMenuItemFile.Size = New System.Drawing.Size(54, 20)
        Me.ToolStripMenuItemFile.Text = "&Fichier"
        '
        'ToolStripMenuItemFileOpen
        '
        Me.ToolStripMenuItemFileOpen.Image = CType(resources.GetObject("ToolStripMenuItemFileOpen.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemFileOpen.Name = "ToolStripMenuItemFileOpen"
        Me.ToolStripMenuItemFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileOpen.Size = New System.Drawing.Size(267, 22)
        Me.ToolStripMenuItemFileOpen.Text = "&Ouvrir"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(264, 6)
        '
        'ToolStripMenuItemFileSave
        '
        Me.ToolStripMenuItemFileSave.Enabled = False
        Me.ToolStripMenuItemFileSave.Image = CType(resources.GetObject("ToolStripMenuItemFileSave.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemFileSave.Name = "ToolStripMenuItemFileSave"
        Me.ToolStripMenuItemFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSave.Size = New System.Drawing.Size(267, 22)
        Me.ToolStripMenuItemFileSave.Text = "&Enregistrer"
        '
        'ToolStripMenuItemFileSaveAs
        '
        Me.ToolStripMenuItemFileSaveAs.Enabled = False
        Me.ToolStripMenuItemFileSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemFileSaveAs.Name = "ToolStripMenuItemFileSaveAs"
        Me.ToolStripMenuItemFileSaveAs.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSaveAs.Size = New System.Drawing.Size(267, 22)
        Me.ToolStripMenuItemFileSaveAs.Text = "Enregistrer &sous..."
        '
        'ToolStripMenuItemFileSaveToFavourites
        '
        Me.ToolStripMenuItemFileSaveToFavourites.Enabled = False
        Me.ToolStripMenuItemFileSaveToFavourites.Name = "ToolStripMenuItemFileSaveToFavourites"
        Me.ToolStripMenuItemFileSaveToFavourites.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSaveToFavourites.Size = New System.Drawing.Size(267, 22)
        Me.ToolStripMenuItemFileSaveToFavourites.Text = "Enregistrer dans 'Favoris'"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(264, 6)
        '
        'ToolStripMenuItemFileExit
        '
        Me.ToolStripMenuItemFileExit.Name = "ToolStripMenuItemFileExit"
        Me.ToolStripMenuItemFileExit.Size = New System.Drawing.Size(267, 22)
        Me.ToolStripMenuItemFileExit.Text = "&Quitter"
        '
        'ToolStripMenuItemVideo
        '
        Me.ToolStripMenuItemVideo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemVideoPlay, Me.ToolStripMenuItemVideoStop, Me.ToolStripSeparator3, Me.ToolStripMenuItemVideoRecord})
        Me.ToolStripMenuItemVideo.Name = "ToolStripMenuItemVideo"
        Me.ToolStripMenuItemVideo.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripMenuItemVideo.Text = "Vidéo"
        '
        'ToolStripMenuItemVideoPlay
        '
        Me.ToolStripMenuItemVideoPlay.Enabled = False
        Me.ToolStripMenuItemVideoPlay.Image = Global.My.Resources.Resources.PlayerPlay
        Me.ToolStripMenuItemVideoPlay.Name = "ToolStripMenuItemVideoPlay"
        Me.ToolStripMenuItemVideoPlay.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemVideoPlay.Text = "Play"
        '
        'ToolStripMenuItemVideoStop
        '
        Me.ToolStripMenuItemVideoStop.Enabled = False
        Me.ToolStripMenuItemVideoStop.Image = Global.My.Resources.Resources.PlayerStop
        Me.ToolStripMenuItemVideoStop.Name = "ToolStripMenuItemVideoStop"
        Me.ToolStripMenuItemVideoStop.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemVideoStop.Text = "Stop"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(127, 6)
        '
        'ToolStripMenuItemVideoRecord
        '
        Me.ToolStripMenuItemVideoRecord.Enabled = False
        Me.ToolStripMenuItemVideoRecord.Image = Global.My.Resources.Resources.PlayerRecord
        Me.ToolStripMenuItemVideoRecord.Name = "ToolStripMenuItemVideoRecord"
        Me.ToolStripMenuItemVideoRecord.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripMenuItemVideoRecord.Text = "Enregistrer"
        '
        'ToolStripMenuItemView
        '
        Me.ToolStripMenuItemView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemViewFullscreen})
        Me.ToolStripMenuItemView.Name = "ToolStripMenuItemView"
        Me.ToolStripMenuItemView.Size = New System.Drawing.Size(70, 20)
        Me.ToolStripMenuItemView.Text = "&Affichage"
        '
        'ToolStripMenuItemViewFullscreen
        '
        Me.ToolStripMenuItemViewFullscreen.Enabled = False
        Me.ToolStripMenuItemViewFullscreen.Image = Global.My.Resources.Resources.FullScreen_32
        Me.ToolStripMenuItemViewFullscreen.Name = "ToolStripMenuItemViewFullscreen"
        Me.ToolStripMenuItemViewFullscreen.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemViewFullscreen.Text = "Plein écran"
        '
        'ToolStripMenuItemToolsDeviceManagement
        '
        Me.ToolStripMenuItemToolsDeviceManagement.Image = Global.My.Resources.Resources.Tools
        Me.ToolStripMenuItemToolsDeviceManagement.Name = "ToolStripMenuItemToolsDeviceManagement"
        Me.ToolStripMenuItemToolsDeviceManagement.Size = New System.Drawing.Size(169, 22)
        Me.ToolStripMenuItemToolsDeviceManagement.Text = "Gestion des 3DMS"
        '
        'ToolStripMenuItemDebug
        '
        Me.ToolStripMenuItemDebug.AccessibleRole = System.Windows.Forms.AccessibleRole.MenuBar
        Me.ToolStripMenuItemDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemHorizon, Me.ToolStripSeparator2, Me.ToolStripMenuItemRecordFrame})
        Me.ToolStripMenuItemDebug.Name = "ToolStripMenuItemDebug"
        Me.ToolStripMenuItemDebug.Size = New System.Drawing.Size(54, 20)
        Me.ToolStripMenuItemDebug.Text = "Debug"
        Me.ToolStripMenuItemDebug.Visible = False
        '
        'ToolStripMenuItemHorizon
        '
        Me.ToolStripMenuItemHorizon.Name = "ToolStripMenuItemHorizon"
        Me.ToolStripMenuItemHorizon.Size = New System.Drawing.Size(150, 22)
        Me.ToolStripMenuItemHorizon.Text = "Horizon"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(147, 6)
        '
        'ToolStripMenuItemRecordFrame
        '
        Me.ToolStripMenuItemRecordFrame.Name = "ToolStripMenuItemRecordFrame"
        Me.ToolStripMenuItemRecordFrame.Size = New System.Drawing.Size(150, 22)
        Me.ToolStripMenuItemRecordFrame.Text = "Overlay Image"
        '
        'ToolStripMenuItemHelp
        '
        Me.ToolStripMenuItemHelp.Name = "ToolStripMenuItemHelp"
        Me.ToolStripMenuItemHelp.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItemHelp.Text = "?"
        '
        'GaugeUpdateTimer
        '
        Me.GaugeUpdateTimer.Interval = 30
        '
        'TimerCursorShow
        '
        Me.TimerCursorShow.Interval = 2000
        '
        'TimerMonitor
        '
        Me.TimerMonitor.Enabled = True
        Me.TimerMonitor.Interval = 50
        '
        'SplitPanelHorizontal1
        '
        Me.SplitPanelHorizontal1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitPanelHorizontal1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitPanelHorizontal1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitPanelHorizontal1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitPanelHorizontal1.Location = New System.Drawing.Point(0, 24)
        Me.SplitPanelHorizontal1.Name = "SplitPanelHorizontal1"
        '
        'SplitPanelHorizontal1.Panel1
        '
        Me.SplitPanelHorizontal1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitPanelHorizontal1.Panel1.Controls.Add(Me.TreeViewExplorerMotionFile1)
        Me.SplitPanelHorizontal1.Panel1MinSize = 200
        '
        'SplitPanelHorizontal1.Panel2
        '
        Me.SplitPanelHorizontal1.Panel2.BackColor = System.Drawing.Color.Black
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.MediaPlayer1)
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.TableLayoutPanelToolStrip)
        Me.SplitPanelHorizontal1.Panel2MinSize = 400
        Me.SplitPanelHorizontal1.Size = New System.Drawing.Size(1000, 476)
        Me.SplitPanelHorizontal1.SplitterDistance = 250
        Me.SplitPanelHorizontal1.SplitterWidth = 3
        Me.SplitPanelHorizontal1.TabIndex = 11
        '
        'TreeViewExplorerMotionFile1
        '
        Me.TreeViewExplorerMotionFile1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewExplorerMotionFile1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TreeViewExplorerMotionFile1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeViewExplorerMotionFile1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeViewExplorerMotionFile1.FileFilter = "*.ra1"
        Me.TreeViewExplorerMotionFile1.Font = New System.Drawing.Font("Times New Roman", 8.25!)
        Me.TreeViewExplorerMotionFile1.ForeColor = System.Drawing.Color.Black
        Me.TreeViewExplorerMotionFile1.FullRowSelect = True
        Me.TreeViewExplorerMotionFile1.HideSelection = False
        Me.TreeViewExplorerMotionFile1.HotTracking = True
        Me.TreeViewExplorerMotionFile1.ImageFileIndex = 4
        Me.TreeViewExplorerMotionFile1.ImageFolderIndex = 3
        Me.TreeViewExplorerMotionFile1.ImageIndex = 0
        Me.TreeViewExplorerMotionFile1.Indent = 20
        Me.TreeViewExplorerMotionFile1.ItemHeight = 20
        Me.TreeViewExplorerMotionFile1.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TreeViewExplorerMotionFile1.Location = New System.Drawing.Point(0, 144)
        Me.TreeViewExplorerMotionFile1.Name = "TreeViewExplorerMotionFile1"
        Me.TreeViewExplorerMotionFile1.SelectedImageIndex = 0
        Me.TreeViewExplorerMotionFile1.Size = New System.Drawing.Size(246, 328)
        Me.TreeViewExplorerMotionFile1.Sorted = True
        Me.TreeViewExplorerMotionFile1.TabIndex = 1
        '
        'MediaPlayer1
        '
        Me.MediaPlayer1.BackColor = System.Drawing.Color.Black
        Me.MediaPlayer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MediaPlayer1.Enabled = False
        Me.MediaPlayer1.Location = New System.Drawing.Point(0, 31)
        Me.MediaPlayer1.Mute = False
        Me.MediaPlayer1.Name = "MediaPlayer1"
        Me.MediaPlayer1.Size = New System.Drawing.Size(743, 441)
        Me.MediaPlayer1.TabIndex = 7
        Me.MediaPlayer1.VideoTrackToolTipText = ""
        Me.MediaPlayer1.Volume = 1.0!
        '
        'TableLayoutPanelToolStrip
        '
        Me.TableLayoutPanelToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TableLayoutPanelToolStrip.ColumnCount = 2
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelToolStrip.Controls.Add(Me.ToolStripContainer1, 0, 0)
        Me.TableLayoutPanelToolStrip.Controls.Add(Me.SynchroVideo1, 1, 0)
        Me.TableLayoutPanelToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanelToolStrip.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanelToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelToolStrip.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelToolStrip.Name = "TableLayoutPanelToolStrip"
        Me.TableLayoutPanelToolStrip.RowCount = 1
        Me.TableLayoutPanelToolStrip.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelToolStrip.Size = New System.Drawing.Size(743, 31)
        Me.TableLayoutPanelToolStrip.TabIndex = 0
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = False
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(672, 0)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(672, 31)
        Me.ToolStripContainer1.TabIndex = 1
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripVideo)
        '
        'ToolStripVideo
        '
        Me.ToolStripVideo.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripVideo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripVideo.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripVideo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonVideoFile1, Me.ToolStripSeparator5, Me.ToolStripButtonExplorerMap1, Me.ToolStripButtonChronoType1, Me.ToolStripSeparator6, Me.ToolStripButtonGauge1})
        Me.ToolStripVideo.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripVideo.Name = "ToolStripVideo"
        Me.ToolStripVideo.Size = New System.Drawing.Size(329, 31)
        Me.ToolStripVideo.TabIndex = 0
        '
        'ToolStripButtonVideoFile1
        '
        Me.ToolStripButtonVideoFile1.Image = CType(resources.GetObject("ToolStripButtonVideoFile1.Image"), System.Drawing.Image)
        Me.ToolStripButtonVideoFile1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonVideoFile1.Name = "ToolStripButtonVideoFile1"
        Me.ToolStripButtonVideoFile1.Size = New System.Drawing.Size(74, 28)
        Me.ToolStripButtonVideoFile1.Text = "Vidéo"
        Me.ToolStripButtonVideoFile1.ToolTipText = "Selection de la vidéo"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButtonExplorerMap1
        '
        Me.ToolStripButtonExplorerMap1.FileFilter = "*.map"
        Me.ToolStripButtonExplorerMap1.Image = CType(resources.GetObject("ToolStripButtonExplorerMap1.Image"), System.Drawing.Image)
        Me.ToolStripButtonExplorerMap1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExplorerMap1.Name = "ToolStripButtonExplorerMap1"
        Me.ToolStripButtonExplorerMap1.ShowFileExtension = False
        Me.ToolStripButtonExplorerMap1.Size = New System.Drawing.Size(77, 28)
        Me.ToolStripButtonExplorerMap1.Text = "Cartes"
        Me.ToolStripButtonExplorerMap1.ToolTipText = "Sélection de la carte"
        '
        'ToolStripButtonChronoType1
        '
        Me.ToolStripButtonChronoType1.Image = CType(resources.GetObject("ToolStripButtonChronoType1.Image"), System.Drawing.Image)
        Me.ToolStripButtonChronoType1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonChronoType1.Name = "ToolStripButtonChronoType1"
        Me.ToolStripButtonChronoType1.Size = New System.Drawing.Size(84, 28)
        Me.ToolStripButtonChronoType1.Text = "Chrono"
        Me.ToolStripButtonChronoType1.ToolTipText = "Sélection du type de chronométrage"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripButtonGauge1
        '
        Me.ToolStripButtonGauge1.Image = CType(resources.GetObject("ToolStripButtonGauge1.Image"), System.Drawing.Image)
        Me.ToolStripButtonGauge1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonGauge1.Name = "ToolStripButtonGauge1"
        Me.ToolStripButtonGauge1.Size = New System.Drawing.Size(79, 28)
        Me.ToolStripButtonGauge1.Text = "Jauges"
        Me.ToolStripButtonGauge1.ToolTipText = "Ajouter une jauge"
        '
        'SynchroVideo1
        '
        Me.SynchroVideo1.AutoSize = True
        Me.SynchroVideo1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SynchroVideo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SynchroVideo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SynchroVideo1.Location = New System.Drawing.Point(672, 0)
        Me.SynchroVideo1.Margin = New System.Windows.Forms.Padding(0)
        Me.SynchroVideo1.Name = "SynchroVideo1"
        Me.SynchroVideo1.Size = New System.Drawing.Size(71, 28)
        Me.SynchroVideo1.TabIndex = 1
        Me.SynchroVideo1.value = 0.0R
        '
        'PanelVideoPerf
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SplitPanelHorizontal1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "PanelVideoPerf"
        Me.Size = New System.Drawing.Size(1000, 500)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitPanelHorizontal1.Panel1.ResumeLayout(False)
        Me.SplitPanelHorizontal1.Panel2.ResumeLayout(False)
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPanelHorizontal1.ResumeLayout(False)
        Me.TableLayoutPanelToolStrip.ResumeLayout(False)
        Me.TableLayoutPanelToolStrip.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStripVideo.ResumeLayout(False)
        Me.ToolStripVideo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemViewFullscreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHorizon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitPanelHorizontal1 As SplitPanelHorizontal
    Friend WithEvents TreeViewExplorerMotionFile1 As TreeViewExplorerMotionFile
    Friend WithEvents GaugeUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TimerCursorShow As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemVideoPlay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemVideoStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemVideoRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemRecordFrame As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemToolsDeviceManagement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MediaPlayer1 As MediaPlayer
    Friend WithEvents ToolStripMenuItemFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerMonitor As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemFileSaveToFavourites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStripVideo As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonVideoFile1 As ToolStripButtonVideoFile
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonGauge1 As ToolStripButtonGauge
    Friend WithEvents ToolStripButtonExplorerMap1 As ToolStripButtonExplorerMap
    Friend WithEvents ToolStripButtonChronoType1 As ToolStripButtonChronoType
    Friend WithEvents SynchroVideo1 As SynchroVideo
    Friend WithEvents TableLayoutPanelToolStrip As System.Windows.Forms.TableLayoutPanel

End Class

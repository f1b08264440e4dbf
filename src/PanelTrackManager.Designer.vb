<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PanelTrackManager
    Inherits System.Windows.Forms.UserControl

    'Remplace la méthode Dispose du formulaire pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PanelTrackManager))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveToMyMaps = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileImportGoogle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileImport3dms = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileImportNmea = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.SplitPanelHorizontal1 = New SplitPanelHorizontal()
        Me.TreeViewExplorerMapFile1 = New TreeViewExplorerMapFile()
        Me.BoxMapTrackManager1 = New BoxMapTrackManager()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitPanelHorizontal1.Panel1.SuspendLayout()
        Me.SplitPanelHorizontal1.Panel2.SuspendLayout()
        Me.SplitPanelHorizontal1.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFile, Me.ToolStripMenuItemHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItemFile
        '
        Me.ToolStripMenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFileOpen, Me.toolStripSeparator, Me.ToolStripMenuItemFileSave, Me.ToolStripMenuItemFileSaveAs, Me.ToolStripMenuItemFileSaveToMyMaps, Me.toolStripSeparator1, Me.ToolStripMenuItemFileImport, Me.ToolStripSeparator2, Me.ToolStripMenuItemFileExit})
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
        Me.ToolStripMenuItemFileOpen.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileOpen.Text = "&Ouvrir"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(283, 6)
        '
        'ToolStripMenuItemFileSave
        '
        Me.ToolStripMenuItemFileSave.Enabled = False
        Me.ToolStripMenuItemFileSave.Image = CType(resources.GetObject("ToolStripMenuItemFileSave.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemFileSave.Name = "ToolStripMenuItemFileSave"
        Me.ToolStripMenuItemFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSave.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileSave.Text = "&Enregistrer"
        '
        'ToolStripMenuItemFileSaveAs
        '
        Me.ToolStripMenuItemFileSaveAs.Enabled = False
        Me.ToolStripMenuItemFileSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripMenuItemFileSaveAs.Name = "ToolStripMenuItemFileSaveAs"
        Me.ToolStripMenuItemFileSaveAs.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSaveAs.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileSaveAs.Text = "Enregistrer &sous..."
        '
        'ToolStripMenuItemFileSaveToMyMaps
        '
        Me.ToolStripMenuItemFileSaveToMyMaps.Enabled = False
        Me.ToolStripMenuItemFileSaveToMyMaps.Name = "ToolStripMenuItemFileSaveToMyMaps"
        Me.ToolStripMenuItemFileSaveToMyMaps.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.ToolStripMenuItemFileSaveToMyMaps.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileSaveToMyMaps.Text = "Enregistrer dans 'Mes cartes'"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(283, 6)
        '
        'ToolStripMenuItemFileImport
        '
        Me.ToolStripMenuItemFileImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFileImportGoogle, Me.ToolStripMenuItemFileImport3dms, Me.ToolStripMenuItemFileImportNmea})
        Me.ToolStripMenuItemFileImport.Name = "ToolStripMenuItemFileImport"
        Me.ToolStripMenuItemFileImport.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileImport.Text = "Importer"
        '
        'ToolStripMenuItemFileImportGoogle
        '
        Me.ToolStripMenuItemFileImportGoogle.Name = "ToolStripMenuItemFileImportGoogle"
        Me.ToolStripMenuItemFileImportGoogle.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemFileImportGoogle.Text = "Google Earth"
        '
        'ToolStripMenuItemFileImport3dms
        '
        Me.ToolStripMenuItemFileImport3dms.Name = "ToolStripMenuItemFileImport3dms"
        Me.ToolStripMenuItemFileImport3dms.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemFileImport3dms.Text = "GALRONEX"
        '
        'ToolStripMenuItemFileImportNmea
        '
        Me.ToolStripMenuItemFileImportNmea.Name = "ToolStripMenuItemFileImportNmea"
        Me.ToolStripMenuItemFileImportNmea.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItemFileImportNmea.Text = "NMEA"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(283, 6)
        '
        'ToolStripMenuItemFileExit
        '
        Me.ToolStripMenuItemFileExit.Name = "ToolStripMenuItemFileExit"
        Me.ToolStripMenuItemFileExit.Size = New System.Drawing.Size(286, 22)
        Me.ToolStripMenuItemFileExit.Text = "&Quitter"
        '
        'ToolStripMenuItemHelp
        '
        Me.ToolStripMenuItemHelp.Name = "ToolStripMenuItemHelp"
        Me.ToolStripMenuItemHelp.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItemHelp.Text = "?"
        '
        'TimerMonitor
        '
        Me.TimerMonitor.Enabled = True
        Me.TimerMonitor.Interval = 50
        '
        'SplitPanelHorizontal1
        '
        Me.SplitPanelHorizontal1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitPanelHorizontal1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitPanelHorizontal1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitPanelHorizontal1.Location = New System.Drawing.Point(0, 24)
        Me.SplitPanelHorizontal1.Name = "SplitPanelHorizontal1"
        '
        'SplitPanelHorizontal1.Panel1
        '
        Me.SplitPanelHorizontal1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitPanelHorizontal1.Panel1.Controls.Add(Me.TreeViewExplorerMapFile1)
        Me.SplitPanelHorizontal1.Panel1MinSize = 200
        '
        'SplitPanelHorizontal1.Panel2
        '
        Me.SplitPanelHorizontal1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.BoxMapTrackManager1)
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.ToolStripContainer1)
        Me.SplitPanelHorizontal1.Panel2MinSize = 400
        Me.SplitPanelHorizontal1.Size = New System.Drawing.Size(1000, 476)
        Me.SplitPanelHorizontal1.SplitterDistance = 250
        Me.SplitPanelHorizontal1.SplitterWidth = 3
        Me.SplitPanelHorizontal1.TabIndex = 9
        '
        'TreeViewExplorerMapFile1
        '
        Me.TreeViewExplorerMapFile1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TreeViewExplorerMapFile1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeViewExplorerMapFile1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewExplorerMapFile1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeViewExplorerMapFile1.FileFilter = "*.map"
        Me.TreeViewExplorerMapFile1.Font = New System.Drawing.Font("Times New Roman", 8.25!)
        Me.TreeViewExplorerMapFile1.ForeColor = System.Drawing.Color.Black
        Me.TreeViewExplorerMapFile1.FullRowSelect = True
        Me.TreeViewExplorerMapFile1.HideSelection = False
        Me.TreeViewExplorerMapFile1.HotTracking = True
        Me.TreeViewExplorerMapFile1.ImageIndex = 0
        Me.TreeViewExplorerMapFile1.Indent = 20
        Me.TreeViewExplorerMapFile1.ItemHeight = 20
        Me.TreeViewExplorerMapFile1.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TreeViewExplorerMapFile1.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewExplorerMapFile1.Name = "TreeViewExplorerMapFile1"
        Me.TreeViewExplorerMapFile1.SelectedImageIndex = 0
        Me.TreeViewExplorerMapFile1.Size = New System.Drawing.Size(246, 472)
        Me.TreeViewExplorerMapFile1.Sorted = True
        Me.TreeViewExplorerMapFile1.TabIndex = 1
        '
        'BoxMapTrackManager1
        '
        Me.BoxMapTrackManager1.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.BoxMapTrackManager1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BoxMapTrackManager1.Location = New System.Drawing.Point(0, 27)
        Me.BoxMapTrackManager1.Name = "BoxMapTrackManager1"
        Me.BoxMapTrackManager1.Size = New System.Drawing.Size(743, 445)
        Me.BoxMapTrackManager1.TabIndex = 4
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = False
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(743, 2)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(743, 27)
        Me.ToolStripContainer1.TabIndex = 3
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        'PanelTrackManager
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.SplitPanelHorizontal1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "PanelTrackManager"
        Me.Size = New System.Drawing.Size(1000, 500)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitPanelHorizontal1.Panel1.ResumeLayout(False)
        Me.SplitPanelHorizontal1.Panel2.ResumeLayout(False)
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPanelHorizontal1.ResumeLayout(False)
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitPanelHorizontal1 As SplitPanelHorizontal
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileImportGoogle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileImport3dms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileImportNmea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeViewExplorerMapFile1 As TreeViewExplorerMapFile
    Friend WithEvents ToolStripMenuItemFileSaveToMyMaps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents BoxMapTrackManager1 As BoxMapTrackManager
    Friend WithEvents TimerMonitor As System.Windows.Forms.Timer

End Class

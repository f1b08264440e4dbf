<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PanelDataPerf
    Inherits System.Windows.Forms.UserControl

#Region "Code généré par le Concepteur Windows Form "
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PanelDataPerf))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItemFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFileSaveToFavourites = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.SplitPanelHorizontal1 = New SplitPanelHorizontal()
        Me.TreeViewExplorerMotionFile1 = New TreeViewExplorerMotionFile()
        Me.SplitPanelVertical2 = New SplitPanelVertical()
        Me.DataGridViewChrono1 = New DataGridViewChrono()
        Me.BoxMapDataPerf1 = New BoxMapDataPerf()
        Me.TableLayoutPanelToolStrip = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStripPerf = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonExplorerMap1 = New ToolStripButtonExplorerMap()
        Me.ToolStripButtonChronoType1 = New ToolStripButtonChronoType()
        Me.LabelMaxSpeed1 = New LabelMaxSpeed()
        Me.LabelIdealTime1 = New LabelIdealTime()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitPanelHorizontal1.Panel1.SuspendLayout()
        Me.SplitPanelHorizontal1.Panel2.SuspendLayout()
        Me.SplitPanelHorizontal1.SuspendLayout()
        CType(Me.SplitPanelVertical2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitPanelVertical2.Panel1.SuspendLayout()
        Me.SplitPanelVertical2.Panel2.SuspendLayout()
        Me.SplitPanelVertical2.SuspendLayout()
        CType(Me.DataGridViewChrono1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelToolStrip.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStripPerf.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFile, Me.ToolStripMenuItemHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItemFile
        '
        Me.ToolStripMenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFileOpen, Me.toolStripSeparator, Me.ToolStripMenuItemFileSave, Me.ToolStripMenuItemFileSaveAs, Me.ToolStripMenuItemFileSaveToFavourites, Me.toolStripSeparator1, Me.ToolStripMenuItemFileExit})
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
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(264, 6)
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
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(264, 6)
        '
        'ToolStripMenuItemFileExit
        '
        Me.ToolStripMenuItemFileExit.Name = "ToolStripMenuItemFileExit"
        Me.ToolStripMenuItemFileExit.Size = New System.Drawing.Size(267, 22)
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
        Me.SplitPanelHorizontal1.Panel1.Controls.Add(Me.TreeViewExplorerMotionFile1)
        Me.SplitPanelHorizontal1.Panel1MinSize = 200
        '
        'SplitPanelHorizontal1.Panel2
        '
        Me.SplitPanelHorizontal1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.SplitPanelVertical2)
        Me.SplitPanelHorizontal1.Panel2.Controls.Add(Me.TableLayoutPanelToolStrip)
        Me.SplitPanelHorizontal1.Panel2MinSize = 400
        Me.SplitPanelHorizontal1.Size = New System.Drawing.Size(1000, 476)
        Me.SplitPanelHorizontal1.SplitterDistance = 250
        Me.SplitPanelHorizontal1.SplitterWidth = 3
        Me.SplitPanelHorizontal1.TabIndex = 8
        '
        'TreeViewExplorerMotionFile1
        '
        Me.TreeViewExplorerMotionFile1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TreeViewExplorerMotionFile1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeViewExplorerMotionFile1.Dock = System.Windows.Forms.DockStyle.Fill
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
        Me.TreeViewExplorerMotionFile1.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewExplorerMotionFile1.Name = "TreeViewExplorerMotionFile1"
        Me.TreeViewExplorerMotionFile1.SelectedImageIndex = 0
        Me.TreeViewExplorerMotionFile1.Size = New System.Drawing.Size(246, 472)
        Me.TreeViewExplorerMotionFile1.Sorted = True
        Me.TreeViewExplorerMotionFile1.TabIndex = 1
        '
        'SplitPanelVertical2
        '
        Me.SplitPanelVertical2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitPanelVertical2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitPanelVertical2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitPanelVertical2.Location = New System.Drawing.Point(0, 31)
        Me.SplitPanelVertical2.Name = "SplitPanelVertical2"
        Me.SplitPanelVertical2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitPanelVertical2.Panel1
        '
        Me.SplitPanelVertical2.Panel1.BackColor = System.Drawing.Color.Gray
        Me.SplitPanelVertical2.Panel1.Controls.Add(Me.DataGridViewChrono1)
        Me.SplitPanelVertical2.Panel1MinSize = 60
        '
        'SplitPanelVertical2.Panel2
        '
        Me.SplitPanelVertical2.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SplitPanelVertical2.Panel2.Controls.Add(Me.BoxMapDataPerf1)
        Me.SplitPanelVertical2.Panel2MinSize = 200
        Me.SplitPanelVertical2.Size = New System.Drawing.Size(743, 441)
        Me.SplitPanelVertical2.SplitterDistance = 148
        Me.SplitPanelVertical2.SplitterWidth = 3
        Me.SplitPanelVertical2.TabIndex = 0
        '
        'DataGridViewChrono1
        '
        Me.DataGridViewChrono1.AllowUserToAddRows = False
        Me.DataGridViewChrono1.AllowUserToDeleteRows = False
        Me.DataGridViewChrono1.AllowUserToOrderColumns = True
        Me.DataGridViewChrono1.AllowUserToResizeRows = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewChrono1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewChrono1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewChrono1.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.NullValue = Nothing
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewChrono1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewChrono1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewChrono1.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewChrono1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewChrono1.GridColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DataGridViewChrono1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewChrono1.MultiSelect = False
        Me.DataGridViewChrono1.Name = "DataGridViewChrono1"
        Me.DataGridViewChrono1.Results = Nothing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewChrono1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewChrono1.RowHeadersVisible = False
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewChrono1.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewChrono1.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewChrono1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridViewChrono1.RowTemplate.ReadOnly = True
        Me.DataGridViewChrono1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewChrono1.Size = New System.Drawing.Size(743, 148)
        Me.DataGridViewChrono1.TabIndex = 0
        '
        'BoxMapDataPerf1
        '
        Me.BoxMapDataPerf1.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.BoxMapDataPerf1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BoxMapDataPerf1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BoxMapDataPerf1.Location = New System.Drawing.Point(0, 0)
        Me.BoxMapDataPerf1.Name = "BoxMapDataPerf1"
        Me.BoxMapDataPerf1.Size = New System.Drawing.Size(743, 290)
        Me.BoxMapDataPerf1.TabIndex = 0
        '
        'TableLayoutPanelToolStrip
        '
        Me.TableLayoutPanelToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TableLayoutPanelToolStrip.ColumnCount = 3
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelToolStrip.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelToolStrip.Controls.Add(Me.ToolStripContainer1, 0, 0)
        Me.TableLayoutPanelToolStrip.Controls.Add(Me.LabelMaxSpeed1, 2, 0)
        Me.TableLayoutPanelToolStrip.Controls.Add(Me.LabelIdealTime1, 1, 0)
        Me.TableLayoutPanelToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanelToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelToolStrip.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelToolStrip.Name = "TableLayoutPanelToolStrip"
        Me.TableLayoutPanelToolStrip.RowCount = 1
        Me.TableLayoutPanelToolStrip.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelToolStrip.Size = New System.Drawing.Size(743, 31)
        Me.TableLayoutPanelToolStrip.TabIndex = 1
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = False
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(531, 0)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(531, 31)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripPerf)
        '
        'ToolStripPerf
        '
        Me.ToolStripPerf.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripPerf.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPerf.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripPerf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonExplorerMap1, Me.ToolStripButtonChronoType1})
        Me.ToolStripPerf.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripPerf.Name = "ToolStripPerf"
        Me.ToolStripPerf.Size = New System.Drawing.Size(164, 31)
        Me.ToolStripPerf.Stretch = True
        Me.ToolStripPerf.TabIndex = 1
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
        'LabelMaxSpeed1
        '
        Me.LabelMaxSpeed1.Enabled = False
        Me.LabelMaxSpeed1.Location = New System.Drawing.Point(637, 7)
        Me.LabelMaxSpeed1.Margin = New System.Windows.Forms.Padding(3, 7, 3, 7)
        Me.LabelMaxSpeed1.Name = "LabelMaxSpeed1"
        Me.LabelMaxSpeed1.TabIndex = 0
        Me.LabelMaxSpeed1.Value = 0.0R
        '
        'LabelIdealTime1
        '
        Me.LabelIdealTime1.Enabled = False
        Me.LabelIdealTime1.Location = New System.Drawing.Point(534, 7)
        Me.LabelIdealTime1.Margin = New System.Windows.Forms.Padding(3, 7, 3, 7)
        Me.LabelIdealTime1.Name = "LabelIdealTime1"
        Me.LabelIdealTime1.TabIndex = 1
        Me.LabelIdealTime1.Value = CType(0UI, UInteger)
        '
        'PanelDataPerf
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.SplitPanelHorizontal1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "PanelDataPerf"
        Me.Size = New System.Drawing.Size(1000, 500)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitPanelHorizontal1.Panel1.ResumeLayout(False)
        Me.SplitPanelHorizontal1.Panel2.ResumeLayout(False)
        CType(Me.SplitPanelHorizontal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPanelHorizontal1.ResumeLayout(False)
        Me.SplitPanelVertical2.Panel1.ResumeLayout(False)
        Me.SplitPanelVertical2.Panel2.ResumeLayout(False)
        CType(Me.SplitPanelVertical2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitPanelVertical2.ResumeLayout(False)
        CType(Me.DataGridViewChrono1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelToolStrip.ResumeLayout(False)
        Me.TableLayoutPanelToolStrip.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStripPerf.ResumeLayout(False)
        Me.ToolStripPerf.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    Friend WithEvents SplitPanelHorizontal1 As SplitPanelHorizontal
    Friend WithEvents SplitPanelVertical2 As SplitPanelVertical
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewChrono1 As DataGridViewChrono
    Friend WithEvents TreeViewExplorerMotionFile1 As TreeViewExplorerMotionFile
    Friend WithEvents BoxMapDataPerf1 As BoxMapDataPerf
    Friend WithEvents TimerMonitor As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemFileSaveToFavourites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStripPerf As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonExplorerMap1 As ToolStripButtonExplorerMap
    Friend WithEvents ToolStripButtonChronoType1 As ToolStripButtonChronoType
    Friend WithEvents LabelMaxSpeed1 As LabelMaxSpeed
    Friend WithEvents LabelIdealTime1 As LabelIdealTime
    Friend WithEvents TableLayoutPanelToolStrip As System.Windows.Forms.TableLayoutPanel

End Class

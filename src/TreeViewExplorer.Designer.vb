Partial Class TreeViewExplorer

    Friend WithEvents ContextMenuStripRoot As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemRootNewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemFolderNewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFolderRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFolderDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFile As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemFileRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemFileDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerScroll As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ImageListExplorer As System.Windows.Forms.ImageList
    Friend WithEvents TimerUpdateContent As System.Windows.Forms.Timer

    ''' <summary>
    ''' Initialize component
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeViewExplorer))
        Me.ContextMenuStripRoot = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemRootNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemFolderNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemFolderRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFolderDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripFile = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemFileRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemFileDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageListExplorer = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerScroll = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUpdateContent = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripRoot.SuspendLayout()
        Me.ContextMenuStripFolder.SuspendLayout()
        Me.ContextMenuStripFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStripRoot
        '
        Me.ContextMenuStripRoot.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemRootNewFolder})
        Me.ContextMenuStripRoot.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripRoot.Size = New System.Drawing.Size(261, 54)
        '
        'ToolStripMenuItemRootNewFolder
        '
        Me.ToolStripMenuItemRootNewFolder.Image = Global.My.Resources.Resources.NewFolder_32
        Me.ToolStripMenuItemRootNewFolder.Name = "ToolStripMenuItemRootNewFolder"
        Me.ToolStripMenuItemRootNewFolder.Size = New System.Drawing.Size(260, 22)
        Me.ToolStripMenuItemRootNewFolder.Text = "Ajouter un dossier"
        '
        'ContextMenuStripFolder
        '
        Me.ContextMenuStripFolder.DropShadowEnabled = False
        Me.ContextMenuStripFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFolderNewFolder, Me.ToolStripMenuItemFolderRename, Me.ToolStripSeparator2, Me.ToolStripMenuItemFolderDelete})
        Me.ContextMenuStripFolder.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripFolder.Size = New System.Drawing.Size(171, 76)
        '
        'ToolStripMenuItemFolderNewFolder
        '
        Me.ToolStripMenuItemFolderNewFolder.Image = Global.My.Resources.Resources.NewFolder_32
        Me.ToolStripMenuItemFolderNewFolder.Name = "ToolStripMenuItemFolderNewFolder"
        Me.ToolStripMenuItemFolderNewFolder.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItemFolderNewFolder.Text = "Ajouter un dossier"
        '
        'ToolStripMenuItemFolderRename
        '
        Me.ToolStripMenuItemFolderRename.Name = "ToolStripMenuItemFolderRename"
        Me.ToolStripMenuItemFolderRename.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.ToolStripMenuItemFolderRename.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItemFolderRename.Text = "Renommer"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(167, 6)
        '
        'ToolStripMenuItemFolderDelete
        '
        Me.ToolStripMenuItemFolderDelete.Image = Global.My.Resources.Resources.Delete
        Me.ToolStripMenuItemFolderDelete.Name = "ToolStripMenuItemFolderDelete"
        Me.ToolStripMenuItemFolderDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ToolStripMenuItemFolderDelete.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItemFolderDelete.Text = "Supprimer"
        '
        'ContextMenuStripFile
        '
        Me.ContextMenuStripFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemFileRename, Me.ToolStripSeparator1, Me.ToolStripMenuItemFileDelete})
        Me.ContextMenuStripFile.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripFile.Size = New System.Drawing.Size(168, 54)
        '
        'ToolStripMenuItemFileRename
        '
        Me.ToolStripMenuItemFileRename.Name = "ToolStripMenuItemFileRename"
        Me.ToolStripMenuItemFileRename.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.ToolStripMenuItemFileRename.Size = New System.Drawing.Size(167, 22)
        Me.ToolStripMenuItemFileRename.Text = "Renommer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(164, 6)
        '
        'ToolStripMenuItemFileDelete
        '
        Me.ToolStripMenuItemFileDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ToolStripMenuItemFileDelete.Image = Global.My.Resources.Resources.Delete
        Me.ToolStripMenuItemFileDelete.Name = "ToolStripMenuItemFileDelete"
        Me.ToolStripMenuItemFileDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ToolStripMenuItemFileDelete.Size = New System.Drawing.Size(167, 22)
        Me.ToolStripMenuItemFileDelete.Text = "Supprimer"
        '
        'ImageListExplorer
        '
        Me.ImageListExplorer.ImageStream = CType(resources.GetObject("ImageListExplorer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListExplorer.TransparentColor = System.Drawing.Color.Empty
        Me.ImageListExplorer.Images.SetKeyName(0, "Disk.ico")
        Me.ImageListExplorer.Images.SetKeyName(1, "Folder.ico")
        Me.ImageListExplorer.Images.SetKeyName(2, "Puce_192.ico")
        '
        'TimerUpdateContent
        '
        Me.TimerUpdateContent.Enabled = True
        Me.TimerUpdateContent.Interval = 2000
        '
        'TreeViewExplorer
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ForeColor = System.Drawing.Color.Black
        Me.FullRowSelect = True
        Me.HideSelection = False
        Me.HotTracking = True
        Me.ImageIndex = 0
        Me.ImageList = Me.ImageListExplorer
        Me.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SelectedImageIndex = 0
        Me.ContextMenuStripRoot.ResumeLayout(False)
        Me.ContextMenuStripFolder.ResumeLayout(False)
        Me.ContextMenuStripFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

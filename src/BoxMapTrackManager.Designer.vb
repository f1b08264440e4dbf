Imports System.Windows.Forms

Partial Class BoxMapTrackManager

    'Private
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripMenuItemChangeCoordinate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMarker As ContextMenuStrip

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BoxMapTrackManager))
        Me.ContextMenuStripMarker = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemChangeCoordinate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripMarker.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStripMarker
        '
        Me.ContextMenuStripMarker.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemChangeCoordinate, Me.ToolStripSeparator1, Me.ToolStripMenuItemDelete})
        Me.ContextMenuStripMarker.Name = "ContextMenuStrip1"
        Me.ContextMenuStripMarker.Size = New System.Drawing.Size(209, 98)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(126, 6)
        '
        'ToolStripMenuItemChangeCoordinate
        '
        Me.ToolStripMenuItemChangeCoordinate.Name = "ToolStripMenuItemChangeCoordinate"
        Me.ToolStripMenuItemChangeCoordinate.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItemChangeCoordinate.Text = "Modifier les coordonnées"
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Image = Global.My.Resources.Resources.Delete
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        Me.ToolStripMenuItemDelete.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItemDelete.Text = "Supprimer"
        Me.ContextMenuStripMarker.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

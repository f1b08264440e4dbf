Imports System.Windows.Forms

Partial Class ToolStripMarkerGPS

    Friend WithEvents ToolStripButtonMarkerStartAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMarkerTimeAdd As System.Windows.Forms.ToolStripButton

    Private Sub InitializeComponent()
        Me.ToolStripButtonMarkerStartAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMarkerTimeAdd = New System.Windows.Forms.ToolStripButton()
        Me.SuspendLayout()
        '
        'ToolStripButtonMarkerStartAdd
        '
        Me.ToolStripButtonMarkerStartAdd.AutoSize = False
        Me.ToolStripButtonMarkerStartAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMarkerStartAdd.Image = Global.My.Resources.Resources.FlagRightGreenAdd
        Me.ToolStripButtonMarkerStartAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMarkerStartAdd.Name = "ToolStripButtonMarkerStartAdd"
        Me.ToolStripButtonMarkerStartAdd.Size = New System.Drawing.Size(32, 24)
        Me.ToolStripButtonMarkerStartAdd.ToolTipText = "Ajouter un marqueur 'Départ'"
        '
        'ToolStripButtonMarkerTimeAdd
        '
        Me.ToolStripButtonMarkerTimeAdd.AutoSize = False
        Me.ToolStripButtonMarkerTimeAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMarkerTimeAdd.Image = Global.My.Resources.Resources.FlagRightYellowAdd
        Me.ToolStripButtonMarkerTimeAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMarkerTimeAdd.Name = "ToolStripButtonMarkerTimeAdd"
        Me.ToolStripButtonMarkerTimeAdd.Size = New System.Drawing.Size(32, 24)
        Me.ToolStripButtonMarkerTimeAdd.ToolTipText = "Ajouter un marqueur 'Intermédiaire'"
        '
        'ToolStripMarkerGPS
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonMarkerStartAdd, Me.ToolStripButtonMarkerTimeAdd})
        Me.ResumeLayout(False)

    End Sub

End Class

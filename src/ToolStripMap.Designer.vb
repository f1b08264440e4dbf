Imports System.Windows.Forms

Partial Class ToolStripMap

    Friend WithEvents ToolStripLabelTrackWidth As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBoxTrackWidth As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabelTrackOrientation As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBoxTrackOrientation As System.Windows.Forms.ToolStripComboBox

    Private Sub InitializeComponent()
        Me.ToolStripLabelTrackWidth = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBoxTrackWidth = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabelTrackOrientation = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBoxTrackOrientation = New System.Windows.Forms.ToolStripComboBox()
        Me.SuspendLayout()
        '
        'ToolStripLabelTrackWidth
        '
        Me.ToolStripLabelTrackWidth.Name = "ToolStripLabelTrackWidth"
        Me.ToolStripLabelTrackWidth.Size = New System.Drawing.Size(72, 28)
        Me.ToolStripLabelTrackWidth.Text = "Largeur"
        '
        'ToolStripComboBoxTrackWidth
        '
        Me.ToolStripComboBoxTrackWidth.AutoSize = False
        Me.ToolStripComboBoxTrackWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBoxTrackWidth.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBoxTrackWidth.Name = "ToolStripComboBoxTrackWidth"
        Me.ToolStripComboBoxTrackWidth.Size = New System.Drawing.Size(45, 23)
        Me.ToolStripComboBoxTrackWidth.ToolTipText = "Largeur de la piste en mètre"
        '
        'ToolStripLabelTrackOrientation
        '
        Me.ToolStripLabelTrackOrientation.Name = "ToolStripLabelTrackOrientation"
        Me.ToolStripLabelTrackOrientation.Size = New System.Drawing.Size(86, 15)
        Me.ToolStripLabelTrackOrientation.Text = "Orientation"
        Me.ToolStripLabelTrackOrientation.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        '
        'ToolStripComboBoxTrackOrientation
        '
        Me.ToolStripComboBoxTrackOrientation.AutoSize = False
        Me.ToolStripComboBoxTrackOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBoxTrackOrientation.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBoxTrackOrientation.Name = "ToolStripComboBoxTrackOrientation"
        Me.ToolStripComboBoxTrackOrientation.Size = New System.Drawing.Size(50, 23)
        Me.ToolStripComboBoxTrackOrientation.ToolTipText = "Orientation de la carte en degrés"
        '
        'ToolStripMap
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabelTrackWidth, Me.ToolStripComboBoxTrackWidth, Me.ToolStripLabelTrackOrientation, Me.ToolStripComboBoxTrackOrientation})
        Me.ResumeLayout(False)

    End Sub

End Class

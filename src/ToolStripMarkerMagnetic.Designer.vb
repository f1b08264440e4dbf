Partial Class ToolStripMarkerMagnetic
    Inherits System.Windows.Forms.ToolStrip

    Friend WithEvents ToolStripLabelMagneticCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBoxMagneticCount As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabelMagneticStart As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBoxMagneticStart As System.Windows.Forms.ToolStripComboBox

    Private Sub InitializeComponent()
        Me.ToolStripLabelMagneticCount = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBoxMagneticCount = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabelMagneticStart = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBoxMagneticStart = New System.Windows.Forms.ToolStripComboBox()
        Me.SuspendLayout()
        '
        'ToolStripLabelMagneticCount
        '
        Me.ToolStripLabelMagneticCount.Name = "ToolStripLabelMagneticCount"
        Me.ToolStripLabelMagneticCount.Size = New System.Drawing.Size(123, 15)
        Me.ToolStripLabelMagneticCount.Text = "Bandes magnetiques"
        '
        'ToolStripComboBoxMagneticCount
        '
        Me.ToolStripComboBoxMagneticCount.AutoSize = False
        Me.ToolStripComboBoxMagneticCount.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBoxMagneticCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBoxMagneticCount.Name = "ToolStripComboBoxMagneticCount"
        Me.ToolStripComboBoxMagneticCount.Size = New System.Drawing.Size(35, 23)
        Me.ToolStripComboBoxMagneticCount.ToolTipText = "Nombre de bandes magnetiques du circuit"
        '
        'ToolStripLabelMagneticStart
        '
        Me.ToolStripLabelMagneticStart.Enabled = False
        Me.ToolStripLabelMagneticStart.Name = "ToolStripLabelMagneticStart"
        Me.ToolStripLabelMagneticStart.Size = New System.Drawing.Size(83, 15)
        Me.ToolStripLabelMagneticStart.Text = "Bande départ"
        Me.ToolStripLabelMagneticStart.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)

        '
        'ToolStripComboBoxMagneticStart
        '
        Me.ToolStripComboBoxMagneticStart.AutoSize = False
        Me.ToolStripComboBoxMagneticStart.Enabled = False
        Me.ToolStripComboBoxMagneticStart.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBoxMagneticStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBoxMagneticStart.Name = "ToolStripComboBoxMagneticStart"
        Me.ToolStripComboBoxMagneticStart.Size = New System.Drawing.Size(35, 23)
        Me.ToolStripComboBoxMagneticStart.ToolTipText = "Numéro de la bande magnetique de départ"
        '
        'ToolStripMarkerMagnetic
        '
        Me.BackColor = System.Drawing.Color.FromArgb(245, 250, 255)
        Me.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabelMagneticCount, Me.ToolStripComboBoxMagneticCount, Me.ToolStripLabelMagneticStart, Me.ToolStripComboBoxMagneticStart})
        Me.ResumeLayout(False)
    End Sub
End Class

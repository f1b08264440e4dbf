Partial Class ToolStripTrack

    Friend WithEvents ToolStripLabelTrackFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBoxTrackFilter As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabelCoordinateStart As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabelCoordinateCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents NumericUpDownCoordinateStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownCoordinateCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxJoinStartEnd As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTipCoordinateStart As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipCoordinateCount As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer

    ' Elle peut être modifiée à l'aide du Concepteur de composants.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStripLabelTrackFilter = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBoxTrackFilter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabelCoordinateStart = New System.Windows.Forms.ToolStripLabel()
        Me.NumericUpDownCoordinateStart = New System.Windows.Forms.NumericUpDown()
        Me.ToolStripLabelCoordinateCount = New System.Windows.Forms.ToolStripLabel()
        Me.NumericUpDownCoordinateCount = New System.Windows.Forms.NumericUpDown()
        Me.ToolTipCoordinateStart = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipCoordinateCount = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBoxJoinStartEnd = New System.Windows.Forms.CheckBox()
        CType(Me.NumericUpDownCoordinateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCoordinateCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStripLabelTrackFilter
        '
        Me.ToolStripLabelTrackFilter.Name = "ToolStripLabelTrackFilter"
        Me.ToolStripLabelTrackFilter.Size = New System.Drawing.Size(39, 22)
        Me.ToolStripLabelTrackFilter.Text = "Filtre"
        '
        'ToolStripComboBoxTrackFilter
        '
        Me.ToolStripComboBoxTrackFilter.AutoSize = False
        Me.ToolStripComboBoxTrackFilter.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBoxTrackFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBoxTrackFilter.Name = "ToolStripComboBoxTrackFilter"
        Me.ToolStripComboBoxTrackFilter.Size = New System.Drawing.Size(65, 23)
        Me.ToolStripComboBoxTrackFilter.ToolTipText = "Filtrage de la trace"
        '
        'ToolStripLabelCoordinateStart
        '
        Me.ToolStripLabelCoordinateStart.Name = "ToolStripLabelCoordinateStart"
        Me.ToolStripLabelCoordinateStart.Size = New System.Drawing.Size(94, 15)
        Me.ToolStripLabelCoordinateStart.Text = "Point de départ"
        Me.ToolStripLabelCoordinateStart.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        '
        'NumericUpDownCoordinateStart
        '
        Me.NumericUpDownCoordinateStart.Location = New System.Drawing.Point(1, 48)
        Me.NumericUpDownCoordinateStart.Minimum = 1
        Me.NumericUpDownCoordinateStart.Name = "NumericUpDownCoordinateStart"
        Me.NumericUpDownCoordinateStart.Size = New System.Drawing.Size(41, 23)
        Me.NumericUpDownCoordinateStart.TabIndex = 1
        Me.NumericUpDownCoordinateStart.Value = 1
        '
        'ToolStripLabelCoordinateCount
        '
        Me.ToolStripLabelCoordinateCount.Name = "ToolStripLabelCoordinateCount"
        Me.ToolStripLabelCoordinateCount.Size = New System.Drawing.Size(109, 15)
        Me.ToolStripLabelCoordinateCount.Text = "Nombre de points"
        Me.ToolStripLabelCoordinateCount.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        '
        'NumericUpDownCoordinateCount
        '
        Me.NumericUpDownCoordinateCount.Location = New System.Drawing.Point(1, 92)
        Me.NumericUpDownCoordinateCount.Minimum = 2
        Me.NumericUpDownCoordinateCount.Name = "NumericUpDownCoordinateCount"
        Me.NumericUpDownCoordinateCount.Size = New System.Drawing.Size(410, 23)
        Me.NumericUpDownCoordinateCount.TabIndex = 2
        Me.NumericUpDownCoordinateCount.Value = 2
        '
        'CheckBoxJoinStartEnd
        '
        Me.CheckBoxJoinStartEnd.AutoSize = True
        Me.CheckBoxJoinStartEnd.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxJoinStartEnd.Location = New System.Drawing.Point(1, 118)
        Me.CheckBoxJoinStartEnd.Name = "CheckBoxJoinStartEnd"
        Me.CheckBoxJoinStartEnd.Size = New System.Drawing.Size(107, 19)
        Me.CheckBoxJoinStartEnd.TabIndex = 1
        Me.CheckBoxJoinStartEnd.Text = "Lier Début-Fin"
        Me.CheckBoxJoinStartEnd.UseVisualStyleBackColor = True
        Me.CheckBoxJoinStartEnd.Padding = New System.Windows.Forms.Padding(6, 2, 0, 0)
        '
        'ToolStripTrack
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabelTrackFilter, Me.ToolStripComboBoxTrackFilter, Me.ToolStripLabelCoordinateStart, Me.ToolStripLabelCoordinateCount})
        CType(Me.NumericUpDownCoordinateStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCoordinateCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

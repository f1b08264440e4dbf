<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogVideoEncodingSettings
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
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogVideoEncodingSettings))
        Me.ComboBoxResolution = New System.Windows.Forms.ComboBox()
        Me.LabelResolution = New System.Windows.Forms.Label()
        Me.LabelEnd = New System.Windows.Forms.Label()
        Me.LabelStart = New System.Windows.Forms.Label()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SaveVideoFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelStartTimeValue = New System.Windows.Forms.Label()
        Me.LabelEndTimeValue = New System.Windows.Forms.Label()
        Me.LabelDuration = New System.Windows.Forms.Label()
        Me.LabelDurationValue = New System.Windows.Forms.Label()
        Me.CheckBoxLogo = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.SliderBarStartTime = New SliderBar()
        Me.SliderBarEndTime = New SliderBar()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxResolution
        '
        Me.ComboBoxResolution.DisplayMember = "1080"
        Me.ComboBoxResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxResolution.FormattingEnabled = True
        Me.ComboBoxResolution.Location = New System.Drawing.Point(748, 3)
        Me.ComboBoxResolution.MinimumSize = New System.Drawing.Size(100, 0)
        Me.ComboBoxResolution.Name = "ComboBoxResolution"
        Me.ComboBoxResolution.Size = New System.Drawing.Size(100, 21)
        Me.ComboBoxResolution.TabIndex = 136
        '
        'LabelResolution
        '
        Me.LabelResolution.AutoSize = True
        Me.LabelResolution.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelResolution.ForeColor = System.Drawing.Color.Black
        Me.LabelResolution.Location = New System.Drawing.Point(679, 0)
        Me.LabelResolution.Name = "LabelResolution"
        Me.LabelResolution.Size = New System.Drawing.Size(63, 29)
        Me.LabelResolution.TabIndex = 135
        Me.LabelResolution.Text = "Résolution :"
        Me.LabelResolution.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelEnd
        '
        Me.LabelEnd.AutoSize = True
        Me.LabelEnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelEnd.ForeColor = System.Drawing.Color.Black
        Me.LabelEnd.Location = New System.Drawing.Point(3, 29)
        Me.LabelEnd.Name = "LabelEnd"
        Me.LabelEnd.Size = New System.Drawing.Size(42, 29)
        Me.LabelEnd.TabIndex = 134
        Me.LabelEnd.Text = "Fin :"
        Me.LabelEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelStart
        '
        Me.LabelStart.AutoSize = True
        Me.LabelStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelStart.ForeColor = System.Drawing.Color.Black
        Me.LabelStart.Location = New System.Drawing.Point(3, 0)
        Me.LabelStart.Name = "LabelStart"
        Me.LabelStart.Size = New System.Drawing.Size(42, 29)
        Me.LabelStart.TabIndex = 133
        Me.LabelStart.Text = "Début :"
        Me.LabelStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonOk
        '
        Me.ButtonOk.AutoSize = True
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ButtonOk.Location = New System.Drawing.Point(3, 3)
        Me.ButtonOk.MinimumSize = New System.Drawing.Size(75, 0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AutoSize = True
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(94, 3)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(75, 0)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 138
        Me.ButtonCancel.Text = "Annuler"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'SaveVideoFileDialog
        '
        Me.SaveVideoFileDialog.Filter = "Fichier Vidéo |*.mp4"
        '
        'LabelStartTimeValue
        '
        Me.LabelStartTimeValue.AutoSize = True
        Me.LabelStartTimeValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelStartTimeValue.Location = New System.Drawing.Point(604, 0)
        Me.LabelStartTimeValue.Name = "LabelStartTimeValue"
        Me.LabelStartTimeValue.Size = New System.Drawing.Size(49, 29)
        Me.LabelStartTimeValue.TabIndex = 145
        Me.LabelStartTimeValue.Text = "00:00:00"
        Me.LabelStartTimeValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEndTimeValue
        '
        Me.LabelEndTimeValue.AutoSize = True
        Me.LabelEndTimeValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelEndTimeValue.Location = New System.Drawing.Point(604, 29)
        Me.LabelEndTimeValue.Name = "LabelEndTimeValue"
        Me.LabelEndTimeValue.Size = New System.Drawing.Size(49, 29)
        Me.LabelEndTimeValue.TabIndex = 147
        Me.LabelEndTimeValue.Text = "00:00:00"
        Me.LabelEndTimeValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDuration
        '
        Me.LabelDuration.AutoSize = True
        Me.LabelDuration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDuration.ForeColor = System.Drawing.Color.Black
        Me.LabelDuration.Location = New System.Drawing.Point(3, 58)
        Me.LabelDuration.Name = "LabelDuration"
        Me.LabelDuration.Size = New System.Drawing.Size(42, 29)
        Me.LabelDuration.TabIndex = 150
        Me.LabelDuration.Text = "Durée :"
        Me.LabelDuration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDurationValue
        '
        Me.LabelDurationValue.AutoSize = True
        Me.LabelDurationValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelDurationValue.Location = New System.Drawing.Point(51, 58)
        Me.LabelDurationValue.Name = "LabelDurationValue"
        Me.LabelDurationValue.Size = New System.Drawing.Size(49, 29)
        Me.LabelDurationValue.TabIndex = 151
        Me.LabelDurationValue.Text = "00:00:00"
        Me.LabelDurationValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxLogo
        '
        Me.CheckBoxLogo.AutoSize = True
        Me.CheckBoxLogo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TableLayoutPanel2.SetColumnSpan(Me.CheckBoxLogo, 2)
        Me.CheckBoxLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxLogo.Location = New System.Drawing.Point(106, 61)
        Me.CheckBoxLogo.Name = "CheckBoxLogo"
        Me.CheckBoxLogo.Size = New System.Drawing.Size(547, 23)
        Me.CheckBoxLogo.TabIndex = 152
        Me.CheckBoxLogo.Text = "Ajouter logo Studio Exemple (en haut à gauche)"
        Me.CheckBoxLogo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxLogo.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 7
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.LabelStart, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelEnd, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelDuration, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.SliderBarStartTime, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SliderBarEndTime, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelDurationValue, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ComboBoxResolution, 6, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelResolution, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelStartTimeValue, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelEndTimeValue, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxLogo, 2, 2)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 11)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(851, 87)
        Me.TableLayoutPanel2.TabIndex = 154
        '
        'SliderBarStartTime
        '
        Me.SliderBarStartTime.BackColor = System.Drawing.Color.Transparent
        Me.SliderBarStartTime.BorderColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.SetColumnSpan(Me.SliderBarStartTime, 2)
        Me.SliderBarStartTime.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SliderBarStartTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(123, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.SliderBarStartTime.IndentHeight = 4
        Me.SliderBarStartTime.IndentWidth = 4
        Me.SliderBarStartTime.Location = New System.Drawing.Point(51, 3)
        Me.SliderBarStartTime.Minimum = 0
        Me.SliderBarStartTime.Name = "SliderBarStartTime"
        Me.SliderBarStartTime.Size = New System.Drawing.Size(547, 24)
        Me.SliderBarStartTime.TabIndex = 148
        Me.SliderBarStartTime.TabStop = False
        Me.SliderBarStartTime.TickColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.SliderBarStartTime.TickHeight = 4
        Me.SliderBarStartTime.ToolTipText = ""
        Me.SliderBarStartTime.TrackerColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.SliderBarStartTime.TrackerSize = New System.Drawing.Size(16, 16)
        Me.SliderBarStartTime.TrackLineColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.SliderBarStartTime.Value = 0
        '
        'SliderBarEndTime
        '
        Me.SliderBarEndTime.BackColor = System.Drawing.Color.Transparent
        Me.SliderBarEndTime.BorderColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.SetColumnSpan(Me.SliderBarEndTime, 2)
        Me.SliderBarEndTime.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SliderBarEndTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(123, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.SliderBarEndTime.IndentHeight = 4
        Me.SliderBarEndTime.IndentWidth = 4
        Me.SliderBarEndTime.Location = New System.Drawing.Point(51, 32)
        Me.SliderBarEndTime.Minimum = 0
        Me.SliderBarEndTime.Name = "SliderBarEndTime"
        Me.SliderBarEndTime.Size = New System.Drawing.Size(547, 24)
        Me.SliderBarEndTime.TabIndex = 149
        Me.SliderBarEndTime.TickColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.SliderBarEndTime.TickHeight = 4
        Me.SliderBarEndTime.ToolTipText = ""
        Me.SliderBarEndTime.TrackerColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.SliderBarEndTime.TrackerSize = New System.Drawing.Size(16, 16)
        Me.SliderBarEndTime.TrackLineColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.SliderBarEndTime.Value = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.AutoSize = True
        Me.TableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.ButtonOk, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.ButtonCancel, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(685, 98)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(172, 29)
        Me.TableLayoutPanel3.TabIndex = 155
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel3, 0, 3)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.Padding = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(863, 133)
        Me.TableLayoutPanel4.TabIndex = 156
        '
        'DialogVideoEncodingSettings
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(864, 134)
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogVideoEncodingSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration vidéo"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboBoxResolution As System.Windows.Forms.ComboBox
    Friend WithEvents LabelResolution As System.Windows.Forms.Label
    Friend WithEvents LabelEnd As System.Windows.Forms.Label
    Friend WithEvents LabelStart As System.Windows.Forms.Label
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents SaveVideoFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelStartTimeValue As System.Windows.Forms.Label
    Friend WithEvents LabelEndTimeValue As System.Windows.Forms.Label
    Friend WithEvents SliderBarStartTime As SliderBar
    Friend WithEvents SliderBarEndTime As SliderBar
    Friend WithEvents LabelDuration As System.Windows.Forms.Label
    Friend WithEvents LabelDurationValue As System.Windows.Forms.Label
    Friend WithEvents CheckBoxLogo As CheckBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
End Class

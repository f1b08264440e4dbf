Partial Class BoxMap
    Inherits BoxGeo

    Friend WithEvents BoxTrackTrace1 As BoxTrackTrace

    Private Sub InitializeComponent()
        Me.BoxTrackTrace1 = New BoxTrackTrace()
        Me.SuspendLayout()
        '
        'BoxTrackTrace1
        '
        Me.BoxTrackTrace1.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.BoxTrackTrace1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BoxTrackTrace1.Location = New System.Drawing.Point(0, 0)
        Me.BoxTrackTrace1.Name = "BoxMap1"
        Me.BoxTrackTrace1.Size = New System.Drawing.Size(482, 374)
        Me.BoxTrackTrace1.TabIndex = 0
        '
        'BoxMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BoxTrackTrace1)
        Me.Name = "BoxMapFinal"
        Me.Size = New System.Drawing.Size(482, 374)
        Me.ResumeLayout(False)

    End Sub

End Class

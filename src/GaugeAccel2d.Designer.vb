Option Compare Text

Partial Class GaugeAccel2d

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeAccel2d
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(170, 170)
        Me.Name = "GaugeAccel2d"
        Me.ResumeLayout(False)

    End Sub

End Class

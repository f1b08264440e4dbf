Partial Class GaugeSpeed
    Inherits Gauge

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeSpeed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(170, 170)
        Me.Name = "GaugeSpeed"
        Me.ResumeLayout(False)

    End Sub
End Class

Partial Class GaugeAngle
    Inherits Gauge

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeAngle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(280, 170)
        Me.Name = "GaugeAngle"
        Me.ResumeLayout(False)

    End Sub
End Class

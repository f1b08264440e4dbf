Partial Class GaugeMap
    Inherits Gauge

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(200, 200)
        Me.Name = "GaugeMap"
        Me.ResumeLayout(False)

    End Sub
End Class

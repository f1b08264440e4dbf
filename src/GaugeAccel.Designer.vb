Option Compare Text

Partial Class GaugeAccel

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeAccel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(136, 170)
        Me.Name = "GaugeAccel"
        Me.ResumeLayout(False)

    End Sub

End Class

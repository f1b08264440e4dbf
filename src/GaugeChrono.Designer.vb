Partial Class GaugeChrono
    Inherits Gauge

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'GaugeChrono
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Size = New System.Drawing.Size(336, 170)
        Me.Name = "GaugeChrono"
        Me.ResumeLayout(False)

    End Sub
End Class

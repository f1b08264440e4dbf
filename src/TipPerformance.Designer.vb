<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TipPerformance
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
        Me.components = New System.ComponentModel.Container
        Me.LabelAccel = New System.Windows.Forms.Label
        Me.LabelCurrentTime = New System.Windows.Forms.Label
        Me.LabelSpeed = New System.Windows.Forms.Label
        Me.TimerCursorLocation = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LabelAccel
        '
        Me.LabelAccel.AutoSize = True
        Me.LabelAccel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAccel.ForeColor = System.Drawing.Color.White
        Me.LabelAccel.Location = New System.Drawing.Point(4, 40)
        Me.LabelAccel.Name = "LabelAccel"
        Me.LabelAccel.Size = New System.Drawing.Size(110, 15)
        Me.LabelAccel.TabIndex = 7
        Me.LabelAccel.Text = "Décélération : 0.0g"
        '
        'LabelCurrentTime
        '
        Me.LabelCurrentTime.AutoSize = True
        Me.LabelCurrentTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCurrentTime.ForeColor = System.Drawing.Color.White
        Me.LabelCurrentTime.Location = New System.Drawing.Point(4, 4)
        Me.LabelCurrentTime.Name = "LabelCurrentTime"
        Me.LabelCurrentTime.Size = New System.Drawing.Size(146, 15)
        Me.LabelCurrentTime.TabIndex = 6
        Me.LabelCurrentTime.Text = "Temps courant : 00:00.00"
        '
        'LabelSpeed
        '
        Me.LabelSpeed.AutoSize = True
        Me.LabelSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpeed.ForeColor = System.Drawing.Color.White
        Me.LabelSpeed.Location = New System.Drawing.Point(4, 22)
        Me.LabelSpeed.Name = "LabelSpeed"
        Me.LabelSpeed.Size = New System.Drawing.Size(89, 15)
        Me.LabelSpeed.TabIndex = 4
        Me.LabelSpeed.Text = "Vitesse : 0km/h"
        '
        'TimerCursorLocation
        '
        Me.TimerCursorLocation.Enabled = True
        Me.TimerCursorLocation.Interval = 10
        '
        'TipPerformance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(154, 60)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelAccel)
        Me.Controls.Add(Me.LabelCurrentTime)
        Me.Controls.Add(Me.LabelSpeed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TipPerformance"
        Me.Opacity = 0.9
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelAccel As System.Windows.Forms.Label
    Friend WithEvents LabelCurrentTime As System.Windows.Forms.Label
    Friend WithEvents LabelSpeed As System.Windows.Forms.Label
    Friend WithEvents TimerCursorLocation As System.Windows.Forms.Timer

End Class

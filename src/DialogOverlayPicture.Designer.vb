Partial Class DialogOverlayPicture
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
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

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogOverlayPicture))
      Me.OverlayPictureBox = New System.Windows.Forms.PictureBox
      CType(Me.OverlayPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'OverlayPictureBox
      '
      Me.OverlayPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.OverlayPictureBox.Location = New System.Drawing.Point(12, 12)
      Me.OverlayPictureBox.Name = "OverlayPictureBox"
      Me.OverlayPictureBox.Size = New System.Drawing.Size(411, 231)
      Me.OverlayPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
      Me.OverlayPictureBox.TabIndex = 2
      Me.OverlayPictureBox.TabStop = False
      '
      'DialogOverlayPicture
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
      Me.ClientSize = New System.Drawing.Size(435, 259)
      Me.Controls.Add(Me.OverlayPictureBox)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.KeyPreview = True
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "DialogOverlayPicture"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Overlay Picture"
      CType(Me.OverlayPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

   Friend WithEvents OverlayPictureBox As System.Windows.Forms.PictureBox
End Class

Partial Public Class DialogExplorerCreateNew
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExplorerCreateNew))
      Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
      Me.LabelName = New System.Windows.Forms.Label()
      Me.TextBoxFileName = New System.Windows.Forms.TextBox()
      Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
      Me.ButtonOk = New System.Windows.Forms.Button()
      Me.ButtonCancel = New System.Windows.Forms.Button()
      Me.TableLayoutPanel1.SuspendLayout
      Me.TableLayoutPanel3.SuspendLayout
      Me.SuspendLayout
      '
      'TableLayoutPanel1
      '
      Me.TableLayoutPanel1.AutoSize = true
      Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
      Me.TableLayoutPanel1.ColumnCount = 2
      Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
      Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
      Me.TableLayoutPanel1.Controls.Add(Me.LabelName, 0, 0)
      Me.TableLayoutPanel1.Controls.Add(Me.TextBoxFileName, 1, 0)
      Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 2)
      Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
      Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
      Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(6)
      Me.TableLayoutPanel1.RowCount = 3
      Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
      Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10!))
      Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
      Me.TableLayoutPanel1.Size = New System.Drawing.Size(245, 77)
      Me.TableLayoutPanel1.TabIndex = 5
      '
      'LabelName
      '
      Me.LabelName.AutoSize = true
      Me.LabelName.Dock = System.Windows.Forms.DockStyle.Fill
      Me.LabelName.Location = New System.Drawing.Point(9, 6)
      Me.LabelName.Name = "LabelName"
      Me.LabelName.Size = New System.Drawing.Size(16, 26)
      Me.LabelName.TabIndex = 1
      Me.LabelName.Text = "- :"
      Me.LabelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'TextBoxFileName
      '
      Me.TextBoxFileName.Dock = System.Windows.Forms.DockStyle.Fill
      Me.TextBoxFileName.Location = New System.Drawing.Point(31, 9)
      Me.TextBoxFileName.Name = "TextBoxFileName"
      Me.TextBoxFileName.Size = New System.Drawing.Size(205, 20)
      Me.TextBoxFileName.TabIndex = 0
      '
      'TableLayoutPanel3
      '
      Me.TableLayoutPanel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
      Me.TableLayoutPanel3.AutoSize = true
      Me.TableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
      Me.TableLayoutPanel3.ColumnCount = 3
      Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
      Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10!))
      Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
      Me.TableLayoutPanel3.Controls.Add(Me.ButtonOk, 0, 0)
      Me.TableLayoutPanel3.Controls.Add(Me.ButtonCancel, 2, 0)
      Me.TableLayoutPanel3.Location = New System.Drawing.Point(67, 42)
      Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
      Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
      Me.TableLayoutPanel3.RowCount = 1
      Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle)
      Me.TableLayoutPanel3.Size = New System.Drawing.Size(172, 29)
      Me.TableLayoutPanel3.TabIndex = 156
      '
      'ButtonOk
      '
      Me.ButtonOk.AutoSize = true
      Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.ButtonOk.Location = New System.Drawing.Point(3, 3)
      Me.ButtonOk.MinimumSize = New System.Drawing.Size(75, 0)
      Me.ButtonOk.Name = "ButtonOk"
      Me.ButtonOk.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
      Me.ButtonOk.TabIndex = 1
      Me.ButtonOk.Text = "OK"
      Me.ButtonOk.UseVisualStyleBackColor = true
      '
      'ButtonCancel
      '
      Me.ButtonCancel.AutoSize = true
      Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.ButtonCancel.Location = New System.Drawing.Point(94, 3)
      Me.ButtonCancel.MinimumSize = New System.Drawing.Size(75, 0)
      Me.ButtonCancel.Name = "ButtonCancel"
      Me.ButtonCancel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
      Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
      Me.ButtonCancel.TabIndex = 138
      Me.ButtonCancel.Text = "Annuler"
      Me.ButtonCancel.UseVisualStyleBackColor = true
      '
      'DialogExplorerCreateNew
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.AutoSize = true
      Me.ClientSize = New System.Drawing.Size(247, 79)
      Me.Controls.Add(Me.TableLayoutPanel1)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
      Me.MaximizeBox = false
      Me.MinimizeBox = false
      Me.Name = "DialogExplorerCreateNew"
      Me.ShowInTaskbar = false
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "DialogExplorerNewFile"
      Me.TableLayoutPanel1.ResumeLayout(false)
      Me.TableLayoutPanel1.PerformLayout
      Me.TableLayoutPanel3.ResumeLayout(false)
      Me.TableLayoutPanel3.PerformLayout
      Me.ResumeLayout(false)
      Me.PerformLayout

End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextBoxFileName As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class

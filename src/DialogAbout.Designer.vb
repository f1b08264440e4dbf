Partial Class DialogAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogAbout))
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelEmail = New System.Windows.Forms.Label()
        Me.LinkLabelMail = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelUrl = New System.Windows.Forms.LinkLabel()
        Me.LabelWebsite = New System.Windows.Forms.Label()
        Me.LabelApplicationVersion = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.AutoSize = True
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonOk.Location = New System.Drawing.Point(368, 123)
        Me.ButtonOk.MinimumSize = New System.Drawing.Size(75, 0)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "OK"
        '
        'LabelProductName
        '
        Me.LabelProductName.AutoSize = True
        Me.LabelProductName.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelProductName.Location = New System.Drawing.Point(217, 12)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(131, 24)
        Me.LabelProductName.TabIndex = 2
        Me.LabelProductName.Text = "Product Name"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVersion.Location = New System.Drawing.Point(218, 39)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(48, 13)
        Me.LabelVersion.TabIndex = 3
        Me.LabelVersion.Text = "Version :"
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmail.Location = New System.Drawing.Point(218, 71)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(38, 13)
        Me.LabelEmail.TabIndex = 4
        Me.LabelEmail.Text = "Email :"
        '
        'LinkLabelMail
        '
        Me.LinkLabelMail.AutoSize = True
        Me.LinkLabelMail.Location = New System.Drawing.Point(278, 71)
        Me.LinkLabelMail.Name = "LinkLabelMail"
        Me.LinkLabelMail.Size = New System.Drawing.Size(152, 13)
        Me.LinkLabelMail.TabIndex = 6
        Me.LinkLabelMail.TabStop = True
        Me.LinkLabelMail.Text = "contact@vendor.example"
        '
        'LinkLabelUrl
        '
        Me.LinkLabelUrl.AutoSize = True
        Me.LinkLabelUrl.Location = New System.Drawing.Point(278, 92)
        Me.LinkLabelUrl.Name = "LinkLabelUrl"
        Me.LinkLabelUrl.Size = New System.Drawing.Size(141, 13)
        Me.LinkLabelUrl.TabIndex = 8
        Me.LinkLabelUrl.TabStop = True
        Me.LinkLabelUrl.Text = "https://vendor.example"
        '
        'LabelWebsite
        '
        Me.LabelWebsite.AutoSize = True
        Me.LabelWebsite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWebsite.Location = New System.Drawing.Point(218, 92)
        Me.LabelWebsite.Name = "LabelWebsite"
        Me.LabelWebsite.Size = New System.Drawing.Size(57, 13)
        Me.LabelWebsite.TabIndex = 7
        Me.LabelWebsite.Text = "Site Web :"
        '
        'LabelApplicationVersion
        '
        Me.LabelApplicationVersion.AutoSize = True
        Me.LabelApplicationVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelApplicationVersion.Location = New System.Drawing.Point(268, 39)
        Me.LabelApplicationVersion.Name = "LabelApplicationVersion"
        Me.LabelApplicationVersion.Size = New System.Drawing.Size(40, 13)
        Me.LabelApplicationVersion.TabIndex = 9
        Me.LabelApplicationVersion.Text = "0.0.0.0"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = Global.My.Resources.Resources.ReLogo2
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(188, 58)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'DialogAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CancelButton = Me.ButtonOk
        Me.ClientSize = New System.Drawing.Size(455, 158)
        Me.Controls.Add(Me.LabelApplicationVersion)
        Me.Controls.Add(Me.LinkLabelUrl)
        Me.Controls.Add(Me.LabelWebsite)
        Me.Controls.Add(Me.LinkLabelMail)
        Me.Controls.Add(Me.LabelEmail)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelProductName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ButtonOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "À propos"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents LinkLabelMail As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelUrl As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelWebsite As System.Windows.Forms.Label
    Friend WithEvents LabelApplicationVersion As System.Windows.Forms.Label

End Class

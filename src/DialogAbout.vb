''' <summary>
''' Boite de dialogue à propos
''' </summary>
Public Class DialogAbout

    ''' <summary>
    ''' Ecteur de la boite de dialogue
    ''' </summary>
    Sub New()

        ' cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Text = ResourceManager.GetText("about", "about", Application.ProductName)
        LabelVersion.Text = ResourceManager.GetText("about", "version")
        LabelEmail.Text = ResourceManager.GetText("about", "email")
        LabelWebsite.Text = ResourceManager.GetText("about", "website")

        ButtonOk.Text = ResourceManager.GetText("button", "ok")
        LabelProductName.Text = Application.ProductName
        LabelApplicationVersion.Text = Application.ProductVersion

    End Sub

    ''' <summary>
    ''' Fermeture de la boite de dialogue
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' The designer gives this button a Cancel result so Escape cancels, but a click reports
        ' OK.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Click sur le lien mail
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub LinkLabelMail_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMail.LinkClicked
        Dim lProcess As Process = New Process()
        ' The link text is the address, so editing the label changes where mail goes; the mailto
        ' prefix makes the shell open the default mail client.
        lProcess.StartInfo.FileName = "mailto:" & LinkLabelMail.Text
        lProcess.Start()
        Close()
    End Sub

    ''' <summary>
    ''' Click sur le lien URL
    ''' </summary>
    ''' <param name="sender">Envoyeur de l'événement</param>
    ''' <param name="e">Descripteur de l'événement</param>
    Private Sub LinkLabelUrl_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelUrl.LinkClicked
        Dim lProcess As Process = New Process()
        ' The label text itself is the URL the shell opens in the default browser.
        lProcess.StartInfo.FileName = LinkLabelUrl.Text
        lProcess.Start()
        Close()
    End Sub

End Class

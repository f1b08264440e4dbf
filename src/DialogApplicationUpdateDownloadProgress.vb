Option Compare Text

''' <summary>
''' The caption and the button text come from ResourceManager, so they are empty when Res.xml or the
''' entries are missing.
''' </summary>
Public Class DialogApplicationUpdateDownloadProgress

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Text = ResourceManager.GetText("executable_update", "application_download")
        ButtonCancel.Text = ResourceManager.GetText("button", "cancel")
    End Sub

    Public Property Value() As Integer
        Get
            Return ProgressBarText1.Value
        End Get
        Set(ByVal value As Integer)
            ' Setting the Blocks style on every set lets a bar left in another style, such as
            ' marquee, show the numeric value.
            ProgressBarText1.Style = ProgressBarStyle.Blocks
            ProgressBarText1.Value = value
        End Set
    End Property

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Setting DialogResult lets a ShowDialog caller see Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class

''' <summary>
''' Asks where to save a file that is not on disk yet: "save as", "save to my maps", or cancel.
''' </summary>
Public Class DialogSelectMapFileDestination
    ''' <summary>
    ''' The pressed button; closing the dialog any other way leaves Ignore.
    ''' </summary>
    Private Result As DialogSelectMapFileDestinationResult = DialogSelectMapFileDestinationResult.Ignore

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ButtonSaveAs.Text = ResourceManager.GetText("file_system", "save_as")
        ButtonSaveAsMy.Text = ResourceManager.GetText("file_system", "save_to_my_maps")
        ButtonCancel.Text = ResourceManager.GetText("button", "cancel")
    End Sub

    Public Overloads Shared Function ShowDialog(ByVal Owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogSelectMapFileDestinationResult
        Using Dlg As New DialogSelectMapFileDestination
            Return Dlg.Ask(Owner, text, caption)
        End Using
    End Function

    ''' <summary>
    ''' Shows the question and returns the pressed button.
    ''' </summary>
    Protected Function Ask(ByVal Owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogSelectMapFileDestinationResult
        Me.Text = caption
        LabelText.Text = text
        PictureBox1.BackgroundImage = SystemIcons.Question.ToBitmap
        MyBase.ShowDialog(Owner)
        Return Result
    End Function

    Private Sub ButtonSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveAs.Click
        Result = DialogSelectMapFileDestinationResult.SaveAs
        Me.Close()
    End Sub

    Private Sub ButtonSaveAsMy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveAsMy.Click
        Result = DialogSelectMapFileDestinationResult.SaveAsMy
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Result = DialogSelectMapFileDestinationResult.Ignore
        Me.Close()
    End Sub
End Class

' Shows a modal notice that a video encoding has finished, with localized button texts, an
' information icon and a sound. The shared ShowDialog builds the form, sets the message, waits for
' the user, and then, if the destination-folder button was chosen, opens that folder in the
' platform's file browser. The two click handlers only record the choice in a private field and
' close the form. ShowDialog reads that field once the modal call has returned.
Imports ReMedia

Public Class DialogVideoEncodingSucceeded
    ''' <summary>
    ''' Holds which button the user pressed, as the enum rather than the form's own result.
    ''' ShowDialog reads it after the window closes.
    ''' </summary>
    Private DialogResult As DialogVideoEncodingSucceededResult

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ButtonOpenDestinationDirectory.Text = ResourceManager.GetText("video_encoding", "open_destination_folder")
        ButtonOk.Text = ResourceManager.GetText("button", "ok")

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    Public Overloads Shared Function ShowDialog(ByVal Owner As IWin32Window, ByVal title As String, ByVal filePath As String) As DialogVideoEncodingSucceededResult
        Dim Dlg As New DialogVideoEncodingSucceeded

        Dlg.Text = title

        Dlg.LabelText.Text = ResourceManager.GetText("video_encoding", "video_encoding_succeeded_info", IO.Path.GetFileName(filePath))
        ' Widens the form so that the label's right edge plus a 15 pixel margin fits, and never
        ' narrows it. For example, width 300 with the label ending at 340 gives 355.
        Dlg.Width = Math.Max(Dlg.Width, Dlg.LabelText.Bounds.Right + 15)

        Dlg.PictureBox1.BackgroundImage = SystemIcons.Information.ToBitmap
        Media.SystemSounds.Exclamation.Play()

        Dlg.ShowDialog(Owner)

        If Dlg.DialogResult = DialogVideoEncodingSucceededResult.OpenDestinationDirectory Then
            ' "/select," opens the containing folder with the file highlighted; quotes keep paths
            ' with spaces whole. Elsewhere than Windows, xdg-open opens the folder.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", """" & IO.Path.GetDirectoryName(filePath) & """")
            Else
                Process.Start("explorer.exe", "/select,""" & filePath & """")
            End If
        End If
        ' Callers get OK for both buttons, since the folder has already been opened here.
        Return DialogVideoEncodingSucceededResult.OK
    End Function

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.DialogResult = DialogVideoEncodingSucceededResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonOpenDestinationDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpenDestinationDirectory.Click
        Me.DialogResult = DialogVideoEncodingSucceededResult.OpenDestinationDirectory
        Me.Close()
    End Sub

    Private Sub DialogVideoEncodingSucceeded_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

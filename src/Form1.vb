Option Compare Text

Imports Gps
Imports CoreUtils
Imports CoreUtils.FileIO
Imports MapApp
Imports MapApp.FileIO


Public Class Form1

    Private WithEvents ApplicationUpdate As New ApplicationUpdate()

    Private _uiContext As UiContext
    Private _privateProfile As New PrivateProfile(CONFIG_FILE_PATH)
    Private _formClosing As Boolean = False

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _uiContext = New UiContext(Me)
    End Sub

    Private Shared Function TimestampCorrection(ByVal markerCoordinate As GeoCoordinate, ByVal measurementB As GeoCoordinate, ByVal measurementC As GeoCoordinate) As UInt32

        'Find unknow side of triangle
        Dim SideC As Double = GetDistance(markerCoordinate, measurementB)

        'Find known side of triangle
        Dim SideA As Double = GetDistance(markerCoordinate, measurementC)
        Dim SideB As Double = GetDistance(measurementB, measurementC)

        'Is the markerCoordinate closer to measurementB?
        Dim gamma As Double = (Math.Pow(SideC, 2) + Math.Pow(SideB, 2) - Math.Pow(SideA, 2)) / (2 * Math.Pow(SideB, 2))


        Return 0
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On met le titre de l'application dans le titre de la form
        Me.Text = Application.ProductName

        ' Utilisation du style XP
        Application.EnableVisualStyles()

        ' Create application folders
        CreateApplicationFolders()

        ' Journal application
        Log.FileName = LOG_FILE_PATH
        ' The log is cleared at every start, so it holds only the current session.
        Log.Delete()
        Log.WriteLine(Application.ProductName & ".exe v" & Application.ProductVersion)
        Log.WriteLine(DateTime.Now.ToString("dddd d MMMM yyyy HH:mm:ss"))
        Log.WriteLine("Application loading")

        ' Initialize statusbar
        Me.ToolStripStatusLabelConnected.Text = String.Empty
        Me.ToolStripStatusLabelDownloadFileName.Text = String.Empty
        Me.ToolStripStatusLabelDownloadSpeed.Visible = False
        Me.ToolStripProgressBarDownload.Visible = False

        ' Initialize trackmanager
        Me.PanelTrackManager1.TreeViewExplorerMapFile1.RootDirectory = MAP_PATH
        AddHandler Me.PanelTrackManager1.ToolStripMenuItemFileExit.Click, AddressOf ToolStripMenuItemExit_Click
        AddHandler Me.PanelTrackManager1.ToolStripMenuItemHelp.Click, AddressOf ToolStripMenuItemAbout_Click
        AddHandler Me.PanelTrackManager1.TreeViewExplorerMapFile1.FileSystemElementMoved, AddressOf TreeViewExplorer_MapFileMoved

        ' Initialize dataperf and videoperf
        Me.PanelDataPerf1.ToolStripButtonExplorerMap1.RootDirectory = MAP_PATH
        AddHandler Me.PanelDataPerf1.ToolStripMenuItemFileExit.Click, AddressOf ToolStripMenuItemExit_Click
        AddHandler Me.PanelDataPerf1.ToolStripMenuItemHelp.Click, AddressOf ToolStripMenuItemAbout_Click
        Me.PanelVideoPerf1.ToolStripButtonExplorerMap1.RootDirectory = MAP_PATH
        AddHandler Me.PanelVideoPerf1.ToolStripMenuItemFileExit.Click, AddressOf ToolStripMenuItemExit_Click
        AddHandler Me.PanelVideoPerf1.ToolStripMenuItemHelp.Click, AddressOf ToolStripMenuItemAbout_Click

        ' On affiche le PanelTrackManager
        Me.ToolStripButtonTrackManager.PerformClick()

        ' Restore window state
        RestoreWindowDisposition()

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The panel is closed only once, even if FormClosing is raised again.
        If Not _formClosing Then

            ' fermature du volet PanelTrackManager
            Me.PanelTrackManager1.Close()
            Me.PanelDataPerf1.Close()
            Me.PanelVideoPerf1.Close()
            _formClosing = True
        End If

        ' Sauvegarde de la position de la fenetre
        SaveWindowDisposition()

        ' Journal application
        Log.WriteLine("Application closing")
        Log.WriteLine("")

    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Synchronisation du Monitor
        FileSystemInternalMonitor.SynchronizingObject = Me

        ' On recupere les infos de la version la plus recente de l'application
        ApplicationUpdate.GetFileInfos(Application.ProductName)

    End Sub

    Private Sub PanelTrackManager1_Showing(ByVal sender As Object) Handles PanelTrackManager1.Showing
        ' The status strip's height is left free. With the designer sizes, 548 - 22 gives a height
        ' of 526.
        PanelTrackManager1.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - Me.StatusStrip1.Height)
    End Sub

    ''' <summary>Shows the panel of the button, through the panels' own Show and Hide, which move the shortcut keys</summary>
    Private Sub ToolStripButtonPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonTrackManager.Click, ToolStripButtonDataPerf.Click, ToolStripButtonVideoPerf.Click
        If sender IsNot ToolStripButtonTrackManager Then Me.PanelTrackManager1.Hide()
        If sender IsNot ToolStripButtonDataPerf Then Me.PanelDataPerf1.Hide()
        If sender IsNot ToolStripButtonVideoPerf Then Me.PanelVideoPerf1.Hide()
        If sender Is ToolStripButtonTrackManager Then Me.PanelTrackManager1.Show()
        If sender Is ToolStripButtonDataPerf Then Me.PanelDataPerf1.Show()
        If sender Is ToolStripButtonVideoPerf Then Me.PanelVideoPerf1.Show()
        For Each button As ToolStripButton In Me.ToolStripPanels.Items
            button.Checked = button Is sender
        Next
    End Sub

    Private _windowStateBeforeFullScreen As FormWindowState = FormWindowState.Normal

    Private Sub PanelVideoPerf1_FullScreenStateChanged(ByVal sender As Object, ByVal state As Boolean) Handles PanelVideoPerf1.FullScreenStateChanged
        ' In full screen the video panel alone covers the screen
        If state Then _windowStateBeforeFullScreen = Me.WindowState
        Me.StatusStrip1.Visible = Not state
        Me.ToolStripPanels.Visible = Not state
        Me.FormBorderStyle = If(state, FormBorderStyle.None, FormBorderStyle.Sizable)
        Me.WindowState = FormWindowState.Normal
        Me.WindowState = If(state, FormWindowState.Maximized, _windowStateBeforeFullScreen)
    End Sub

    Private WithEvents dialogDownloadProgress As New DialogApplicationUpdateDownloadProgress()

    ''' <summary>Compare the current product version to the most recent version</summary>
    Private Sub ApplicationUpdate_FileInfosCompleted(sender As Object, name As String, version As String) Handles ApplicationUpdate.FileInfosCompleted

        ' Si la version courante est plus ancienne que celle du repository
        ' Compared as versions, so 1.10 is newer than 1.9. A version that can't be read, as when
        ' the service doesn't answer, offers nothing.
        Dim newest As System.Version = Nothing
        If (System.Version.TryParse(version, newest) AndAlso New System.Version(Application.ProductVersion) < newest) Or _privateProfile.GetBoolean("DEBUG", "ApplicationUpdate", False) Then

            ' Demande à l'utilisateur s'il souhaite effectuer la mise à jour de l'application
            If MessageBox.Show(Me, ResourceManager.GetText("executable_update", "application_update_available_question"), ResourceManager.GetText("executable_update", "application_update"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then

                ' On télécharge dans le repertoire temporaire
                Dim tempPath As String = System.IO.Path.GetFullPath(System.IO.Path.GetTempPath)
                ' A Nothing name becomes an empty string, so the check below rejects it instead of
                ' failing here.
                Dim fileName As String = System.IO.Path.GetFileName(If(name, String.Empty))
                Dim downloadPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(tempPath, fileName))
                ' The name from the update service is cut to its leaf name, and the resolved path
                ' must sit directly in the temp folder. An empty name, or one that resolves
                ' anywhere else, shows the failure message and nothing is downloaded.
                If String.IsNullOrEmpty(fileName) OrElse Not String.Equals(System.IO.Path.GetDirectoryName(downloadPath), tempPath.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
                    MessageBox.Show(Me, ResourceManager.GetText("executable_update", "application_update_download_failed_info"), ResourceManager.GetText("executable_update", "application_update"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                Me.ApplicationUpdate.DownloadFile(downloadPath)

                ' Each download gets a new dialog, and the event handlers below act on whichever
                ' instance this field holds.
                dialogDownloadProgress = New DialogApplicationUpdateDownloadProgress()
                ' ShowDialog returns when the success handler sets OK, the failure handler closes
                ' it, or the user cancels. Only Cancel aborts the download.
                If dialogDownloadProgress.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Me.ApplicationUpdate.AbortDownload()

            End If
        End If
    End Sub

    Private Sub ApplicationUpdate_DownloadSucceeded(ByVal sender As Object) Handles ApplicationUpdate.DownloadSucceeded
        Threading.Thread.Sleep(250)
        ' The result is set to OK so the Cancel branch after ShowDialog does not abort a finished
        ' download.
        dialogDownloadProgress.DialogResult = DialogResult.OK
        dialogDownloadProgress.Close()
        ' Once the download succeeds, the application closes.
        Me.Close()
    End Sub

    Private Sub ApplicationUpdate_DownloadFailed(ByVal sender As Object) Handles ApplicationUpdate.DownloadFailed
        dialogDownloadProgress.Close()
        MessageBox.Show(Me, ResourceManager.GetText("executable_update", "application_update_download_failed_info"), ResourceManager.GetText("executable_update", "application_update"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub ApplicationUpdate_DownloadProgressChanged(ByVal sender As Object, ByVal value As Integer) Handles ApplicationUpdate.DownloadProgressChanged

        dialogDownloadProgress.Value = value
    End Sub

    Private Sub TreeViewExplorer_MapFileMoved(sender As Object, oldPath As String, newPath As String)

        Dim rootDirectory As String = CType(sender, TreeViewExplorerMapFile).RootDirectory
        Dim oldName As String = MapFile.MakeShortMapFilePath(rootDirectory, oldPath)
        Dim newName As String = MapFile.MakeShortMapFilePath(rootDirectory, newPath)
        ' The names are computed here, and the scan of every recording runs on a separate thread.
        Dim thread As New Threading.Thread(Sub() Me.UpdateMotionFileSelectedMap(oldName, newName))
        thread.Start()

    End Sub

    Private Sub UpdateMotionFileSelectedMap(oldPath As String, newPath As String)

        ' Recordings in every subfolder of the device folder are checked, not just the top level.
        ' This runs on a thread of its own, so a device folder that is missing or can't be read is
        ' only logged: an exception here would end the program.
        Dim motionFiles() As String
        Try
            motionFiles = System.IO.Directory.GetFiles(Global.REMOTE_DEVICE_PATH, "*.ra1", System.IO.SearchOption.AllDirectories)
        Catch ex As Exception
            Log.WriteLine("Failed to read '" & REMOTE_DEVICE_PATH & "' folder")
            Return
        End Try
        Dim motionFile As String, selectedMap As String

        For Each motionFile In motionFiles
            selectedMap = Ra1File_v2.GetMapPath(motionFile)
            ' String.Equals is ordinal and case-sensitive, and Option Compare Text does not apply
            ' to it. Only a recording whose map path matches the old name exactly is relinked.
            If selectedMap.Equals(oldPath) Then
                Ra1File_v2.SetMapPath(motionFile, newPath)
            End If
        Next

    End Sub

    Private Sub ToolStripMenuItemExit_Click(ByVal sender As Object, ByVal e As EventArgs)

        MyBase.Close()

    End Sub


    Private Sub ToolStripMenuItemAbout_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' affichage de l'a propos
        DialogAbout.ShowDialog(Me)
    End Sub

    Private Sub CreateApplicationFolders()

        ' Each folder has its own Try, so one failure does not stop the others from being created.
        ' Failures are only logged.
        Try
            ' on crée le répertoire du produit
            System.IO.Directory.CreateDirectory(PRODUCT_PATH)
        Catch ex As Exception
            Log.WriteLine("Failed to create '" & PRODUCT_PATH & "' folder")
        End Try

        Try
            ' on crée le répertoire du 3DMS
            System.IO.Directory.CreateDirectory(REMOTE_DEVICE_PATH)
        Catch ex As Exception
            Log.WriteLine("Failed to create '" & REMOTE_DEVICE_PATH & "' folder")
        End Try

        Try
            ' on crée le répertoire des cartes
            System.IO.Directory.CreateDirectory(MAP_PATH)
        Catch ex As Exception
            Log.WriteLine("Failed to create '" & MAP_PATH & "' folder")
        End Try

        Try
            ' on crée le répertoire Favourites du 3DMS
            System.IO.Directory.CreateDirectory(REMOTE_DEVICE_FAVOURITES_PATH)
        Catch ex As Exception
            Log.WriteLine("Failed to create '" & REMOTE_DEVICE_FAVOURITES_PATH & "' folder")
        End Try

    End Sub

#Region "Persistance de la position de la fenêtre"

    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal msg As UInteger) As Integer
    End Function

    Private Sub SaveWindowDisposition()

        'If the Form is "restore down left corner" it is considered minimized
        If Me.WindowState = FormWindowState.Minimized Then
            ' 9 is SW_RESTORE. A minimized window is restored first so that minimized is never
            ' saved as the state to reopen with.
            ShowWindow(Me.Handle, 9UI)
        End If

        ' When the window is not Normal, RestoreBounds holds its normal-size bounds. A maximized
        ' window therefore reopens at its last normal size.
        _privateProfile.WriteInteger("FORM", "X", If(Me.WindowState <> FormWindowState.Normal, RestoreBounds.X, Me.Bounds.X))
        _privateProfile.WriteInteger("FORM", "Y", If(Me.WindowState <> FormWindowState.Normal, RestoreBounds.Y, Me.Bounds.Y))
        _privateProfile.WriteInteger("FORM", "Width", If(Me.WindowState <> FormWindowState.Normal, RestoreBounds.Width, Me.Bounds.Width))
        _privateProfile.WriteInteger("FORM", "Height", If(Me.WindowState <> FormWindowState.Normal, RestoreBounds.Height, Me.Bounds.Height))
        _privateProfile.WriteInteger("FORM", "State", Me.WindowState)

    End Sub

    Private Sub RestoreWindowDisposition()

        ' Each default is the current value, so a missing key keeps the designer's position and
        ' size.
        Me.Location = New Point(_privateProfile.GetInteger("FORM", "X", Me.Location.X), _
                                _privateProfile.GetInteger("FORM", "Y", Me.Location.Y))
        Me.Size = New Size(_privateProfile.GetInteger("FORM", "Width", Me.Size.Width), _
                           _privateProfile.GetInteger("FORM", "Height", Me.Size.Height))

        'On S'assure que la fenetre ne depasse pas l'ecran
        Me.Size = New Size(Math.Min(Me.Size.Width, Screen.FromControl(Me).Bounds.Width), _
                           Math.Min(Me.Size.Height, Screen.FromControl(Me).Bounds.Height)) 'On remet la fenetre a la bonne taille
        ' A window showing less than 100 pixels in either direction is moved to the top-left
        ' corner. For example, a window whose left edge is 50 pixels from the screen's right edge
        ' is moved.
        Dim intersect As Rectangle = Rectangle.Intersect(Screen.FromControl(Me).Bounds, Me.Bounds) 'On verifie si la fenetre est toujours visible    
        If Not intersect.Width >= 100 Or Not intersect.Height >= 100 Then Me.Location = New Point(0, 0) 'Si pas visible on met la fenetre dans le coin superieur gauche    

        'Restaure l'état de la fenêtre
        Me.WindowState = _privateProfile.GetInteger("FORM", "State", FormWindowState.Normal)
    End Sub


    Private FormMinimized As Boolean = False

    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_MINIMIZE As Integer = &HF020
        Const SC_RESTORE As Integer = &HF120
        Select Case m.Msg
            Case WM_SYSCOMMAND
                Select Case m.WParam.ToInt32
                    Case SC_MINIMIZE
                        FormMinimized = True
                    Case SC_RESTORE
                        If (FormMinimized = True) Then FormMinimized = False
                    Case Else
                        ' Any system command other than minimize or restore clears the minimized
                        ' flag.
                        FormMinimized = False
                End Select
        End Select
        ' Every message is still passed on. The Select only records whether the last system
        ' command was a minimize.
        MyBase.WndProc(m)
    End Sub

#End Region

End Class

''' <summary>   Tool strip button for selecting the video file: an "Open" item that browses for a video, then the selected video. </summary>
Public Class ToolStripButtonVideoFile
    Inherits ToolStripButtonSelection

#Region "Property(ies) & Event(s)"
    ''' <summary>   Selected file backing field; String.Empty when no video is selected. </summary>
    Private _selectedFile As String = String.Empty

    ''' <summary>   "Open..." item. </summary>
    Private _toolStripItemOpen As New ToolStripMenuItem

    ''' <summary>   Separator between the open item and the video item. </summary>
    Private _toolStripItemSeparator As New ToolStripSeparator

    ''' <summary>   Item of the selected video; Nothing when no video is selected. </summary>
    Private _toolStripItemVideo As ToolStripMenuItem = Nothing

    ''' <summary>   Video open dialog, given by the panel that holds the button. </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DialogOpenVideoFile As OpenFileDialog

    ''' <summary>   Gets or sets the selected video file path (String.Empty for none). </summary>
    ''' <value> The selected video file path. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedFile As String
        Get
            Return _selectedFile
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            Dim oldItem As ToolStripMenuItem = _toolStripItemVideo
            ' The new item is selected before the old one is removed, so the removal of a checked
            ' item does not clear the selection in between.
            If value.Equals(String.Empty) Then
                _toolStripItemVideo = Nothing
                _selectedFile = value
                SelectedItem = Nothing
            ElseIf oldItem Is Nothing OrElse Not value.PathEquals(CStr(oldItem.Tag)) Then
                _toolStripItemVideo = New ToolStripMenuItem(IO.Path.GetFileName(value), My.Resources.VideoFile) With {.Tag = value, .ImageScaling = ToolStripItemImageScaling.None}
                DropDown.Items.Add(_toolStripItemVideo)
                _selectedFile = value
                SelectedItem = _toolStripItemVideo
            Else
                Exit Property
            End If
            If oldItem IsNot Nothing Then DropDown.Items.Remove(oldItem)
            _toolStripItemSeparator.Available = _toolStripItemVideo IsNot Nothing
        End Set
    End Property

    ''' <summary>   Event raised when the selected video changes (String.Empty for none). </summary>
    Public Event SelectedVideoChanged(ByVal sender As Object, ByVal value As String)

#End Region

    ''' <summary>   Constructor applying default text and tooltip, and adding the open item. </summary>
    Public Sub New()
        Text = ResourceManager.GetText("video", "video_selection")
        ToolTipText = ResourceManager.GetText("video", "video_selection_tip")
        _toolStripItemOpen.Text = ResourceManager.GetText("file_system", "open")
        _toolStripItemOpen.Image = My.Resources.OpenFile
        _toolStripItemOpen.ImageScaling = ToolStripItemImageScaling.None
        _toolStripItemSeparator.Available = False
        DropDown.Items.Add(_toolStripItemOpen)
        DropDown.Items.Add(_toolStripItemSeparator)
    End Sub

    ''' <summary>   Clears the selection and removes the video item. </summary>
    Public Shadows Sub ClearSelection()
        SelectedFile = String.Empty
    End Sub

    ''' <summary>   Selected item changed: the open item browses for a video, the other changes update the button. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="item">     The item. </param>
    Private Sub ToolStripButtonSelection_SelectedItemChanged(ByVal sender As Object, ByVal item As ToolStripMenuItem) Handles Me.SelectedItemChanged
        If item Is _toolStripItemOpen Then
            ' The open item is never kept as the selection: the video item is selected again
            ' before browsing.
            SelectedItem = _toolStripItemVideo
            ' The menu is closed first, so it is not left open over the dialog.
            HideDropDown()
            OpenVideoFile()
            Exit Sub
        End If

        Text = If(item Is Nothing, ResourceManager.GetText("video", "video_selection"), item.Text)
        ToolTipText = If(item Is Nothing, ResourceManager.GetText("video", "video_selection_tip"), CStr(item.Tag))
    End Sub

    ''' <summary>   Shows the open dialog and selects the chosen video. </summary>
    Private Sub OpenVideoFile()
        DialogOpenVideoFile.Title = ResourceManager.GetText("file_system", "open")
        DialogOpenVideoFile.InitialDirectory = If(_selectedFile.Equals(String.Empty), Environment.GetFolderPath(Environment.SpecialFolder.MyVideos), IO.Path.GetDirectoryName(_selectedFile))
        DialogOpenVideoFile.Filter = ResourceManager.GetText("file_system", "video_file_filter", "|*.avi;*.mp4;*.mov;*.wmv;*.mpg;*.mpeg;*.mts;*.mkv")
        DialogOpenVideoFile.FileName = String.Empty

        If DialogOpenVideoFile.ShowDialog(Owner) <> DialogResult.OK Then Exit Sub
        If DialogOpenVideoFile.FileName.PathEquals(_selectedFile) Then Exit Sub

        SelectedFile = DialogOpenVideoFile.FileName
        RaiseEvent SelectedVideoChanged(Me, _selectedFile)
    End Sub

    ''' <summary>   Updates the item appearance when a change is made to the Parent property of the ToolStripItem. </summary>
    ''' <param name="oldParent">    The old parent. </param>
    ''' <param name="newParent">    The new parent. </param>
    Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        Me.Image = My.Resources.VideoFile
        Me.ImageTransparentColor = Color.Magenta
        Me.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
    End Sub

End Class

' Lets the user pick a start and end time within a media file, an output scale and an optional
' logo, then suggests an .mp4 name and confirms it with a save dialog. The caller sets
' MediaDuration to size both sliders and may set InitialDirectory. It then calls the ShowDialog
' overload with the source file name. After an OK result it reads OutputFilePath, StartPos,
' EndPos, Zoom and LogoVideo. The two slider handlers keep start no later than end while the user
' drags.
Imports System.IO


Public Class DialogVideoEncodingSettings

#Region "Définition de la classe qui va contenir le texte et la valeur pour la que"
    ''' <summary>
    ''' Pairs a display label with a scale factor; ToString returns the label so the combo box shows
    ''' text while Zoom reads Value from the selected item.
    ''' </summary>
    Private Class ZoomItem
        Public Text As String
        Public Value As Double

        Public Sub New(ByVal Text As String, ByVal Value As Double)
            Me.Text = Text
            Me.Value = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Scale factors 1.0, 0.5 and 0.25 correspond to full, half and quarter of the current
    ''' resolution.
    ''' </summary>
    Private ZOOM_ITEM_RANGE As ZoomItem() = New ZoomItem() _
       {New ZoomItem("1:1 " + ResourceManager.GetText("video_encoding", "video_resolution_current"), 1.0),
        New ZoomItem("1:2 " + ResourceManager.GetText("video_encoding", "video_resolution_half"), 0.5),
        New ZoomItem("1:4 " + ResourceManager.GetText("video_encoding", "video_resolution_quarter"), 0.25)}

    Private _initialDirectory As String = String.Empty
    Private _videoFileName As String = String.Empty

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.Text = ResourceManager.GetText("video_encoding", "video_encoding_settings")
        LabelStart.Text = ResourceManager.GetText("video_encoding", "start")
        LabelEnd.Text = ResourceManager.GetText("video_encoding", "end")
        LabelDuration.Text = ResourceManager.GetText("video_encoding", "duration")
        LabelResolution.Text = ResourceManager.GetText("video_encoding", "resolution")
        CheckBoxLogo.Text = ResourceManager.GetText("video_encoding", "add_logo")
        ButtonOk.Text = ResourceManager.GetText("button", "ok")
        ButtonCancel.Text = ResourceManager.GetText("button", "cancel")
        SaveVideoFileDialog.Title = ResourceManager.GetText("file_system", "save_as")
        SaveVideoFileDialog.Filter = ResourceManager.GetText("file_system", "video_file_filter", "|*.mp4")

        ComboBoxResolution.Items.AddRange(Me.ZOOM_ITEM_RANGE)
        ' Selecting the first entry means Zoom has an item to cast even if the user never touches
        ' the combo box.
        ComboBoxResolution.SelectedIndex = 0
    End Sub

    Public Property InitialDirectory As String
        Get
            Return _initialDirectory
        End Get
        Set(value As String)
            _initialDirectory = value
        End Set
    End Property


    Public ReadOnly Property OutputFilePath() As String
        Get
            Return Me.SaveVideoFileDialog.FileName
        End Get
    End Property

    Public ReadOnly Property LogoVideo As Bitmap
        Get
            If (CheckBoxLogo.Checked) Then
                Return My.Resources.ReLogoBlackVideo
            End If
            Return Nothing
        End Get
    End Property

    ' Position de début et de fin
    Public Property StartPos() As TimeSpan
        Get
            ' Slider values are milliseconds, so a value of 65000 reads back as 00:01:05.
            Return TimeSpan.FromMilliseconds(CDbl(Me.SliderBarStartTime.Value))
        End Get
        Set(ByVal value As TimeSpan)
            ' CInt throws OverflowException past Int32.MaxValue milliseconds, about 24.8 days.
            Me.SliderBarStartTime.Value = CInt(value.TotalMilliseconds)
        End Set
    End Property

    Public Property EndPos() As TimeSpan
        Get
            Return TimeSpan.FromMilliseconds(CDbl(Me.SliderBarEndTime.Value))
        End Get
        Set(ByVal value As TimeSpan)
            Me.SliderBarEndTime.Value = CInt(value.TotalMilliseconds)
        End Set
    End Property

    ' Durée maximale de l'enregistrement
    Public WriteOnly Property MediaDuration() As TimeSpan
        Set(ByVal value As TimeSpan)
            ' If CInt overflows, the exception is only traced and the assignments after the
            ' failing one are skipped.
            Try
                ' Each slider's bounds are set before its Value, so the new value falls inside the
                ' new range; start goes to 0 and end to the full duration.
                Me.SliderBarStartTime.Minimum = 0
                Me.SliderBarStartTime.Maximum = CInt(value.TotalMilliseconds)
                Me.SliderBarStartTime.Value = 0

                Me.SliderBarEndTime.Minimum = 0
                Me.SliderBarEndTime.Maximum = CInt(value.TotalMilliseconds)
                Me.SliderBarEndTime.Value = CInt(value.TotalMilliseconds)
            Catch ex As Exception
                Trace.WriteLine("DialogVideoRecordSettings - MaximumDurationTicks Exception : " & ex.Message)
            End Try
        End Set
    End Property

    Public ReadOnly Property Zoom As Double
        Get
            ' Depends on the constructor having filled the combo box with ZoomItem objects only.
            Return CType(Me.ComboBoxResolution.SelectedItem, ZoomItem).Value
        End Get
    End Property

    ''' <summary>
    ''' Stores the source file name so the OK handler can derive the suggested output name from it.
    ''' </summary>
    Public Overloads Function ShowDialog(owner As IWin32Window, videoFileName As String) As DialogResult
        Me._videoFileName = videoFileName
        Return MyBase.ShowDialog(owner)
    End Function

    ' Annule change
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    'Applique changements
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' Aucun enregistrement défini ?
        If (Me.SliderBarEndTime.Value <= Me.SliderBarStartTime.Value) Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Else
            ' Le répertoire existe t-il
            Dim filePath As String = If(Directory.Exists(_initialDirectory), _initialDirectory, Environment.GetFolderPath(Environment.SpecialFolder.MyVideos))

            ' Nom de l'enregistrement
            filePath = filePath + "\" + Path.GetFileNameWithoutExtension(_videoFileName)

            ' Partage du format d'enregistrement
            filePath = filePath + "_" + Me.StartPos.ToString("hhmmss")
            ' Hours, minutes and seconds are packed without separators, so "clip.avi" cut from
            ' 00:01:05 to 00:02:30 gives "clip_000105_000230.mp4"; whole days are not part of the
            ' "hh" value.
            filePath = filePath + "_" + Me.EndPos.ToString("hhmmss")
            filePath = filePath + ".mp4"

            Me.SaveVideoFileDialog.InitialDirectory = Path.GetDirectoryName(filePath)
            Me.SaveVideoFileDialog.FileName = Path.GetFileName(filePath)

            ' If the user cancels the save dialog, DialogResult stays unset and this dialog
            ' remains open for further changes.
            If (Me.SaveVideoFileDialog.ShowDialog(Me) = DialogResult.OK) Then
                ' Garde pour la prochaine fois
                _initialDirectory = Path.GetDirectoryName(Me.SaveVideoFileDialog.FileName)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub SliderBarStartTime_ValueChanged(ByVal sender As Object, ByVal value As Decimal) Handles SliderBarStartTime.ValueChanged
        ' Moving start past end drags end along with it, keeping end no earlier than start.
        Me.SliderBarEndTime.Value = Math.Max(Me.SliderBarEndTime.Value, Me.SliderBarStartTime.Value)
        ' Formatting through a DateTime built from the ticks shows HH:mm:ss; a time of 24 hours or
        ' more wraps, because the day part is not shown.
        Me.LabelStartTimeValue.Text = New DateTime(TimeSpan.FromMilliseconds(CDbl(Me.SliderBarStartTime.Value)).Ticks).ToString("HH:mm:ss")
        Me.LabelDurationValue.Text = New DateTime(TimeSpan.FromMilliseconds(CDbl(Me.SliderBarEndTime.Value - Me.SliderBarStartTime.Value)).Ticks).ToString("HH:mm:ss")
    End Sub

    Private Sub SliderBarEndTime_ValueChanged(ByVal sender As Object, ByVal value As Decimal) Handles SliderBarEndTime.ValueChanged
        ' Mirror of the start handler: moving end before start pulls start back with it, and both
        ' handlers refresh the duration label.
        Me.SliderBarStartTime.Value = Math.Min(Me.SliderBarStartTime.Value, Me.SliderBarEndTime.Value)
        Me.LabelEndTimeValue.Text = New DateTime(TimeSpan.FromMilliseconds(CDbl(Me.SliderBarEndTime.Value)).Ticks).ToString("HH:mm:ss")
        Me.LabelDurationValue.Text = New DateTime(TimeSpan.FromMilliseconds(CDbl(Me.SliderBarEndTime.Value - Me.SliderBarStartTime.Value)).Ticks).ToString("HH:mm:ss")
    End Sub

End Class

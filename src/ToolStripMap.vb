Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Toolbar with two drop-down lists for track width and map orientation. Each selection change
''' raises the matching event.
''' </summary>
Public Class ToolStripMap
    Inherits ToolStrip

    'Private
    Private WithEvents BoxMap As BoxMapTrackManager
    ''' <summary>
    ''' Items are strings, so selection by value compares text: the width 12 selects "12".
    ''' </summary>
    Private TRACK_WIDTH_RANGE As String() = {"2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18"}
    ''' <summary>
    ''' Index 8 is "10", matching the DefaultValue of TrackWidth.
    ''' </summary>
    Private TRACK_WIDTH_DEFAULT As String = TRACK_WIDTH_RANGE(8)
    Private TRACK_ORIENTATION_RANGE As String() = {"0", "90", "180", "270"}
    ''' <summary>
    ''' Index 0 is "0", matching the DefaultValue of TrackOrientation.
    ''' </summary>
    Private TRACK_ORIENTATION_DEFAULT As String = TRACK_ORIENTATION_RANGE(0)

    'Public
    ''' <summary>Largeur de la piste.</summary>
    ''' <value>Nouvelle largeur de la piste (valeur positive).</value>
    ''' <returns>Largeur actuelle de la piste (valeur positive).</returns>
    <DefaultValue(GetType(Double), "10")>
    <Description("Largeur de la piste.")>
    Public Property TrackWidth As Double
        Get
            ' The selected string item is converted to Double. The list is DropDownList, so only
            ' the listed widths can be selected.
            Return ToolStripComboBoxTrackWidth.SelectedItem
        End Get
        Set(ByVal value As Double)
            Try
                ' value.ToString has to equal an item's text. A fractional width such as 10.5
                ' matches no item and keeps the current one (the width of a new map is 0).
                If ToolStripComboBoxTrackWidth.Items.Contains(value.ToString) Then ToolStripComboBoxTrackWidth.SelectedItem = value.ToString
            Catch ex As Exception
                ' On an exception the first item is selected, which is a width of 2.
                ToolStripComboBoxTrackWidth.SelectedIndex = 0
            End Try
        End Set
    End Property

    ''' <summary>Orientation de la carte.</summary>
    ''' <value>Nouvelle orientaiton de la carte (valeur positive).</value>
    ''' <returns>Orientation actuelle de la carte (valeur positive).</returns>
    <DefaultValue(GetType(Integer), "0")>
    <Description("Orientation de la carte.")>
    Public Property TrackOrientation As Integer
        Get
            Return ToolStripComboBoxTrackOrientation.SelectedItem
        End Get
        Set(ByVal value As Integer)
            Try
                ' Only 0, 90, 180 and 270 match an item; 45 matches none and keeps the current one.
                If ToolStripComboBoxTrackOrientation.Items.Contains(value.ToString) Then ToolStripComboBoxTrackOrientation.SelectedItem = value.ToString
            Catch ex As Exception
                ' On an exception the first item is selected, which is orientation 0.
                ToolStripComboBoxTrackOrientation.SelectedIndex = 0
            End Try
        End Set
    End Property

    ''' <summary>Représente la méthode qui va traiter l'évènement de modification de la largeur de la piste.</summary>
    ''' <param name="Value">Nouvelle largeur piste.</param>
    Public Delegate Sub TrackWidthChangedEventHandler(ByVal Value As Double)

    ''' <summary>Se produit lorsque  la largeur de la piste est modifiée.</summary>
    Public Event TrackWidthChanged As TrackWidthChangedEventHandler

    ''' <summary>Représente la méthode qui va traiter l'évènement de modification de l'orientation de la carte.</summary>
    ''' <param name="Value">Nouvelle orientation carte.</param>
    Public Delegate Sub TrackOrientationChangedEventHandler(ByVal Value As Integer)

    ''' <summary>Se produit lorsque l'orientation de la carte est modifiée.</summary>
    Public Event TrackOrientationChanged As TrackOrientationChangedEventHandler

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ToolStripLabelTrackWidth.Text = ResourceManager.GetText("map", "track_width_selection")
        ToolStripComboBoxTrackWidth.ToolTipText = ResourceManager.GetText("map", "track_width_selection_tip")
        ToolStripLabelTrackOrientation.Text = ResourceManager.GetText("map", "map_orientation_selection")
        ToolStripComboBoxTrackOrientation.ToolTipText = ResourceManager.GetText("map", "map_orientation_selection_tip")

        ToolStripComboBoxTrackWidth.Items.AddRange(TRACK_WIDTH_RANGE)
        ToolStripComboBoxTrackOrientation.Items.AddRange(TRACK_ORIENTATION_RANGE)
        ' Must come after AddRange, because the defaults can only be selected once they are in the
        ' lists. This also raises both change events during construction.
        Clear()
    End Sub

    Public Sub New(ByVal boxMap As BoxMapTrackManager)
        Me.New()
        Me.BoxMap = boxMap
    End Sub

    Public Sub Clear()
        ToolStripComboBoxTrackWidth.SelectedItem = TRACK_WIDTH_DEFAULT
        ToolStripComboBoxTrackOrientation.SelectedItem = TRACK_ORIENTATION_DEFAULT
    End Sub

    Private Sub ToolStripComboBoxTrackWidth_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxTrackWidth.SelectedIndexChanged
        ' SelectedItem is Nothing when the selection is cleared, and no event is raised for it.
        If (ToolStripComboBoxTrackWidth.SelectedItem Is Nothing) Then
            Return
        End If
        RaiseEvent TrackWidthChanged(ToolStripComboBoxTrackWidth.SelectedItem)
    End Sub

    Private Sub ToolStripComboBoxTrackOrientation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxTrackOrientation.SelectedIndexChanged
        If (ToolStripComboBoxTrackOrientation.SelectedItem Is Nothing) Then
            Return
        End If
        RaiseEvent TrackOrientationChanged(ToolStripComboBoxTrackOrientation.SelectedItem)
    End Sub

End Class

' Holds a track filter bar. A coordinate list given to TrackCoordinateList is cut to a sub-range
' chosen by a start spinner and a count spinner. A checkbox then closes or opens the slice at its
' ends, and the slice goes with the chosen filter level to FilterPolygon.RoundCorner. Every
' control's change handler leads into ToolStripComboBoxTrackFilter_ValueChanged, which rebuilds
' OutputTrackCoordinateList and raises TrackCoordinateListChanged. InputTrackCoordinateList also
' works as a gate: while it is Nothing, every handler returns at once, so the setter and Clear can
' reset the controls without recomputing anything.
Option Compare Text
Option Explicit On
Option Strict On

Imports Matrix.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Gps
Imports System.ComponentModel

''' <summary>ToolStripTrack permettant de filtrer une liste de coordonnées</summary>
Partial Public Class ToolStripTrack : Inherits ToolStrip

    ''' <summary>
    ''' Pairs a localized caption with a filter level; ToString returns the caption so the combo box
    ''' displays it.
    ''' </summary>
    Private Class TrackFilterItem
        Public Text As String
        Public Value As TrackFilterLevel

        Public Sub New(ByVal Text As String, ByVal Value As TrackFilterLevel)
            Me.Text = Text
            Me.Value = Value
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class
    ''' <summary>
    ''' Order matters: index 0 is the no-filter entry that Clear selects.
    ''' </summary>
    Private TRACK_FILTER_ITEM_RANGE() As TrackFilterItem = { _
        New TrackFilterItem(ResourceManager.GetText("map", "map_filter_none"), TrackFilterLevel.TrackFilterNone), _
        New TrackFilterItem(ResourceManager.GetText("map", "map_filter_low"), TrackFilterLevel.TrackFilterLow), _
        New TrackFilterItem(ResourceManager.GetText("map", "map_filter_medium"), TrackFilterLevel.TrackFilterMedium), _
        New TrackFilterItem(ResourceManager.GetText("map", "map_filter_high"), TrackFilterLevel.TrackFilterHigh) _
    }

    ''' <summary>
    ''' Raised only from the recompute handler, carrying the same list instance that the
    ''' TrackCoordinateList getter then returns.
    ''' </summary>
    Public Event TrackCoordinateListChanged(ByVal Value As List(Of GeoCoordinate))
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), XmlIgnore()> _
    Public Property TrackCoordinateList() As List(Of GeoCoordinate)
        Get
            Return Me.OutputTrackCoordinateList
        End Get
        Set(ByVal value As List(Of GeoCoordinate))
            ' Cleared first so the control changes below hit the early return in every handler and
            ' compute nothing yet.
            Me.InputTrackCoordinateList = Nothing
            ' Null or lists of two or fewer points leave the controls as they were and raise no
            ' event; the getter returns that list as it is.
            Me.OutputTrackCoordinateList = If(value, New List(Of GeoCoordinate))
            If Not value Is Nothing AndAlso value.Count > 2 Then
                ' Checked when the given track is already closed, so the filtered output stays
                ' closed too.
                Me.CheckBoxJoinStartEnd.Checked = value.First = value.Last
                ' These ranges keep start plus count inside the list: for 10 points, start runs 0
                ' to 8 and count runs 2 to 10.
                Me.NumericUpDownCoordinateStart.Maximum = Value.Count - 2
                Me.NumericUpDownCoordinateStart.Minimum = 0
                Me.NumericUpDownCoordinateStart.Value = 0
                Me.NumericUpDownCoordinateStart.Enabled = True
                Me.NumericUpDownCoordinateCount.Maximum = Value.Count
                Me.NumericUpDownCoordinateCount.Minimum = 2
                ' Count is set to 2 first so the final assignment of the full length always
                ' differs and fires ValueChanged, even when the previous list had the same length.
                Me.NumericUpDownCoordinateCount.Value = 2
                Me.NumericUpDownCoordinateCount.Enabled = True
                ' Opening the gate just before the last assignment lets its ValueChanged handler
                ' build the first output, with the whole list selected, and raise the event.
                Me.InputTrackCoordinateList = Value
                Me.NumericUpDownCoordinateCount.Value = Value.Count
            End If
        End Set
    End Property
    ''' <summary>
    ''' Source track, or Nothing when no track of more than two points is loaded; every handler
    ''' checks it before doing any work.
    ''' </summary>
    Private InputTrackCoordinateList As List(Of GeoCoordinate)
    ''' <summary>
    ''' Clear leaves this untouched, so after clearing the getter still returns the last result.
    ''' </summary>
    Private OutputTrackCoordinateList As New List(Of GeoCoordinate)
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property FilterLevel() As TrackFilterLevel
        Get
            ' In the designer the combo is not read and no-filter is reported.
            If Me.DesignMode Then
                Return TrackFilterLevel.TrackFilterNone
            Else
                Return DirectCast(Me.ToolStripComboBoxTrackFilter.SelectedItem, TrackFilterItem).Value
            End If
        End Get
        Set(ByVal Value As TrackFilterLevel)
            ' A level with no matching item leaves the selection unchanged; a match fires
            ' SelectedIndexChanged and recomputes if a track is loaded.
            For Each Item As TrackFilterItem In Me.ToolStripComboBoxTrackFilter.Items
                If Item.Value = Value Then
                    Me.ToolStripComboBoxTrackFilter.SelectedItem = Item
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.ToolStripLabelTrackFilter.Text = ResourceManager.GetText("map", "map_filter_selection")
        Me.ToolStripComboBoxTrackFilter.ToolTipText = ResourceManager.GetText("map", "map_filter_selection_tip")
        Me.ToolStripLabelCoordinateStart.Text = ResourceManager.GetText("map", "map_starting_coordinate")
        Me.ToolTipCoordinateStart.SetToolTip(Me.NumericUpDownCoordinateStart.Controls(0), ResourceManager.GetText("map", "map_starting_coordinate_tip"))
        Me.ToolStripLabelCoordinateCount.Text = ResourceManager.GetText("map", "map_coordinate_count")
        Me.ToolTipCoordinateCount.SetToolTip(Me.NumericUpDownCoordinateCount.Controls(0), ResourceManager.GetText("map", "map_coordinate_count_tip"))
        Me.CheckBoxJoinStartEnd.Text = ResourceManager.GetText("map", "map_join_start_end")

        ' The designer adds only the labels and combo; the strip is rebuilt so the NumericUpDowns
        ' and checkbox, plain controls, sit in it through ToolStripControlHost.
        ' Under Mono a hosted NumericUpDown is sized to its spin buttons only, hiding the value.
        Me.NumericUpDownCoordinateStart.MinimumSize = Me.NumericUpDownCoordinateStart.Size
        Me.NumericUpDownCoordinateCount.MinimumSize = Me.NumericUpDownCoordinateStart.Size
        Me.Items.Clear()
        Me.Items.AddRange(New ToolStripItem() { _
            Me.ToolStripLabelTrackFilter, _
            Me.ToolStripComboBoxTrackFilter, _
            Me.ToolStripLabelCoordinateStart, _
            New ToolStripControlHost(Me.NumericUpDownCoordinateStart), _
            Me.ToolStripLabelCoordinateCount, _
            New ToolStripControlHost(Me.NumericUpDownCoordinateCount), _
            New ToolStripControlHost(Me.CheckBoxJoinStartEnd) _
        })
        ' Items must exist before Clear sets SelectedIndex to 0.
        Me.ToolStripComboBoxTrackFilter.Items.AddRange(Me.TRACK_FILTER_ITEM_RANGE)
        Me.Clear()
    End Sub
    Public Sub Clear()
        ' Gate closed first so resetting the controls below recomputes nothing and raises no
        ' event.
        Me.InputTrackCoordinateList = Nothing
        Me.NumericUpDownCoordinateStart.Maximum = 0
        Me.NumericUpDownCoordinateStart.Minimum = 0
        Me.NumericUpDownCoordinateStart.Value = 0
        Me.NumericUpDownCoordinateStart.Enabled = False
        Me.NumericUpDownCoordinateCount.Maximum = 0
        Me.NumericUpDownCoordinateCount.Minimum = 0
        Me.NumericUpDownCoordinateCount.Value = 0
        Me.NumericUpDownCoordinateCount.Enabled = False
        Me.ToolStripComboBoxTrackFilter.SelectedIndex = 0
        Me.CheckBoxJoinStartEnd.Checked = False
    End Sub

#Region "Events"
    Private Sub NumericUpDownCoordinateStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownCoordinateStart.ValueChanged
        If Me.InputTrackCoordinateList Is Nothing Then Return
        ' Shrinks count so the range stays inside the list: with Maximum 10, start 3 and count 10,
        ' count becomes 7. That change fires the count handler, which finds start already in
        ' range.
        Me.NumericUpDownCoordinateCount.Value = Math.Min(Me.NumericUpDownCoordinateCount.Value, Me.NumericUpDownCoordinateCount.Maximum - Me.NumericUpDownCoordinateStart.Value)
        Me.ToolStripComboBoxTrackFilter_ValueChanged(Nothing, Nothing)
    End Sub
    Private Sub NumericUpDownCoordinateCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownCoordinateCount.ValueChanged
        If Me.InputTrackCoordinateList Is Nothing Then Return
        ' Mirror clamp on start: with Maximum 10 and count 10, start is forced to 0.
        Me.NumericUpDownCoordinateStart.Value = Math.Min(Me.NumericUpDownCoordinateStart.Value, Me.NumericUpDownCoordinateCount.Maximum - Me.NumericUpDownCoordinateCount.Value)
        Me.ToolStripComboBoxTrackFilter_ValueChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Toggling only recomputes; adding or removing the closing point happens in the filter
    ''' handler.
    ''' </summary>
    Private Sub CheckBoxJoinStartEnd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxJoinStartEnd.CheckedChanged
        If Me.InputTrackCoordinateList Is Nothing Then Return
        Me.ToolStripComboBoxTrackFilter_ValueChanged(Nothing, Nothing)
    End Sub
    Private Sub ToolStripComboBoxTrackFilter_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBoxTrackFilter.SelectedIndexChanged
        If Me.InputTrackCoordinateList Is Nothing Then Return
        ' A copy of the selected slice; GetRange would throw if start plus count passed the end of
        ' the list, which the two clamps prevent.
        Me.OutputTrackCoordinateList = New List(Of GeoCoordinate)(Me.InputTrackCoordinateList.GetRange(CInt(Me.NumericUpDownCoordinateStart.Value), CInt(Me.NumericUpDownCoordinateCount.Value)))
        If OutputTrackCoordinateList.Count > 0 Then
            ' When checked, the first point is appended to close an open slice; when unchecked,
            ' the repeated last point of a closed slice is dropped. For example, slice A,B,C with
            ' the box checked becomes A,B,C,A.
            If Me.CheckBoxJoinStartEnd.Checked And Not (OutputTrackCoordinateList.First = OutputTrackCoordinateList.Last) Then
                Me.OutputTrackCoordinateList.Add(OutputTrackCoordinateList.First)
            ElseIf (Not Me.CheckBoxJoinStartEnd.Checked) And OutputTrackCoordinateList.First = OutputTrackCoordinateList.Last Then
                Me.OutputTrackCoordinateList.RemoveAt(OutputTrackCoordinateList.Count - 1)
            End If
            ' The chosen level is passed as its integer value, with 178.0 as the third argument,
            ' and the returned list replaces the output.
            OutputTrackCoordinateList = FilterPolygon.RoundCorner(Me.OutputTrackCoordinateList, CInt(DirectCast(Me.ToolStripComboBoxTrackFilter.SelectedItem, TrackFilterItem).Value), 178.0)
        End If
        RaiseEvent TrackCoordinateListChanged(Me.OutputTrackCoordinateList)
    End Sub
#End Region

End Class

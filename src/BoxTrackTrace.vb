' Hosts a GeoTrack and a GeoTrace and paints both on itself, the track first and the trace over
' it. Both are built with a reference to this control and read its size, DisplayBounds and
' Orientation when drawing. The bounds and orientation setters only store the value, so a caller
' refreshes afterwards. SuspendUpdate and ResumeUpdate let a batch of changes end in a single
' repaint.
Imports System
Imports System.Drawing
Imports Gps

Public Class BoxTrackTrace

    Public Sub New()
        InitializeComponent()
    End Sub

    ' **************************************************************************
    ' Properties
    Private WithEvents _track As New GeoTrack(Me)
    Private WithEvents _trace As New GeoTrace(Me)

    Private _displayBounds As GeoBounds
    Private _orientation As Double = 0
    ''' <summary>
    ''' While False, Refresh does nothing; SuspendUpdate and ResumeUpdate set it.
    ''' </summary>
    Private _updateEnable As Boolean = True

    ' **************************************************************************
    ' Properties
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Track() As GeoTrack
        Get
            Return _track
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Trace() As GeoTrace
        Get
            Return _trace
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DisplayBounds() As GeoBounds
        Get
            Return _displayBounds
        End Get
        Set(ByVal value As GeoBounds)
            ' Equal bounds return early; no repaint happens in either case.
            If value = _displayBounds Then Exit Property

            _displayBounds = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Orientation() As Double
        Get
            Return _orientation
        End Get
        Set(ByVal value As Double)
            If value = _orientation Then Exit Property

            _orientation = value
        End Set
    End Property

    Public Sub SuspendUpdate()
        _updateEnable = False
    End Sub

    Public Sub ResumeUpdate(ByVal update As Boolean)
        _updateEnable = True

        If update Then Refresh()
    End Sub

    ''' <summary>
    ''' Overloads hides the base Refresh, so only calls made through a BoxTrackTrace reference are
    ''' gated by _updateEnable.
    ''' </summary>
    Public Overloads Sub Refresh()
        If _updateEnable Then MyBase.Refresh()
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        _track.Draw(e.Graphics)
        _trace.Draw(e.Graphics)
    End Sub

End Class

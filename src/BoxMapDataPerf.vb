Imports TrackDataAcq 

''' <summary>
''' Map that follows the pointer along the recorded trace: a cursor marks the nearest measurement
''' and a tooltip shows its values.
''' </summary>
Public Class BoxMapDataPerf
    Inherits BoxMap

    Const TOOLTIP_DISTANCE_SHOW_IN_METER As Double = 64
    ''' <summary>
    ''' The tooltip shows only while the pointer is within 32 screen pixels of the nearest
    ''' measurement's drawn point.
    ''' </summary>
    Const TOOLTIP_DISTANCE_SHOW_IN_PIXEL As Double = 32
    Friend WithEvents TrackCursor As BoxMapCursor
    Dim TipsPerformance1 As New TipPerformance

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Evénement sur l'ajout d'un contrôle ('contrôle ajouté')
        AddHandler ControlAdded, AddressOf BoxMapDataPerf_ControlAdded

    End Sub

    ''' <summary>
    ''' Only controls of exactly type BoxMarker are disabled; subclasses keep their state. The
    ''' handler is attached after InitializeComponent, so the cursor added there never passes
    ''' through here.
    ''' </summary>
    Private Sub BoxMapDataPerf_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Si c'est un tag...
        If e.Control.GetType Is GetType(BoxMarker) Then
            ' ...le désactiver
            e.Control.Enabled = False

        End If

    End Sub

    Private Sub BoxMapDataPerf_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Under Mono the focus passing to the trace, or the pointer going onto the cursor, is no
        ' real leave: hiding there would loop with the next move.
        If ClientRectangle.Contains(PointToClient(MousePosition)) Then Exit Sub
        ' Cacher le curseur et le 'tooltip'
        TrackCursor.Hide()
        TipsPerformance1.Hide()
    End Sub

    Private Sub BoxMapDataPerf_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If ClientRectangle.Contains(PointToClient(MousePosition)) Then Exit Sub
        ' Cacher le curseur et le 'tooltip'
        TrackCursor.Hide()
        TipsPerformance1.Hide()
    End Sub

    ''' <summary>
    ''' The projection is rebuilt on every move so it follows the current size, bounds and
    ''' orientation.
    ''' </summary>
    Private Sub BoxMapDataPerf_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Créer le géographe
        Dim oGeoGraphics As New GeoGraphics(Me.Size, DisplayBounds, Orientation)
        Dim oMotionMeasurement As DataAcq
        Dim oLocation As Gps.GeoCoordinate
        Dim oPoint As PointF
        Dim oSurroundingPoint As Point


        ' Récupérer la coordonnée de la position courante
        oLocation = oGeoGraphics.GetCoordinateFromPoint(e.Location)

        ' Récupérer la mesure la plus proche de cette coordonnée
        oMotionMeasurement = GetMotionMeasurement(oLocation)

        ' Si la mesure n'existe pas, ou que le curseur pointe en dehors de la trace...
        If oMotionMeasurement Is Nothing Then
            ' Cacher le curseur et le 'tooltip'
            TrackCursor.Hide()
            TipsPerformance1.Hide()

        Else
            ' Sinon retourner le point le plus proche
            oPoint = oGeoGraphics.GetPointFromCoordinate(oMotionMeasurement.Coordinate)
            ' The projected point is rounded to whole pixels for both the cursor and the distance
            ' test.
            oSurroundingPoint = New Point(oPoint.X, oPoint.Y)

            ' Si la position recherchée est éloignée de plus de X pixels d'une valeur de mesure...
            If Utils.GetDistance(e.Location, oSurroundingPoint) > TOOLTIP_DISTANCE_SHOW_IN_PIXEL Then
                ' Cacher le curseur et le 'tooltip'
                TrackCursor.Hide()
                TipsPerformance1.Hide()

            Else
                ' Positionner le curseur et l'afficher
                TrackCursor.Location = oSurroundingPoint
                TrackCursor.Show()

                ' Positionner le 'tooltip' et l'afficher
                TipsPerformance1.Location = MousePosition
                ' A found measurement means the list holds at least one item. Timestamps are taken
                ' as milliseconds: 185430 - 120000 gives 65.43 s after the first measurement.
                TipsPerformance1.CurrentTime = TimeSpan.FromMilliseconds(oMotionMeasurement.Timestamp - TraceMotionMeasurementList(0).Timestamp)
                TipsPerformance1.Speed = oMotionMeasurement.Speed
                TipsPerformance1.Accel = oMotionMeasurement.Accel
                TipsPerformance1.Angle = oMotionMeasurement.Angle
                TipsPerformance1.Show()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Linear scan for the measurement nearest the coordinate. Returns Nothing when the list is
    ''' Nothing, empty, or has no point inside DisplayBounds.
    ''' </summary>
    Public Function GetMotionMeasurement(ByVal coordinate As Gps.GeoCoordinate) As DataAcq

        Dim oMotionMeasurement As DataAcq = Nothing
        Dim distance, lowest_distance As Double

        ' Initialiser avec la plus grande distance possible
        lowest_distance = Double.MaxValue

        If TraceMotionMeasurementList IsNot Nothing Then
            ' Pour toutes les mesures...
            distance = 0.0
            For Each measure As DataAcq In TraceMotionMeasurementList
                ' Si la coordonnée n'est pas à l'intérieur de la boite, continuer
                If Not DisplayBounds.Contains(measure.Coordinate) Then
                    Continue For
                End If

                ' Trouver le point le plus proche
                distance = Gps.GetDistance(coordinate, measure.Coordinate)

                ' Si la distance est trop grande...
                If distance > lowest_distance Then
                    ' Continuer
                    Continue For
                End If

                lowest_distance = distance
                oMotionMeasurement = measure
            Next

        End If

        Return oMotionMeasurement

    End Function

    Private Sub InitializeComponent()
        Me.TrackCursor = New BoxMapCursor()
        Me.SuspendLayout()
        '
        'TrackCursor
        '
        Me.TrackCursor.BackColor = System.Drawing.SystemColors.Control
        Me.TrackCursor.BackgroundImage = Global.My.Resources.Resources.CrossBlue_32
        Me.TrackCursor.Enabled = False
        Me.TrackCursor.Image = Global.My.Resources.Resources.CrossBlue_32
        Me.TrackCursor.Location = New System.Drawing.Point(0, 0)
        Me.TrackCursor.Name = "BoxCursor1"
        Me.TrackCursor.Size = New System.Drawing.Size(32, 32)
        Me.TrackCursor.TabIndex = 0
        '
        'BoxMapDataPerf
        '
        Me.Controls.Add(Me.TrackCursor)
        Me.ResumeLayout(False)

    End Sub

End Class

' Extends the map control so that each marker added to it gets a context menu and a Delete key
' binding, and exposes its trace's motion measurements as a property. Removal, by key or by menu,
' goes through one routine that asks first when a start marker is removed while time markers
' remain. The coordinate menu item opens a dialog on the marker's coordinate.
Imports System.Windows.Forms

Public Class BoxMapTrackManager
    Inherits BoxMap

    Public Sub New()
        InitializeComponent()

        Me.ToolStripMenuItemChangeCoordinate.Text() = ResourceManager.GetText("menu", "change_coordinates")
        Me.ToolStripMenuItemDelete.Text() = ResourceManager.GetText("menu", "delete")
    End Sub

    ''' <summary>
    ''' Hidden from designer serialization and the property grid, so the list is never written into
    ''' form initialization code; reads and writes go straight to the trace of BoxTrackTrace1.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Property TraceMotionMeasurementList As Generic.List(Of DataAcq)
        Get
            Return Me.BoxTrackTrace1.Trace.MotionMeasurementList
        End Get
        Set(ByVal value As Generic.List(Of DataAcq))
            Me.BoxTrackTrace1.Trace.MotionMeasurementList = value
        End Set
    End Property

#Region "Marker"

    'Gestion de la suppression d'un marker
    Private Sub BoxMapTrackManager_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        'Controle le type du nouveau marker
        If (e.Control.GetType IsNot GetType(BoxMarker)) Then
            ' The type test is exact, so a control of a type derived from BoxMarker gets neither
            ' the menu nor the Delete handler.
            Return
        End If

        'Definit le gestionnaire d'affichage du marker
        e.Control.ContextMenuStrip = Me.ContextMenuStripMarker
        ' KeyDown fires on the focused marker, so sender is the marker that Delete removes.
        AddHandler e.Control.KeyDown, AddressOf BoxMarker_KeyDown
    End Sub

    Private Sub BoxMarker_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Delete
                RemoveMarker(sender)
        End Select
    End Sub

    Private Sub ToolStripMenuItemChangeCoordinate_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemChangeCoordinate.Click
        'Controle du déclencheur
        Dim MarkerMenu As ContextMenuStrip = CType(sender, ToolStripMenuItem).Owner
        ' Every marker shares this menu, so SourceControl tells which one was right-clicked.
        If (MarkerMenu.SourceControl.GetType IsNot GetType(BoxMarker)) Then
            Return
        End If

        'Modifie les informations du marker
        Dim Marker As BoxMarker = MarkerMenu.SourceControl
        With Marker
            DialogMarkerGpsCoordinate.ShowDialog(Me, ResourceManager.GetText("gps_marker", "gps_coordinates"), .Coordinate)
        End With
    End Sub

    Private Sub ToolStripMenuItemDelete_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDelete.Click
        'Controle du déclencheur
        Dim MarkerMenu As ContextMenuStrip = CType(sender, ToolStripMenuItem).Owner
        If (MarkerMenu.SourceControl.GetType IsNot GetType(BoxMarker)) Then
            Return
        End If

        RemoveMarker(MarkerMenu.SourceControl)
    End Sub

    Private Sub RemoveMarker(Item As BoxMarker)
        ' With, for example, one start marker and two time markers, deleting the start marker asks
        ' the user and No keeps it; other types go at once.
        If (Item.Type = GpsMarkerType.TypeStart) Then
            'Controle la présence de marker intermediaire
            Dim lstBoxMarker As Generic.List(Of BoxMarker) = New Generic.List(Of BoxMarker)(Me.Controls.OfType(Of BoxMarker))
            Dim lstBoxMarkerInter As Generic.List(Of BoxMarker) = lstBoxMarker.FindAll(Function(x) x.Type = GpsMarkerType.TypeTime)
            If (lstBoxMarkerInter.Count > 0) Then
                'Demande confirmation à l'utilisateur
                If (MessageBox.Show(Me,
                                    ResourceManager.GetText("map", "remove_all_intermediate_gps_marker_info"),
                                    Application.ProductName,
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No) Then
                    Return
                End If
            End If
        End If

        'Supprime le marker
        Me.Controls.Remove(Item)
    End Sub

#End Region

End Class

Imports System.Windows.Forms

''' <summary>   Tool strip button for adding/removing gauges from screen. </summary>
Public Class ToolStripButtonGauge
    Inherits System.Windows.Forms.ToolStripDropDownButton

    ''' <summary>   Constructor applying default text and tooltips. </summary>
    Public Sub New()
        Text = ResourceManager.GetText("gauge", "gauge_selection")
        ToolTipText = ResourceManager.GetText("gauge", "gauge_selection_tip")
    End Sub

    ''' <summary>   Adds a gauge to the list. </summary>
    ''' <param name="value">    Gauge to add. </param>
    Public Sub AddGauge(ByVal value As Gauge)
        For i As Integer = 0 To DropDownItems.Count - 1
            If DropDownItems.Item(i).Tag Is value Then Exit Sub 'Not add an existing gauge
        Next i
        'New Gauge
        Dim item As New ToolStripMenuItem()
        ' The tag holds the gauge instance itself, which RemoveGauge and Gauge_VisibleChanged
        ' match by reference.
        item.Tag = value
        item.ImageScaling = ToolStripItemImageScaling.SizeToFit
        ' Only hidden gauges can be clicked, since clicking only ever shows a gauge.
        item.Enabled = Not value.Visible 'disabled if gauge is visible
        ' A gauge type not listed here gets an item with no text or image.
        Select Case value.GetType()
            Case GetType(GaugeChrono)
                item.Text = ResourceManager.GetText("gauge", "gauge_chrono")
                item.Image = My.Resources.GaugeChrono_32
            Case GetType(GaugeMap)
                item.Text = ResourceManager.GetText("gauge", "gauge_map")
                item.Image = My.Resources.GaugeMap_32
            Case GetType(GaugeSpeed)
                item.Text = ResourceManager.GetText("gauge", "gauge_speed")
                item.Image = My.Resources.GaugeSpeed_32
            Case GetType(GaugeAccel)
                item.Text = ResourceManager.GetText("gauge", "gauge_accel")
                item.Image = My.Resources.GaugeAccel_32
            Case GetType(GaugeAccel2d)
                item.Text = "Accel 2D"
                item.Image = My.Resources.GaugeAccel2d_32
            Case GetType(GaugeAngle)
                item.Text = ResourceManager.GetText("gauge", "gauge_angle")
                item.Image = My.Resources.GaugeAngle_32
        End Select

        DropDown.Items.Add(item)
        ' Keeps the item's enabled state in step with the gauge; RemoveGauge detaches the handler.
        AddHandler value.VisibleChanged, AddressOf Gauge_VisibleChanged
    End Sub

    ''' <summary>   Removes a gauge from the list. </summary>
    ''' <param name="value">    Gauge to remove. </param>
    Public Sub RemoveGauge(ByVal value As Gauge)
        ' Iterating backwards keeps the remaining indices valid while items are removed.
        For i As Integer = DropDownItems.Count - 1 To 0 Step -1
            If DropDownItems.Item(i).Tag Is value Then DropDown.Items.Remove(DropDownItems.Item(i))
        Next i
        RemoveHandler value.VisibleChanged, AddressOf Gauge_VisibleChanged
    End Sub

    ''' <summary>   Gauge visible changed. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub Gauge_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To DropDownItems.Count - 1
            If DropDownItems.Item(i).Tag Is sender Then DropDownItems.Item(i).Enabled = Not DirectCast(sender, Gauge).Visible
        Next i
    End Sub

    ''' <summary>   Tool strip drop down button gauge drop down item clicked. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Item clicked event information. </param>
    Private Sub ToolStripDropDownButtonGauge_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Me.DropDownItemClicked
        ' Every item carries a Gauge tag set by AddGauge. Showing the gauge disables its item
        ' through Gauge_VisibleChanged.
        DirectCast(e.ClickedItem.Tag, Gauge).Visible = True
        ' Brings the gauge in front so it is not left hidden behind other controls.
        DirectCast(e.ClickedItem.Tag, Gauge).BringToFront()
    End Sub
End Class

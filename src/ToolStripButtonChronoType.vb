Imports System.Drawing
Imports System.Windows.Forms

''' <summary>   Select chrono type tool strip button. </summary>
Public Class ToolStripButtonChronoType
    Inherits ToolStripButtonSelection

#Region "Property(ies) & Event(s)"
    ''' <summary>   The internal empty selection value. </summary>
    Private _emptySelection As ChronoType = ChronoType.None

    ''' <summary>   Available chrono selection. </summary>
    ''' <value> The available chrono types. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public WriteOnly Property AvailableChronoTypes() As ChronoType
        Set(ByVal value As ChronoType)
            ' Clearing the items removes a checked item too, which clears the selection through
            ' ItemRemoved.
            DropDownItems.Clear()
            ' Flags test: a non-zero And result converts to True. GPS is added before Magnetic, so
            ' it becomes item 0 when both are available.
            If value And ChronoType.GPS Then AddItem(Of ChronoType)(DropDown, ChronoType.GPS)
            If value And ChronoType.Magnetic Then AddItem(Of ChronoType)(DropDown, ChronoType.Magnetic)
        End Set
    End Property

    ''' <summary>   Gets or sets the selected chrono type. </summary>
    ''' <value> The chrono types. </value>
    ''' <remarks>   If the chrono type is not available, the first available chronotype is selected (default behavior). </remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedChronoType() As ChronoType
        Get
            ' With no selection, GetItemValue returns the enum's zero value.
            If GetItemValue(Of ChronoType)(SelectedItem) = ChronoType.None Then
                Return ChronoType.None
            Else
                Return GetItemValue(Of ChronoType)(SelectedItem)
            End If
        End Get
        Set(ByVal value As ChronoType)
            Dim item As ToolStripMenuItem = FindItem(Of ChronoType)(value)
            ' An unavailable value falls back to the first item; with no items at all, the
            ' selection is cleared. Every item here is a ToolStripMenuItem added by AddItem.
            SelectedItem = If((item Is Nothing) And (DropDown.Items.Count > 0), DirectCast(DropDown.Items.Item(0), ToolStripMenuItem), item)
        End Set
    End Property

    ''' <summary>   Flag indicating the current edit state. </summary>
    Private _currentEdit As Boolean = False

    ''' <summary>   Holds the old selection on begin edit to detect a change on SelectedChrono property. </summary>
    Private _oldSelection As ChronoType
#End Region

#Region "Selected chrono change event"
    ''' <summary>   Event raised when the selected chrono type changes. </summary>
    Public Event SelectedChronoTypeChanged(ByVal sender As Object, ByVal value As ChronoType)

    ''' <summary>   Constructor for the control. Sets default text and tooltip. </summary>
    Public Sub New()
        Text = ResourceManager.GetText("chrono", "chrono_selection")
        ToolTipText = ResourceManager.GetText("chrono", "chrono_selection_tip")
    End Sub

    ''' <summary>   Begins an edit operation. </summary>
    ''' <remarks>   Control won't trigger any changed event until EndEdit is called. </remarks>
    Public Sub BeginEdit()
        ' Until EndEdit, SelectedItemChanged still updates the text but SelectedChronoTypeChanged
        ' is held back.
        _currentEdit = True
        If Owner IsNot Nothing Then Owner.SuspendLayout()
        ' Snapshot compared in EndEdit, so several changes during an edit raise at most one event.
        _oldSelection = SelectedChronoType
    End Sub

    ''' <summary>   Ends an edit operation. </summary>
    ''' <remarks>   Control will trigger an event if the SelectedChronoType property changed. </remarks>
    Public Sub EndEdit()
        _currentEdit = False
        ' Balances the SuspendLayout in BeginEdit; Owner must be the same strip in both calls.
        If Owner IsNot Nothing Then Owner.ResumeLayout()
        Dim currentSelection As ChronoType = If(GetItemValue(Of ChronoType)(SelectedItem) <> ChronoType.None, GetItemValue(Of ChronoType)(SelectedItem), ChronoType.None)
        ' Fires only when the net result differs, so changing and restoring the value raises
        ' nothing.
        If _oldSelection <> currentSelection Then RaiseEvent SelectedChronoTypeChanged(Me, currentSelection)
    End Sub

    ''' <summary>   Selected item changed. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="item">     The item. </param>
    Private Sub ToolStripButtonSelection_SelectedItemChanged(ByVal sender As Object, ByVal item As ToolStripMenuItem) Handles Me.SelectedItemChanged
        ' SelectedValue matches item here because SelectedItem is assigned before the event is
        ' raised.
        Text = ResourceManager.GetText("chrono", "chrono_selection") & If(GetItemValue(Of ChronoType)(item) <> ChronoType.None, " " & SelectedValue.ToString, String.Empty)
        If Not _currentEdit Then RaiseEvent SelectedChronoTypeChanged(Me, If(GetItemValue(Of ChronoType)(item) <> ChronoType.None, GetItemValue(Of ChronoType)(item), ChronoType.None))
    End Sub

#End Region

    ''' <summary>   Updates the item appearance when a change is made to the Parent property of the ToolStripItem. </summary>
    ''' <param name="oldParent">    The old parent. </param>
    ''' <param name="newParent">    The new parent. </param>
    Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        Me.Image = My.Resources.Chrono
        Me.ImageTransparentColor = Color.Magenta
        Me.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
    End Sub

End Class

Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Reflection

''' <summary>   Generic ToolStripButton for selection. </summary>
Public Class ToolStripButtonSelection
    Inherits System.Windows.Forms.ToolStripDropDownButton

#Region "Property(ies)"
    ''' <summary>   Selected item backing store. </summary>
    Private _selectedItem As ToolStripMenuItem = Nothing

    ''' <summary>   Constructor. Sets default text and tooltip. </summary>
    Public Sub New()
        ' The base Name is still empty while the constructor runs, so derived constructors set
        ' their own Text and ToolTipText afterwards.
        Text = Name
        ToolTipText = Name
        AddHandler DropDown.ItemAdded, AddressOf ToolStripDropDown_ItemAdded
        AddHandler DropDown.ItemRemoved, AddressOf ToolStripDropDown_ItemRemoved
        AddHandler DropDown.ItemClicked, AddressOf ToolStripDropDown_ItemClicked
        ' Focusing the drop-down on mouse enter is what lets it receive MouseWheel, because wheel
        ' messages go to the focused control.
        AddHandler DropDown.MouseEnter, AddressOf ToolStripDropDown_MouseEnter
        AddHandler DropDown.MouseWheel, AddressOf ToolStripDropDown_MouseWheel
        AddHandler DropDown.VisibleChanged, AddressOf ToolStripDropDown_VisibleChanged
    End Sub

    ''' <summary>   Gets or sets the currently selected value. </summary>
    ''' <value> The selected value. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedValue() As Object
        Get
            ' With no selection, or an item without a tag, the value is Nothing.
            If SelectedItem Is Nothing OrElse SelectedItem.Tag Is Nothing Then Return Nothing
            Return SelectedItem.Tag
        End Get
        Set(ByVal value As Object)
            ' Re-assigning the current value exits early so SelectedItemChanged is not raised
            ' again.
            If SelectedItem IsNot Nothing AndAlso SelectedItem.Tag IsNot Nothing AndAlso SelectedItem.Tag.Equals(value) Then Exit Property
            ' Only top-level items are searched. A value with no matching item, or Nothing, clears
            ' the selection.
            SelectedItem = FindItem(DropDown, value, False)
        End Set
    End Property


    ''' <summary>   Clears the selection. </summary>
    Public Sub ClearSelection()
        SelectedItem = Nothing
    End Sub

    ''' <summary>   Gets item value. </summary>
    ''' <typeparam name="T">    Type of the selected item value. </typeparam>
    ''' <param name="item"> The item. </param>
    ''' <returns>   The item value. </returns>
    Public Function GetItemValue(Of T)(ByVal item As ToolStripMenuItem) As T
        ' Returning Nothing from a generic function yields the default of T, which is zero for an
        ' enum.
        If item Is Nothing Then Return Nothing
        If item.Tag Is Nothing Then Return Nothing
        ' Throws InvalidCastException when the tag is not convertible to T.
        Return CType(item.Tag, T)
    End Function

#End Region

#Region "Items selection"
    ''' <summary>   Selects the item. </summary>
    ''' <typeparam name="T">    Type of the selected item value. </typeparam>
    ''' <param name="value">    The selected value. </param>
    ''' <param name="defaultItem"> (Optional) The default item. </param>
    Public Sub SelectItem(Of T)(ByVal value As T, Optional ByVal defaultItem As ToolStripMenuItem = Nothing)
        Dim foundItem = FindItem(DropDown, value, False)
        SelectedItem = If(foundItem, defaultItem)
    End Sub

    ''' <summary>   Searches for the first item. </summary>
    ''' <typeparam name="T">    Type of the searched item. </typeparam>
    ''' <param name="value">    The searched item value. </param>
    ''' <returns>   The found item or nothing if not found. </returns>
    Public Function FindItem(Of T)(ByVal value As T) As ToolStripMenuItem
        ' Only top-level items are searched, and every tagged item must hold a T or the cast below
        ' throws.
        For Each item In DropDown.Items.OfType(Of System.Windows.Forms.ToolStripMenuItem)()
            If item.Tag Is Nothing Then Continue For
            If CType(item.Tag, T).Equals(value) Then Return item
        Next
        Return Nothing
    End Function

    ''' <summary>   Gets or sets a value indicating the selected item in the list. </summary>
    ''' <value> The selected item. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <XmlIgnore()> _
    Protected Property SelectedItem As ToolStripMenuItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            ' The identity check keeps repeated assignments from raising SelectedItemChanged.
            If _selectedItem Is value Then Exit Property

            'uncheck previously selected one
            If _selectedItem IsNot Nothing AndAlso _selectedItem.GetType Is GetType(ToolStripMenuItem) Then
                _selectedItem.Checked = False
            End If

            _selectedItem = value
            If _selectedItem IsNot Nothing AndAlso _selectedItem.GetType Is GetType(ToolStripMenuItem) Then
                _selectedItem.Checked = True
            End If

            ' Also raised with Nothing when the selection is cleared, so handlers must accept a
            ' null item.
            RaiseEvent SelectedItemChanged(Me, _selectedItem)
        End Set
    End Property

    ''' <summary>   Event raised when the selected item changes. </summary>
    Public Event SelectedItemChanged(ByVal sender As Object, ByVal item As ToolStripMenuItem)

    ''' <summary>   Toolstrip button mouse enter. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub ToolStripButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Focusing the owning strip lets it take mouse input as soon as the pointer is over the
        ' button.
        Owner.Focus()
    End Sub

    ''' <summary>   Tool strip drop down item added. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub ToolStripDropDown_ItemAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemEventArgs)
    End Sub

    ''' <summary>   Tool strip drop down item removed. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub ToolStripDropDown_ItemRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemEventArgs)
        'Remove selected item
        Dim item As ToolStripMenuItem = TryCast(e.Item, ToolStripMenuItem)
        ' Only the checked item is the selection, so removing any other item leaves it unchanged.
        If item IsNot Nothing AndAlso item.Checked Then SelectedItem = Nothing
    End Sub

#End Region

    ''' <summary>   Tool strip drop down item clicked. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Item clicked event information. </param>
    Private Sub ToolStripDropDown_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Dim item As ToolStripMenuItem = TryCast(e.ClickedItem, ToolStripMenuItem)
        ' Separators and other non-menu items cannot become the selection.
        If item IsNot Nothing Then SelectedItem = item
    End Sub

#Region "Scroll DropDown"
    ''' <summary>   Tool strip drop down mouse enter. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub ToolStripDropDown_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripDropDown = CType(sender, ToolStripDropDown)
        menu.Focus()
    End Sub

    ''' <summary>   Tool strip drop down mouse wheel. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Mouse event information. </param>
    Private Sub ToolStripDropDown_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim menu As ToolStripDropDown = CType(sender, ToolStripDropDown)
        ScrollDropDown(e.Delta, menu)
    End Sub

    ''' <summary>   Tool strip drop down visible changed. </summary>
    ''' <param name="sender">   Source of the event. </param>
    ''' <param name="e">        Event information. </param>
    Private Sub ToolStripDropDown_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripDropDown = CType(sender, ToolStripDropDown)
        If menu.Visible Then
            'Scroll DropDown back to its first item
            ScrollInternalReflection(menu, menu.Items.Item(0).Bounds.Top - menu.DisplayRectangle.Top)
        End If
    End Sub

    ''' <summary>   Scroll drop down. </summary>
    ''' <param name="delta">    The delta. </param>
    ''' <param name="dropDown"> The drop down. </param>
    Private Sub ScrollDropDown(ByVal delta As Integer, ByVal dropDown As ToolStripDropDown)
        ' An empty menu has no first or last item to compare against.
        If dropDown Is Nothing OrElse dropDown.Items.Count = 0 Then Exit Sub
        'Check current mouse position
        If dropDown.Bounds.Contains(Cursor.Position) Then
            Dim FirstItemBounds As Rectangle = dropDown.Items(0).Bounds
            Dim LastItemBounds As Rectangle = dropDown.Items(dropDown.Items.Count - 1).Bounds

            Dim CurrentPosition As Point = Cursor.Position
            Dim CurrentRectangle As Rectangle = dropDown.RectangleToScreen(dropDown.DisplayRectangle)
            'and scroll DropDown if allowed
            If delta > 0 And (Not dropDown.DisplayRectangle.Contains(dropDown.DisplayRectangle.X, FirstItemBounds.Top)) Then
                'Scroll up
                'Find the position of mouse to move:
                Dim MovePosition As Point = New Point(CurrentRectangle.Left + CurrentRectangle.Width \ 2, CurrentRectangle.Top - 5)
                Cursor.Position = MovePosition
                Call Utils.DoMouseClick(Cursor.Position)
                ' The pointer is put back so the user does not see it jump.
                Cursor.Position = CurrentPosition
            ElseIf delta < 0 And (Not dropDown.DisplayRectangle.Contains(dropDown.DisplayRectangle.X, LastItemBounds.Bottom - 1)) Then
                'Scroll down
                'Find the position of mouse to move:
                Dim MovePosition As Point = New Point(CurrentRectangle.Left + CurrentRectangle.Width \ 2, CurrentRectangle.Bottom + 5)
                Cursor.Position = MovePosition
                Call Utils.DoMouseClick(Cursor.Position)
                Cursor.Position = CurrentPosition
            End If
        End If
    End Sub
#End Region

#Region "ToolStripDropDownButton Items manipulation"

    ''' <summary>   Adds an item. </summary>
    ''' <typeparam name="T">    Item type. </typeparam>
    ''' <param name="dropDown"> Drop down menu in which the item is added. </param>
    ''' <param name="tag">      Associated tag. </param>
    Protected Sub AddItem(Of T)(ByVal dropDown As ToolStripDropDown, ByVal tag As Object)
        Dim item As New ToolStripMenuItem()
        item.Tag = tag
        ' The display text defaults to the value's ToString, so an enum value shows its member
        ' name. Throws if the tag is not a T.
        item.Text = CType(tag, T).ToString() 'Set default displayed text
        item.ImageScaling = ToolStripItemImageScaling.None
        dropDown.Items.Add(item)
    End Sub

    ''' <summary>   Adds an item. </summary>
    ''' <param name="dropDown"> Drop down menu in which the item is added. </param>
    ''' <param name="value">    Item value to add.</param>
    Protected Sub AddItem(ByVal dropDown As ToolStripDropDown, ByVal value As Object)
        Dim item As New ToolStripMenuItem()
        item.Tag = value
        ' Throws NullReferenceException when value is Nothing.
        item.Text = value.ToString() 'Set default displayed text
        item.ImageScaling = ToolStripItemImageScaling.None
        dropDown.Items.Add(item)
    End Sub

#End Region

    ''' <summary>   Searches for the item. </summary>
    ''' <param name="dropDown">             Drop down in which the item is searched. </param>
    ''' <param name="tag">                  Item tag value to find. </param>
    ''' <param name="searchAllChildren">    Search in all children or not. </param>
    ''' <returns>   The found item or nothing if not found. </returns>
    Protected Function FindItem(ByVal dropDown As ToolStripDropDown, _
                                ByVal tag As Object, _
                                ByVal searchAllChildren As Boolean) As ToolStripMenuItem
        If dropDown Is Nothing Then Return Nothing
        If tag Is Nothing Then Return Nothing
        For Each item In dropDown.Items.OfType(Of System.Windows.Forms.ToolStripMenuItem)()
            ' A matching item is returned before its own children are searched, so the search is
            ' depth-first in menu order.
            If item.Tag IsNot Nothing AndAlso item.Tag.Equals(tag) Then
                Return item
            ElseIf searchAllChildren Then
                ' Recurses into each item's sub-menu, so a value found in a nested folder menu is
                ' returned.
                Dim childItem As ToolStripMenuItem = FindItem(item.DropDown, tag, searchAllChildren)
                If childItem IsNot Nothing Then Return childItem
            Else
                Continue For
            End If
        Next item
        Return Nothing
    End Function

    ''' <summary>   Updates the item appearance when a change is made to the Parent property of the ToolStripItem. </summary>
    ''' <param name="oldParent">    The old parent. </param>
    ''' <param name="newParent">    The new parent. </param>
    Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        ' Derived buttons call this base first and then set their own image.
        Me.Image = Nothing
        Me.ImageTransparentColor = Color.Magenta
        Me.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
    End Sub

#Region "Reflection"
    ''' <summary>   Resets the scroll position. </summary>
    ''' <param name="dropDown"> Drop down menu for reset. </param>
    Private Sub ResetScrollPositionReflection(ByVal dropDown As ToolStripDropDown)
        ' These framework members are non-public and are looked up by name; if the lookup fails,
        ' the call silently does nothing.
        Dim methodInfo As System.Reflection.MethodInfo = GetType(ToolStripDropDownMenu).GetMethod("ResetScrollPosition", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance, Nothing, New Type() {}, Nothing)
        If methodInfo IsNot Nothing Then
            methodInfo.Invoke(dropDown, New Object() {})
        End If
    End Sub

    ''' <summary>   Restore the scroll position. </summary>
    ''' <param name="dropDown"> Drop down menu to restore. </param>
    Private Sub RestoreScrollPositionReflection(ByVal dropDown As ToolStripDropDown)
        Dim methodInfo As System.Reflection.MethodInfo = GetType(ToolStripDropDownMenu).GetMethod("RestoreScrollPosition", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance, Nothing, New Type() {}, Nothing)
        If methodInfo IsNot Nothing Then
            methodInfo.Invoke(dropDown, New Object() {})
        End If
    End Sub

    ''' <summary>   Scroll internal. </summary>
    ''' <param name="dropDown"> Drop down menu which is scrolled. </param>
    ''' <param name="up">       Scroll up or not. </param>
    Private Sub ScrollInternalReflection(ByVal dropDown As ToolStripDropDown, ByVal up As Boolean)
        ' The Boolean and Integer overloads of ScrollInternal are told apart by the parameter type
        ' array.
        Dim methodInfo As System.Reflection.MethodInfo = GetType(ToolStripDropDownMenu).GetMethod("ScrollInternal", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance, Nothing, {GetType(Boolean)}, Nothing)
        If methodInfo IsNot Nothing Then
            methodInfo.Invoke(dropDown, {up})
        End If
    End Sub

    ''' <summary>   Scroll internal. </summary>
    ''' <param name="dropDown"> Drop down menu to scroll. </param>
    ''' <param name="delta">    The scroll delta to apply. </param>
    Private Sub ScrollInternalReflection(ByVal dropDown As ToolStripDropDown, ByVal delta As Integer)
        Dim methodInfo As System.Reflection.MethodInfo = GetType(ToolStripDropDownMenu).GetMethod("ScrollInternal", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance, Nothing, {GetType(Integer)}, Nothing)
        If methodInfo IsNot Nothing Then
            methodInfo.Invoke(dropDown, {delta})
        End If
    End Sub
#End Region

End Class

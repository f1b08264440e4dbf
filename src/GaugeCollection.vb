Option Compare Text

Imports System.Collections.Generic
Imports System.Linq

''' <summary>
''' Holds at most one gauge per concrete type. A gauge that gets focus moves to the end of the list.
''' Add, Remove, RemoveAt and Clear shadow the List methods, so calls made through a List(Of Gauge)
''' reference skip the owner, the events and the hiding.
''' </summary>
Public Class GaugeCollection
    Inherits List(Of Gauge)

    Public Event GaugeAdded As GaugeAddedEventHandler
    Public Event GaugeRemoved As GaugeRemovedEventHandler

    Public Delegate Sub GaugeAddedEventHandler(ByVal sender As Object, ByVal item As Gauge)
    Public Delegate Sub GaugeRemovedEventHandler(ByVal sender As Object, ByVal item As Gauge)

    ''' <summary>
    ''' The owner.
    ''' </summary>
    Private _owner As Control = Nothing

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="owner">Owner</param>
    Public Sub New(ByVal owner As Control)
        Me._owner = owner
    End Sub

    ''' <summary>
    ''' Add a unique gauge panel.
    ''' </summary>
    ''' <param name="item">Gauge</param>
    Public Overloads Sub Add(ByVal item As Gauge)
        ' Check for duplicate
        For i As Integer = 0 To (Me.Count - 1)
            ' Duplicates are matched by exact runtime type, not by reference. A second gauge of an
            ' existing type is dropped without setting its owner or raising GaugeAdded.
            If Me(i).GetType() Is item.GetType Then
                Return
            End If
        Next

        ' Set the owner
        item.Owner = Me._owner
        'Owner focus
        AddHandler item.GotFocus, AddressOf Gauge_GotFocus

        MyBase.Add(item)
        ' Raised after the gauge is in the list, so handlers can already see it there.
        RaiseEvent GaugeAdded(Me, item)
    End Sub
    ''' <summary>
    ''' Gauge got focus, move it to the end of the collection.
    ''' </summary>
    ''' <param name="sender">Sender (gauge gotfocus event).</param>
    ''' <param name="e">Event.</param>
    ''' <remarks></remarks>
    Private Sub Gauge_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim gaugeItem As Gauge = sender
        ' MyBase.Remove is used so that reordering raises no GaugeRemoved, hides nothing and keeps
        ' the focus handler attached.
        If MyBase.Remove(gaugeItem) Then
            MyBase.Add(gaugeItem)
        End If
    End Sub

    ''' <summary>
    ''' Add a gauge panel collection.
    ''' </summary>
    ''' <param name="items">Gauge panel collection</param>
    Public Overloads Sub AddRange(ByVal items() As Gauge)
        For i As Integer = 0 To (items.Count - 1)
            Me.Add(items(i))
        Next
    End Sub

    ''' <summary>
    ''' Remove a gauge panel.
    ''' </summary>
    ''' <param name="item">Gauge</param>
    Public Overloads Sub Remove(ByVal item As Gauge)
        ' Walks backwards so that removing an entry does not shift the ones still to be checked.
        For i As Integer = Me.Count - 1 To 0 Step -1
            If Me(i) Is item Then
                ' Remove item
                MyBase.Remove(item)

                ' Notify fire removed event
                RemoveHandler item.GotFocus, AddressOf Gauge_GotFocus
                ' The handler is detached first, and the gauge is hidden only after listeners are
                ' notified.
                RaiseEvent GaugeRemoved(Me, item)

                item.Hide()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Remove a gauge panel.
    ''' </summary>
    ''' <param name="index">Index</param>
    Public Overloads Sub RemoveAt(ByVal index As Integer)
        ' An index at or past Count is ignored.
        If index < Me.Count Then
            Me.Remove(Me(index))
        End If
    End Sub

    ''' <summary>
    ''' Clear all gauge panels.
    ''' </summary>
    Public Overloads Sub Clear()
        ' Goes through Remove so that every gauge raises GaugeRemoved and is hidden, unlike
        ' List.Clear.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Me.Remove(Me(i))
        Next
    End Sub

End Class

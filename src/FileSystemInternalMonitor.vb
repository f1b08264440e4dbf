''' <summary>
''' Passes on the changes the program itself makes on disk (create, delete, move, save) to every
''' tree and explorer button, on the thread of SynchronizingObject. Outside changes are left to
''' FileSystemMonitor and to the trees' own refresh.
''' </summary>
Public Class FileSystemInternalMonitor

    Public Event Created(ByVal sender As Object, ByVal path As String)
    Public Event Removed(ByVal sender As Object, ByVal path As String)
    Public Event Modified(ByVal sender As Object, ByVal path As String)
    Public Event Moved(ByVal sender As Object, ByVal src As String, ByVal dst As String)

    ''' <summary>
    ''' The main form sets this once shown. Until then, or when already on its thread, events are
    ''' raised on the calling thread.
    ''' </summary>
    Public Shared Property SynchronizingObject As System.ComponentModel.ISynchronizeInvoke = Nothing

    Public Shared ReadOnly Monitor1 As New FileSystemInternalMonitor

    Public Sub ElementCreated(ByVal path As String)
        Raise(Sub() RaiseEvent Created(Me, path))
    End Sub

    Public Sub ElementRemoved(ByVal path As String)
        Raise(Sub() RaiseEvent Removed(Me, path))
    End Sub

    Public Sub ElementModified(ByVal path As String)
        Raise(Sub() RaiseEvent Modified(Me, path))
    End Sub

    Public Sub ElementMoved(ByVal src As String, ByVal dst As String)
        Raise(Sub() RaiseEvent Moved(Me, src, dst))
    End Sub

    Private Sub Raise(ByVal raiseAction As Action)
        Dim synchronizer As System.ComponentModel.ISynchronizeInvoke = SynchronizingObject
        If synchronizer IsNot Nothing AndAlso synchronizer.InvokeRequired Then
            synchronizer.Invoke(raiseAction, Nothing)
        Else
            raiseAction()
        End If
    End Sub

End Class

' Turns raw FileSystemWatcher notifications for one path into higher-level Created, Removed,
' Moved, Renamed and FileModified events. The Path property points the watcher at the parent
' directory of that path, including subdirectories. SynchronizingObject then routes both the
' watcher and a one-shot timer through the same target and switches raising on. Create and delete
' notifications are held in _dst and _src and restart the timer. A later Changed notification, or
' the timer running out, resolves the held pair into one outgoing event and clears it, while
' renames pass straight through.
Imports System
Imports System.IO
Imports System.Security.Permissions

Public Class FileSystemMonitor

#Region "Declarations"
#Region "Events"
    Public Event Created(ByVal sender As Object, ByVal src As String)
    Public Event Removed(ByVal sender As Object, ByVal src As String)
    Public Event Moved(ByVal sender As Object, ByVal src As String, ByVal dst As String)
    Public Event Renamed(ByVal sender As Object, ByVal src As String, ByVal dst As String)
    Public Event FileModified(ByVal sender As Object, ByVal src As String)
#End Region
    ''' <summary>
    ''' Shared counter raised by each constructor; _id keeps the value at construction time, so
    ''' instances are numbered 1, 2, 3 in creation order.
    ''' </summary>
    Private Shared Id As Integer = 0
    Private WithEvents _fileSystemWatcher As New FileSystemWatcher
    ' Under Linux no Changed follows a create or delete: this timer resolves held events instead.
    Private WithEvents _timerResolve As New System.Timers.Timer(250) With {.AutoReset = False}
    Private _id As Integer = 0
    Private _path As String = String.Empty
    ''' <summary>
    ''' _src holds the last deleted path and _dst the last created one until they are resolved;
    ''' String.Empty means nothing is held.
    ''' </summary>
    Private _src As String = String.Empty
    Private _dst As String = String.Empty
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.new()
        Id += 1
        _id = Id
    End Sub
#End Region

#Region "Properties"
    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(ByVal Value As String)
            _path = Value
            ' Only the directory part is watched, with subdirectories, so events outside Path also
            ' arrive and each handler drops those that fail the PathContains check.
            _fileSystemWatcher.Path = IO.Path.GetDirectoryName(Value)
            _fileSystemWatcher.IncludeSubdirectories = True
            _fileSystemWatcher.Path.Equals(String.Empty)
        End Set
    End Property
    Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
        Get
            Return _fileSystemWatcher.SynchronizingObject
        End Get
        Set(ByVal Value As System.ComponentModel.ISynchronizeInvoke)
            _fileSystemWatcher.SynchronizingObject = Value
            _timerResolve.SynchronizingObject = Value
            ' Only this setter enables raising, so Path must be assigned first; if the platform
            ' lacks the entry point, events simply stay off.
            Try
                _fileSystemWatcher.EnableRaisingEvents = True
            Catch ex As EntryPointNotFoundException
                'Aucune Activation d'event Sous m95
            End Try
        End Set
    End Property

#End Region
#Region "Event Handlers"
    Private Sub _fileSystemWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _fileSystemWatcher.Changed
        If e.FullPath.PathContains(Path) = False Then Exit Sub
        ' A held delete and a held create of different paths are reported as one move: deleting
        ' a.txt and creating b.txt inside the window gives Moved(a.txt, b.txt), while deleting and
        ' recreating a.txt falls through to Created.
        If _src.Equals(String.Empty) = False And _dst.Equals(String.Empty) = False And _src.Equals(_dst) = False Then
            RaiseEvent Moved(Me, _src, _dst)
        ElseIf _dst.Equals(String.Empty) = False Then
            RaiseEvent Created(Me, _dst)
        ElseIf _src.Equals(String.Empty) = False Then
            RaiseEvent Removed(Me, _src)
        End If
        If File.Exists(e.FullPath) Then RaiseEvent FileModified(Me, e.FullPath)
        _src = String.Empty
        _dst = String.Empty
    End Sub
    Private Sub _fileSystemWatcher_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _fileSystemWatcher.Created
        If e.FullPath.PathContains(Path) = False Then Exit Sub
        ' A create that is already held is flushed as Created before this one is held; Stop then
        ' Start restarts the full 250 ms window.
        If _dst.Equals(String.Empty) = False Then RaiseEvent Created(Me, _dst)
        _dst = e.FullPath
        _timerResolve.Stop() : _timerResolve.Start()
    End Sub
    Private Sub _fileSystemWatcher_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _fileSystemWatcher.Deleted
        If e.FullPath.PathContains(Path) = False Then Exit Sub
        If _src.Equals(String.Empty) = False Then RaiseEvent Removed(Me, _src)
        _src = e.FullPath
        _timerResolve.Stop() : _timerResolve.Start()
    End Sub
    Private Sub _fileSystemWatcher_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles _fileSystemWatcher.Renamed
        If e.FullPath.PathContains(Path) = False Then Exit Sub
        RaiseEvent Renamed(Me, e.OldFullPath, e.FullPath)
    End Sub
    ''' <summary>
    ''' Fires 250 ms after the last held create or delete when no Changed came in between, and
    ''' resolves the held paths through the Changed handler with synthetic arguments built from
    ''' Path.
    ''' </summary>
    Private Sub _timerResolve_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _timerResolve.Elapsed
        _fileSystemWatcher_Changed(sender, New FileSystemEventArgs(WatcherChangeTypes.Changed, Path, String.Empty))
    End Sub
    ''' <summary>
    ''' Watcher errors are received here and ignored.
    ''' </summary>
    Private Sub _fileSystemWatcher_Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs) Handles _fileSystemWatcher.Error
    End Sub
#End Region

#Region "Methods"
#End Region

End Class

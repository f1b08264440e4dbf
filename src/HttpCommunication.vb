Option Compare Text
Option Explicit On
Option Strict Off

Imports System.ComponentModel

''' <summary>
''' Queues downloads and runs them one at a time on a BackgroundWorker. All events are raised from
''' the worker thread, so handlers are not on the UI thread.
''' </summary>
Public Class HttpCommunication

    Private FileToDownload As New List(Of FileInfos)
    WithEvents ThreadDownload As New BackgroundWorker
    Public Event DownloadCompleted()
    Public Event DownloadProgressChanged(Value As Integer)
    Public Event DownloadSpeedChanged(Value As Integer)

    Private Class FileInfos
        Public Source As String
        Public Destination As String
        Public Sub New(Source As String, Destination As String)
            Me.Source = Source
            Me.Destination = Destination
        End Sub
    End Class

    ''' <summary>
    ''' A worker that is already running picks up the new entry, because its loop re-checks the
    ''' queue count before each file; one that has just left its loop starts again on completion.
    ''' </summary>
    Public Sub Download(ByVal Source As String, ByVal Destination As String)
        SyncLock FileToDownload
            FileToDownload.Add(New FileInfos(Source, Destination))
            If Not ThreadDownload.IsBusy Then
                ThreadDownload.WorkerReportsProgress = True
                ThreadDownload.WorkerSupportsCancellation = True
                ThreadDownload.RunWorkerAsync()
            End If
        End SyncLock
    End Sub

    Public Sub Abort()
        If Not ThreadDownload.IsBusy Then Exit Sub
        ThreadDownload.CancelAsync()
    End Sub

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return ThreadDownload.IsBusy
        End Get
    End Property

    Private Sub ThreadDownload_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ThreadDownload.DoWork
        Dim HttpFileSize As Long
        Dim Buffer(1023) As Byte
        Dim Readed As Integer
        Dim File As FileInfos
        ' Always takes the first entry, so files download in the order they were queued.
        While FileToDownload.Count > 0
            SyncLock FileToDownload
                File = FileToDownload.Item(0)
            End SyncLock
            Try
                Dim HttpReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(File.Source)
                Using HttpRes As System.Net.HttpWebResponse = HttpReq.GetResponse()
                    ' This constructor rejects a null value: a response without a Content-Disposition
                    ' header is read as a plain attachment.
                    Dim contentDisposition As New System.Net.Mime.ContentDisposition(If(HttpRes.Headers("Content-Disposition"), "attachment"))
                    Dim FileName As String = contentDisposition.FileName
                    HttpFileSize = HttpRes.ContentLength
                    ' A length of zero, or -1 when the server sends no Content-Length, skips the file
                    ' without writing anything.
                    If HttpFileSize > 0 Then
                        ' Bytes go to a file in the temp folder with the destination's name, and the
                        ' destination is replaced only after the loop.
                        Dim TempFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(File.Destination))
                        Dim LocalFile As New IO.FileStream(TempFile, System.IO.FileMode.Create)
                        Dim LocalDataRead As Long = 0

                        Dim StartDate As DateTime = DateTime.UtcNow

                        While LocalDataRead < HttpFileSize

                            If ThreadDownload.CancellationPending Then
                                Exit While
                            Else
                                Readed = HttpRes.GetResponseStream.Read(Buffer, 0, Buffer.Count)
                                ' The server closed the connection before the announced length.
                                If Readed = 0 Then Exit While
                                LocalFile.Write(Buffer, 0, Readed)
                                LocalDataRead += Readed
                                ' Integer division. For example, 512 of 2048 bytes gives 25.
                                RaiseEvent DownloadProgressChanged(LocalDataRead * 100 \ HttpFileSize)
                                Dim ElapsedSeconds As Double = DateTime.UtcNow.Subtract(StartDate).TotalMilliseconds / 1000
                                ' Bytes per second. For example, 3,000,000 bytes after 1.5 s gives
                                ' 2,000,000. The check avoids dividing by zero on a very fast first
                                ' read.
                                If ElapsedSeconds > 0 Then RaiseEvent DownloadSpeedChanged(LocalDataRead / ElapsedSeconds)
                            End If
                        End While

                        HttpRes.Close()
                        LocalFile.Close()

                        ' Only a complete file replaces the destination: an abort or a connection
                        ' closed early leaves it as it was. File.Move throws if the target already exists.
                        If LocalDataRead >= HttpFileSize Then
                            If System.IO.File.Exists(File.Destination) Then System.IO.File.Delete(File.Destination)
                            System.IO.File.Move(TempFile, File.Destination)

                            RaiseEvent DownloadCompleted()
                        End If

                    End If
                End Using
            Catch ex As Exception
                ' Failures are only logged. The entry is still removed below, so it is not
                ' retried.
                Trace.WriteLine("HttpCommunication - ThreadDownload_DoWork, " & ex.Message)
            End Try
            SyncLock FileToDownload
                FileToDownload.Remove(File)
                ' An abort drops the files still queued.
                If ThreadDownload.CancellationPending Then FileToDownload.Clear()
            End SyncLock
        End While
    End Sub

    Private Sub ThreadDownload_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadDownload.RunWorkerCompleted
        ' An entry queued while the worker was leaving its loop found it still busy.
        SyncLock FileToDownload
            If FileToDownload.Count > 0 AndAlso Not ThreadDownload.IsBusy Then ThreadDownload.RunWorkerAsync()
        End SyncLock
    End Sub

End Class

Option Compare Text
Imports System.ComponentModel
Imports System.Net
Imports System.Xml
Imports System.IO
Imports System.Threading

''' <summary>
''' Looks up update metadata and downloads files on two separate BackgroundWorkers. Results come
''' back as events raised from the workers' completed and progress handlers, which run on the
''' context that started each worker.
''' </summary>
Public Class ExecutableUpdate

    Private Const UPDATE_INFOS_URL As String = "https://updates.example/downloads/_Infos.xml"
    Private WithEvents ThreadRemoteFileInfos As New BackgroundWorker
    Public Event FileInfosCompleted(ByVal sender As Object, ByVal value As UpdateFileInfos)
    Private WithEvents ThreadDownloadFile As New BackgroundWorker
    ''' <summary>
    ''' Set by AbortDownload and cleared by DownloadFile. While it is set, the completed handler
    ''' raises neither DownloadSucceeded nor DownloadFailed, even if the data arrived in full.
    ''' </summary>
    Private _abortDownload As Boolean = False
    ' Downloading...
    Public Event DownloadSucceeded(ByVal sender As Object, ByVal data As Byte())
    Public Event DownloadFailed(ByVal sender As Object)
    Public Event DownloadProgressChanged(ByVal sender As Object, ByVal value As Integer)

    Public Sub GetFileInfos(ByVal FileName As String)

        ' A request made while a lookup is running is ignored and raises no FileInfosCompleted of
        ' its own.
        If ThreadRemoteFileInfos.IsBusy Then
            Return
        End If
        ThreadRemoteFileInfos.WorkerSupportsCancellation = True
        ThreadRemoteFileInfos.RunWorkerAsync(FileName)
    End Sub

    Protected Sub OnFileInfosCompleted(ByVal value As UpdateFileInfos)
        RaiseEvent FileInfosCompleted(Me, value)
    End Sub
    Private Sub ThreadRemoteFileInfos_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles ThreadRemoteFileInfos.DoWork
        Dim sv As New UpdateFileInfos
        Dim settings As New XmlReaderSettings
        ' Ignore lets a document that has a DOCTYPE be parsed instead of rejected.
        settings.DtdProcessing = DtdProcessing.Ignore
        ' These ServicePointManager settings are process-wide, so the TLS 1.2 choice also governs
        ' later requests, including the download.
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            ' Config.ini [DEBUG] UpdateInfosUrl, when set, replaces the fixed address.
            Using xr As XmlReader = XmlReader.Create(New PrivateProfile(CONFIG_FILE_PATH).GetString("DEBUG", "UpdateInfosUrl", UPDATE_INFOS_URL), settings)
                While xr.Read()
                    If ThreadRemoteFileInfos.CancellationPending Then
                        Exit While
                    End If
                    ' Is item
                    If xr.Name.Equals("item") AndAlso xr.NodeType = XmlNodeType.Element Then
                        ' GetAttribute yields Nothing when an item has no name attribute. Equals
                        ' then throws, and the catch below ends the scan with whatever was read.
                        Dim f As String = xr.GetAttribute("name")
                        ' Is the file we want
                        If f.Equals(CStr(e.Argument)) Then
                            ' Read
                            Dim nodeName As String = String.Empty
                            While xr.Read()
                                If ThreadRemoteFileInfos.CancellationPending Then
                                    Exit While
                                End If
                                If xr.NodeType = XmlNodeType.Element Then
                                    nodeName = xr.Name
                                ElseIf xr.NodeType = XmlNodeType.Text AndAlso xr.HasValue Then
                                    ' Select Case follows Option Compare Text, so name, Name and
                                    ' NAME all match. Storing the url ends both loops, so name and
                                    ' version must come before it to be captured.
                                    Select Case nodeName
                                        Case "name"
                                            sv.Name = xr.Value
                                        Case "version"
                                            sv.Version = xr.Value
                                        Case "url"
                                            sv.Uri = xr.Value
                                            Trace.WriteLine("Update file info - Name: " & CStr(e.Argument) & ", Version: " & sv.Version & ", Url: " & sv.Uri)
                                            Exit While
                                    End Select
                                End If
                            End While
                            Exit While
                        End If
                    End If
                End While
            End Using

        Catch ex As Exception
            Trace.WriteLine("SoftwareUpdate - GetFilesInfos, " & ex.Message)
        End Try
        ' Fields that were not found stay String.Empty, so an unmatched or failed lookup still
        ' reports an object with empty Name, Version and Uri.
        e.Result = sv
    End Sub
    Private Sub ThreadRemoteFileInfos_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles ThreadRemoteFileInfos.RunWorkerCompleted
        OnFileInfosCompleted(CType(e.Result, UpdateFileInfos))
    End Sub

    ' Download...
    Public Sub DownloadFile(ByVal url As String)
        If ThreadDownloadFile.IsBusy Then
            Return
        End If
        _abortDownload = False
        ThreadDownloadFile.WorkerSupportsCancellation = True
        ThreadDownloadFile.WorkerReportsProgress = True
        ThreadDownloadFile.RunWorkerAsync(url)
    End Sub
    Public Sub AbortDownload()
        If ThreadDownloadFile.IsBusy Then
            ' The flag is set before CancelAsync, so the completed handler, which runs once DoWork
            ' returns, already sees it.
            _abortDownload = True
            ThreadDownloadFile.CancelAsync()
        End If
    End Sub
    Protected Sub OnDownloadSucceeded(ByVal data As Byte())
        RaiseEvent DownloadSucceeded(Me, data)
    End Sub
    Protected Sub OnDownloadFailed()
        RaiseEvent DownloadFailed(Me)
    End Sub
    Private Sub ThreadDownloadFile_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles ThreadDownloadFile.DoWork
        e.Result = Nothing
        Dim resp As HttpWebResponse = Nothing
        Try
            ' Download data
            Dim wr As HttpWebRequest = CType(WebRequest.Create(CStr(e.Argument)), HttpWebRequest)
            wr.UserAgent = ".NET Framework Client"
            resp = CType(wr.GetResponse(), HttpWebResponse)
            Dim n, r As Integer
            ' The buffer is sized from the response's ContentLength. A length of 0 gives an empty
            ' array, which counts as complete at once and is reported as a successful download of
            ' no bytes.
            Dim bdata(resp.ContentLength - 1) As Byte
            r = 0
            While Not ThreadDownloadFile.CancellationPending
                ' Is all read ?
                If r = bdata.Length Then
                    e.Result = bdata
                    Exit While
                End If
                ' Each pass reads at most 1023 bytes and never past the buffer's end, so
                ' cancellation and progress are checked between chunks.
                n = resp.GetResponseStream.Read(bdata, r, Math.Min(1023, bdata.Length - r))
                If n <= 0 Then
                    Exit While
                End If
                ' For a 2048-byte file, the first 1023-byte read gives r = 1023 and a progress of
                ' 49.95, which is converted to the Integer 50.
                r += n
                ' Report progress
                ThreadDownloadFile.ReportProgress(((r / bdata.Length) * 100))
            End While
            ' Close the response
            resp.Close()
            ' Wait for app to close ?
            Thread.Sleep(2000)
        Catch ex As Exception
            Trace.WriteLine("ThreadDownloadFile Exception : " & ex.Message)
        Finally
            ' A failed read still releases the response and its connection.
            If resp IsNot Nothing Then resp.Close()
        End Try
    End Sub
    Private Sub ThreadDownloadFile_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles ThreadDownloadFile.ProgressChanged
        ' The worker, not this object, is passed on as the event's sender.
        RaiseEvent DownloadProgressChanged(sender, e.ProgressPercentage)
    End Sub
    Private Sub ThreadDownloadFile_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles ThreadDownloadFile.RunWorkerCompleted
        If Not e.Result Is Nothing AndAlso Not _abortDownload Then
            OnDownloadSucceeded(CType(e.Result, Byte()))
        Else
            If Not _abortDownload Then
                OnDownloadFailed()
            End If
        End If
    End Sub

End Class

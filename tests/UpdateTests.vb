' Update check and download (J28), firmware update (J30), queued downloads (J31), against a
' loopback HTTP server started by each test.
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own listener, port, folder
    ''' and file table.
    ''' </summary>
    Private ReadOnly _listener As New Net.HttpListener
    ''' <summary>
    ''' Bodies served by name; tests add and remove entries while the server thread reads them, and
    ''' a name not found here gets a 404.
    ''' </summary>
    Private ReadOnly _files As New Dictionary(Of String, Byte())
    Private ReadOnly _url As String
    ''' <summary>
    ''' Random folder for downloads and the generated setup; Dispose deletes it.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Holds back the second half of a "slow" response until a test sets it.
    ''' </summary>
    Private ReadOnly _release As New Threading.ManualResetEventSlim

    Public Sub New()
        ' Port 0 lets the system pick a free port; the probe is stopped at once so HttpListener
        ' can take that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        _url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        _listener.Prefixes.Add(_url)
        _listener.Start()
        Directory.CreateDirectory(_dir)
        ' Background thread, so a server blocked in GetContext or on _release does not keep the
        ' test process alive.
        Dim server As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the listener makes the pending GetContext throw, which ends Serve through its
        ' Catch.
        _listener.Close()
        Directory.Delete(_dir, True)
    End Sub

    Private Sub Serve()
        Try
            While True
                Dim c As Net.HttpListenerContext = _listener.GetContext()
                ' The request path without its leading slash is the key, so /new.exe looks up
                ' "new.exe".
                Dim name As String = c.Request.Url.AbsolutePath.TrimStart("/"c), data As Byte() = Nothing
                If _files.TryGetValue(name, data) Then
                    ' A "plain" file comes without Content-Disposition, a "chunked" one without a length;
                    ' a "cut" one ends half way, a "slow" one waits there for _release
                    If Not name.StartsWith("plain") Then c.Response.AddHeader("Content-Disposition", "attachment; filename=" & name)
                    ' Chunked encoding and a fixed Content-Length exclude each other, so chunked
                    ' names send no length.
                    If name.StartsWith("chunked") Then c.Response.SendChunked = True Else c.Response.ContentLength64 = data.Length
                    ' For example, the 4096-byte "cut" body sends 2048 bytes here, and a
                    ' 65536-byte "slow" one sends 32768 before waiting.
                    Dim half As Integer = If(name.StartsWith("cut") Or name.StartsWith("slow"), data.Length \ 2, data.Length)
                    c.Response.OutputStream.Write(data, 0, half)
                    ' Abort resets the connection instead of closing the response, and the loop
                    ' moves on to the next request without the Close below.
                    If name.StartsWith("cut") Then c.Response.Abort() : Continue While
                    ' Flush pushes the first half to the client, so it sees progress while the
                    ' rest waits.
                    If name.StartsWith("slow") Then c.Response.OutputStream.Flush() : _release.Wait()
                    c.Response.OutputStream.Write(data, half, data.Length - half)
                Else
                    ' No body: the client sees only the refusal.
                    c.Response.StatusCode = 404
                End If
                c.Response.Close()
            End While
        Catch ex As Exception
        End Try
    End Sub

    ' Serves _Infos.xml with the given items and points Config.ini [DEBUG] UpdateInfosUrl at it.
    Private Sub ServeInfos(ParamArray items As String())
        ' One items root holding the given item elements, concatenated as passed.
        _files("_Infos.xml") = Text.Encoding.UTF8.GetBytes("<items>" & String.Join("", items) & "</items>")
        Dim config As String = StartTests.GlobalPath("CONFIG_FILE_PATH")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        ' The application reads the infos address from this config entry, so writing it sends the
        ' update check to this server.
        Call New PrivateProfile(config).WriteString("DEBUG", "UpdateInfosUrl", _url & "_Infos.xml")
    End Sub

    Private Function Item(product As String, file As String, version As String) As String
        ' For example, Item("Firmware", "fw.bin", "2.0") gives an item named Firmware with name
        ' fw.bin, version 2.0 and url of the server address plus fw.bin.
        Return String.Format("<item name=""{0}""><name>{1}</name><version>{2}</version><url>{3}{1}</url></item>", product, file, version, _url)
    End Function

    ' The workers post their events to the context of the thread that starts them: start them
    ' outside any, so the events reach the waiting test.
    Private Shared Sub Start(work As Action)
        Dim old As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        work()
        ' Restored afterwards, so the test thread keeps the context it had.
        Threading.SynchronizationContext.SetSynchronizationContext(old)
    End Sub

    Private Shared Function InfosOf(update As ExecutableUpdate, product As String) As UpdateFileInfos
        ' The handler is attached before the request starts, so a fast reply cannot be missed.
        Dim infos As UpdateFileInfos = Nothing, done As New Threading.ManualResetEventSlim
        AddHandler update.FileInfosCompleted, Sub(s, value)
                                                  infos = value
                                                  done.Set()
                                              End Sub
        Start(Sub() update.GetFileInfos(product))
        ' Every event wait in these tests is capped at ten seconds, so a lost event fails the test
        ' instead of hanging it.
        Assert.True(done.Wait(10000))
        Return infos
    End Function

    <Fact>
    Public Sub ApplicationUpdateReadsTheProductInfosAndWritesTheDownload()
        ' The download is the setup that is then started: a managed exe (Mono runs those) that ends at once
        Dim setup As Reflection.Emit.AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("setup"), Reflection.Emit.AssemblyBuilderAccess.Save, _dir)
        Dim setupType As Reflection.Emit.TypeBuilder = setup.DefineDynamicModule("setup", "setup.exe").DefineType("Setup")
        Dim setupMain As Reflection.Emit.MethodBuilder = setupType.DefineMethod("Main", Reflection.MethodAttributes.Static Or Reflection.MethodAttributes.Public)
        ' Main holds only a return.
        setupMain.GetILGenerator().Emit(Reflection.Emit.OpCodes.Ret)
        setupType.CreateType()
        ' The entry point makes the saved module a runnable exe.
        setup.SetEntryPoint(setupMain)
        setup.Save("setup.exe")
        _files("new.exe") = File.ReadAllBytes(Path.Combine(_dir, "setup.exe"))
        ' An item for another product comes first, so the infos must be picked by the name
        ' attribute, not by position.
        ServeInfos(Item("Other", "other.bin", "9.0"), Item("TrackDataAcq", "new.exe", "1.1.0.0"))
        Dim update As New ApplicationUpdate(), done As New Threading.ManualResetEventSlim, dest As String = Path.Combine(_dir, "new.exe")
        Dim infos As UpdateFileInfos = InfosOf(update, "TrackDataAcq")
        ' Name, version and address come straight from the TrackDataAcq item.
        Assert.Equal({"new.exe", "1.1.0.0", _url & "new.exe"}, {infos.Name, infos.Version, infos.Uri})
        AddHandler update.DownloadSucceeded, Sub(s) done.Set()
        Start(Sub() update.DownloadFile(dest))
        Assert.True(done.Wait(10000))
        ' The file written must be byte for byte what the server sent.
        Assert.Equal(_files("new.exe"), File.ReadAllBytes(dest))
    End Sub

    <Fact>
    Public Sub ApplicationUpdateCancelledOrFailedDownloadWritesNothing()
        _files("new.bin") = {1, 2, 3}
        ServeInfos(Item("TrackDataAcq", "new.bin", "1.1.0.0"))
        Dim update As New ApplicationUpdate(), dest As String = Path.Combine(_dir, "new.bin")
        Dim read As New Threading.ManualResetEventSlim, failed As New Threading.ManualResetEventSlim, ended As Integer = 0
        InfosOf(update, "TrackDataAcq")
        ' Progress 100 is taken to mean every byte has been read.
        AddHandler update.DownloadProgressChanged, Sub(s, value) If value = 100 Then read.Set()
        AddHandler update.DownloadSucceeded, Sub(s) ended += 1
        AddHandler update.DownloadFailed, Sub(s)
                                              ended += 1
                                              failed.Set()
                                          End Sub
        ' Cancel once every byte is read, while the worker still waits before it completes
        Start(Sub() update.DownloadFile(dest))
        Assert.True(read.Wait(10000))
        ' The abort comes after the last byte but before the worker reports, and must still win;
        ' the 3 s sleep lets any late event or file show up.
        update.AbortDownload()
        Threading.Thread.Sleep(3000)
        Assert.Equal(0, ended)
        Assert.False(File.Exists(dest))
        ' A download the server refuses is reported as failed
        _files.Remove("new.bin")
        Start(Sub() update.DownloadFile(dest))
        ' Waited for through failed; a 404 must leave no file either.
        Assert.True(failed.Wait(10000))
        Assert.False(File.Exists(dest))
    End Sub

    <Fact>
    Public Sub FirmwareDownloadIsSavedAsAFirmwareFile()
        ' Three bytes served as fw.bin for the product Firmware.
        _files("fw.bin") = {9, 8, 7}
        ServeInfos(Item("Firmware", "fw.bin", "2.0"))
        Dim update As New FirmwareUpdate(), done As New Threading.ManualResetEventSlim, dest As String = Path.Combine(_dir, "fw.upd")
        InfosOf(update, "Firmware")
        AddHandler update.DownloadSucceeded, Sub(s) done.Set()
        Start(Sub() update.DownloadFile(dest))
        Assert.True(done.Wait(10000))
        ' The downloaded bytes are wrapped in a firmware update file, and reading it back gives
        ' the served name, version and data.
        Dim back As New LocalFirmwareUpdateFile(dest)
        Assert.Equal({"fw.bin", "2.0"}, {back.BinName, back.BinVersion})
        Assert.Equal(_files("fw.bin"), back.BinData)
    End Sub

    <Fact>
    Public Sub QueuedDownloadsCompleteInOrderPastAFailedOne()
        ' The downloads pass through the temp folder under their destination's name: keep it unique
        Dim a As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".a"), b As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".b")
        _files("a") = {1, 1}
        _files("b") = {2, 2, 2}
        ' The missing address is queued first; completions are expected only for a and b, so a
        ' count of 2 ends the wait.
        Dim http As New HttpCommunication(), seen As New List(Of String), done As New Threading.CountdownEvent(2), progress As Integer
        AddHandler http.DownloadProgressChanged, Sub(value) progress = value
        AddHandler http.DownloadCompleted, Sub()
                                               ' Records which destinations exist at each
                                               ' completion: a alone after the first, both after
                                               ' the second, which proves the order.
                                               seen.Add(File.Exists(a) & " " & File.Exists(b))
                                               done.Signal()
                                           End Sub
        Start(Sub()
                  http.Download(_url & "missing", Path.Combine(_dir, "missing"))
                  http.Download(_url & "a", a)
                  http.Download(_url & "b", b)
              End Sub)
        Assert.True(done.Wait(10000))
        Assert.Equal({"True False", "True True"}, seen.ToArray())
        ' Progress ends at 100 after the last download.
        Assert.Equal(100, progress)
        Assert.Equal(_files("a"), File.ReadAllBytes(a))
        Assert.Equal(_files("b"), File.ReadAllBytes(b))
    End Sub

    <Fact>
    Public Sub DownloadsWithoutNameOrLengthOrCutShortLetTheNextOnesThrough()
        Dim a As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".a"), cut As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".cut")
        _files("plain") = {1, 2}
        ' 4096 zero bytes, cut by the server after 2048.
        _files("cut") = New Byte(4095) {}
        Dim http As New HttpCommunication(), done As New Threading.CountdownEvent(1)
        AddHandler http.DownloadCompleted, Sub() done.Signal()
        Start(Sub()
                  ' Three responses of unknown length hold no connection; a cut one is no file
                  For i As Integer = 1 To 3
                      _files("chunked" & i) = {3}
                      http.Download(_url & "chunked" & i, Path.Combine(_dir, "chunked" & i))
                  Next
                  ' Queued between the chunked ones and plain; the plain file must still arrive
                  ' after this download fails.
                  http.Download(_url & "cut", cut)
                  http.Download(_url & "plain", a)
              End Sub)
        Assert.True(done.Wait(10000))
        Assert.Equal(_files("plain"), File.ReadAllBytes(a))
        ' The half body of the cut download must not be left as a file.
        Assert.False(File.Exists(cut))
    End Sub

    <Fact>
    Public Sub AbortedDownloadKeepsTheDestinations()
        Dim a As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".a"), b As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".b")
        File.WriteAllText(a, "old a")
        File.WriteAllText(b, "old b")
        ' 64 KiB, of which 32 KiB come before the server waits on _release.
        _files("slow") = New Byte(65535) {}
        _files("b") = {2, 2}
        Dim http As New HttpCommunication(), read As New Threading.ManualResetEventSlim, completed As Integer = 0
        ' Any progress means the slow download is under way, so it can be aborted mid-transfer.
        AddHandler http.DownloadProgressChanged, Sub(value) read.Set()
        AddHandler http.DownloadCompleted, Sub() completed += 1
        Start(Sub()
                  http.Download(_url & "slow", a)
                  http.Download(_url & "b", b)
              End Sub)
        Assert.True(read.Wait(10000))
        ' Aborting must drop the queued download of b as well as the running one of a.
        http.Abort()
        ' Releases the server, so its half-sent response ends and the connection closes.
        _release.Set()
        Dim until As Date = Now.AddSeconds(10)
        ' Polls for up to 10 s until the worker has stopped.
        While http.IsRunning AndAlso Now < until
            Threading.Thread.Sleep(20)
        End While
        Assert.False(http.IsRunning)
        Assert.Equal(0, completed)
        ' Neither destination was overwritten, so both old contents stay.
        Assert.Equal({"old a", "old b"}, {File.ReadAllText(a), File.ReadAllText(b)})
    End Sub

    ' Holds what a worker posts to the context it was started in (its completion) for the test to run
    Private Class HeldContext
        Inherits Threading.SynchronizationContext
        ''' <summary>
        ''' Thread-safe queue, so the test can wait, with a timeout, for what the worker posts from
        ''' its thread.
        ''' </summary>
        Public ReadOnly Posted As New Collections.Concurrent.BlockingCollection(Of Action)
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            ' Only Post is overridden: the callback is wrapped and kept, not run.
            Posted.Add(Sub() d(state))
        End Sub
    End Class

    <Fact>
    Public Sub DownloadQueuedAsTheWorkerLeavesIsDone()
        Dim a As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".a"), b As String = Path.Combine(_dir, Path.GetFileName(_dir) & ".b")
        _files("a") = {1}
        _files("b") = {2, 2}
        Dim http As New HttpCommunication(), done As New Threading.CountdownEvent(2), held As New HeldContext, completion As Action = Nothing
        AddHandler http.DownloadCompleted, Sub() done.Signal()
        Dim old As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        ' Installed only while Download starts, so the worker is started under it and posts its
        ' completion there.
        Threading.SynchronizationContext.SetSynchronizationContext(held)
        http.Download(_url & "a", a)
        Threading.SynchronizationContext.SetSynchronizationContext(old)
        ' Once the worker posts its completion it has left its loop, but is busy till that runs
        Assert.True(held.Posted.TryTake(completion, 10000))
        ' Queued while the worker is still busy after leaving its loop; it must still be
        ' downloaded.
        http.Download(_url & "b", b)
        ' Runs the held completion outside any context; the countdown of 2 then needs both a and b
        ' to complete.
        Start(completion)
        Assert.True(done.Wait(10000))
        Assert.Equal(_files("b"), File.ReadAllBytes(b))
    End Sub
End Class

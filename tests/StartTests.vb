''' <summary>
''' Starts the real main form against the product folders and drives it through reflection.
''' StartForm prepares the folder and config entry the form reads, Member reaches its designer
''' controls, and GlobalPath reads folder and file paths from GlobalDefinition. The first test
''' checks a start, an exit and a restart. The second checks the panel switch buttons.
''' </summary>
Public Class StartTests
    Friend Shared Function Member(ByVal obj As Object, ByVal name As String) As Object
        ' VB turns each WithEvents field, as designer controls are, into a property, so
        ' GetProperty with NonPublic finds them; an unknown name gives Nothing and the GetValue
        ' call then throws.
        Return obj.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(obj)
    End Function

    Friend Shared Function GlobalPath(ByVal name As String) As String
        ' Reads a shared field of the application's GlobalDefinition type, Nothing standing for
        ' the absent instance.
        Return GetType(Form1).Assembly.GetType("GlobalDefinition").GetField(name).GetValue(Nothing)
    End Function

    Friend Shared Function StartForm() As Form1
        ' The update infos are asked of this machine, where no server answers
        Directory.CreateDirectory(GlobalPath("PRODUCT_PATH"))
        Call New PrivateProfile(GlobalPath("CONFIG_FILE_PATH")).WriteString("DEBUG", "UpdateInfosUrl", "http://127.0.0.1:9/")
        Dim form As New Form1()
        form.Show()
        ' Processes the messages Show leaves queued, so the form is fully up before the test
        ' inspects it.
        Application.DoEvents()
        Return form
    End Function

    <Fact>
    Public Sub StartMakesFoldersAndLogAndExitKeepsTheWindowPlace()
        Dim form As Form1 = StartForm()
        For Each folder As String In {"MAP_PATH", "REMOTE_DEVICE_PATH", "REMOTE_DEVICE_FAVOURITES_PATH"}
            Assert.True(Directory.Exists(GlobalPath(folder)), folder)
        Next
        ' Set before exit, so the second start can prove the place was saved and restored.
        form.Bounds = New Rectangle(100, 120, 900, 600)
        ' File > Exit of the track manager closes the program and writes the window place
        CType(Member(Member(form, "PanelTrackManager1"), "ToolStripMenuItemFileExit"), ToolStripMenuItem).PerformClick()
        Assert.True(form.IsDisposed)
        Assert.Contains("Application closing", File.ReadAllText(GlobalPath("LOG_FILE_PATH")))

        form = StartForm()
        Assert.Equal(New Rectangle(100, 120, 900, 600), form.Bounds)
        ' The log is rewritten at each start
        Assert.DoesNotContain("Application closing", File.ReadAllText(GlobalPath("LOG_FILE_PATH")))
        form.Close()
    End Sub

    <Fact>
    Public Sub PanelButtonsShowOnePanelWithItsShortcuts()
        Dim form As Form1 = StartForm()
        Dim track As Control = Member(form, "PanelTrackManager1"), data As Control = Member(form, "PanelDataPerf1"), video As Control = Member(form, "PanelVideoPerf1")
        CType(Member(form, "ToolStripButtonDataPerf"), ToolStripButton).PerformClick()
        Assert.Equal({False, True, False}, {track.Visible, data.Visible, video.Visible})
        ' Only the visible panel owns Ctrl+O: the hidden track manager's Open item has no
        ' shortcut, and the data panel's item loses it in turn once the video panel is shown.
        Assert.Equal(Keys.None, CType(Member(track, "ToolStripMenuItemFileOpen"), ToolStripMenuItem).ShortcutKeys)
        Assert.Equal(Keys.Control Or Keys.O, CType(Member(data, "ToolStripMenuItemFileOpen"), ToolStripMenuItem).ShortcutKeys)
        CType(Member(form, "ToolStripButtonVideoPerf"), ToolStripButton).PerformClick()
        Assert.Equal({False, False, True}, {track.Visible, data.Visible, video.Visible})
        Assert.Equal(Keys.None, CType(Member(data, "ToolStripMenuItemFileOpen"), ToolStripMenuItem).ShortcutKeys)
        form.Close()
    End Sub
End Class

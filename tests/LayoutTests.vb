''' <summary>
''' The Playlists panel and the layouts file, running playlists and showing layouts.
''' </summary>
Public Class LayoutTests
    ''' <summary>
    ''' Folder holding the program and its data files; NewMain also makes it the current directory,
    ''' so the files that scripts write with relative names (list.txt, over.pid, long.pid) land
    ''' here.
    ''' </summary>
    Private Shared ReadOnly sDir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Builds a window with four scripts and two layouts, Show and Wall, for the tests below. Each
    ''' Dialogs.Run reply answers the next dialog that appears, in order. Run fails if a reply is
    ''' left over or if a dialog appears with none left.
    ''' </summary>
    Private Shared Function MainWithScripts() As PELDEVIO.frmMain
        Dim f = Dialogs.NewMain()

        ' $$ writes the shell's id, and exec then turns that shell into sleep, so over.pid names
        ' the long-running process that Dialogs.Running checks.
        ScriptTests.AddScript(f, "Over", "Output", "echo $$ >> over.pid; exec sleep 30", "", "", "")
        ScriptTests.AddScript(f, "A", "Play", "sleep 0.4; echo A >> list.txt", "", "", "", "")
        ScriptTests.AddScript(f, "Long", "Play", "echo $$ > long.pid; exec sleep 30", "", "", "", "")
        ScriptTests.AddScript(f, "B", "Play", "sleep 0.4; echo B >> list.txt", "", "", "", "")
        f.bbnPlaylists.PerformClick()
        Dialogs.Run(Sub() f.bbnAddLayout.PerformClick(), "Show", "No", "Play A,Play B", "Output Over", "")
        Dialogs.Run(Sub() f.bbnAddLayout.PerformClick(), "Wall", "Yes", "Play A,Play Long", "0,0,320,240", "320,0,320,240", "Output Over", "10,10,640,240")
        ' Removes anything written while the layouts were set up, so later checks on exact file
        ' contents see only the test's own run; deleting a missing file raises no error.
        IO.File.Delete(IO.Path.Combine(sDir, "list.txt"))
        IO.File.Delete(IO.Path.Combine(sDir, "over.pid"))

        Return f
    End Function

    Private Shared Sub SelectPlaylist(f As PELDEVIO.frmMain, sName As String)
        f.bbnRunPlay.PerformClick()
        f.rbPlayList.Checked = True
        f.lbItems.SelectedItem = sName
    End Sub

    ''' <summary>
    ''' Replaces the items of Show. sItems picks the items from the list, and the two empty replies
    ''' answer the next two dialogs: a text box gets empty text with OK pressed, and a list gets
    ''' Cancel pressed.
    ''' </summary>
    Private Shared Sub SetShowItems(f As PELDEVIO.frmMain, sItems As String)
        f.bbnPlaylists.PerformClick()
        f.lbLayouts.SelectedItem = "Show"
        Dialogs.Run(Sub() f.bbnEditLayout.PerformClick(), sItems, "", "")
    End Sub

    <Fact>
    Public Sub PlaylistsPanelAddEditHelpDeleteAndSave()
        Dim f = MainWithScripts()
        Dim lay As Layout.ClsLayout

        Assert.Equal("None,Show,Wall", ScriptTests.Items(f.lbLayouts))
        f.lbLayouts.SelectedItem = "Show"
        ' Show keeps only Play B. The logged list entry is title, offered items and preselected
        ' items joined by |, and Said matches any part of an entry.
        Dialogs.Run(Sub() f.bbnEditLayout.PerformClick(), "Play B", "", "5,5,100,100")
        Assert.True(Dialogs.Said("Play B|Play A,Play B"))
        f.lbLayouts.SelectedItem = "Wall"
        Dialogs.Run(Sub() f.bbnHelp.PerformClick(), "OK")
        ' Help on Wall lists its items one per line, joined by CR LF.
        Assert.True(Dialogs.Said("Play A" + vbCrLf + "Play Long"))
        ' With the first layout, None, selected, neither delete nor edit opens a dialog, since Run
        ' is given no replies and fails on an unanswered one.
        f.lbLayouts.SelectedIndex = 0
        Dialogs.Run(Sub() f.bbnDeleteLayouts.PerformClick())
        Dialogs.Run(Sub() f.bbnEditLayout.PerformClick())
        ' An empty name presses OK with empty text, and the add stops without a further dialog.
        Dialogs.Run(Sub() f.bbnAddLayout.PerformClick(), "")
        ' Reusing the name Wall gets one message, answered OK, and adds nothing; the layout list
        ' read back below still has three entries.
        Dialogs.Run(Sub() f.bbnAddLayout.PerformClick(), "Wall", "OK")
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "No")

        ' A fresh ClsLayout reads the saved layouts file, so these checks cover what Save wrote
        ' and not the window's state.
        lay = New Layout.ClsLayout(Nothing, Nothing, Nothing)
        Assert.Equal("None,Show,Wall", lay.GetLayouts())
        lay.ActiveLayout = lay.GetLayoutIndexByName("Show")
        Assert.Equal({"Play B"}, lay.GetLayoutItems())
        Assert.True(lay.IsLayoutPlayList())
        Assert.Equal("", lay.LayOutItemscript)
        Assert.Equal("5,5,100,100", lay.GetLayoutLocationStr(lay.ActiveLayout))
        lay.ActiveLayout = lay.GetLayoutIndexByName("Wall")
        Assert.False(lay.IsLayoutPlayList())
        Assert.Equal("Output;Over", lay.LayOutItemscript)
        ' Wall's second item was given 320,0,320,240, so item number 2 here is the second item.
        Assert.Equal("320,0,320,240", lay.GetLayoutItemSize(lay.ActiveLayout, 2))
        ' An unknown name gives 0, the same index as None, which is the first layout.
        Assert.Equal(0, lay.GetLayoutIndexByName("Nope"))

        f.lbLayouts.SelectedItem = "Show"
        Dialogs.Run(Sub() f.bbnDeleteLayouts.PerformClick(), "Yes")
        Assert.Equal("None,Wall", ScriptTests.Items(f.lbLayouts))
    End Sub

    <Fact>
    Public Sub PlaylistRunsItsItemsInTurnAfterTheItemScript()
        Dim f = MainWithScripts()

        ' Show runs Output Over first, then Play A and Play B in turn. Because list.txt receives A
        ' and then B, each 0.4 s item ran after the one before it, and Over is still running
        ' afterwards.
        SelectPlaylist(f, "Show")
        Assert.False(f.bbnRunWindows.Visible)
        Dialogs.Answer("OK")
        f.bbnOutput.PerformClick()
        Assert.True(Dialogs.Said("PlayList Processing Completed."))
        Assert.Equal("A" + vbLf + "B" + vbLf, IO.File.ReadAllText(IO.Path.Combine(sDir, "list.txt")))
        Assert.True(Dialogs.Running("over.pid"))
        Assert.Equal("BRAMEZA Control", f.Text)

        ' None has no items, so running it gives only the completion message.
        f.lbItems.SelectedItem = "None"
        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "OK")
        Assert.True(Dialogs.Said("PlayList Processing Completed."))
    End Sub

    <Fact>
    Public Sub RunItemDuringThePlaylistStopsTheItemOnNo()
        Dim f = MainWithScripts()
        ' Fires once, 800 ms in, while the playlist is running, and presses the run button a
        ' second time. The replies then answer the dialogs in the order they appear: No first,
        ' then OK twice.
        Dim tm As New Timer With {.Interval = 800}

        ' Long comes first so it is still sleeping when the timer fires; Long writes nothing to
        ' list.txt, so only B shows there.
        SetShowItems(f, "Play Long,Play B")
        SelectPlaylist(f, "Show")
        AddHandler tm.Tick, Sub()
                                tm.Stop()
                                f.bbnOutput.PerformClick()
                            End Sub
        tm.Start()
        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "No", "OK", "OK")
        Assert.True(Dialogs.Said("Script Stopped"))
        Assert.False(Dialogs.Running("long.pid"))
        Assert.Equal("B" + vbLf, IO.File.ReadAllText(IO.Path.Combine(sDir, "list.txt")))
    End Sub

    <Fact>
    Public Sub FavoritePlaylistRunsAndItemThatCannotStartIsReported()
        Dim f = MainWithScripts()

        ' A command the shell cannot find fails to start. The run reports this and still goes on
        ' to Play B.
        ScriptTests.AddScript(f, "Bad", "Play", "no-such-program-here", "", "", "", "")
        SetShowItems(f, "Play Bad,Play B")
        SelectPlaylist(f, "Show")
        ' Marks the selected Show playlist as a favorite, answered OK, and the playlist is then
        ' run from the favorites list.
        Dialogs.Run(Sub() f.bbnFavorite.PerformClick(), "OK")
        f.rbFavorite.Checked = True
        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "OK", "OK")
        Assert.True(Dialogs.Said("Unable to start"))
        Assert.True(Dialogs.Said("PlayList Processing Completed."))
        Assert.Equal("B" + vbLf, IO.File.ReadAllText(IO.Path.Combine(sDir, "list.txt")))
    End Sub

    <Fact>
    Public Sub ShowLayoutStartsEveryItemAndClosingStopsThem()
        Dim f = MainWithScripts()

        SelectPlaylist(f, "Wall")
        Assert.True(f.bbnRunWindows.Visible)
        ' The close reply shuts the layout window and logs its title. OK answers the completion
        ' message, and after closing, neither Long nor Over is running.
        Dialogs.Answer("close", "OK")
        f.bbnRunWindows.PerformClick()
        Assert.True(Dialogs.Said("Layout Control Window"))
        Assert.True(Dialogs.Said("PlayList Processing Completed."))
        Assert.False(Dialogs.Running("long.pid") Or Dialogs.Running("over.pid"))
    End Sub
End Class

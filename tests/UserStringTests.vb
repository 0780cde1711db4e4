''' <summary>
''' Settings, the User Data panel, favorites and Save.
''' </summary>
Public Class UserStringTests
    <Fact>
    Public Sub SettingsComeBackAfterSaveAndRestart()
        Dim f = Dialogs.NewMain()

        ' Panel choices and window place are kept by Save. NewMain(False) skips copying the
        ' shipped files, so the new window reads what was saved.
        f.rbPlayList.Checked = True
        f.cbShowItems.SelectedItem = "Process"
        f.cbStreamTypes.SelectedItem = "Output"
        f.Left = 200
        f.Top = 120
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "No")

        f = Dialogs.NewMain(False)
        Assert.True(f.rbPlayList.Checked)
        Assert.Equal("Process", f.cbShowItems.SelectedItem)
        Assert.Equal("Output", f.cbStreamTypes.SelectedItem)
        Assert.Equal(New Drawing.Point(200, 120), f.Location)
    End Sub

    <Fact>
    Public Sub UserDataAddFilterEditHelpDelete()
        Dim f = Dialogs.NewMain()

        f.bbnUserSet.PerformClick()
        ' At the type list, the $ reply presses Add Item, and the next reply names a new type.
        ' Value and description follow.
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "Clip", "$", "Video", "a.mp4", "The clip")
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "Rate", "$", "Audio", "44100", "")
        ' Entries are listed as type:name in the order they were added.
        Assert.Equal("Video:Clip,Audio:Rate", ScriptTests.Items(f.lbUserStrings))
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "No")

        f = Dialogs.NewMain(False)
        f.bbnUserSet.PerformClick()
        f.cbUserStringTypes.SelectedItem = "Audio"
        Assert.Equal("Audio:Rate", ScriptTests.Items(f.lbUserStrings))
        ' Editing Rate moves it to type Video with a new value and description, so under All it is
        ' listed as Video:Rate.
        Dialogs.Run(Sub() f.bbnEditUserStrings.PerformClick(), "Video", "48000", "Sample rate")
        f.cbUserStringTypes.SelectedItem = "All"
        f.lbUserStrings.SelectedItem = "Video:Rate"
        Dialogs.Run(Sub() f.bbnHelp.PerformClick(), "OK")
        Assert.True(Dialogs.Said("Sample rate"))

        ' Yes confirms the delete, and OK answers the message that follows.
        Dialogs.Run(Sub() f.bbnDeleteUserString.PerformClick(), "Yes", "OK")
        Assert.Equal("Video:Clip", ScriptTests.Items(f.lbUserStrings))
        f.cbUserStringTypes.SelectedItem = "Audio"
        ' Size goes under Video while the filter still shows Audio. Audio has nothing left once
        ' Rate moved, so the list is empty.
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "Size", "Video", "10", "")
        Assert.Equal("", ScriptTests.Items(f.lbUserStrings))
        ' A fresh clsUserStrings reads Clip's value, which was saved before the restart.
        Assert.Equal("a.mp4", New UserStrings.clsUserStrings(Nothing).GetSystemCommandByName("Clip"))
    End Sub

    <Fact>
    Public Sub EmptyNameOrCancelChangesNothing()
        Dim f = Dialogs.NewMain()

        f.bbnUserSet.PerformClick()
        ' Save is turned off so the check below shows that none of these stopped adds turns it on.
        f.bbnSave.Enabled = False
        ' An empty answer at the first, second or third step stops the add; at the type list, the
        ' empty reply presses Cancel.
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "")
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "Clip", "")
        Dialogs.Run(Sub() f.bbnAddUserString.PerformClick(), "Clip", "User", "")
        Assert.Equal("", ScriptTests.Items(f.lbUserStrings))
        Assert.False(f.bbnSave.Enabled)
        ' With nothing selected, edit opens no dialog.
        Dialogs.Run(Sub() f.bbnEditUserStrings.PerformClick())
    End Sub

    <Fact>
    Public Sub FavoritesAreMadeShownDeletedAndKept()
        Dim f = Dialogs.NewMain()

        ScriptTests.AddScript(f, "Clip", "Play", "sleep 1", "", "", "")
        ScriptTests.AddScript(f, "Job", "Play", "sleep 1", "", "", "")
        f.bbnRunPlay.PerformClick()
        f.lbItems.SelectedItem = "Play Clip"
        ' Each new favorite gets one message, answered OK.
        Dialogs.Run(Sub() f.bbnFavorite.PerformClick(), "OK")
        f.lbItems.SelectedItem = "Play Job"
        Dialogs.Run(Sub() f.bbnFavorite.PerformClick(), "OK")
        f.rbFavorite.Checked = True
        ' Favorites are listed with a Script prefix before the script's type and name.
        Assert.Equal("Script Play Clip,Script Play Job", ScriptTests.Items(f.lbItems))
        ' Yes removes a favorite and OK answers the message after it. The restart shows that Clip
        ' was the one removed.
        Dialogs.Run(Sub() f.bbnFavorite.PerformClick(), "Yes", "OK")
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "No")

        f = Dialogs.NewMain(False)
        Assert.Equal("Script Play Job", ScriptTests.Items(f.lbItems))
        Dialogs.Run(Sub() f.bbnFavorite.PerformClick(), "Yes", "OK")
        ' With no favorites left, running opens no dialog.
        Dialogs.Run(Sub() f.bbnOutput.PerformClick())
    End Sub

    <Fact>
    Public Sub DoneAsksWithUnsavedChangesAndSaveThenExitCloses()
        Dim f = Dialogs.NewMain()
        Dim sScripts As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Scripts.xml")

        f.rbPlayList.Checked = True
        ' Unsaved changes make Done ask. No keeps the window open.
        Dialogs.Run(Sub() f.bbnExit.PerformClick(), "No")
        Assert.True(f.Visible)
        ' A file that cannot be written keeps Save on, even when a later file saves.
        ScriptTests.AddScript(f, "Clip", "Play", "sleep 1", "", "", "")
        ' A directory with the file's name cannot be written as a file, so Save shows a message,
        ' answered OK, and stays on. Finally removes the directory, even if the checks fail, so
        ' later tests can copy the file again.
        IO.File.Delete(sScripts)
        IO.Directory.CreateDirectory(sScripts)
        Try
            Dialogs.Run(Sub() f.bbnSave.PerformClick(), "OK")
            Assert.True(f.bbnSave.Enabled)
        Finally
            IO.Directory.Delete(sScripts)
        End Try
        ' Save now succeeds, and the Yes answer leads to the window closing, as the Visible check
        ' shows.
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "Yes")
        Assert.False(f.Visible)
    End Sub
End Class

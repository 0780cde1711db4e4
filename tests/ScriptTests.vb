''' <summary>
''' The Scripts panel and the scripts file.
''' </summary>
Public Class ScriptTests
    ''' <summary>
    ''' Opens the Scripts panel and adds a script, answering the dialogs with sReplies in the order
    ''' they appear. A full add takes name, type, command, description, place, output script and
    ''' analysis data.
    ''' </summary>
    Public Shared Sub AddScript(f As PELDEVIO.frmMain, ParamArray sReplies() As String)
        f.BBNFFMPegItem.PerformClick()
        Dialogs.Run(Sub() f.bbnNewOutputSet.PerformClick(), sReplies)
    End Sub

    ''' <summary>
    ''' lb is late-bound so both ListBox and ComboBox fit; every item must be a String, or Cast
    ''' throws.
    ''' </summary>
    Public Shared Function Items(lb As Object) As String
        Return String.Join(",", CType(lb.Items, IEnumerable).Cast(Of String))
    End Function

    <Fact>
    Public Sub AddEditDeleteAndSaveThroughThePanel()
        Dim f = Dialogs.NewMain()
        Dim fx As FFMPeg.clsFFMPeg

        AddScript(f, "Clip", "Play", "ffplay a.mp4", "A clip", "100,50,640,480", "")
        AddScript(f, "Grab", "Output", "ffmpeg -i $WINDOW$ out.mp4", "Grabs it", "", "")
        ' Shows every type so both scripts appear, each listed as type then name.
        f.cbStreamTypes.SelectedItem = "All"
        Assert.Equal("Play Clip,Output Grab", Items(f.lbStream))

        f.lbStream.SelectedItem = "Play Clip"
        ' Editing skips the name. The six replies are type, command, description, place, output
        ' script and analysis data, and the assert after saving reads them back in that order.
        Dialogs.Run(Sub() f.bbnEditOutputSet.PerformClick(), "Play", "ffplay b.mp4", "B clip", "1,2,3,4", "Grab", "Stats")
        Assert.True(Dialogs.Said("Grab"))
        ' Save's question is answered No, and a fresh clsFFMPeg then reads the saved scripts file.
        Dialogs.Run(Sub() f.bbnSave.PerformClick(), "No")

        fx = New FFMPeg.clsFFMPeg(New Parser.ClsParser, Nothing, Nothing, Nothing)
        fx.ActiveStream = fx.GetStreamIndexbyName("Clip")
        Assert.Equal("ffplay b.mp4|B clip|1,2,3,4|Grab|Stats", String.Join("|", fx.StreamCommand, fx.StreamDesc, fx.StreamLocation, fx.StreamOutputCommand, fx.AnalysisData))

        f.lbStream.SelectedItem = "Output Grab"
        ' Deleting asks first: No keeps the script, and Yes removes it.
        Dialogs.Run(Sub() f.bbnDeleteOutputSet.PerformClick(), "No")
        Assert.Equal(2, f.lbStream.Items.Count)
        Dialogs.Run(Sub() f.bbnDeleteOutputSet.PerformClick(), "Yes")
        Assert.Equal("Play Clip", Items(f.lbStream))
    End Sub

    <Fact>
    Public Sub MistakesAddNothing()
        Dim f = Dialogs.NewMain()

        f.BBNFFMPegItem.PerformClick()
        ' With no script selected, neither edit nor delete opens a dialog.
        Dialogs.Run(Sub() f.bbnEditOutputSet.PerformClick())
        Dialogs.Run(Sub() f.bbnDeleteOutputSet.PerformClick())
        ' An empty name, or an empty command after a valid name and type, stops the add with no
        ' message and no script.
        AddScript(f, "")
        AddScript(f, "Clip", "Play", "")
        Assert.Equal(0, f.lbStream.Items.Count)
        AddScript(f, "Clip", "Play", "sleep 1", "", "", "")
        ' A second Clip gets an already used message, answered OK, and the add stops.
        AddScript(f, "Clip", "OK")
        Assert.True(Dialogs.Said("already used"))
        Assert.Equal(1, f.lbStream.Items.Count)
    End Sub

    <Fact>
    Public Sub RunListShowsTheChosenTypeAndHelpNeedsADescription()
        Dim f = Dialogs.NewMain()

        AddScript(f, "Grab", "Output", "true", "", "", "")
        AddScript(f, "Clip", "Play", "sleep 1", "A clip", "", "", "")
        AddScript(f, "Job", "Process", "true", "", "", "", "")
        f.bbnRunPlay.PerformClick()
        ' Output scripts are not offered in the run list's type filter, although Grab exists.
        Assert.Equal("All,Play,Process", Items(f.cbShowItems))
        f.cbShowItems.SelectedItem = "All"
        f.lbItems.SelectedItem = "Play Clip"
        Assert.True(f.bbnHelp.Enabled)
        f.cbShowItems.SelectedItem = "Process"
        Assert.Equal("Process Job", Items(f.lbItems))
        ' Help is off for Job, which has no description.
        Assert.False(f.bbnHelp.Enabled)

        f.BBNFFMPegItem.PerformClick()
        f.cbStreamTypes.SelectedItem = "All"
        f.lbStream.SelectedItem = "Play Clip"
        Dialogs.Run(Sub() f.bbnHelp.PerformClick(), "OK")
        Assert.True(Dialogs.Said("A clip"))
    End Sub

    <Fact>
    Public Sub ListClosedWithoutAPickAnswersNothing()
        Dim f = Dialogs.NewMain()

        PELDEVIO.My.MyProject.Forms.frmListSelect.bbnSave.Enabled = True
        ' A list with no items closes by itself and gives empty. A closed list gives empty even
        ' with A preselected.
        Dialogs.Run(Sub() Assert.Equal("", f.GetListData(True, "", "", "Empty")))
        Dialogs.Run(Sub() Assert.Equal("", f.GetListData(False, "A,B", "A", "Pick")), "close")
        ' ? presses Help with nothing picked, and B is then picked by name and selected; B matches
        ' a list item, so the text after each colon is not part of the items.
        Dialogs.Run(Sub() Assert.Equal("B", f.GetListData(False, "A:alpha,B:beta", "", "Pick")), "?", "B")
    End Sub

    <Fact>
    Public Sub UnknownNameGivesNoCommand()
        Dim f = Dialogs.NewMain()

        ' An item added straight to the list matches no script, so running it reports No Command
        ' Data Found.
        f.lbItems.Items.Add("Play Nope")
        f.lbItems.SelectedItem = "Play Nope"
        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "OK")
        Assert.True(Dialogs.Said("No Command Data Found."))
    End Sub
End Class

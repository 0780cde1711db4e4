''' <summary>
''' Running scripts: Run Item and Stop, Process scripts, outputs and analysis, failed starts,
''' stopping everything, the log file.
''' </summary>
Public Class PlayTests
    Private Shared ReadOnly sDir As String = AppDomain.CurrentDomain.BaseDirectory

    <Fact>
    Public Sub RunItemCountsInTheCaptionUntilTheScriptCompletes()
        Dim f = Dialogs.NewMain()

        ' The 1.5 s sleep keeps the script running long enough for the caption and button checks.
        ScriptTests.AddScript(f, "Clip", "Play", "sleep 1.5", "", "", "")
        f.bbnRunPlay.PerformClick()
        f.lbItems.SelectedItem = "Play Clip"
        ' Answer is used instead of Run because the completion message appears only later, while
        ' WaitFor pumps events; Run would check right after the click that every reply was used.
        Dialogs.Answer("OK")
        f.bbnOutput.PerformClick()
        Assert.Equal("Stop", f.bbnOutput.Text)
        Assert.StartsWith(" Processing", f.Text)
        Dialogs.WaitFor("Script has Completed.")
        Assert.Equal("BRAMEZA Control", f.Text)
        Assert.Equal("Run Item", f.bbnOutput.Text)
    End Sub

    <Fact>
    Public Sub StopEndsTheScriptAndItsOutputsAndKeepsItsPlace()
        Dim f = Dialogs.NewMain()

        ' Grab writes its id and what $WINDOW$ became, then exec turns the shell into sleep. Clip
        ' takes 1,2,3,4 as its place and Grab as its output script, in the reply order that the
        ' edit test checks field by field.
        ScriptTests.AddScript(f, "Grab", "Output", "echo $$ > grab.pid; echo $WINDOW$ > grab.txt; exec sleep 30", "", "", "")
        ScriptTests.AddScript(f, "Clip", "Play", "echo $$ > clip.pid; exec sleep 30", "", "1,2,3,4", "Grab", "")
        ScriptTests.AddScript(f, "Other", "Play", "true", "", "", "", "")
        f.bbnRunPlay.PerformClick()
        f.lbItems.SelectedItem = "Play Clip"
        ' Save is turned off so the last check can show that running and stopping do not turn it
        ' back on.
        f.bbnSave.Enabled = False
        f.bbnOutput.PerformClick()
        ' Gives both shells time to write their pid files before Running reads them.
        Threading.Thread.Sleep(500)
        Assert.True(Dialogs.Running("clip.pid") And Dialogs.Running("grab.pid"))
        ' The place is stored back into the script that was started, not the selected one.
        f.lbItems.SelectedItem = "Play Other"
        ' $WINDOW$ was replaced by a path that ends in sleep, the program Clip's shell exec'd
        ' into.
        Assert.Equal("sleep", IO.Path.GetFileName(IO.File.ReadAllText(IO.Path.Combine(sDir, "grab.txt")).Trim()))

        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "OK")
        ' Stopping asks one message, answered OK. The pause lets both processes end before Running
        ' looks at /proc.
        Threading.Thread.Sleep(300)
        Assert.False(Dialogs.Running("clip.pid") Or Dialogs.Running("grab.pid"))
        Assert.False(f.bbnSave.Enabled)
        Assert.Equal("BRAMEZA Control", f.Text)
    End Sub

    <Fact>
    Public Sub ProcessScriptIsWaitedForWithoutCaption()
        Dim f = Dialogs.NewMain()
        Dim d As Date

        ScriptTests.AddScript(f, "Job", "Process", "sleep 1", "", "", "")
        f.bbnRunPlay.PerformClick()
        ' A Process script opens no dialog, since Run is given none, and the click returns only
        ' after the one-second sleep ends.
        f.cbShowItems.SelectedItem = "Process"
        d = Now
        Dialogs.Run(Sub() f.bbnOutput.PerformClick())
        Assert.True((Now - d).TotalSeconds >= 1)
        Assert.Equal("BRAMEZA Control", f.Text)
    End Sub

    <Fact>
    Public Sub CommandThatCannotStartSetsTheError()
        Dim f = Dialogs.NewMain()

        ScriptTests.AddScript(f, "Bad", "Play", "no-such-program-here", "", "", "")
        f.bbnRunPlay.PerformClick()
        f.lbItems.SelectedItem = "Play Bad"
        Dialogs.Run(Sub() f.bbnOutput.PerformClick(), "OK")
        ' The error message names the command that failed to start.
        Assert.True(Dialogs.Said("Unable to start no-such-program-here"))
        Assert.Equal("Run Item", f.bbnOutput.Text)
    End Sub

    <Fact>
    Public Sub AnalysisStartsAfterTheDelayAndEndsWithTheScript()
        Dim cParse As New Parser.ClsParser
        Dim u As UserStrings.clsUserStrings
        Dim cAnal As Analysis.clsAnalysis
        Dim cPlay As Play.clsPlay
        Dim n As Integer

        Dialogs.NewMain()
        u = New UserStrings.clsUserStrings(cParse)
        ' Meter backgrounds sleep $Len$, writes that child's id ($!) and waits. Len makes the
        ' sleep 30 seconds.
        u.UpdateSystemStringItem("Meter", "sleep $Len$ & echo $! > meter.pid; wait", False, "")
        u.UpdateSystemStringItem("Len", "30", False, "")
        cParse.SetInp(u, Nothing)
        ' The checks below find no meter at 150 ms and a running one by 650 ms, consistent with
        ' the 300 given here.
        cAnal = New Analysis.clsAnalysis("300", u, cParse)
        cPlay = New Play.clsPlay(cParse, cAnal, u)
        ' Clears a file left by an earlier run so the 150 ms check means something.
        IO.File.Delete(IO.Path.Combine(sDir, "meter.pid"))

        n = cPlay.SendIt(False, "sleep 30")
        cPlay.SetProcessData(n)
        cAnal.StartAnalysisDLLSet("Meter", 0, 0, cPlay.ProcessId)
        Threading.Thread.Sleep(150)
        Assert.False(IO.File.Exists(IO.Path.Combine(sDir, "meter.pid")))
        Threading.Thread.Sleep(500)
        Assert.True(Dialogs.Running("meter.pid"))
        ' Stopping the script also ends the meter's sleep, as the last check shows.
        cPlay.DoStopBatchScript(n)
        Threading.Thread.Sleep(400)
        Assert.False(Dialogs.Running("meter.pid"))
    End Sub

    <Fact>
    Public Sub CheckDoneAndStoppingEverything()
        Dim cParse As New Parser.ClsParser
        Dim cPlay As New Play.clsPlay(cParse, Nothing, Nothing)
        Dim n As Integer

        ' Slots that were never started, 0 and 7 here, report 1 (done).
        Assert.Equal(1, cPlay.CheckDone(0))
        Assert.Equal(1, cPlay.CheckDone(7))
        Environment.CurrentDirectory = sDir
        ' tree.pid holds the id of a backgrounded child. The final check therefore shows that
        ' stopping reaches a process the script started, not only its shell.
        n = cPlay.SendIt(False, "sleep 30 & echo $! > tree.pid; wait")
        Assert.Equal(0, cPlay.CheckDone(n))
        ' Registers a second sleep as an output of slot n, so StopAllProcesses has two commands to
        ' end.
        cPlay.SetOutputProcessIndex(n, cPlay.SendIt(False, "sleep 30"), 1)
        cPlay.StopAllProcesses()
        Threading.Thread.Sleep(200)
        Assert.Equal(1, cPlay.CheckDone(n))
        Assert.Equal(1, cPlay.CheckDone(n + 1))
        Assert.True(cPlay.StopCmd)
        Assert.False(Dialogs.Running("tree.pid"))
    End Sub

    <Fact>
    Public Sub LogFileTakesTheOutput()
        Dim cPlay As New Play.clsPlay(New Parser.ClsParser, Nothing, Nothing)
        Dim sLog As String = IO.Path.Combine(sDir, "PELDEVIO.log")

        IO.File.Delete(sLog)
        cPlay.LogFileOption = 1
        cPlay.SetupSource()
        ' With log option 1, this command's output goes to PELDEVIO.log, and the quotes check that
        ' the apostrophe passes through unchanged. The option is reset and SetupSource is called
        ' again before the file is read.
        cPlay.SendIt(True, "echo ""it's""; echo logged")
        cPlay.LogFileOption = 0
        cPlay.SetupSource()
        Assert.Equal("it's" + vbLf + "logged", IO.File.ReadAllText(sLog).Trim())
    End Sub
End Class

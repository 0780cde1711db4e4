''' <summary>
''' Start, About, the kept error, user strings in commands and places.
''' </summary>
Public Class ParserTests
    <Fact>
    Public Sub StartShowsControlAndAboutThenDoneCloses()
        Dim f = Dialogs.NewMain()

        Assert.Equal("BRAMEZA Control", f.Text)
        Assert.True(f.gbPlay.Visible)
        Dialogs.Run(Sub() f.bbnHelp.PerformClick(), "OK")
        ' Help on the start panel shows the About text.
        Assert.True(Dialogs.Said("BririVio Version .92"))
        ' Mono moves the window into place as it is shown, so Done asks first.
        Dialogs.Run(Sub() f.bbnExit.PerformClick(), "Yes")
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Public Sub KeptErrorIsShownOnceThenGone()
        Dim cParse As New Parser.ClsParser

        ' The kept error takes the place of the text passed to OutputError. Only one message is
        ' shown, it holds the kept error, and HaveError is cleared afterwards.
        cParse.SetError("Unable to start x")
        Dialogs.Run(Sub() cParse.OutputError("other"), "OK")
        Assert.Equal(1, Dialogs.Shown.Count)
        Assert.True(Dialogs.Said("Unable to start x"))
        Assert.False(cParse.HaveError)

        ' With no kept error and empty text, no message appears.
        Dialogs.Run(Sub() cParse.OutputError(""))
        Assert.Equal(0, Dialogs.Shown.Count)
        Dialogs.Run(Sub() cParse.OutputError("text"), "OK")
        Assert.True(Dialogs.Said("text"))
    End Sub

    <Fact>
    Public Sub ProsignsBecomeUserStringValues()
        Dim cParse As New Parser.ClsParser
        Dim u As UserStrings.clsUserStrings

        Dialogs.NewMain()
        u = New UserStrings.clsUserStrings(cParse)
        u.UpdateSystemStringItem("Clip", "a.mp4", False, "")
        u.UpdateSystemStringItem("Size", "640x480", False, "")
        cParse.SetInp(u, Nothing)

        ' Names that have a value, such as $Size$ and $Clip$, are replaced. $WINDOW$, the unknown
        ' $Nope$ and a lone trailing $ stay as written.
        Assert.Equal("ffplay -s 640x480 a.mp4 $WINDOW$ $Nope$ 5$", cParse.ReplaceProsigns("ffplay -s $Size$ $Clip$ $WINDOW$ $Nope$ 5$"))
        Assert.Equal("$$a.mp4", cParse.ReplaceProsigns("$$$Clip$"))
    End Sub

    <Fact>
    Public Sub LocationSetReadsPlaceAndSize()
        Dim lx As PELDEVIO.cCode.LocationSet = PELDEVIO.cCode.ConvertStrToLocation("100,50,640,480")

        Assert.Equal(New Drawing.Point(100, 50), lx.pLoc)
        Assert.Equal(New Drawing.Size(640, 480), lx.pSize)
        ' With only the place given, the size stays 0,0.
        Assert.Equal(New Drawing.Size(0, 0), PELDEVIO.cCode.ConvertStrToLocation("5,6").pSize)
    End Sub
End Class

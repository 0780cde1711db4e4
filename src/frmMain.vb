' Runs scripts and playlists, edits scripts, user strings and layouts, and saves the data files
' behind them, all from one window. The constructor builds the helper objects in a fixed order and
' loads saved settings. DoInit then fills the combo boxes and starts any scripts named on the
' command line. A run starts in bbnOutput_Click and goes through DoShowItem to DoShowScript or
' DoShowLayout. A single script is polled by itemTimer, while a playlist is polled inside a
' DoEvents loop. Each edit calls SetDataUpdated, which flags a data type as changed and enables
' Save, and bProcessCtl stays False during start-up so events raised by setup code do not flag
' anything.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports Parser
Imports Analysis
Imports Play
Imports FFMPeg
Imports Layout
Imports UserStrings

Public Class frmMain
    ''' <summary>
    ''' Scratch string shared by DoInit, DoShowLayout and ProcessOutputScripts to hold command text
    ''' between lookups.
    ''' </summary>
    Private stemp As String
    Private s() As String
    Private LBInputItems() As Integer
    ''' <summary>
    ''' False until the end of DoInit; handlers test it before persisting a selection or calling
    ''' SetDataUpdated, so filling controls at start-up does not enable Save.
    ''' </summary>
    Private bProcessCtl As Boolean
    ''' <summary>
    ''' Current run mode shown in lbItems: RUNSCRIPT, RUNPLAYLIST or RUNFAVORITE. DoInit sets it to
    ''' 99 so the first SetRunType call always sees a change and fills the list.
    ''' </summary>
    Private nCurrentType As Integer
    Private nFilterType As Integer
    Private MyCF
    Dim cParse As ClsParser
    Dim cAnal As clsAnalysis
    Dim cPlay As clsPlay
    ''' <summary>
    ''' Run mode values; the chosen one is also stored as the PlayType setting and read back at
    ''' start-up.
    ''' </summary>
    Const BBNPLAY = 0
    Const RUNSCRIPT = 1
    Const RUNPLAYLIST = 2
    Const RUNFAVORITE = 3
    Private Const FIndex = "FILTERINDEX"
    ''' <summary>
    ''' Setting names used to remember combo selections; ffIndex is read in DoLoadParameters and
    ''' written back when cbShowItems changes.
    ''' </summary>
    Private Const ffIndex = "FFMPEGSETSINDEX"
    Private Const uIndex = "USERSTRINGSINDEX"
    Private bPlayOption As Integer
    ''' <summary>
    ''' Favorites joined by "$$", each entry being a kind word and a name, for example "Script
    ''' clip1$$PlayList evening$$".
    ''' </summary>
    Private MyFavorites As String
    Private nPlayType As Integer
    Private sFunctionPlay As String
    Private sFunctionScript As String
    ''' <summary>
    ''' Saved "x,y" of the main window, default "10,10"; split and applied in DoInit.
    ''' </summary>
    Private sMainWindowPosition As String
    Private sUserStringTypeSelect As String
    Private nLayout As Integer
    Private nLayoutScript As Integer
    Dim lay As ClsLayout
    Dim u As clsUserStrings
    Dim fx As clsFFMPeg
    Private hActiveWndow As Long
    Private WithEvents itemTimer As New Timer
    ''' <summary>
    ''' One process handle per item of the running playlist. Nothing means no playlist is running or
    ''' a full stop was requested, and the wait loop in DoShowLayout checks for that.
    ''' </summary>
    Private LayoutProcess() As Integer
    ''' <summary>
    ''' Set when the form is moved after start-up; DoSave then stores the new position.
    ''' </summary>
    Private bMove As Boolean

    Private fLayout As frmLayout
    Private SessionScript() As Integer
    ''' <summary>
    ''' Handle returned by cPlay.DoPlayScript for the single running script, 0 when none.
    ''' MyScriptStream keeps the stream index it came from for DoStopScript.
    ''' </summary>
    Private MyScriptItem As Integer
    Private MyScriptStream As Integer
    Private t As clsTime
    Private WithEvents captionTimer As Timer
    ''' <summary>
    ''' Ends the wait for the current playlist item. It is set either by the loop itself or by the
    ''' "No" answer in a re-entrant DoShowLayout call run through DoEvents.
    ''' </summary>
    Private bDone As Boolean
    ''' <summary>
    ''' Key handlers forward keystrokes to this window only while it is nonzero.
    ''' </summary>
    Private ActiveScriptWindow As Integer
    Public Delegate Function Win32Callback _
    (ByVal hwnd As Integer, ByVal lParam As IntPtr) As Boolean
    Public Delegate Function EnumThreadDelegate(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
    ''' <summary>
    ''' Win32 user32 entry points used for window handles, titles and placement.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As IntPtr
    Private Declare Auto Function GetWindowText Lib "user32" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal cch As Integer) As Integer

    Declare Function GetActiveWindow Lib "user32" Alias "GetActiveWindow" () As IntPtr
    Private Declare Function GetWindowPlacement Lib "user32" _
         (ByVal hwnd As IntPtr, _
          ByRef lpwndpl As WINDOWPLACEMENT) As Integer

    Public Declare Function IsWindow Lib "user32" (ByVal hWnd As Long) As Boolean
    Private Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As Long, ByVal lParam As Long) As Long
    Private Declare Function EnumThreadWindows Lib "user32.dll" _
        (ByVal dwThreadId As Integer,
         ByVal lpfn As EnumThreadDelegate,
         ByVal lParam As IntPtr) As Boolean


    ''' <summary>
    ''' POINTAPI, RECT and WINDOWPLACEMENT follow the Win32 layout; field order and Integer widths
    ''' must match for GetWindowPlacement to fill them correctly.
    ''' </summary>
    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Structure WINDOWPLACEMENT
        Public Length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinPosition As POINTAPI
        Public ptMaxPosition As POINTAPI
        Public rcNormalPosition As RECT
    End Structure

    ''' <summary>
    ''' Values match the Win32 showCmd codes for normal, minimized and maximized windows, so
    ''' GetPlacement can return showCmd directly.
    ''' </summary>
    Public Enum Placements
        Normal = 1
        Minimized = 2
        Maximized = 3
    End Enum

    ''' <summary>
    ''' Each constructor takes objects built before it, so the order is fixed. fx and lay did not
    ''' exist when u and cPlay were built, so they are handed over afterwards through SetFX and
    ''' SetCls.
    ''' </summary>
    Private Sub InitializeClasses()
        cParse = New ClsParser
        u = New clsUserStrings(cParse)
        ' The analysis delay comes from the user strings, so u must be created first.
        cAnal = New clsAnalysis(u.GetSystemCommandByName("AnalysisDelay"), u, cParse)
        cPlay = New clsPlay(cParse, cAnal, u)
        fx = New clsFFMPeg(cParse, cPlay, cAnal, u)
        u.SetFX(fx)
        
        lay = New ClsLayout(fx, cParse, cPlay)
        cPlay.SetCls(fx, lay)

    End Sub

    ''' <summary>
    ''' Order matters: helper objects first, then settings (which need u), then cPlay.SetupSource,
    ''' then DoInit, which uses fx and the loaded settings.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        InitializeClasses()
        DoLoadParameters()
        cPlay.SetupSource()
        DoInit()


    End Sub

    Private Sub DoInit()
        Dim s() As String
        Dim n As Integer

        bProcessCtl = False

        t = New clsTime
        captionTimer = New Timer
        ' Ticks every 100 ms so captionTimer_Tick can show the elapsed time in the title while
        ' something runs.
        captionTimer.Interval = 100

        cbUserStringTypes.Items.Clear()
        ' User string types arrive comma-separated. "All" is added first so that entry means no
        ' filter in ShowUserStrings.
        s = Split(u.GetUserStringTypes, ",")
        cbUserStringTypes.Items.Add("All")

        For n = 0 To UBound(s)
            cbUserStringTypes.Items.Add(s(n))
        Next

        ' Raises SelectedIndexChanged and so ShowUserStrings. sUserStringTypeSelect already equals
        ' the new selection, so ShowUserStrings sees no change and flags nothing.
        cbUserStringTypes.SelectedItem = sUserStringTypeSelect

        ShowScriptTypes()

        SetButtons(0)
        ' 99 matches no run mode, so checking a radio button below always gets past the change
        ' test in SetRunType.
        nCurrentType = 99


        ' Checking a radio raises CheckedChanged and SetRunType. Because bProcessCtl is still
        ' False, PlayType is not rewritten. BBNPLAY (0) checks no button.
        Select Case nPlayType
            Case RUNSCRIPT
                rbFFMPeg.Checked = True
            Case RUNPLAYLIST
                rbPlayList.Checked = True
            Case RUNFAVORITE
                rbFavorite.Checked = True
        End Select


        ' Needs two comma-separated values; Val turns non-numeric text into 0. Example: "10,10"
        ' puts the form at Left 10, Top 10.
        s = Split(sMainWindowPosition, ",")
        Me.Left = Val(Trim(s(0)))
        Me.Top = Val(Trim(s(1)))
        Me.Refresh()

        cParse.SetInp(u, cPlay)
        bMove = False

        ' Element 0 is the program path. Element 1, if present, is a comma-separated list of
        ' script names, for example "clipA,clipB". Each name is looked up and started without
        ' waiting.
        s = System.Environment.GetCommandLineArgs

        If Not IsNothing(s) Then
            If UBound(s) > 0 Then

                s = Split(s(1), ",")
                ' One slot per listed name. Slots stay 0 for names whose function is "Play" or
                ' whose command is empty.
                ReDim SessionScript(UBound(s))
                For n = 0 To UBound(s)
                    fx.ActiveStream = fx.GetStreamIndexbyName(Trim(s(n)))

                    If fx.StreamFunction <> "Play" Then
                        stemp = fx.StreamCommand
                        If stemp <> "" Then
                            SessionScript(n) = cPlay.CreateOutputStreamData(False, stemp)
                        End If
                    Else
                        cParse.MyMsgBox("Script " + s(n) + " can not be run in command line mode mode.  Must by type Process.", "User Message", MessageBoxButtons.OKCancel)
                    End If

                Next
            End If


        End If

        'these items are used to set the state when initializing, do not remove
        bProcessCtl = True
        bbnSave.Enabled = False
        ' Polls a running script every 5 ms. It is only enabled by DoShowScript once a non-waiting
        ' script is found still running.
        itemTimer.Interval = 5
        itemTimer.Enabled = False

    End Sub

    ''' <summary>
    ''' True starts the stopwatch and the caption timer and shows " Processing 00:00"; False stops
    ''' both and restores the normal title.
    ''' </summary>
    Private Sub SetCaption(b As Boolean)

        If b Then
            t.StartTime()
            captionTimer.Start()
            Me.Text = " Processing 00:00"

       Else
            t.StopTime()
            captionTimer.Stop()
            Me.Text = "BRAMEZA Control"
        End If


    End Sub

    ''' <summary>
    ''' n picks the panel: 0 Play, 1 scripts, 2 user strings, 3 playlists, 4 layouts (3 and 4 share
    ''' gbLayout with a different title). All panels are hidden first, then the chosen one is shown
    ''' and its own button disabled so it reads as the current page.
    ''' </summary>
    Private Sub SetButtons(n As Integer)
        Dim b As Boolean

        b = False

        gbPlay.Visible = b
        gbUserSets.Visible = b
        gbLayout.Visible = b
        gbFFMPeg.Visible = b

        bbnRunPlay.Enabled = True
        bbnUserSet.Enabled = True
        bbnPlaylists.Enabled = True
        bbnRunWindows.Visible = False

        BBNFFMPegItem.Enabled = True
        bbnRunWindows.Visible = False
        bbnHelp.Visible = True
        bbnHelp.Enabled = True

        Select Case n

            Case 0
                gbPlay.Visible = True
                bbnRunPlay.Enabled = False

            Case 2
                gbUserSets.Visible = True
                bbnUserSet.Enabled = False

            Case 1

                gbFFMPeg.Visible = True
                BBNFFMPegItem.Enabled = False


            Case 3
                gbLayout.Visible = True
                gbLayout.Text = "PlayLists"
                bbnPlaylists.Enabled = False

            Case 4
                gbLayout.Visible = True
                bbnRunWindows.Visible = True
                gbLayout.Text = "Layouts"

        End Select

        ' After start-up, switching pages flags data type 2.
        If bProcessCtl Then
            SetDataUpdated(2)
        End If

    End Sub


    ''' <summary>
    ''' An empty value counts as missing. For example, with no PlayType stored, the result is "1".
    ''' </summary>
    Private Function GetParameterValue(sName As String, sdefault As String) As String

        Dim s As String

        s = u.GetSystemCommandByName(sName)
        If s = "" Then
            s = sdefault
        End If

        Return s
    End Function

    ''' <summary>
    ''' Must run after InitializeClasses, because it reads through u, and before DoInit, which uses
    ''' nPlayType, sUserStringTypeSelect and sMainWindowPosition. PlayType defaults to 1
    ''' (RUNSCRIPT). ShowBatchWindow is on only for exactly "1".
    ''' </summary>
    Private Sub DoLoadParameters()

        cbShowItems.SelectedItem = GetParameterValue(ffIndex, "All")
        cbUserStringTypes.SelectedItem = GetParameterValue(uIndex, "All")
        nPlayType = Val(GetParameterValue("PlayType", "1"))
        cPlay.ShowBatchWindow = (GetParameterValue("ShowBatchWindow", "0") = "1")
        cPlay.LogFileOption = Val(GetParameterValue("LogFile", "0"))

        MyFavorites = GetParameterValue("Favorites", "")
        sFunctionPlay = GetParameterValue("FunctionsPlay", "Play")
        sFunctionScript = GetParameterValue("FunctionsScript", "Play")
        sUserStringTypeSelect = GetParameterValue("UserStringDefType", "All")
        sMainWindowPosition = GetParameterValue("MainWindowPosition", "10,10")


    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which can still cancel the exit when changes are unsaved.
    ''' </summary>
    Private Sub DoExit()

        Me.Close()


    End Sub
    ''' <summary>
    ''' Flags data type nType in cCode and enables Save. In DoSave, type 1 maps to scripts, 2 to
    ''' user strings and settings, and 3 and 4 to layouts.
    ''' </summary>
    Private Sub SetDataUpdated(nType As Integer)

        cCode.SetDataTypeUpdate(nType)
        bbnSave.Enabled = True

    End Sub

    Private Sub DoShowAbout()
        Dim s As String

        s = "BririVio Version " + ".92" + vbCrLf + "from" + vbCrLf + "BRAMEZA Software"
        cParse.MyMsgBox(s, "BririVio", MessageBoxButtons.OKCancel)


    End Sub

    ''' <summary>
    ''' Help follows the visible panel: the Play page shows the about box, and the others pass a
    ''' page number and their list box to cPlay.ShowHelp.
    ''' </summary>
    Private Sub DoShowHelp()

        If gbPlay.Visible Then
            DoShowAbout()
        ElseIf gbUserSets.Visible Then
            cPlay.ShowHelp(2, lbUserStrings)
        ElseIf gbLayout.Visible Then
            cPlay.ShowHelp(3, lbLayouts)
        Else
            cPlay.ShowHelp(1, lbStream)
        End If

    End Sub

    ''' <summary>
    ''' lay.GetLayouts returns comma-separated names. If it is empty, the list box is left as it
    ''' was. Selecting item 0 raises the list's SelectedIndexChanged.
    ''' </summary>
    Private Sub ShowLayouts(lb As ListBox)
        Dim s As String
        Dim sa() As String
        Dim n As Integer

        s = lay.GetLayouts
        If s <> "" Then
            sa = Split(s, ",")
            lb.Items.Clear()
            For n = 0 To UBound(sa)
                lb.Items.Add(sa(n))

            Next

            If lb.Items.Count > 0 Then
                lb.SelectedIndex = 0

            End If

        End If


    End Sub

    Private Sub SetLayoutButtons()
        Dim b As Boolean

        ' Edit and Delete only make sense with at least one layout listed.
        b = (lbLayouts.Items.Count > 0)

        bbnEditLayout.Enabled = b
        bbnDeleteLayouts.Enabled = b

    End Sub


    ''' <summary>
    ''' An empty name asks lay.EditLayout for a new layout. bbnRunWindows.Visible is passed as a
    ''' flag, and a non-empty result means something changed, so the list is refreshed and type 4
    ''' flagged.
    ''' </summary>
    Private Sub DoEditLayout(bNew As Boolean)
        Dim s As String


        If bNew Then
            s = ""

        Else
            s = lbLayouts.SelectedItem

        End If

        If lay.EditLayout(bbnRunWindows.Visible, s) <> "" Then

            ShowLayouts(lbLayouts)

            SetLayoutButtons()
            SetDataUpdated(4)

        End If


    End Sub

    ''' <summary>
    ''' Index 0 is not accepted. With no stored location, the design window goes to the right of the
    ''' main form at 400x300; for example Left 100, Width 500, Top 50 gives "600,50,400,300". A
    ''' stored x of 0 or less keeps the stored size but moves it the same way.
    ''' </summary>
    Private Sub DoEditLayoutLayout()

        Dim s As String

        If lbLayouts.SelectedIndex > 0 Then
            s = lay.GetLayoutLocationStr(lbLayouts.SelectedIndex)
            If s = "" Then
                s = Trim(Str(Me.Left + Me.Width)) + "," + Trim(Str(Me.Top)) + ",400,300"
            Else
                Dim sa() As String = Split(s, ",")
                If (Val(sa(0)) <= 0) Then
                    s = Trim(Str(Me.Left + Me.Width)) + "," + Trim(Str(Me.Top)) + "," + sa(2) + "," + sa(3)
                End If
            End If
            ' Str puts a leading space before non-negative numbers, so the request looks like "
            ' 3:Name Design Layout:600,50,400,300".
            cCode.sParam = Str(lbLayouts.SelectedIndex) + ":" + lbLayouts.SelectedItem + " Design Layout:" + s
            If cCode.sParam <> "" Then

                SetDataUpdated(4)

            End If

        Else
            cParse.MyMsgBox("Please Select a Layout.", "User Message", MessageBoxButtons.OKCancel)
        End If

    End Sub

    ''' <summary>
    ''' An item with a tab carries its command after the tab. Otherwise the text after the first
    ''' space is a stream name whose command comes from fx; for example "Script clip1" looks up
    ''' "clip1". Returns the handle from cPlay.SendIt, or 0 with an error set.
    ''' </summary>
    Private Function DoStartListItem(bWait As Boolean, sItem As String, sLoc As String) As Integer

        Dim s As String
        Dim spos As Integer
        Dim n As Integer

        s = ""
        spos = InStr(sItem, vbTab)

        If spos > 0 Then
            s = Mid(sItem, spos + 1, Len(sItem) - spos)

            If s <> "" Then
                sItem = ""
            End If

        Else
            spos = InStr(sItem, " ")
            If spos > 0 Then
                sItem = Mid(sItem, spos + 1, Len(sItem) - spos)

            End If

            If sItem <> "" Then

                fx.ActiveStream = fx.GetStreamIndexbyName(sItem)
                s = fx.StreamCommand

            End If


        End If

        n = 0

        s = cParse.ReplaceProsigns(s)
        If s <> "" Then

            n = cPlay.SendIt(bWait, s)

            ' When not waiting, a process that CheckDone already reports as finished is treated as
            ' one that failed to start.
            If (n) > 0 And Not bWait Then

                If cPlay.CheckDone(n) > 0 Then
                    n = 0

                End If
            End If

            If (n = 0) Then
                cParse.SetError(" Unable to start Batch Process. Verify FFMPEG/VLC are installed. Cmd=" + s)
            End If
        End If

        Return n

    End Function

    ''' <summary>
    ''' Length must hold the structure size before the call. The returned showCmd is cast to
    ''' Placements; this member is Shared and reads no form state.
    ''' </summary>
    Public Shared Function GetPlacement(ByVal hwnd As IntPtr) As Placements

        Dim s As WINDOWPLACEMENT
        s.Length = System.Runtime.InteropServices.Marshal.SizeOf(s)
        GetWindowPlacement(hwnd, s)
        Return s.showCmd

    End Function

    ''' <summary>
    ''' Stops every playlist item and the layout's helper script. Setting LayoutProcess to Nothing
    ''' is also the signal the DoShowLayout loop watches for.
    ''' </summary>
    Private Sub DoStopLayout()
        Dim n As Integer

        If Not IsNothing(LayoutProcess) Then

            For n = 0 To UBound(LayoutProcess)
                cPlay.DoStopBatchScript(LayoutProcess(n))
            Next
            If nLayoutScript > 0 Then
                cPlay.DoStopBatchScript(nLayoutScript)
            End If

            LayoutProcess = Nothing
        End If

        bbnRunWindows.Text = " Show Layout"
        bbnOutput.Text = "Run Item"

    End Sub

    ''' <summary>
    ''' Starts one playlist entry without waiting. On error it reports and returns 0; otherwise it
    ''' registers the process with cPlay and returns its handle.
    ''' </summary>
    Private Function DoShowList(blayout As Boolean, sData As String, sLoc As String) As Integer
        Dim n As Integer
        Dim i As Integer
        n = 0
        If sData <> "" Then

            i = DoStartListItem(False, sData, sLoc)
            If cParse.HaveError Then
                cParse.OutputError("")
            Else

                If (i > 0) Then
                    cPlay.SetProcessData(i)
                    n = i

                End If

            End If

        End If

        Return n

    End Function

    ''' <summary>
    ''' When bbnOutput reads "Stop", this call comes from a click handled by DoEvents inside an
    ''' earlier DoShowLayout's loop; it only changes shared state and leaves. Otherwise bLayout True
    ''' opens the layout dialog modally, and False runs the items one after another.
    ''' </summary>
    Private Sub DoShowLayout(bLayout As Boolean, sLayout As String)

        Dim n As Integer
        Dim i As Integer
        Dim sa() As String
        Dim slox As String

        Dim bStopCmd As Boolean

        If bbnOutput.Text = "Stop" Then

            ' Yes stops everything: DoStopLayout clears LayoutProcess, and the outer loop ends
            ' when it sees Nothing. No only sets bDone, which ends the wait for the current item;
            ' the outer loop then stops that item and goes on to the next.
            Select Case MsgBox("Select Yes to stop entire Playlist, No to stop script or Cancel to continue.", MsgBoxStyle.YesNoCancel, "User Stop")
                Case MsgBoxResult.Yes

                    DoStopLayout()
                    Me.Cursor = Cursors.Default
                    bbnOutput.Text = "Show Item"
                    bStopCmd = True

                Case MsgBoxResult.No
                    cParse.MyMsgBox("Script Stopped", "Script Stop", MessageBoxButtons.OKCancel)
                    bDone = True

            End Select

            Exit Sub

        End If

        n = lay.GetLayoutIndexByName(sLayout)

        ' Index 0 is never run; only positive indexes from GetLayoutIndexByName are used.
        If n > 0 Then
            lay.ActiveLayout = n

            sa = lay.GetLayoutItems()
            ReDim LayoutProcess(UBound(sa))

            If bLayout Then
                fLayout = New frmLayout(cPlay, lay, fx, cParse, sLayout)
                cCode.sParam = ""
                fLayout.ShowDialog()

                If cParse.HaveError() Then

                    cParse.OutputError("")

                End If

                DoStopLayout()

            Else

                bbnOutput.Text = "Stop"
                SetCaption(True)

                ' The helper script name is the text after the first ";". Its command has $WINDOW$
                ' replaced with the form's current title before it starts.
                If lay.LayOutItemscript <> "" Then
                    stemp = lay.LayOutItemscript
                    i = InStr(stemp, ";")
                    If i > 0 Then
                        stemp = Mid(stemp, i + 1, Len(stemp) - i)
                    End If

                    fx.ActiveStream = fx.GetStreamIndexbyName(stemp)
                    stemp = fx.StreamCommand
                    stemp = stemp.Replace("$WINDOW$", Me.Text)
                    nLayoutScript = cPlay.CreateOutputStreamData(False, stemp)

                End If


                slox = lay.GetLayoutLocationStr(n)

                For i = 0 To UBound(sa)

                    ' A stop handled during the previous item's wait may already have cleared the
                    ' array.
                    If IsNothing(LayoutProcess) Then
                        Exit For

                    End If

                    Me.Cursor = Cursors.WaitCursor
                    LayoutProcess(i) = DoShowList(False, sa(i), slox)

                    Me.Cursor = Cursors.Default

                    If bStopCmd Or IsNothing(LayoutProcess) Then
                        Exit For
                    End If

                    bDone = False

                    ' Spins with DoEvents until cPlay.StopCmd is set, the playlist is cleared, or
                    ' CheckDone reports the item finished. DoEvents is what lets Stop clicks and
                    ' caption ticks run meanwhile.
                    Do Until bDone
                        If (cPlay.StopCmd) Then
                            bDone = True
                        Else
                            If IsNothing(LayoutProcess) Then
                                bDone = True
                            Else
                                bDone = (cPlay.CheckDone(LayoutProcess(i)) <> 0)

                            End If

                        End If

                        Application.DoEvents()

                    Loop
                    ' The item is stopped after its wait unless a full stop already cleared
                    ' everything.
                    If Not IsNothing(LayoutProcess) Then cPlay.DoStopBatchScript(LayoutProcess(i))

                    If cParse.HaveError() Then

                        cParse.OutputError("")
                    End If

                Next

                bbnOutput.Text = "Show Item"

            End If

        End If

        ' Also reached when the layout name is not found (n of 0 or less), so the message and
        ' title reset happen then too.
        captionTimer.Stop()
        cParse.MyMsgBox("PlayList Processing Completed.", "User Message", MessageBoxButtons.OKCancel)

        SetCaption(False)

    End Sub

    ''' <summary>
    ''' Both lists can show scripts, so both are refreshed; lbItems only in script run mode. Flags
    ''' type 1.
    ''' </summary>
    Private Sub DoScriptsUpdated()

        ShowScript(lbStream, cbStreamTypes.SelectedIndex)
        If nCurrentType = RUNSCRIPT Then
            ShowScript(lbItems, 0)
        End If

        SetDataUpdated(1)

    End Sub

    Private Sub DoAddScript()
        Dim s As String

        ' New sets get the function "FFPlay" and the current type filter; a non-empty result means
        ' one was added.
        s = fx.DoAddOutputSet("FFPlay", cbShowItems.SelectedItem)
        If s <> "" Then
            DoScriptsUpdated()
        End If


    End Sub

    Private Sub DoEditScript()
        Dim s() As String

        If lbStream.SelectedIndex < 0 Then Exit Sub
        ' lbStream entries are split on spaces and the second word is used as the stream name.
        s = Split(lbStream.SelectedItem, " ")

        fx.ActiveStream = fx.GetStreamIndexbyName(s(1))
        If fx.DoEditOutputSet(cbShowItems.SelectedItem, fx.StreamFunction, s(1)) <> "" Then
            DoScriptsUpdated()
        End If

    End Sub

    Private Sub DoDeleteScript()
        Dim s As String
        Dim sa() As String

        If lbStream.SelectedIndex < 0 Then Exit Sub
        sa = Split(lbStream.SelectedItem, " ")
        s = sa(1)

        If (s <> "") Then

            If fx.DoDeleteOutputSet(s) Then
                DoScriptsUpdated()
            End If

        End If


    End Sub

    ''' <summary>
    ''' n is a type filter index, 0 being "All" since both combos start with it. Empty entries, such
    ''' as one left by a trailing comma, are skipped.
    ''' </summary>
    Private Sub ShowScript(lb As ListBox, n As Integer)

        Dim s() As String
        Dim i As Integer


        s = Split(fx.GetScriptItems(n), ",")
        lb.Items.Clear()

        For i = 0 To (UBound(s))
            If s(i) <> "" Then
                lb.Items.Add(s(i))
            End If

        Next

        If lb.Items.Count > 0 Then
            lb.SelectedIndex = 0
        End If

    End Sub

    Private Sub OutputScriptDone()

        bbnOutput.Text = "Run Item"
        SetCaption(False)
        If cParse.HaveError Then

            cParse.OutputError("")

        Else
            cParse.MyMsgBox("Script has Completed.", "Processing Completed", MessageBoxButtons.OKCancel)
        End If


    End Sub

    ''' <summary>
    ''' fx.StreamLocation refers to the stream of the script that was started.
    ''' </summary>
    Private Sub DoStopScript(nScriptItem As Integer)
        Dim s As String


        ' fx.ActiveStream is switched to MyScriptStream first because StreamLocation reads the
        ' active stream. If the player window ended somewhere other than the stored location, the
        ' new position is kept and scripts are flagged.
        cPlay.DoStopBatchScript(nScriptItem)
        fx.ActiveStream = MyScriptStream
        s = fx.StreamLocation

        If s <> cPlay.LastWindowPosition Then
            fx.StreamLocation = cPlay.LastWindowPosition
            SetDataUpdated(1)

        End If

        ' The timer is stopped before OutputScriptDone so no further tick calls DoStopScript
        ' again.
        itemTimer.Stop()
        itemTimer.Enabled = False
        bbnOutput.Text = "Run Item"
        OutputScriptDone()

    End Sub

    ''' <summary>
    ''' Acts as a toggle: while the button reads "Stop" it ends the running script. Otherwise the
    ''' stream name is the text after the first space, for example "Play clip1" gives "clip1".
    ''' </summary>
    Private Sub DoShowScript(sItem As String)
        Dim s As String
        Dim n As Integer

        If bbnOutput.Text = "Stop" Then

            DoStopScript(MyScriptItem)
            MyScriptItem = 0
            SetCaption(False)

        Else

            n = InStr(sItem, " ")
            If n > 0 Then
                s = Mid(sItem, n + 1, Len(sItem) - n)
            Else
                s = sItem
            End If


            fx.ActiveStream = fx.GetStreamIndexbyName(Trim(s))

            s = fx.StreamCommand

            If s <> "" Then
                Dim bWait As Boolean
                Me.Cursor = Cursors.WaitCursor

                bWait = False

                ' "Process" scripts count as waiting. They get no caption timer, output scripts or
                ' polling; only ActiveProcess is set.
                bWait = (fx.StreamFunction = "Process")

                If Not bWait Then
                    SetCaption(True)

                End If

                Dim bConsole As Boolean = False

                MyScriptStream = fx.ActiveStream
                MyScriptItem = cPlay.DoPlayScript(bConsole, fx.ActiveStream)


                ' DoPlayScript returns a positive handle on success; 0 or less goes straight to
                ' OutputScriptDone.
                If MyScriptItem > 0 Then

                    cPlay.ActiveProcess = MyScriptItem
                    If Not bWait Then


                        cPlay.SetProcessData(MyScriptItem)
                        cPlay.SetProcessLoc(MyScriptItem, fx.StreamLocation)

                        If Not bConsole And IsNothing(MyScriptItem) Then

                            cParse.SetError(" Unable to start Process.")

                        End If

                        If Not bConsole Then

                            ' Starts the output and analysis helpers for the player window. A
                            ' script already finished is closed out at once; otherwise the button
                            ' turns to Stop and itemTimer polls it.
                            ProcessOutputScripts(fx.StreamOutputCommand, fx.AnalysisData, fx.StreamLocation)
                            If cPlay.CheckDone(MyScriptItem) > 0 Then

                                OutputScriptDone()
                            Else

                                bbnOutput.Text = "Stop"
                                itemTimer.Enabled = True
                                itemTimer.Start()
                            End If

                        End If
                    End If
                Else
                    OutputScriptDone()

                End If
            Else
                cParse.OutputError("No Command Data Found.")
            End If

            Me.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Needs the player window title from cPlay.ProcessTitle. Each comma-separated output name is
    ''' started with $WINDOW$ replaced by that title and registered under MyScriptItem in slot n+1,
    ''' so slots are 1-based.
    ''' </summary>
    Private Sub ProcessOutputScripts(sOutput As String, sAnal As String, sloc As String)
        Dim n As Integer
        Dim sa() As String
        Dim s As String
        Dim lx As cCode.LocationSet
        Dim nStream As Integer

        nStream = fx.ActiveStream
        If MyScriptItem > 0 Then
            If sOutput <> "" Or (sAnal <> "") Then
                s = cPlay.ProcessTitle

                If s <> "" Then


                    If sOutput <> "" Then
                        sa = Split(sOutput, ",")

                        For n = 0 To UBound(sa)

                            fx.ActiveStream = fx.GetStreamIndexbyName(sa(n))
                            stemp = fx.StreamCommand
                            stemp = stemp.Replace("$WINDOW$", s)
                            cPlay.SetOutputProcessIndex(MyScriptItem, cPlay.CreateOutputStreamData(False, stemp), n + 1)

                        Next
                    End If


                    If sAnal <> "" Then

                        cAnal.SetAnalysisWindow(cPlay.ProcessWindow)

                        lx = cCode.ConvertStrToLocation(sloc)

                        ' Analysis sits to the right of the script window: location 100,50 with
                        ' width 640 gives x 740, y 50.
                        cAnal.StartAnalysisDLLSet(sAnal, lx.pLoc.X + lx.pSize.Width, lx.pLoc.Y, cPlay.ProcessId)

                    End If
                    ' Restores the started script's stream, which the output lookups above had
                    ' replaced. On the missing-title path nothing was changed.
                    fx.ActiveStream = nStream

                Else
                    cParse.SetError("Unable to start output-can not locate window title.")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Takes the text before the first tab, then the part after the first colon if any.
    ''' "Play:clip1" plus tab and notes gives "clip1"; "clip1" stays "clip1".
    ''' </summary>
    Private Function GetSourceItemName(sin As String) As String
        Dim s() As String

        s = Split(sin, vbTab)
        s = Split(s(0), ":")

        If UBound(s) > 0 Then
            Return s(1)
        Else
            Return s(0)
        End If

    End Function

    ''' <summary>
    ''' Packs the arguments into cCode.sParam as ";"-separated fields for frmListSelect and reads
    ''' the answer from the same variable after the modal dialog. Example: multiple, default "x",
    ''' title "T", data "a,b" gives "1;;,;x;T;a,b;;".
    ''' </summary>
    Public Function GetListData(bMultiple As Boolean, sData As String, sDefault As String, sTitle As String,
                                Optional bNoDefine As Boolean = False, Optional ssep As String = ",",
                                Optional bUpdate As Boolean = False) As String

        If bMultiple Then
            cCode.sParam = "1;"

        Else
            cCode.sParam = "0;"

        End If

        If bNoDefine Then

            cCode.sParam = cCode.sParam + "1;" + ssep
        Else

            cCode.sParam = cCode.sParam + ";" + ssep

        End If

        cCode.sParam = cCode.sParam + ";" + sDefault + ";" + sTitle + ";" + sData + ";"

        If (bUpdate) Then
            cCode.sParam = cCode.sParam + "1"
        End If

        cCode.sParam = cCode.sParam + ";"
        frmListSelect.ShowDialog()

        Return cCode.sParam

    End Function

    Private Sub DisplayFavorites()
        Dim s() As String
        Dim n As Integer

        ' The trailing "$$" leaves an empty last piece, which the loop skips.
        s = Split(MyFavorites, "$$")
        lbItems.Items.Clear()
        For n = 0 To UBound(s)
            If s(n) <> "" Then
                lbItems.Items.Add(s(n))

            End If

        Next

        If lbItems.Items.Count > 0 Then
            lbItems.SelectedIndex = 0
        End If

    End Sub

    Private Sub DoSave()
        Dim n As Integer
        Dim b As Boolean
        Dim s As String
        Dim bFailed As Boolean


        b = True

        ' The position is stored as text, for example Left 120 and Top 40 give "120,40".
        If bMove Then

            u.UpdateSystemStringItem("MainWindowPosition", Trim(Str(Me.Left) + "," + Trim(Str(Me.Top))), False, "")
        End If

        ' Only flagged types are written. A flagged index with no case below keeps b from the
        ' previous step, which starts as True.
        For n = 0 To cCode.noDataTypes - 1
            If cCode.IsDataTypeUpdated(n) Then
                s = ""

                Select Case n

                    Case 1

                        b = fx.SaveStreamData
                        s = " Script file"
                    Case 2
                        b = u.SaveUserStringData
                        s = " UserStrings file"
                    Case 3
                        b = lay.SaveLayouts()
                        s = "Playlist/Layouts File"
                    Case 4
                        b = lay.SaveLayouts()
                        s = "Playlist/Layouts File"



                End Select

                If b Then
                    bbnSave.Enabled = bFailed

                Else
                    ' Save stays on while any file failed, so the changes are not taken as saved.
                    bFailed = True
                    bbnSave.Enabled = True
                    cParse.MyMsgBox("Error in saving " + s, "User Message", MessageBoxButtons.OKCancel)
                End If

            End If

        Next

    End Sub

    Private Sub SetRunType(nType As Integer)

        ' Runs only on an actual mode change. It clears lbItems, sets the favorite button text,
        ' and refills the list for the new mode.
        If nType <> nCurrentType Then
            lbItems.Items.Clear()
            nCurrentType = nType
            If nCurrentType <> RUNFAVORITE Then
                bbnFavorite.Text = "Make Favorite"

            Else
                bbnFavorite.Text = "Delete Favorite"

            End If

            gbSubSet.Visible = False
            bbnRunWindows.Visible = False


            Select Case nCurrentType

                Case RUNSCRIPT

                    gbSubSet.Visible = True
                    ShowScript(lbItems, cbShowItems.SelectedIndex)

                Case RUNFAVORITE
                    DisplayFavorites()

                Case RUNPLAYLIST


                    ShowLayouts(lbItems)


            End Select

            ' After start-up the mode is kept as PlayType and type 2 is flagged.
            If bProcessCtl Then
                nPlayType = nCurrentType

                u.UpdateSystemStringItem("PlayType", Trim(Str(nCurrentType)), False, "")

                SetDataUpdated(2)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Both combos start with "All". "Output" types are left out of the run list but kept in the
    ''' edit list, so positions after it differ between the two boxes.
    ''' </summary>
    Private Sub ShowScriptTypes()
        Dim s() As String
        Dim n As Integer

        cbShowItems.Items.Clear()
        cbStreamTypes.Items.Clear()
        cbShowItems.Items.Add("All")
        cbStreamTypes.Items.Add("All")

        s = Split(fx.GetScriptTypes, ",")

        For n = 0 To (UBound(s))
            If s(n) <> "Output" Then
                cbShowItems.Items.Add(s(n))
            End If

            cbStreamTypes.Items.Add(s(n))

        Next

        cbShowItems.SelectedItem = sFunctionPlay
        cbStreamTypes.SelectedItem = sFunctionScript

    End Sub

    Private Sub ShowUserStrings()

        Dim n As Integer
        Dim s As String
        Dim b As Boolean
        Dim sa() As String
        Dim bu As Boolean
        Dim bs As Boolean

        ' bu records whether the type filter was changed, and only then is the choice stored.
        bu = (sUserStringTypeSelect <> cbUserStringTypes.SelectedItem)
        s = u.GetUserStringItems

        sUserStringTypeSelect = cbUserStringTypes.SelectedItem
        b = (sUserStringTypeSelect = "All")

        sa = Split(s, ",")
        lbUserStrings.Items.Clear()
        For n = 0 To UBound(sa)

            ' Entries are kept when the type name occurs anywhere in them; bs ends True if at
            ' least one is shown, enabling Edit and Delete.
            If b Or InStr(sa(n), sUserStringTypeSelect) > 0 Then
                lbUserStrings.Items.Add(sa(n))
                bs = True
            End If

        Next

        If lbUserStrings.Items.Count > 0 Then
            lbUserStrings.SelectedIndex = 0
        End If

        bbnEditUserStrings.Enabled = bs
        bbnDeleteUserString.Enabled = bs

        If bu Then
            u.UpdateSystemStringItem("UserStringDefType", sUserStringTypeSelect, False, "")
            SetDataUpdated(2)
        End If


    End Sub

    ''' <summary>
    ''' Outside favorites mode it adds the text before the tab under its kind; for example "clip1"
    ''' plus tab and notes in script mode appends "Script clip1$$". In favorites mode it asks,
    ''' removes the entry, and rebuilds the string from what is left.
    ''' </summary>
    Private Sub DoMakeFavorite(sItem As String)
        Dim n As Integer
        Dim s As String
        Dim st As String


        If nCurrentType <> RUNFAVORITE Then
            n = InStr(sItem, vbTab)
            If n > 0 Then
                s = Mid(sItem, 1, n - 1)
            Else
                s = sItem
            End If

            If nCurrentType <> RUNPLAYLIST Then
                st = "Script"
            Else
                st = "PlayList"

            End If

            MyFavorites = MyFavorites + st + " " + s + "$$"
            s = s + " added to Favorites."

        Else
            If cParse.MyMsgBox("Delete Item " + sItem + "?", "User Message", MessageBoxButtons.YesNo) = DialogResult.No Then
                Exit Sub
            End If

            lbItems.Items.Remove(sItem)

            MyFavorites = ""
            For n = 0 To lbItems.Items.Count - 1
                MyFavorites = MyFavorites + lbItems.Items(n) + "$$"
            Next
            s = sItem + " deleted."

        End If

        u.UpdateSystemStringItem("Favorites", MyFavorites, False, "")
        SetDataUpdated(2)


        cParse.MyMsgBox(s, "User Message", MessageBoxButtons.OKCancel)

    End Sub

    ''' <summary>
    ''' In script mode Help is enabled only when the stream has a description. In playlist mode
    ''' lbLayouts is refreshed.
    ''' </summary>
    Private Sub DoChangeItem(sItem As String)

        Dim b As Boolean
        Select Case nCurrentType

            Case RUNSCRIPT
                fx.ActiveStream = fx.GetStreamIndexbyName(sItem)
                b = (fx.StreamDesc <> "")

                bbnHelp.Enabled = b

            Case RUNPLAYLIST
                ShowLayouts(lbLayouts)

        End Select


    End Sub

    ''' <summary>
    ''' Favorites take no action here; bbnOutput_Click turns them into RUNSCRIPT or RUNPLAYLIST
    ''' before calling.
    ''' </summary>
    Private Sub DoShowItem(nType As Integer, sItem As String)

        Select Case nType

            Case RUNSCRIPT
                DoShowScript(sItem)

            Case RUNPLAYLIST

                DoShowLayout(False, sItem)

            Case RUNFAVORITE


        End Select

    End Sub

    Private Sub DoDeleteLayout()

        ' Index 0 cannot be deleted. Deletion needs a Yes answer and then flags type 4.
        If lbLayouts.SelectedIndex > 0 Then
            If cParse.MyMsgBox("Do You Wish to delete Layout-" + lbLayouts.SelectedItem, "User Message", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                lay.DeleteLayoutItem(lbLayouts.SelectedIndex)

                ShowLayouts(lbLayouts)
                SetLayoutButtons()
                SetDataUpdated(4)


            End If

        End If
    End Sub

    Private Sub bbnAddUserString_Click(sender As Object, e As EventArgs) Handles bbnAddUserString.Click

        u.DoAddUserString("")

        ' u.StringUpdated tells whether the add dialog actually created a string.
        If u.StringUpdated Then

            ShowUserStrings()
            SetDataUpdated(2)

        End If

    End Sub

    Private Sub bbnEditUserStrings_Click(sender As Object, e As EventArgs) Handles bbnEditUserStrings.Click

        If u.DoEditUserString(False, lbUserStrings.SelectedItem) Then

            SetDataUpdated(2)

        End If

    End Sub

    Private Sub bbnDeleteUserString_Click(sender As Object, e As EventArgs) Handles bbnDeleteUserString.Click
        Dim s As String

        s = lbUserStrings.SelectedItem
        u.DoDeleteUserString(s)
        If u.StringUpdated Then
            cParse.MyMsgBox("User String:" + s + " Deleted", "User Message", MessageBoxButtons.OKCancel)
            SetDataUpdated(2)
            ShowUserStrings()

        End If

    End Sub


    Private Sub bbnExit_Click(sender As Object, e As EventArgs) Handles bbnExit.Click

        DoExit()

    End Sub

    Private Sub bbnSave_Click(sender As Object, e As EventArgs) Handles bbnSave.Click

        DoSave()

        ' Save being disabled after DoSave means every flagged file was written, so exit is
        ' offered.
        If Not bbnSave.Enabled Then
            If cParse.MyMsgBox("Exit Now?", "User Message", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                DoExit()
            End If
        End If

    End Sub


    ''' <summary>
    ''' cbShowItems has two handlers; both run. This one fills lbStream and stores ffIndex, and the
    ''' _1 handler fills lbItems and stores FunctionsPlay.
    ''' </summary>
    Private Sub cbShowItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbShowItems.SelectedIndexChanged

        ShowScript(lbStream, cbShowItems.SelectedIndex)
        If bProcessCtl Then
            SetDataUpdated(2)
            u.UpdateSystemStringItem(ffIndex, cbShowItems.SelectedItem, False, "")

        End If


    End Sub

    Private Sub bbnNewOutputSet_Click(sender As Object, e As EventArgs) Handles bbnNewOutputSet.Click

        DoAddScript()

    End Sub

    Private Sub bbnEditOutputSet_Click(sender As Object, e As EventArgs) Handles bbnEditOutputSet.Click

        DoEditScript()

    End Sub

    Private Sub bbnDeleteOutputSet_Click(sender As Object, e As EventArgs) Handles bbnDeleteOutputSet.Click

        DoDeleteScript()

    End Sub

    Private Sub bbnHelp_Click(sender As Object, e As EventArgs) Handles bbnHelp.Click

        DoShowHelp()

    End Sub

    Private Sub bbnPlaylists_Click(sender As Object, e As EventArgs) Handles bbnPlaylists.Click

        SetButtons(3)

        ShowLayouts(lbLayouts)

    End Sub

    Private Sub bbnUserSet_Click(sender As Object, e As EventArgs) Handles bbnUserSet.Click

        SetButtons(2)

    End Sub

    Private Sub BBNFFMPegItem_Click(sender As Object, e As EventArgs) Handles BBNFFMPegItem.Click

        SetButtons(1)

    End Sub

    Private Sub bbnRunPlay_Click(sender As Object, e As EventArgs) Handles bbnRunPlay.Click

        SetButtons(0)

    End Sub

    Private Sub rbFavorite_CheckedChanged(sender As Object, e As EventArgs) Handles rbFavorite.CheckedChanged

        SetRunType(RUNFAVORITE)

    End Sub

    Private Sub rbFFMPeg_CheckedChanged(sender As Object, e As EventArgs) Handles rbFFMPeg.CheckedChanged


        SetRunType(RUNSCRIPT)

    End Sub

    Private Sub rbPlayList_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlayList.CheckedChanged

        SetRunType(RUNPLAYLIST)

    End Sub

    ''' <summary>
    ''' The Stop click also comes here, because DoShowScript and DoShowLayout check for the "Stop"
    ''' text. A favorite such as "Script Play:clip1" gives kind "Script" and name "clip1"; any kind
    ''' other than "Script" runs as a playlist.
    ''' </summary>
    Private Sub bbnOutput_Click(sender As Object, e As EventArgs) Handles bbnOutput.Click
        Dim n As Integer
        Dim sFilter As String
        Dim s() As String
        Dim st As String
        Dim at As Integer


        If nCurrentType = RUNFAVORITE Then

            sFilter = ""
            If lbItems.SelectedIndex < 0 Then Exit Sub
            s = Split(lbItems.SelectedItem, vbTab)


            at = InStr(s(0), " ")
            st = Mid(s(0), 1, at - 1)
            sFilter = Mid(s(0), at + 1, Len(s(0)) - at)

            at = InStr(sFilter, ":")
            If at > 0 Then
                sFilter = Mid(sFilter, at + 1, Len(sFilter) - at)
            End If

            If st = "Script" Then
                n = RUNSCRIPT
            Else

                n = RUNPLAYLIST
            End If

        Else
            n = nCurrentType
            sFilter = GetSourceItemName(lbItems.SelectedItem)

        End If

        DoShowItem(n, sFilter)

    End Sub

    ''' <summary>
    ''' An enabled Save means unsaved changes; answering No cancels the close. Otherwise the running
    ''' script and all remaining processes are stopped.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If bbnSave.Enabled Then
            If (cParse.MyMsgBox("Do you wish to Exit and lose changes?", "User Message", MessageBoxButtons.YesNo) = DialogResult.No) Then
                e.Cancel = True
                Exit Sub
            End If

        End If

        If (MyScriptItem > 0) Then
            cPlay.DoStopBatchScript(MyScriptItem)
        End If

        cPlay.StopAllProcesses()


    End Sub

    Private Sub bbnFavorite_Click(sender As Object, e As EventArgs) Handles bbnFavorite.Click

        DoMakeFavorite(lbItems.SelectedItem)

    End Sub

    ''' <summary>
    ''' Stores the selected index and flags type 5.
    ''' </summary>
    Private Sub lbLayouts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbLayouts.SelectedIndexChanged

        nLayout = lbLayouts.SelectedIndex
        SetDataUpdated(5)

    End Sub

    Private Sub bbnAddLayout_Click(sender As Object, e As EventArgs) Handles bbnAddLayout.Click

        DoEditLayout(True)

    End Sub

    Private Sub bbnEditLayout_Click(sender As Object, e As EventArgs) Handles bbnEditLayout.Click

        DoEditLayout(False)

    End Sub


    Private Sub bbnDeleteLayouts_Click(sender As Object, e As EventArgs) Handles bbnDeleteLayouts.Click

        DoDeleteLayout()

    End Sub


    Private Sub cbStreamTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStreamTypes.SelectedIndexChanged

        ShowScript(lbStream, cbStreamTypes.SelectedIndex)

        If bProcessCtl Then

            ' The choice is stored only when it really changed.
            If sFunctionScript <> cbStreamTypes.SelectedItem Then
                sFunctionScript = cbStreamTypes.SelectedItem

                u.UpdateSystemStringItem("FunctionsScript", sFunctionScript, False, "")

                SetDataUpdated(0)

            End If

        End If

    End Sub

    Private Sub cbShowItems_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles cbShowItems.SelectedIndexChanged

        ShowScript(lbItems, cbShowItems.SelectedIndex)
        If bProcessCtl Then

            If sFunctionPlay <> cbShowItems.SelectedItem Then
                sFunctionPlay = cbShowItems.SelectedItem

                u.UpdateSystemStringItem("FunctionsPlay", sFunctionPlay, False, "")

                SetDataUpdated(0)

            End If
        End If
    End Sub


    Private Sub lbItems_DoubleClick(sender As Object, e As EventArgs) Handles lbItems.DoubleClick
        ' bbnRunPlay is disabled only while the Play panel is shown (SetButtons(0)), so
        ' double-click runs only there.
        If Not bbnRunPlay.Enabled Then
            DoShowItem(nCurrentType, GetSourceItemName(lbItems.SelectedItem))

        End If

    End Sub

    Private Sub lbItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbItems.SelectedIndexChanged

        ' For a playlist, or a favorite whose text starts with "Layout", the layout becomes
        ' active. Show Layout appears only when it is not a playlist.
        If (rbPlayList.Checked Or (rbFavorite.Checked And (Mid(lbItems.SelectedItem, 1, 6) = "Layout"))) Then
            lay.ActiveLayout = lay.GetLayoutIndexByName(lbItems.SelectedItem)
            bbnRunWindows.Visible = Not (lay.IsLayoutPlayList())

        End If
        ' Passes the text after the first space; with no space InStr gives 0, so the whole text is
        ' used. "Script clip1" gives "clip1".
        DoChangeItem(Mid(lbItems.SelectedItem, InStr(lbItems.SelectedItem, " ") + 1))

    End Sub


    Private Sub bbnRunWindows_Click(sender As Object, e As EventArgs) Handles bbnRunWindows.Click


        ' True opens the layout dialog instead of running the items.
        DoShowLayout(True, lbItems.SelectedItem)


    End Sub


    Private Sub itemTimer_Tick(sender As Object, e As EventArgs) Handles itemTimer.Tick
        Dim n As Integer

        ' A positive result from CheckDone means the script ended, so it is stopped and the run is
        ' finished.
        n = cPlay.CheckDone(MyScriptItem)
        If n > 0 Then
            DoStopScript(MyScriptItem)

        End If


    End Sub

    Private Sub frmMain_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' Moves during start-up are ignored; later ones make DoSave store the position.
        If bProcessCtl Then
            bMove = True
            SetDataUpdated(2)
        End If

    End Sub

    Private Sub cbUserStringTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbUserStringTypes.SelectedIndexChanged

        ShowUserStrings()

    End Sub

    Private Sub captionTimer_Tick(sender As Object, e As EventArgs) Handles captionTimer.Tick
        ' t.GetTime gives the elapsed time since SetCaption(True) started the stopwatch.
        Me.Text = " Processing " + t.GetTime()

    End Sub

    Private Sub frmMain_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' KeyDown and KeyUp send the key code, and KeyPress sends the character code, so one
        ' keystroke can reach the window up to three times.
        If ActiveScriptWindow <> 0 Then
            cPlay.SendKey(ActiveScriptWindow, e.KeyCode)

        End If

    End Sub

    Private Sub frmMain_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If ActiveScriptWindow <> 0 Then
            cPlay.SendKey(ActiveScriptWindow, Int(e.KeyChar))

        End If

    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If ActiveScriptWindow <> 0 Then
            cPlay.SendKey(ActiveScriptWindow, e.KeyCode)

        End If

    End Sub

  
End Class

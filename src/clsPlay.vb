Namespace Global.Play

    ''' <summary>
    ''' Starts, watches and stops the commands. A started command gets a number above 0; 0 means
    ''' nothing was started. Commands run through the shell.
    ''' </summary>
    Public Class clsPlay
        Private Const WM_CHAR = &H102
        Friend Declare Function MoveWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal bRepaint As Boolean) As Boolean
        ' A Rectangle has the layout of RECT: its Width and Height hold the right and bottom edges.
        Friend Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef r As Rectangle) As Boolean
        Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As IntPtr, ByVal nMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
        Private Shared sLogFile As String = ""
        Private Shared bShowWindow As Boolean
        Private cParse As Parser.ClsParser
        Private u As UserStrings.clsUserStrings
        Private fx As FFMPeg.clsFFMPeg
        Private lay As Layout.ClsLayout
        Private Processes As New List(Of Process)
        Private Places As New List(Of String)
        Private Outputs As New Dictionary(Of String, Integer)
        Public ActiveProcess As Integer
        Public StopCmd As Boolean
        Public LogFileOption As Integer
        Public LastWindowPosition As String = ""
        Public ProcessTitle As String = ""
        Public ProcessWindow As IntPtr
        Public ProcessId As Integer

        Public Sub New(cParsein As Parser.ClsParser, cAnalin As Analysis.clsAnalysis, uin As UserStrings.clsUserStrings)
            cParse = cParsein
            u = uin
        End Sub

        Public Sub SetCls(fxin As FFMPeg.clsFFMPeg, layin As Layout.ClsLayout)
            fx = fxin
            lay = layin
        End Sub

        Public Property ShowBatchWindow As Boolean
            Get
                Return bShowWindow
            End Get
            Set(value As Boolean)
                bShowWindow = value
            End Set
        End Property

        ''' <summary>
        ''' With LogFile on, the commands' output goes to PELDEVIO.log in the program's folder.
        ''' </summary>
        Public Sub SetupSource()
            sLogFile = ""
            If LogFileOption <> 0 Then sLogFile = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELDEVIO.log")
        End Sub

        ''' <summary>
        ''' Starts s through the shell: cmd.exe /c on Windows, /bin/sh -c elsewhere.
        ''' </summary>
        Public Shared Function StartCommand(s As String) As Process
            Dim p As New Process

            ' Grouped, the whole line's output goes to the log; in braces sh starts no subshell.
            If sLogFile <> "" Then s = IIf(Environment.OSVersion.Platform = PlatformID.Win32NT, "(" + s + ")", "{ " + s + vbLf + "}") + " >> """ + sLogFile + """ 2>&1"
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                p.StartInfo.FileName = "cmd.exe"
                p.StartInfo.Arguments = "/c " + s
            Else
                p.StartInfo.FileName = "/bin/sh"
                p.StartInfo.Arguments = "-c """ + s.Replace("\", "\\").Replace("""", "\""") + """"
            End If
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = Not bShowWindow
            p.Start()

            Return p
        End Function

        Public Function SendIt(bWait As Boolean, s As String) As Integer
            Dim p As Process

            Try
                p = StartCommand(s)
            Catch
                cParse.SetError("Unable to start " + s)
                Return 0
            End Try
            Processes.Add(p)
            Places.Add("")
            ' A command that cannot start ends at once; a moment is given for that to show.
            If bWait Then p.WaitForExit() Else p.WaitForExit(200)

            Return Processes.Count
        End Function

        Public Function CreateOutputStreamData(bWait As Boolean, s As String) As Integer
            Return SendIt(bWait, cParse.ReplaceProsigns(s))
        End Function

        ''' <summary>
        ''' Runs script nStream; a Process script is waited for. A command that ends at once, or
        ''' a Process script that fails, counts as not started and sets the error.
        ''' </summary>
        Public Function DoPlayScript(ByRef bConsole As Boolean, nStream As Integer) As Integer
            Dim s As String
            Dim n As Integer
            Dim bWait As Boolean

            fx.ActiveStream = nStream
            s = cParse.ReplaceProsigns(fx.StreamCommand)
            bWait = (fx.StreamFunction = "Process")
            bConsole = bShowWindow And Environment.OSVersion.Platform = PlatformID.Win32NT

            n = SendIt(bWait, s)
            If n > 0 Then
                If Processes(n - 1).HasExited AndAlso (Not bWait OrElse Processes(n - 1).ExitCode <> 0) Then
                    cParse.SetError("Unable to start " + s)
                    n = 0
                End If
            End If

            Return n
        End Function

        ''' <summary>
        ''' 0 while process n runs; 1 when it has ended, and for 0 or an unknown number.
        ''' </summary>
        Public Function CheckDone(n As Integer) As Integer
            If n < 1 Or n > Processes.Count Then Return 1
            If Processes(n - 1).HasExited Then Return 1

            Return 0
        End Function

        Public Sub SetOutputProcessIndex(nMain As Integer, nOutput As Integer, nSlot As Integer)
            Outputs(nMain & "," & nSlot) = nOutput
        End Sub

        ''' <summary>
        ''' Ends process n and the outputs linked to it; its place is kept in LastWindowPosition.
        ''' </summary>
        Public Sub DoStopBatchScript(n As Integer)
            Dim p As Process
            Dim r As Rectangle
            Dim sKey As String

            If n < 1 Or n > Processes.Count Then Exit Sub
            For Each sKey In New List(Of String)(Outputs.Keys)
                If Split(sKey, ",")(0) = CStr(n) Then
                    DoStopBatchScript(Outputs(sKey))
                    Outputs.Remove(sKey)
                End If
            Next

            p = Processes(n - 1)
            LastWindowPosition = Places(n - 1)
            If Not p.HasExited Then
                If p.MainWindowHandle <> IntPtr.Zero Then
                    If GetWindowRect(p.MainWindowHandle, r) Then
                        LastWindowPosition = r.X & "," & r.Y & "," & (r.Width - r.X) & "," & (r.Height - r.Y)
                    End If
                End If
                EndCommand(p)
            End If
        End Sub

        ''' <summary>
        ''' Ends a running command that StartCommand started; the shell's own children end with it.
        ''' </summary>
        Public Shared Sub EndCommand(p As Process)
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Shell("taskkill /T /F /PID " & p.Id, AppWinStyle.Hide, True)
            Else
                Shell("pkill -P " & p.Id, AppWinStyle.Hide, True)
            End If
            Try
                p.Kill()
            Catch
            End Try
        End Sub

        Public Sub StopAllProcesses()
            Dim n As Integer

            StopCmd = True
            For n = 1 To Processes.Count
                DoStopBatchScript(n)
            Next
        End Sub

        ''' <summary>
        ''' Keeps the title, window and id of process n for the output and analysis scripts. With
        ''' no window, the program's name stands for its title.
        ''' </summary>
        Public Sub SetProcessData(n As Integer)
            Dim p As Process

            ProcessTitle = ""
            ProcessWindow = IntPtr.Zero
            ProcessId = 0
            If n < 1 Or n > Processes.Count Then Exit Sub

            p = Processes(n - 1)
            Try
                p.Refresh()
                ProcessId = p.Id
                ProcessWindow = p.MainWindowHandle
                ProcessTitle = p.MainWindowTitle
                If ProcessWindow = IntPtr.Zero Then ProcessTitle = p.ProcessName
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Keeps sLoc "x,y,w,h" as the place of process n and moves its window there; returns the
        ''' window handle, 0 when it has none.
        ''' </summary>
        Public Function SetProcessLoc(n As Integer, sLoc As String) As Integer
            Dim p As Process
            Dim lx As cCode.LocationSet

            If n < 1 Or n > Processes.Count Then Return 0
            Places(n - 1) = sLoc
            p = Processes(n - 1)
            If p.HasExited Then Return 0
            If p.MainWindowHandle = IntPtr.Zero Then Return 0

            lx = cCode.ConvertStrToLocation(sLoc)
            If sLoc <> "" Then MoveWindow(p.MainWindowHandle, lx.pLoc.X, lx.pLoc.Y, lx.pSize.Width, lx.pSize.Height, True)

            Return p.MainWindowHandle
        End Function

        Public Sub SendKey(hWnd As Integer, nKey As Integer)
            PostMessage(hWnd, WM_CHAR, nKey, 0)
        End Sub

        ''' <summary>
        ''' Shows the description of the selected script (1) or user string (2), or the items of
        ''' the selected playlist (3).
        ''' </summary>
        Public Sub ShowHelp(n As Integer, lb As ListBox)
            Dim s As String = ""
            Dim sItem As String

            sItem = lb.SelectedItem
            If sItem = "" Then Exit Sub

            Select Case n
                Case 1
                    fx.ActiveStream = fx.GetStreamIndexbyName(Mid(sItem, InStr(sItem, " ") + 1))
                    s = fx.StreamDesc
                Case 2
                    s = u.GetUserStringDesc(Mid(sItem, InStr(sItem, ":") + 1))
                Case 3
                    lay.ActiveLayout = lay.GetLayoutIndexByName(sItem)
                    s = Join(lay.GetLayoutItems(), vbCrLf)
            End Select
            If s = "" Then s = "No Description Available for " + sItem

            cParse.MyMsgBox(s, "Help: " + sItem, MessageBoxButtons.OK)
        End Sub
    End Class
End Namespace

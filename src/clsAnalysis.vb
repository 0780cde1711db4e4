Namespace Global.Analysis

    ''' <summary>
    ''' Starts the analysis commands of a running script and ends them when the script ends.
    ''' </summary>
    Public Class clsAnalysis
        Private nDelay As Integer
        Private u As UserStrings.clsUserStrings
        Private cParse As Parser.ClsParser
        Private hAnalysisWindow As IntPtr

        ''' <summary>
        ''' sDelay is the AnalysisDelay setting: how many ms after the script the analysis starts.
        ''' </summary>
        Public Sub New(sDelay As String, uin As UserStrings.clsUserStrings, cParsein As Parser.ClsParser)
            nDelay = Val(sDelay)
            u = uin
            cParse = cParsein
        End Sub

        ''' <summary>
        ''' The window of the script that the analysis belongs to.
        ''' </summary>
        Public Sub SetAnalysisWindow(hWnd As IntPtr)
            hAnalysisWindow = hWnd
        End Sub

        ''' <summary>
        ''' sSet names user strings whose values are analysis commands. After the delay each is
        ''' started with its window at x,y, and all are ended when process id nProcess ends.
        ''' </summary>
        Public Sub StartAnalysisDLLSet(sSet As String, x As Integer, y As Integer, nProcess As Integer)
            Dim th As New Threading.Thread(Sub() RunAnalysisSet(sSet, x, y, nProcess))

            th.Start()
        End Sub

        Private Sub RunAnalysisSet(sSet As String, x As Integer, y As Integer, nProcess As Integer)
            Dim sa() As String
            Dim p As Process
            Dim pList As New List(Of Process)
            Dim r As Rectangle
            Dim n As Integer

            Threading.Thread.Sleep(nDelay)
            sa = Split(sSet, ",")
            For n = 0 To UBound(sa)
                If Not IsRunning(nProcess) Then Exit For
                Try
                    p = Play.clsPlay.StartCommand(cParse.ReplaceProsigns(u.GetSystemCommandByName(Trim(sa(n)))))
                    pList.Add(p)
                    p.WaitForExit(500)
                    If Not p.HasExited AndAlso p.MainWindowHandle <> IntPtr.Zero AndAlso Play.clsPlay.GetWindowRect(p.MainWindowHandle, r) Then
                        Play.clsPlay.MoveWindow(p.MainWindowHandle, x, y, r.Width - r.X, r.Height - r.Y, True)
                    End If
                Catch
                    cParse.SetError("Unable to start analysis " + sa(n))
                End Try
            Next

            Do While IsRunning(nProcess)
                Threading.Thread.Sleep(100)
            Loop
            For Each p In pList
                If Not p.HasExited Then Play.clsPlay.EndCommand(p)
            Next
        End Sub

        Private Function IsRunning(nProcess As Integer) As Boolean
            Try
                Return Not Process.GetProcessById(nProcess).HasExited
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace

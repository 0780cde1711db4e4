' Shows a named layout by starting one external process per layout item and embedding each process
' window in this form. The constructor resolves the layout index, and Load runs DoInit. DoInit
' first starts the layout's optional output stream, then starts, positions and reparents each item
' in order. The process numbers are kept in LayOutProcess and nLayoutScript. When the form closes,
' bStop halts any remaining work and DoCloseScripts stops every process it recorded.
Imports System.Windows.Forms

Public Class frmLayout
    Private cPlay As Play.clsPlay
    Private lay As Layout.ClsLayout
    Private fx As FFMPeg.clsFFMPeg
    Private cParse As Parser.ClsParser
    Private nWin As Integer
    Private nLayout As Integer
    ''' <summary>
    ''' Process numbers returned by DoShowLayout, one per layout item in item order; DoCloseScripts
    ''' stops each entry.
    ''' </summary>
    Private LayOutProcess() As Integer
    ''' <summary>
    ''' Process number of the layout's own output stream, or 0 when ProcessOutputCommand started
    ''' none.
    ''' </summary>
    Private nLayoutScript As Integer
    ''' <summary>
    ''' Raised by FormClosing; DoInit and DoShowLayout check it so nothing more is started or
    ''' reparented once closing begins.
    ''' </summary>
    Private bStop As Boolean

    ''' <summary>
    ''' Win32 call used by DoShowLayout to make a started process's window a child of this form.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr

    Public Sub New(ByVal cplayin As Play.clsPlay, ByVal layin As Layout.ClsLayout, ByVal fxin As FFMPeg.clsFFMPeg, ByVal cParsein As Parser.ClsParser, ByVal sLayout As String)
        MyBase.New
        InitializeComponent()
        cPlay = cplayin
        fx = fxin
        cParse = cParsein
        lay = layin
        nWin = 0
        ' GetLayoutItemSize takes the item number 1-based, so item 0 is asked for as 1.
        nLayout = lay.GetLayoutIndexByName(sLayout)
    End Sub

    Private Sub DoInit()
        Dim nItem As Integer
        Dim Item() As String = lay.GetLayoutItems
        ' Entries stay 0 for items that are never started, either because the loop stopped early
        ' or because the item had no command.
        ReDim LayOutProcess(UBound(Item))
        Visible = True
        bStop = False
        ' The layout's output stream starts before any item, and its $WINDOW$ placeholder is
        ' replaced by this form's caption.
        ProcessOutputCommand(lay.LayOutItemscript)
        Dim sLoc As String
        For nItem = 0 To UBound(Item)
            If bStop Then Exit For
            sLoc = lay.GetLayoutItemSize(nLayout, nItem + 1)
            LayOutProcess(nItem) = DoShowLayout(Item(nItem), sLoc)
        Next nItem
    End Sub
    Private Sub ProcessOutputCommand(ByVal sOutput As String)
        Dim nSemicolon As Integer
        Dim scmd As String
        nLayoutScript = 0
        If sOutput <> "" Then
            ' Chr(59) is a semicolon, and the text after the first one names the stream, so
            ' "x;Rec" selects stream "Rec"; without a semicolon nothing starts.
            nSemicolon = InStr(sOutput, Chr(59))
            If nSemicolon > 0 Then
                fx.ActiveStream = fx.GetStreamIndexbyName(Mid(sOutput, nSemicolon + 1, Len(sOutput) - nSemicolon))
                scmd = fx.StreamCommand
                scmd = scmd.Replace("$WINDOW$", Text)
                nLayoutScript = cPlay.CreateOutputStreamData(False, scmd)
            End If
        End If
    End Sub
    Private Function DoShowLayout(ByVal sItem As String, ByVal sLoc As String) As Integer
        Dim i As Integer
        Dim sOutput As String
        Dim nTab As Integer
        Dim nProcess As Integer
        Dim sItemName As String
        sOutput = ""
        sItemName = sItem
        ' An item with a tab carries its own command after the first tab. Otherwise the text after
        ' the first space names a stream whose command is used, so "1 Camera" looks up "Camera".
        nTab = InStr(sItemName, vbTab)
        If nTab > 0 Then
            sOutput = Mid(sItemName, nTab + 1, Len(sItemName) - nTab)
            If sOutput <> "" Then
                sItemName = ""
            End If
        Else
            i = InStr(sItemName, Chr(32))
            If i > 0 Then
                sItemName = Mid(sItemName, i + 1, Len(sItemName) - i)
            End If
            If sItemName <> "" Then
                fx.ActiveStream = fx.GetStreamIndexbyName(sItemName)
                sOutput = fx.StreamCommand
            End If
        End If
        sOutput = cParse.ReplaceProsigns(sOutput)
        ' An empty command starts nothing, and the function then returns 0.
        If sOutput <> "" Then
            nProcess = cPlay.SendIt(False, sOutput)
            If nProcess = 0 Then cParse.SetError("Unable to Start Process-" & sItemName)
            ' When an error is flagged the process is not positioned, but its number is still
            ' returned so DoCloseScripts can stop it.
            If cParse.HaveError Then
                cParse.OutputError("")
            Else
                cPlay.SetProcessData(nProcess)
                Dim hPlay = cPlay.SetProcessLoc(nProcess, sLoc)
                ' A positive window handle is made a child of this form unless closing has already
                ' begun.
                If bStop = False And hPlay > 0 Then
                    SetParent(CType(hPlay, IntPtr), Me.Handle)
                End If
            End If
            DoShowLayout = nProcess
        End If

    End Function

    Private Sub DoCloseScripts()
        Dim i As Integer
        If Not IsNothing(LayOutProcess) Then
            For i = 0 To UBound(LayOutProcess)
                cPlay.DoStopBatchScript(LayOutProcess(i))
            Next
        End If
        ' Resetting the array keeps the processes just stopped from being passed again to a later
        ' call.
        ReDim LayOutProcess(0)
        If nLayoutScript > 0 Then
            cPlay.DoStopBatchScript(nLayoutScript)
        End If
    End Sub

    Private Sub frmLayout_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' bStop is raised before the scripts are stopped, so DoInit and DoShowLayout stop
        ' launching and reparenting as soon as closing starts.
        bStop = True
        cCode.sParam = "Done"
        DoCloseScripts()
    End Sub

    Private Sub frmLayout_Load(sender As Object, e As EventArgs) Handles Me.Load
        DoInit()
    End Sub
End Class


<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's dialogs in turn, as a person would, and keeps what each one showed:
''' a message box gets the button named by the reply, an input box the reply as its text, a list
''' the items named in the reply (comma-joined; "" cancels, "?" asks Help with none picked); "close"
''' closes any of them.
''' </summary>
Public Class Dialogs
    Public Shared Shown As New List(Of String)
    Private Shared Replies As New Queue(Of String)
    Private Shared WithEvents tmAnswer As Timer
    Private Shared bBusy As Boolean

    ''' <summary>
    ''' Lays the shipped data files in the program's folder and gives a new main window.
    ''' </summary>
    Public Shared Function NewMain(Optional bShipped As Boolean = True) As PELDEVIO.frmMain
        Dim s As String

        For Each s In {"Scripts.xml", "UserStrings.xml", "Layouts.xml"}
            If bShipped Then IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", s), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, s), True)
        Next
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        PELDEVIO.My.MyProject.Forms.frmMain = Nothing
        PELDEVIO.My.MyProject.Forms.frmMain.Show()

        Return PELDEVIO.My.MyProject.Forms.frmMain
    End Function

    Public Shared Sub Answer(ParamArray sReplies() As String)
        Replies = New Queue(Of String)(sReplies)
        Shown.Clear()
        If IsNothing(tmAnswer) Then tmAnswer = New Timer With {.Interval = 20}
        tmAnswer.Start()
    End Sub

    ''' <summary>
    ''' Lets the program run until a dialog has shown s, for at most 20 seconds.
    ''' </summary>
    Public Shared Sub WaitFor(s As String)
        Dim d As Date = Now.AddSeconds(20)

        Do Until Said(s) Or Now > d
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(Said(s), s + " not in: " + String.Join(vbLf, Shown))
    End Sub

    ''' <summary>
    ''' Answers with what Answer gave, and waits for every reply to be used.
    ''' </summary>
    Public Shared Sub Run(a As Action, ParamArray sReplies() As String)
        Answer(sReplies)
        a()
        Assert.Equal(0, Replies.Count)
        Assert.False(Said("UNANSWERED"), String.Join(vbLf, Shown))
    End Sub

    ''' <summary>
    ''' Whether a process whose id a command wrote into sPidFile still runs (a zombie has ended).
    ''' </summary>
    Public Shared Function Running(sPidFile As String) As Boolean
        Dim sStat As String

        For Each s In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sPidFile))
            sStat = "/proc/" + s + "/stat"
            If IO.File.Exists(sStat) AndAlso InStr(IO.File.ReadAllText(sStat), ") Z ") = 0 Then Return True
        Next

        Return False
    End Function

    Public Shared Function Said(s As String) As Boolean
        Return Shown.Exists(Function(x) InStr(x, s) > 0)
    End Function

    Private Shared Sub tmAnswer_Tick(sender As Object, e As EventArgs) Handles tmAnswer.Tick
        Dim f As Form = Nothing
        Dim fo As Form
        Dim c As Control
        Dim s As String

        If bBusy Then Exit Sub
        For Each fo In Application.OpenForms
            If fo.Modal Then f = fo
        Next
        ' A list with nothing to pick closes by itself.
        If IsNothing(f) OrElse (TypeOf f Is PELDEVIO.frmListSelect AndAlso CType(f.Controls("lbData"), ListBox).Items.Count = 0) Then Exit Sub

        bBusy = True
        If Replies.Count = 0 Then
            Shown.Add("UNANSWERED " + f.Text)
            f.Close()
            bBusy = False
            Exit Sub
        End If
        s = Replies.Dequeue()
        If s = "close" Then
            Shown.Add(f.Text)
            f.Close()
        ElseIf TypeOf f Is PELDEVIO.frmListSelect Then
            Dim lb As ListBox = f.Controls("lbData")
            Shown.Add(f.Text + "|" + String.Join(",", lb.Items.Cast(Of String)) + "|" + String.Join(",", lb.SelectedItems.Cast(Of String)))
            If s <> "" Then lb.ClearSelected()
            For Each c2 In Split(s, ",")
                If lb.Items.Contains(c2) Then lb.SelectedItems.Add(c2)
            Next
            Button(f, IIf(s = "", "Cancel", IIf(s = "$", "Add Item", IIf(s = "?", "Help", "Select")))).PerformClick()
        Else
            Dim fi As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If IsNothing(fi) Then
                For Each c In f.Controls
                    If TypeOf c Is Label Then Shown.Add(f.Text + "|" + c.Text)
                Next
            Else
                Shown.Add(f.Text + "|" + fi.GetValue(f))
            End If
            For Each c In f.Controls
                If TypeOf c Is TextBox Then
                    c.Text = s
                    s = "OK"
                End If
            Next
            Button(f, s).PerformClick()
        End If
        bBusy = False
    End Sub

    Private Shared Function Button(f As Form, s As String) As Button
        Dim c As Control

        For Each c In f.Controls
            If TypeOf c Is Button And c.Text = s Then Return c
        Next

        Throw New Exception("No button " + s + " on " + f.Text)
    End Function
End Class

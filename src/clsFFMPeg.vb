Namespace Global.FFMPeg

    ''' <summary>
    ''' The named scripts, kept in Scripts.xml in the program's folder. The Stream properties
    ''' read and write the script that ActiveStream points at.
    ''' </summary>
    Public Class clsFFMPeg
        Private Const sFile = "Scripts.xml"
        ''' <summary>
        ''' Order matters: GetScriptItems(n) picks the n-th, so 1 is Play, 2 Process and 3 Output.
        ''' </summary>
        Private Const sTypes = "Play,Process,Output"
        Private cParse As Parser.ClsParser
        Private tb As DataTable
        ''' <summary>
        ''' -1 means no active script; Field then reads "" and ignores writes.
        ''' </summary>
        Private nActive As Integer = -1

        Public Sub New(cParsein As Parser.ClsParser, cPlayin As Play.clsPlay, cAnalin As Analysis.clsAnalysis, uin As UserStrings.clsUserStrings)
            cParse = cParsein
            ' Read once; changes stay in memory until SaveStreamData.
            tb = cCode.ReadDataFile(sFile)
        End Sub

        Public Property ActiveStream As Integer
            Get
                Return nActive
            End Get
            Set(value As Integer)
                nActive = value
            End Set
        End Property

        ''' <summary>
        ''' A field of the active script; "" when no script is active.
        ''' </summary>
        Private Property Field(sName As String) As String
            Get
                ' Checks the range on each read, so a stale or -1 index gives "" instead of an
                ' exception.
                If nActive < 0 Or nActive >= tb.Rows.Count Then Return ""
                Return tb.Rows(nActive)(sName).ToString
            End Get
            Set(value As String)
                ' A write with no active script is dropped silently.
                If nActive >= 0 And nActive < tb.Rows.Count Then tb.Rows(nActive)(sName) = value
            End Set
        End Property

        Public ReadOnly Property StreamCommand As String
            Get
                Return Field("Command")
            End Get
        End Property

        Public ReadOnly Property StreamFunction As String
            Get
                Return Field("Function")
            End Get
        End Property

        Public ReadOnly Property StreamDesc As String
            Get
                Return Field("Desc")
            End Get
        End Property

        Public Property StreamLocation As String
            Get
                Return Field("Location")
            End Get
            Set(value As String)
                Field("Location") = value
            End Set
        End Property

        Public ReadOnly Property StreamOutputCommand As String
            Get
                ' What the output list in EditScript returned for this script.
                Return Field("Output")
            End Get
        End Property

        Public ReadOnly Property AnalysisData As String
            Get
                ' The user string names typed in EditScript, comma-joined.
                Return Field("Analysis")
            End Get
        End Property

        Public Function GetStreamIndexbyName(sName As String) As Integer
            Dim n As Integer

            ' Starts at 0, unlike the layout lookup, and gives -1 for no match; with duplicate
            ' names the first row wins.
            For n = 0 To tb.Rows.Count - 1
                If tb.Rows(n)("Name") = sName Then Return n
            Next

            Return -1
        End Function

        Public Function GetScriptTypes() As String
            Return sTypes
        End Function

        ''' <summary>
        ''' "Function Name" of each script, comma-joined: all for n 0, else those of the n-th type.
        ''' </summary>
        Public Function GetScriptItems(n As Integer) As String
            Dim r As DataRow
            Dim s As String = ""
            Dim sType As String = ""

            ' n must be 0 to 3; a larger n fails in the indexing. Example: rows Play A and Output
            ' B give "Play A,Output B" for 0 and "Output B" for 3.
            If n > 0 Then sType = Split(sTypes, ",")(n - 1)
            For Each r In tb.Rows
                If sType = "" Or r("Function") = sType Then
                    ' The function comes first, so callers find the name after the first space.
                    s = s + IIf(s = "", "", ",") + r("Function") + " " + r("Name")
                End If
            Next

            Return s
        End Function

        ''' <summary>
        ''' Asks the name and then the fields of a new script; returns its name, "" when cancelled.
        ''' </summary>
        Public Function DoAddOutputSet(sProgram As String, sFunction As String) As String
            Dim s As String

            s = Trim(InputBox("Name of the new Script:", "Add Script"))
            If s = "" Then Return ""

            If GetStreamIndexbyName(s) >= 0 Then
                cParse.MyMsgBox("The name " + s + " is already used.", "User Message", MessageBoxButtons.OK)
                Return ""
            End If

            ' Clearing the active index makes EditScript build a new row.
            nActive = -1
            ' The command starts as the program followed by a space, ready for its arguments.
            Return EditScript(s, sFunction, sProgram + " ")
        End Function

        Public Function DoEditOutputSet(sShowType As String, sFunction As String, sName As String) As String
            ' The found script stays active after the edit.
            nActive = GetStreamIndexbyName(sName)
            If nActive < 0 Then Return ""

            Return EditScript(sName, sFunction, StreamCommand)
        End Function

        ''' <summary>
        ''' Asks each field of the active script, or of a new one when none is active. An empty
        ''' function or command cancels.
        ''' </summary>
        Private Function EditScript(sName As String, sFunction As String, sCommand As String) As String
            Dim r As DataRow
            Dim sOutputs As String = ""
            Dim n As Integer

            ' A new row stays detached until it is added at the end, so cancelling leaves the
            ' table unchanged.
            If nActive < 0 Then r = tb.NewRow Else r = tb.Rows(nActive)

            sFunction = My.Forms.frmMain.GetListData(False, sTypes, sFunction, "Function of " + sName, True)
            ' An answer starting with "$" cancels like an empty one, as no function in sTypes
            ' starts with it.
            If sFunction = "" Or Mid(sFunction, 1, 1) = "$" Then Return ""
            sCommand = InputBox("Command:", sName, sCommand)
            ' Up to here nothing is written to the row, so both cancels leave an existing script
            ' unchanged.
            If sCommand = "" Then Return ""

            r("Name") = sName
            r("Function") = sFunction
            r("Command") = sCommand
            r("Desc") = InputBox("Description:", sName, r("Desc").ToString)
            r("Location") = InputBox("Place x,y,w,h:", sName, r("Location").ToString)

            ' Offers every other Output script as "Name:Desc", tab-separated, so a script cannot
            ' list itself; ";" in descriptions becomes ",".
            For n = 0 To tb.Rows.Count - 1
                If tb.Rows(n)("Function") = "Output" And tb.Rows(n)("Name") <> sName Then
                    sOutputs = sOutputs + tb.Rows(n)("Name") + ":" + tb.Rows(n)("Desc").ToString.Replace(";", ",") + vbTab
                End If
            Next
            r("Output") = My.Forms.frmMain.GetListData(True, sOutputs, r("Output").ToString, "Output Scripts of " + sName, False, vbTab)
            r("Analysis") = InputBox("Analysis User Strings, comma-joined:", sName, r("Analysis").ToString)

            ' Added last, so its index is Count - 1 and it becomes the active script.
            If nActive < 0 Then
                tb.Rows.Add(r)
                nActive = tb.Rows.Count - 1
            End If

            Return sName
        End Function

        Public Function DoDeleteOutputSet(sName As String) As Boolean
            Dim n As Integer = GetStreamIndexbyName(sName)

            If n < 0 Then Return False
            If cParse.MyMsgBox("Delete Script " + sName + "?", "User Message", MessageBoxButtons.YesNo) = DialogResult.No Then Return False

            ' Later rows move down one index, so the active index is cleared rather than left
            ' pointing at another script.
            tb.Rows.RemoveAt(n)
            nActive = -1

            Return True
        End Function

        Public Function SaveStreamData() As Boolean
            ' False when the write throws.
            Return cCode.SaveDataFile(tb, sFile)
        End Function
    End Class
End Namespace

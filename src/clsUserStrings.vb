Namespace Global.UserStrings

    ''' <summary>
    ''' The user strings and the program's settings (type "System"), kept in UserStrings.xml in
    ''' the program's folder.
    ''' </summary>
    Public Class clsUserStrings
        Private Const sFile = "UserStrings.xml"
        Private cParse As Parser.ClsParser
        Private fx As FFMPeg.clsFFMPeg
        ''' <summary>
        ''' Columns in the order Name, Type, Value, Desc, which the positional add in
        ''' UpdateSystemStringItem relies on.
        ''' </summary>
        Private tb As DataTable
        ''' <summary>
        ''' Each add, edit and delete call clears it first and sets it only when the table changed.
        ''' </summary>
        Private bUpdated As Boolean

        Public Sub New(cParsein As Parser.ClsParser)
            cParse = cParsein
            ' Read once; changes stay in memory until SaveUserStringData.
            tb = cCode.ReadDataFile(sFile)
        End Sub

        Public Sub SetFX(fxin As FFMPeg.clsFFMPeg)
            fx = fxin
        End Sub

        Public ReadOnly Property StringUpdated As Boolean
            Get
                Return bUpdated
            End Get
        End Property

        Private Function FindString(sName As String) As DataRow
            Dim r As DataRow

            ' Searches every type, System included; the first row with the name wins, Nothing when
            ' none.
            For Each r In tb.Rows
                If r("Name") = sName Then Return r
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' The value of the string named sName, of any type; "" when there is none.
        ''' </summary>
        Public Function GetSystemCommandByName(sName As String) As String
            Dim r As DataRow = FindString(sName)

            If IsNothing(r) Then Return ""
            ' Any type matches, so a setting and a user string both serve as $Name$ values for the
            ' parser.
            Return r("Value").ToString
        End Function

        Public Function GetUserStringDesc(sName As String) As String
            Dim r As DataRow = FindString(sName)

            If IsNothing(r) Then Return ""
            Return r("Desc").ToString
        End Function

        ''' <summary>
        ''' Adds or sets a System string; bSave writes the file at once.
        ''' </summary>
        Public Sub UpdateSystemStringItem(sName As String, sValue As String, bSave As Boolean, sDesc As String)
            Dim r As DataRow = FindString(sName)

            ' An existing row of any type is reused and keeps its type; a new one gets type System
            ' with empty value and description.
            If IsNothing(r) Then
                r = tb.Rows.Add(sName, "System", "", "")
            End If
            r("Value") = sValue
            ' An empty sDesc keeps the old description.
            If sDesc <> "" Then r("Desc") = sDesc
            ' Without bSave the change waits for SaveUserStringData.
            If bSave Then SaveUserStringData()
        End Sub

        ''' <summary>
        ''' The types of the user strings, comma-joined; "User" while there are none.
        ''' </summary>
        Public Function GetUserStringTypes() As String
            Dim r As DataRow
            Dim s As String = ""

            For Each r In tb.Rows
                ' The types are wrapped in commas so only whole types match: with s "Audio,Video",
                ' type "Vid" looks for ",Vid," in ",Audio,Video," and is added.
                If r("Type") <> "System" And InStr("," + s + ",", "," + r("Type") + ",") = 0 Then
                    s = s + IIf(s = "", "", ",") + r("Type")
                End If
            Next
            ' Gives the type dialog at least one choice.
            If s = "" Then s = "User"

            Return s
        End Function

        ''' <summary>
        ''' "Type:Name" of each user string, comma-joined.
        ''' </summary>
        Public Function GetUserStringItems() As String
            Dim r As DataRow
            Dim s As String = ""

            For Each r In tb.Rows
                If r("Type") <> "System" Then
                    ' DoEditUserString and DoDeleteUserString split this form at the first ":".
                    s = s + IIf(s = "", "", ",") + r("Type") + ":" + r("Name")
                End If
            Next

            Return s
        End Function

        Public Sub DoAddUserString(sType As String)
            Dim s As String

            bUpdated = False
            s = Trim(InputBox("Name of the new User String:", "Add User String"))
            If s = "" Then Exit Sub

            ' The name must be free across all types, System included.
            If Not IsNothing(FindString(s)) Then
                cParse.MyMsgBox("The name " + s + " is already used.", "User Message", MessageBoxButtons.OK)
            Else
                DoEditUserString(True, sType + ":" + s)
            End If
        End Sub

        ''' <summary>
        ''' sItem is "Type:Name". Asks the type, the value and the description; bNew adds the
        ''' string. Returns False when cancelled.
        ''' </summary>
        Public Function DoEditUserString(bNew As Boolean, sItem As String) As Boolean
            Dim sa() As String
            Dim r As DataRow
            Dim sType As String
            Dim sValue As String

            bUpdated = False
            ' Split at the first ":" only, so a name may hold colons; with no colon the call
            ' returns False.
            sa = Split(sItem, ":", 2)
            If UBound(sa) < 1 Then Return False
            ' Looked up by name alone; the type part only preselects the dialog.
            r = FindString(sa(1))
            If Not bNew And IsNothing(r) Then Return False

            sType = My.Forms.frmMain.GetListData(False, GetUserStringTypes(), sa(0), "User String Type", True, ",", True)
            ' "$" asks for a new type, "$Type" to change the name of that one.
            If Mid(sType, 1, 1) = "$" Then
                sType = Trim(InputBox("Type:", "User String Type", Mid(sType, 2)))
            End If
            If sType = "" Then Return False

            ' A new row is detached, so its Value and Desc start empty and the table is untouched
            ' until it is added at the end.
            If bNew Then r = tb.NewRow
            sValue = InputBox("Value of " + sa(1) + ":", "User String", r("Value").ToString)
            ' Nothing is written before this, so a cancel leaves an existing string as it was.
            If sValue = "" Then Return False

            r("Name") = sa(1)
            r("Type") = sType
            r("Value") = sValue
            ' A cancelled description is stored as empty.
            r("Desc") = InputBox("Description of " + sa(1) + ":", "User String", r("Desc").ToString)
            If bNew Then tb.Rows.Add(r)
            bUpdated = True

            Return True
        End Function

        Public Sub DoDeleteUserString(sItem As String)
            Dim sa() As String
            Dim r As DataRow

            bUpdated = False
            sa = Split(sItem, ":", 2)
            ' The last part is the name, so both "Video:Cam1" and "Cam1" find Cam1, a System
            ' string included.
            r = FindString(sa(UBound(sa)))
            If IsNothing(r) Then Exit Sub

            If cParse.MyMsgBox("Delete User String " + sItem + "?", "User Message", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' Only a Yes removes the row and sets bUpdated.
                tb.Rows.Remove(r)
                bUpdated = True
            End If
        End Sub

        Public Function SaveUserStringData() As Boolean
            ' False when the write throws.
            Return cCode.SaveDataFile(tb, sFile)
        End Function
    End Class
End Namespace

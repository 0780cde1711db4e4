Namespace Global.Layout

    ''' <summary>
    ''' The playlists and layouts, kept in Layouts.xml in the program's folder. Row 0 is a
    ''' placeholder that is never run, edited or deleted.
    ''' </summary>
    Public Class ClsLayout
        Private Const sFile = "Layouts.xml"
        Private fx As FFMPeg.clsFFMPeg
        Private cParse As Parser.ClsParser
        Private tb As DataTable
        ''' <summary>
        ''' Row read by GetLayoutItems, LayOutItemscript and IsLayoutPlayList; an index outside the
        ''' table gives them empty fields.
        ''' </summary>
        Public ActiveLayout As Integer

        Public Sub New(fxin As FFMPeg.clsFFMPeg, cParsein As Parser.ClsParser, cPlayin As Play.clsPlay)
            fx = fxin
            cParse = cParsein
            ' Read once; changes stay in memory until SaveLayouts.
            tb = cCode.ReadDataFile(sFile)
        End Sub

        Public Function GetLayouts() As String
            Dim r As DataRow
            Dim s As String = ""

            For Each r In tb.Rows
                ' Every row, row 0 included, in table order.
                s = s + IIf(s = "", "", ",") + r("Name")
            Next

            Return s
        End Function

        ''' <summary>
        ''' The index of the entry sName; 0 when there is none.
        ''' </summary>
        Public Function GetLayoutIndexByName(sName As String) As Integer
            Dim n As Integer

            ' Starts at 1, so row 0 never matches; EditLayout checks its name apart.
            For n = 1 To tb.Rows.Count - 1
                If tb.Rows(n)("Name") = sName Then Return n
            Next

            Return 0
        End Function

        Private Function GetField(n As Integer, sName As String) As String
            ' An index out of range, such as -1, gives "" instead of an exception.
            If n < 0 Or n >= tb.Rows.Count Then Return ""
            Return tb.Rows(n)(sName).ToString
        End Function

        ''' <summary>
        ''' The items of the active entry: "Script Name" or "Name&lt;TAB&gt;command".
        ''' </summary>
        Public Function GetLayoutItems() As String()
            ' An empty field still yields one empty element, not an empty array.
            Return Split(GetField(ActiveLayout, "Items"), "$$")
        End Function

        Public ReadOnly Property LayOutItemscript As String
            Get
                Return GetField(ActiveLayout, "ItemScript")
            End Get
        End Property

        Public Function GetLayoutLocationStr(n As Integer) As String
            Return GetField(n, "Location")
        End Function

        ''' <summary>
        ''' The "x,y,w,h" of item nItem (1-based) of entry n; "" when it has none.
        ''' </summary>
        Public Function GetLayoutItemSize(n As Integer, nItem As Integer) As String
            Dim sa() As String = Split(GetField(n, "Sizes"), ";")

            ' Sizes match items by position: with "0,0,640,360;640,0,640,360", item 2 gives
            ' "640,0,640,360" and item 3 gives "".
            If nItem < 1 Or nItem > UBound(sa) + 1 Then Return ""
            Return sa(nItem - 1)
        End Function

        Public Function IsLayoutPlayList() As Boolean
            ' Only the exact text "False" marks a layout, so an empty field counts as a playlist.
            Return GetField(ActiveLayout, "PlayList") <> "False"
        End Function

        ''' <summary>
        ''' Asks the fields of entry sName, or of a new one when sName is "". Returns the name, ""
        ''' when cancelled.
        ''' </summary>
        Public Function EditLayout(bLayout As Boolean, sName As String) As String
            Dim r As DataRow
            Dim sItems As String
            Dim sa() As String
            Dim s As String
            Dim n As Integer

            If sName = "" Then
                sName = Trim(InputBox("Name of the new Playlist or Layout:", "Add Playlist"))
                If sName = "" Then Return ""
                ' Row 0's name is refused too.
                If GetLayoutIndexByName(sName) > 0 Or sName = tb.Rows(0)("Name") Then
                    cParse.MyMsgBox("The name " + sName + " is already used.", "User Message", MessageBoxButtons.OK)
                    Return ""
                End If
                ' One row per entry; this class uses its columns Name, PlayList, Items, Sizes,
                ' ItemScript and Location.
                r = tb.NewRow
                r("Name") = sName
                If Not bLayout Then
                    ' A caller passing bLayout True gets a layout without being asked.
                    bLayout = (cParse.MyMsgBox("Show the items of " + sName + " side by side as a Layout? No makes a Playlist that runs them in turn.", "User Message", MessageBoxButtons.YesNo) = DialogResult.Yes)
                End If
                r("PlayList") = CStr(Not bLayout)
            Else
                n = GetLayoutIndexByName(sName)
                If n = 0 Then Return ""
                r = tb.Rows(n)
                bLayout = (r("PlayList") = "False")
            End If

            ' The dialog uses commas, so the "$$" separators are swapped around it; an empty
            ' answer returns before the row is changed.
            sItems = My.Forms.frmMain.GetListData(True, fx.GetScriptItems(0), Replace(r("Items").ToString, "$$", ","), "Items of " + sName, True)
            If sItems = "" Then Return ""
            sItems = Replace(sItems, ",", "$$")

            s = ""
            If bLayout Then
                sa = Split(sItems, "$$")
                For n = 0 To UBound(sa)
                    ' A new row's IndexOf is -1, so its defaults are empty; an existing row's
                    ' default is the old size at the same position.
                    s = s + IIf(n = 0, "", ";") + InputBox("Place x,y,w,h of " + sa(n) + ":", sName, GetLayoutItemSize(tb.Rows.IndexOf(r), n + 1))
                Next
            End If
            r("Items") = sItems
            r("Sizes") = s

            ' The item script is stored as "Output;Name".
            s = My.Forms.frmMain.GetListData(False, fx.GetScriptItems(3), Replace(r("ItemScript").ToString, ";", " "), "Item Script of " + sName + " (Cancel: none)", True)
            ' Only the first space becomes ";": "Output My Cam" is stored as "Output;My Cam".
            r("ItemScript") = Replace(s, " ", ";", 1, 1)
            r("Location") = InputBox("Place x,y,w,h:", sName, r("Location").ToString)
            ' A new row joins the table only here, so a cancelled add leaves it unchanged.
            If r.RowState = DataRowState.Detached Then tb.Rows.Add(r)

            Return sName
        End Function

        Public Sub DeleteLayoutItem(n As Integer)
            ' Row 0 cannot be removed; later rows move down one index, so a held index such as
            ' ActiveLayout then names the next row.
            If n > 0 And n < tb.Rows.Count Then tb.Rows.RemoveAt(n)
        End Sub

        Public Function SaveLayouts() As Boolean
            ' False when the write throws.
            Return cCode.SaveDataFile(tb, sFile)
        End Function
    End Class
End Namespace

' Shows a list picker that is configured through cCode.sParam and answers back through the same
' field. On load, DoInit splits the request into mode, definition flag, separator, preselection,
' title, items and an add/edit flag, then fills the list box. Every exit writes the answer into
' cCode.sParam: comma-joined items, one item, "" on cancel, or "$" plus an optional item from Add
' or Edit. bbnSave.Enabled doubles as a changed-selection flag that FormClosing checks before it
' lets the window close unconfirmed.
Imports System.Windows.Forms

Public Class frmListSelect
    ''' <summary>
    ''' Definition text for each list position, or "" when an item has none.
    ''' </summary>
    Private sDefine() As String
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub DoInit()

        Dim sArray() As String
        Dim nArray As Integer
        Dim bShowDefine As Boolean
        Dim sItem As String

        If cCode.sParam <> "" Then
            ' The request needs at least seven semicolon fields. For example,
            ' "1;;,;B;Pick;A:first,B,C;" gives multi-select, definitions on, separator ",",
            ' preselected B, title Pick, items A (defined as "first"), B and C, and Add/Edit
            ' hidden.
            sArray = Split(cCode.sParam, Chr(59))
            ' Closing the window without Select or Cancel answers "" too.
            cCode.sParam = ""
            If sArray(0) = "1" Then
                lbData.SelectionMode = SelectionMode.MultiSimple
            Else
                lbData.SelectionMode = SelectionMode.One
            End If
            ' Any non-empty second field turns off definition splitting, so colons stay in the
            ' item text.
            Dim bNoDefine As Boolean = sArray(1) <> ""
            Dim sSeparator As String = sArray(2)
            Dim sSelected As String = sArray(3)
            Me.Text = sArray(4)
            bbnAdd.Visible = sArray(6) <> ""
            bbnEdit.Visible = sArray(6) <> ""
            sArray = Split(sArray(5), sSeparator)
            lbData.Items.Clear()
            ' sDefine is indexed by list position, as DoDefine reads it; empty parts add no item.
            ReDim sDefine(UBound(sArray))
            bShowDefine = False
            For nArray = 0 To UBound(sArray)
                sItem = sArray(nArray)
                If sItem <> "" Then
                    ' Chr(58) is a colon; the item name is the text before the first one, and its
                    ' definition is the text after it.
                    Dim nColon As Integer = InStr(sItem, Chr(58))
                    If (nColon > 0) And (bNoDefine = False) Then
                        sDefine(lbData.Items.Count) = Mid(sItem, nColon + 1, Len(sItem) - nColon)
                        sItem = Mid(sItem, 1, nColon - 1)
                        bShowDefine = True
                    Else
                        sDefine(lbData.Items.Count) = ""
                    End If
                    lbData.Items.Add(sItem)
                    ' Preselection is a substring test, so an item is selected whenever its text
                    ' appears anywhere in the preselection field.
                    If InStr(sSelected, sItem) > 0 Then
                        lbData.SelectedItems.Add(sItem)
                    End If
                End If
            Next
            bbnDefine.Visible = bShowDefine
            ' A request with no non-empty items closes at once and answers "".
            If lbData.Items.Count = 0 Then
                cCode.sParam = ""
                bbnSave.Enabled = False
                DoExit()
            End If
        Else
            DoExit()
        End If
        ' Preselecting items fires SelectedIndexChanged, which enables bbnSave, so it is cleared
        ' here so the load is not counted as a change.
        bbnSave.Enabled = False
    End Sub

    Private Sub DoExit()
        Me.Close()
    End Sub
    Private Sub DoSelect()
        Dim i As Integer
        If lbData.SelectionMode = SelectionMode.MultiSimple Then
            cCode.sParam = ""
            ' Selected items are joined with commas and the trailing comma is then removed, so
            ' choosing A and C answers "A,C".
            For i = 0 To lbData.SelectedItems.Count - 1
                cCode.sParam = cCode.sParam + lbData.SelectedItems(i) + ","
            Next
            If cCode.sParam <> "" Then cCode.sParam = Mid(cCode.sParam, 1, Len(cCode.sParam) - 1)
        Else
            cCode.sParam = lbData.SelectedItem
        End If
        ' Clearing the change flag lets FormClosing close without asking.
        bbnSave.Enabled = False
        DoExit()
    End Sub

    Private Sub DoDefine()
        ' In multi-select mode SelectedIndex is the first selected position; bbnDefine_Click only
        ' calls this when it is 0 or more.
        Dim sMessage As String = sDefine(lbData.SelectedIndex)
        If sMessage = "" Then sMessage = "No Definition Available for " + lbData.SelectedItem

        MsgBox(sMessage, MsgBoxStyle.OkOnly, "Definition of " + lbData.SelectedItem)
    End Sub
    Private Sub bbnSave_Click(sender As Object, e As EventArgs) Handles bbnSave.Click
        DoSelect()
    End Sub

    Private Sub frmListSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DoInit()
    End Sub

    Private Sub frmListSelect_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when the selection changed after loading and was not yet
        ' accepted.
        If bbnSave.Enabled Then
            If MsgBox("Do You wish to Exit and Lose Changes?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub lbData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbData.SelectedIndexChanged
        bbnSave.Enabled = True
        bbnEdit.Enabled = True
    End Sub

    Private Sub bbnCancel_Click(sender As Object, e As EventArgs) Handles bbnCancel.Click
        cCode.sParam = ""
        DoExit()
    End Sub

    Private Sub bbnDefine_Click(sender As Object, e As EventArgs) Handles bbnDefine.Click
        If lbData.SelectedIndex >= 0 Then DoDefine()
    End Sub

    Private Sub lbData_DoubleClick(sender As Object, e As EventArgs) Handles lbData.DoubleClick
        ' A double-click accepts the item only in single-select mode; in multi-select mode it only
        ' toggles the selection.
        If lbData.SelectionMode = SelectionMode.One Then DoSelect()
    End Sub

    Private Sub bbnAdd_Click(sender As Object, e As EventArgs) Handles bbnAdd.Click
        ' A lone "$" is the Add answer, and Edit answers "$" followed by the selected item.
        cCode.sParam = "$"
        DoExit()
    End Sub

    Private Sub bbnEdit_Click(sender As Object, e As EventArgs) Handles bbnEdit.Click

        cCode.sParam = "$" + lbData.SelectedItem
        DoExit()
    End Sub
End Class

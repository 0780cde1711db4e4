Namespace Global.Parser

    ''' <summary>
    ''' Messages to the user, the error kept until it is shown, and the user strings put into
    ''' commands.
    ''' </summary>
    Public Class ClsParser
        Private sError As String = ""
        Private u As UserStrings.clsUserStrings

        Public Function MyMsgBox(s As String, sCaption As String, nButtons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(s, sCaption, nButtons)
        End Function

        Public Sub SetError(s As String)
            sError = s
        End Sub

        Public Function HaveError() As Boolean
            Return sError <> ""
        End Function

        ''' <summary>
        ''' Shows the kept error, or s when none is kept, and clears the error.
        ''' </summary>
        Public Sub OutputError(s As String)
            If sError <> "" Then s = sError
            sError = ""
            If s <> "" Then MyMsgBox(s, "Error", MessageBoxButtons.OK)
        End Sub

        Public Sub SetInp(uin As UserStrings.clsUserStrings, cPlayin As Play.clsPlay)
            u = uin
        End Sub

        ''' <summary>
        ''' Each $Name$ whose Name is a user string becomes its value. Any other $...$, such as
        ''' $WINDOW$, stays for the caller to replace.
        ''' </summary>
        Public Function ReplaceProsigns(s As String) As String
            Dim n As Integer
            Dim i As Integer
            Dim sValue As String

            If IsNothing(u) Then Return s
            n = InStr(s, "$")
            Do While n > 0
                i = InStr(n + 1, s, "$")
                If i = 0 Then Exit Do
                sValue = u.GetSystemCommandByName(Mid(s, n + 1, i - n - 1))
                If sValue <> "" Then
                    s = Mid(s, 1, n - 1) + sValue + Mid(s, i + 1)
                    n = InStr(n + Len(sValue), s, "$")
                Else
                    ' The closing "$" may open the next name.
                    n = i
                End If
            Loop

            Return s
        End Function
    End Class
End Namespace

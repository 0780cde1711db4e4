''' <summary>
''' State the forms share: the request and the answer of the modal dialogs, and which kinds of
''' data have changes that Save has to write.
''' </summary>
Module cCode
    Public sParam As String = ""
    Public Const noDataTypes = 6
    Private bUpdated(noDataTypes - 1) As Boolean

    Public Structure LocationSet
        Dim pLoc As Point
        Dim pSize As Size
    End Structure

    Public Sub SetDataTypeUpdate(n As Integer)
        bUpdated(n) = True
    End Sub

    Public Function IsDataTypeUpdated(n As Integer) As Boolean
        Return bUpdated(n)
    End Function

    ''' <summary>
    ''' "x,y,w,h" gives the place and the size; a missing part is 0.
    ''' </summary>
    Public Function Convertlocationtostr(s As String) As LocationSet
        Dim lx As LocationSet
        Dim sa() As String

        sa = Split(s + ",,,", ",")
        lx.pLoc = New Point(Val(sa(0)), Val(sa(1)))
        lx.pSize = New Size(Val(sa(2)), Val(sa(3)))

        Return lx
    End Function
End Module

''' <summary>
''' State the forms share: the request and the answer of the modal dialogs, and which kinds of
''' data have changes that Save has to write; and the data files.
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
    Public Function ConvertStrToLocation(s As String) As LocationSet
        Dim lx As LocationSet
        Dim sa() As String

        sa = Split(s + ",,,", ",")
        lx.pLoc = New Point(Val(sa(0)), Val(sa(1)))
        lx.pSize = New Size(Val(sa(2)), Val(sa(3)))

        Return lx
    End Function

    ''' <summary>
    ''' The table of data file sFile in the program's folder, read with its schema.
    ''' </summary>
    Public Function ReadDataFile(sFile As String) As DataTable
        Dim ds As New DataSet

        ds.ReadXml(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFile))
        Return ds.Tables(0)
    End Function

    Public Function SaveDataFile(tb As DataTable, sFile As String) As Boolean
        Try
            tb.DataSet.WriteXml(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFile), XmlWriteMode.WriteSchema)
            Return True
        Catch
            Return False
        End Try
    End Function
End Module

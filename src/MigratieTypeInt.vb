''' <summary>
''' Supplies the SQL INT type text for a migration column through IDataType.getQuery.
''' </summary>
Public Class MigratieTypeInt
    Implements IDataType

    Private _query As String
    Public Sub New(Optional ByVal iLengte As Integer = -1)
        ' A negative length, including the default -1, gives plain INT, while 11 gives INT(11).
        If iLengte < 0 Then
            _query = "INT"
        Else
            _query = "INT(" & iLengte & ")"
        End If
    End Sub
    Public Function getQuery() As String Implements IDataType.getQuery
        Return _query
    End Function
End Class

''' <summary>
''' Supplies the NVARCHAR type text for a migration column, with a default length of 255.
''' </summary>
Public Class MigratieTypeNVarchar
    Implements IDataType

    Private _query As String
    Public Sub New(Optional ByVal iLengte As Integer = 255)
        ' A length of 50 yields NVARCHAR(50).
        _query = "NVARCHAR(" & iLengte & ")"
    End Sub
    Public Function getQuery() As String Implements IDataType.getQuery
        Return _query
    End Function
End Class

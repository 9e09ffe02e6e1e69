Public Interface IDataType

    Function getQuery() As String

End Interface

''' <summary>
''' Each migration step returns its text from up.
''' </summary>
Public Interface IMigratieVersie
    Function up() As String
End Interface

''' <summary>
''' Exception for aflevermoment controller errors, putting the given label on a new line after a
''' fixed prefix.
''' </summary>
Public Class ExAflevermomentFout
    Inherits Exception

    Public Sub New(ByVal iLabel As String)
        MyBase.New("Fout bij aflevermoment controller: " & vbNewLine & iLabel)
    End Sub
End Class

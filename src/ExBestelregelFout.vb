''' <summary>
''' Exception for bestelregel controller errors, putting the given label on a new line after a fixed
''' prefix.
''' </summary>
Public Class ExBestelregelFout
    Inherits Exception

    Public Sub New(ByVal iLabel As String)
        MyBase.New("Fout bij bestelregel controller: " & vbNewLine & iLabel)
    End Sub
End Class

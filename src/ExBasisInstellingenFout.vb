''' <summary>
''' Exception for a failure to save the basis settings, putting the given label on a new line after
''' a fixed prefix.
''' </summary>
Public Class ExBasisInstellingenFout
    Inherits Exception

    Public Sub New(ByVal iLabel As String)
        MyBase.New("Fout bij opslaan basis instellingen: " & vbNewLine & iLabel)
    End Sub
End Class

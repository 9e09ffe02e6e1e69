''' <summary>
''' Exception with a fixed message that the manager classes throw from pSessie when no Database has
''' been set.
''' </summary>
Public Class ExDbInitialisatie
    Inherits Exception

    Public Sub New()
        MyBase.New("Fout bij het initialiseren van de database!")
    End Sub
End Class

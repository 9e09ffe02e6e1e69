''' <summary>
''' Exception with a fixed message for a failed database migration.
''' </summary>
Public Class ExDbMigratie
    Inherits Exception

    Public Sub New()
        MyBase.New("Fout bij het migreren van de database!")
    End Sub
End Class

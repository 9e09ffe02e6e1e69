''' <summary>
''' Exception for a failure to open the database that keeps the caught exception in pFoutOpgevangen
''' alongside a fixed message.
''' </summary>
Public Class ExDbOpenen
    Inherits Exception

    Private _foutOpgevangen As Exception
    ReadOnly Property pFoutOpgevangen() As Exception
        Get
            Return _foutOpgevangen
        End Get
    End Property

    Public Sub New(ByVal iFoutOpgevangen As Exception)
        MyBase.New("Fout bij het openen van de database!")
        _foutOpgevangen = iFoutOpgevangen
    End Sub
End Class

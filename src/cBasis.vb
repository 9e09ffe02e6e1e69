''' <summary>
''' Klasse voor het beheren van de algemene instellingen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("177CC8C5-C16C-4D28-8631-55B3A6EFD2E7", "AD6065F0-D08E-44B4-9EB5-8D3C396BE948", "33EF5899-C03B-4862-9DAD-A6C17D474683")> _
Public Class cBasis
#Region "COM"
    Private _database As Database
    Public Sub setDatabase(ByRef iDatabase As Database)
        _database = iDatabase
    End Sub
    Private ReadOnly Property pSessie() As NHibernate.ISession
        Get
            If _database Is Nothing Then
                Throw New ExDbInitialisatie()
            End If
            Return _database.pSessie
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    Public Sub New(ByRef iDatabase As Database)
        _database = iDatabase
    End Sub

    ''' <summary>
    ''' Vraagt alle basisinstellingen op.
    ''' </summary>
    ''' <returns>De basisinstellingen.</returns>
    Public Function getBasis() As Basis
        Dim ret As Basis = Nothing

        ' Haal een ongewijzigd exemplaar van Basis
        ret = pSessie.Get(Of Basis)(1)

        Return ret
    End Function

    ''' <summary>
    ''' Bewaar de basisinstellingen in de database.
    ''' </summary>
    ''' <param name="iBasis">Basisinstellingen</param>
    Public Function put(ByVal iBasis As Basis) As Boolean
        Dim ret As Boolean = False

        ' Is er een basis meegegeven?
        If iBasis Is Nothing Then
            Throw New ExBasisInstellingenFout("Geen basis instellingen opgegeven!")
        End If

        ' Zorgen dat het id niet wordt gewijzigd
        iBasis.pId = 1

        ' Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Bewaar editen
            pSessie.SaveOrUpdate(iBasis)

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

End Class

''' <summary>
''' Klasse voor het beheren van aflever adressen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("E864FFD1-4CA0-4EDD-ABEF-5D839F06E3E0", "85BDAF5A-765D-4002-BB12-B9947A746681", "AC6AA3B0-F960-4058-8115-284E9CCDE744")> _
Public Class cAfleveradresProfiel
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

    Public Sub New()
    End Sub
    Public Sub New(ByRef iDatabase As Database)
        _database = iDatabase
    End Sub
#End Region


    ''' <summary>
    ''' Vraagt een afleveradresprofiel op voor een id.
    ''' </summary>
    ''' <param name="iId">Id van het afleveradresprofiel.</param>
    ''' <returns>Het afleveradresprofiel of Nothing.</returns>
    Public Function getById(ByVal iId As Integer) As AfleveradresProfiel
        Dim ret As AfleveradresProfiel = Nothing
        ret = pSessie.Get(Of AfleveradresProfiel)(iId)
        Return ret
    End Function

    ''' <summary>
    ''' Bewaar een afleveradresprofiel (toevoegen of bijwerken) in de database.
    ''' </summary>
    ''' <param name="iAfleveradresProfiel">Het af te leveren profiel.</param>
    ''' <returns>True als operatie geslaagd is.</returns>
    Public Function put(ByVal iAfleveradresProfiel As AfleveradresProfiel) As Boolean
        Dim ret As Boolean = False

        ' Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Towevoegen of bewerken?
            If getById(iAfleveradresProfiel.pId) IsNot Nothing Then
                pSessie.Merge(iAfleveradresProfiel)
            Else
                pSessie.SaveOrUpdate(iAfleveradresProfiel)
            End If

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Verwijder een afleveradresprofiel.
    ''' </summary>
    ''' <param name="iAfleveradresProfiel">Het af te leveren profiel.</param>
    ''' <returns>True als operatie geslaagd is.</returns>
    Public Function delete(ByVal iAfleveradresProfiel As AfleveradresProfiel) As Boolean
        Dim ret As Boolean = False
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()
            pSessie.Delete(iAfleveradresProfiel)
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function


    Public Function getAll_COM() As AfleveradresProfiel()
        Dim list As IList(Of AfleveradresProfiel)
        list = pSessie.CreateCriteria(GetType(AfleveradresProfiel)).List(Of AfleveradresProfiel)()
        Dim ret(list.Count - 1) As AfleveradresProfiel
        list.CopyTo(ret, 0)
        Return ret
    End Function

End Class

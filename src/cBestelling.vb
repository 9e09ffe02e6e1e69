''' <summary>
''' Klasse voor het beheren van bestellingen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("C1F37517-F299-4EE4-B549-88975A4D7029", "DB8569C9-3C7D-4B0D-8F88-9EC5D1C157FA", "2630325D-6DDB-44AE-8378-5AB929F12D51")> _
Public Class cBestelling
#Region "COM"
    ''' <summary>
    ''' Database whose session all methods use; createTemplate also passes it to cAfleveradres and
    ''' cAflevermoment so that they work on the same Database.
    ''' </summary>
    Private _database As Database
    Public Sub setDatabase(ByRef iDatabase As Database)
        _database = iDatabase
    End Sub
    Private ReadOnly Property pSessie() As NHibernate.ISession
        Get
            ' Throws ExDbInitialisatie when neither the constructor nor setDatabase has supplied a
            ' Database.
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

    Public Function getById(ByVal iIdBestelling As Integer) As Bestelling
        Dim ret As Bestelling = Nothing
        ret = pSessie.Get(Of Bestelling)(iIdBestelling)
        Return ret
    End Function

    ''' <summary>
    ''' Finds the user's orders that are still in GEBRUIKER_AANGEMAAKT and sorts them by ascending
    ''' id; with ids 4 and 9 it returns the last one, 9, and with no orders it returns Nothing.
    ''' </summary>
    Public Function getByGebruiker(ByVal iGebruiker As Gebruiker) As Bestelling
        Dim ret As Bestelling = Nothing
        Dim lBestellingList As IList(Of Bestelling) = New List(Of Bestelling)

        ' Bestelling ophalen
        lBestellingList = pSessie.CreateCriteria(GetType(Bestelling)).Add(NHibernate.Criterion.Restrictions.Eq("pStatus", Bestelling.EStatus.GEBRUIKER_AANGEMAAKT)).Add(NHibernate.Criterion.Restrictions.Eq("pGebruiker", iGebruiker)).AddOrder(NHibernate.Criterion.Order.Asc("pId")).List(Of Bestelling)()

        ' Als er een laatste bestelling is opgeslagen, deze aan gebruiker tonen.
        If lBestellingList.Count > 0 Then
            ret = lBestellingList.Last()
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns True once the transaction is committed; a failure comes out as an exception and the
    ''' uncommitted transaction is rolled back when it is disposed.
    ''' </summary>
    Public Function put(ByRef iBestelling As Bestelling) As Boolean
        Dim ret As Boolean = False

        '  Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            '  Geldige bestelling en end status?
            If iBestelling.pStatus = Bestelling.EStatus.GEBRUIKER_AFGEROND Then
                ' Runs inside the transaction, so the cleanup of an order that has reached
                ' GEBRUIKER_AFGEROND is saved together with the order.
                iBestelling.BestelRegelsOpschonen()
            End If

            '  Bestaat bestelling al?
            If getById(iBestelling.pId) IsNot Nothing Then
                ' Merge is needed because getById has just loaded the persistent instance into the
                ' session; the caller's object is copied onto that instance.
                pSessie.Merge(iBestelling)
            Else
                pSessie.SaveOrUpdate(iBestelling)
            End If

            '  Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Deletes the order in its own committed transaction and returns True or throws.
    ''' </summary>
    Public Function delete(ByVal iBestelling As Bestelling) As Boolean
        Dim ret As Boolean = False
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()
            pSessie.Delete(iBestelling)
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Builds an unsaved order for the user and delivery address, with one line per address
    ''' profile; the caller must call put to store it, but the deletion of the old template is
    ''' already committed.
    ''' </summary>
    Public Function createTemplate(ByVal iGebruiker As Gebruiker, ByVal iIdAfleverAdres As Integer) _
        As Object

        Dim lBestelling As Bestelling
        Dim lCAflevermoment As cAflevermoment
        Dim lCAfleveradres As cAfleveradres

        ' Verwijder oude template
        Dim lOudTemplate As Bestelling = getByGebruiker(iGebruiker)
        ' Only the latest GEBRUIKER_AANGEMAAKT order is removed, because getByGebruiker returns
        ' just that one; older orders with the same status stay.
        If lOudTemplate IsNot Nothing Then
            delete(lOudTemplate)
        End If

        ' Standaard bestelling maken
        lBestelling = New Bestelling

        ' Afleveradres ophalen
        lCAfleveradres = New cAfleveradres(_database)
        ' The address must exist, because the profile loop below reads its pAfleverAdresProfiel
        ' and would fail on Nothing.
        lBestelling.pAfleveradres = lCAfleveradres.getById(iIdAfleverAdres)

        ' Gebruiker zetten
        lBestelling.pGebruiker = iGebruiker

        ' Aflevermoment ophalen
        lCAflevermoment = New cAflevermoment(_database)
        ' The first entry that getAll returns becomes the default delivery moment.
        lBestelling.pAfleverMoment = lCAflevermoment.getAll()(0)

        ' Bestelregels toevoegen
        Dim lAPF As AfleveradresProfiel
        Dim lBestelregel As BestellingRegel

        ' Afleveradresprofielen doorlopen
        For Each lAPF In lBestelling.pAfleveradres.pAfleverAdresProfiel
            Dim lArtikel As Artikel = lAPF.pArtikel
            Dim lSilo As String = lAPF.pStdSilo

            ' Magazijn regel maken
            lBestelregel = New BestellingRegel
            lBestelregel.pArtikel = lArtikel
            lBestelregel.pSilo = lSilo

            ' Regel opslaan
            lBestelling.BestelRegelToevoegen(lBestelregel)
        Next

        ' Declared As Object for COM callers, but the value returned here is the new Bestelling.
        Return lBestelling
    End Function

    ''' <summary>
    ''' Returns the orders with the given status as an array, GEBRUIKER_AFGEROND by default, and an
    ''' empty array when none match.
    ''' </summary>
    Public Function getByStatus_COM(Optional ByVal iStatus As Bestelling.EStatus = Bestelling.EStatus.GEBRUIKER_AFGEROND) As Bestelling()
        Dim list As IList(Of Bestelling)
        list = pSessie.CreateCriteria(GetType(Bestelling)).Add(NHibernate.Criterion.Restrictions.Eq("pStatus", iStatus)).List(Of Bestelling)()
        Dim ret(list.Count - 1) As Bestelling
        list.CopyTo(ret, 0)
        Return ret
    End Function


End Class

''' <summary>
''' Tests for orders and order lines. The helper stores a delivery moment and an order with one line
''' per given amount, each in silo S1. The tests cover a template built from address profiles that
''' replaces the open order, finishing an order, which drops its empty lines, lookup by user and
''' status, deletion with its lines, and the limits on a line's silo and amount.
''' </summary>
Public Class BestellingTests

    ''' <summary>
    ''' Each call stores another Ochtend moment with pVolgnummer 1, so two calls give two such
    ''' moments; passing no amounts gives an order without lines.
    ''' </summary>
    Private Function maakBestelling(ByVal iDatabase As Database, ByVal iGebruiker As Gebruiker, ByVal iAdres As Afleveradres, ByVal iArtikel As Artikel, ParamArray iAantallen As Integer()) As Bestelling
        Dim lMoment As New Aflevermoment With {.pOmschrijving = "Ochtend", .pVolgnummer = 1, .pActief = True}
        Call New cAflevermoment(iDatabase).put(lMoment)
        Dim ret As New Bestelling With {.pGebruiker = iGebruiker, .pAfleveradres = iAdres, .pAfleverMoment = lMoment}
        For Each lAantal As Integer In iAantallen
            ret.BestelRegelToevoegen(New BestellingRegel With {.pArtikel = iArtikel, .pAantal = lAantal, .pSilo = "S1"})
        Next
        Assert.True(New cBestelling(iDatabase).put(ret))
        Return ret
    End Function

    <Fact>
    Sub TemplateVervangtOpenBestellingMetRegelPerProfiel()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        Dim lAdres As Afleveradres = maakAdres(lDatabase)
        Dim lArtikel As Artikel = maakArtikel(lDatabase, "A1")
        Dim lOud As Bestelling = maakBestelling(lDatabase, lGebruiker, lAdres, lArtikel, 3)
        ' pVolgnummer 0 ranks before the helper's Ochtend at 1, and the template is expected to
        ' take this Vroeg moment.
        Call New cAflevermoment(lDatabase).put(New Aflevermoment With {.pOmschrijving = "Vroeg", .pVolgnummer = 0, .pActief = True})
        For Each lSilo As String In {"S1", "S2"}
            ' Two profiles for the same address and article, silos S1 and S2; the template is
            ' expected to hold one line per profile, in this order.
            Call New cAfleveradresProfiel(lDatabase).put(New AfleveradresProfiel With {.pAfleverAdres = lAdres, .pArtikel = lArtikel, .pStdSilo = lSilo})
        Next

        ' Een nieuwe aanvraag van de webshop opent de database opnieuw
        Dim lNieuw As Database = open(lConnectie)
        Dim lCBestelling As New cBestelling(lNieuw)
        ' The user is loaded by id in the new session, while the address is passed only as an id.
        Dim lTemplate As Bestelling = lCBestelling.createTemplate(New cGebruiker(lNieuw).getById(lGebruiker.pId), lAdres.pId)
        ' Making the template is expected to remove the old open order, and the template itself is
        ' not yet stored, so its id is 0.
        Assert.Null(lCBestelling.getById(lOud.pId))
        Assert.Equal(0, lTemplate.pId)
        Assert.Equal(lAdres.pId, lTemplate.pAfleveradres.pId)
        Assert.Equal("Vroeg", lTemplate.pAfleverMoment.pOmschrijving)
        Assert.Equal({"S1", "S2"}, lTemplate.pBestellingRegel.Select(Function(r) r.pSilo))
        Assert.All(lTemplate.pBestellingRegel, Sub(r) Assert.Equal(lArtikel.pId, r.pArtikel.pId))
        Assert.True(lCBestelling.put(lTemplate))
        ' Two rows: the old order's single line of 3 went with the order, and the template's two
        ' profile lines were added.
        Assert.Equal(2L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblBestellingRegel"))
    End Sub

    <Fact>
    Sub BestellingBewarenAfrondenOpvragenEnVerwijderen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lCBestelling As New cBestelling(lDatabase)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        Dim lAdres As Afleveradres = maakAdres(lDatabase)
        Dim lArtikel As Artikel = maakArtikel(lDatabase, "A1")
        Dim lEerste As Bestelling = maakBestelling(lDatabase, lGebruiker, lAdres, lArtikel, 1)
        Dim lBestelling As Bestelling = maakBestelling(lDatabase, lGebruiker, lAdres, lArtikel, 5, 0)
        ' With two open orders for the user, getByGebruiker is expected to give lBestelling, the
        ' one stored last; none is finished yet, so getByStatus_COM is empty.
        Assert.Same(lBestelling, lCBestelling.getByGebruiker(lGebruiker))
        Assert.Empty(lCBestelling.getByStatus_COM())

        ' Afronden verwijdert de lege regels, ook uit de database
        lBestelling.pStatus = Bestelling.EStatus.GEBRUIKER_AFGEROND
        Assert.True(lCBestelling.put(lBestelling))
        ' Once lBestelling is finished, getByGebruiker is expected to fall back to the remaining
        ' open order lEerste.
        Assert.Same(lEerste, lCBestelling.getByGebruiker(lGebruiker))

        Dim lCNieuw As New cBestelling(open(lConnectie))
        Dim lGelezen As Bestelling = lCNieuw.getById(lBestelling.pId)
        ' Of the amounts 5 and 0 only the line of 5 is left after finishing.
        Assert.Equal(5, lGelezen.pBestellingRegel.Single().pAantal)
        Assert.Equal(lGelezen.pId, lCNieuw.getByStatus_COM().Single().pId)
        ' Two rows: lEerste's line of 1 and lBestelling's line of 5, so the line with amount 0 is
        ' gone from the table as well.
        Assert.Equal(2L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblBestellingRegel"))

        Assert.True(lCNieuw.delete(lGelezen))
        Assert.Null(New cBestelling(open(lConnectie)).getById(lBestelling.pId))
        ' One row left, lEerste's, so deleting the order also deleted its line.
        Assert.Equal(1L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblBestellingRegel"))
    End Sub

    <Fact>
    Sub BestelregelBewarenEnOpvragen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lArtikel As Artikel = maakArtikel(lDatabase, "A1")
        ' No amounts are passed, so the order starts without lines and this line is stored on its
        ' own through cBestellingRegel.
        Dim lBestelling As Bestelling = maakBestelling(lDatabase, maakGebruiker(lDatabase, "boer@mail.nl"), maakAdres(lDatabase), lArtikel)
        Dim lCRegel As New cBestellingRegel(lDatabase)
        Dim lRegel As New BestellingRegel With {.pBestelling = lBestelling, .pArtikel = lArtikel, .pAantal = 4}
        Assert.True(lCRegel.put(lRegel))
        lRegel.pAantal = 7
        Assert.True(lCRegel.put(lRegel))
        Assert.Equal(7, New cBestellingRegel(open(lConnectie)).getById(lRegel.pId).pAantal)
    End Sub

    <Fact>
    Sub BestelregelWeigertTeLangeSiloEnOngeldigAantal()
        ' 5 characters and 99999 are accepted; 6 characters, -1 and 100000 must throw
        ' ExBestelregelFout.
        Dim lRegel As New BestellingRegel With {.pSilo = "12345", .pAantal = 99999}
        Assert.Throws(Of ExBestelregelFout)(Sub() lRegel.pSilo = "123456")
        Assert.Throws(Of ExBestelregelFout)(Sub() lRegel.pAantal = -1)
        Assert.Throws(Of ExBestelregelFout)(Sub() lRegel.pAantal = 100000)
        ' Nothing as silo and 0 as amount are accepted.
        lRegel.pSilo = Nothing
        lRegel.pAantal = 0
        Assert.Null(lRegel.pSilo)
    End Sub

    <Fact>
    Sub RegelsOpEenBestelling()
        Dim lBestelling As New Bestelling
        Dim lLeeg As New BestellingRegel
        Dim lGevuld As New BestellingRegel With {.pAantal = 5}
        lBestelling.BestelRegelToevoegen(lLeeg)
        lBestelling.BestelRegelToevoegen(lGevuld)
        ' Adding a line sets its pBestelling to the order.
        Assert.Same(lBestelling, lGevuld.pBestelling)
        ' Without argument getBestelRegels is expected to give only lines with an amount, with
        ' True only the empty ones, while pBestellingRegelCOM gives all lines in the order they
        ' were added.
        Assert.Equal({lGevuld}, lBestelling.getBestelRegels())
        Assert.Equal({lLeeg}, lBestelling.getBestelRegels(True))
        Assert.Equal({lLeeg, lGevuld}, lBestelling.pBestellingRegelCOM)
        ' Index 0 is expected to give lGevuld, not the first-added lLeeg, and index 1 Nothing, so
        ' the index runs over the filled lines only and gives Nothing past their end.
        Assert.Same(lGevuld, lBestelling.getBestellingsRegel(0))
        Assert.Null(lBestelling.getBestellingsRegel(1))

        lBestelling.BestelRegelsOpschonen()
        Assert.Equal({lGevuld}, lBestelling.pBestellingRegel)

        ' Regels van een COM-client krijgen hun bestelling en de lijst blijft aanvulbaar
        Dim lCom As New BestellingRegel
        lBestelling.pBestellingRegelCOM = {lCom}
        lBestelling.BestelRegelToevoegen(lLeeg)
        Assert.Same(lBestelling, lCom.pBestelling)
        ' The assignment replaced the whole list: lGevuld is no longer in it, and lLeeg follows
        ' lCom.
        Assert.Equal({lCom, lLeeg}, lBestelling.pBestellingRegel)
    End Sub

End Class

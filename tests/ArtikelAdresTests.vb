''' <summary>
''' Tests for the controllers of articles, delivery addresses, address profiles and delivery
''' moments. Each test starts from a new database, writes through one Database and then reads back
''' through another Database opened on the same connection string, so the assertions see stored rows
''' rather than objects the first session still holds. Row counts read with voerUit check the tables
''' themselves.
''' </summary>
Public Class ArtikelAdresTests

    <Fact>
    Sub ArtikelBewarenWijzigenEnOpvragen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lArtikel As Artikel = maakArtikel(lDatabase, "A1")
        maakArtikel(lDatabase, "A2")
        ' The change goes through a new Artikel that only carries the existing id, not through the
        ' loaded object; the test expects put to store it as an update, read back as "Korrel" and
        ' 25.
        Dim lGewijzigd As New Artikel With {.pId = lArtikel.pId, .pCode = "A1", .pOmschrijvingKort = "Korrel", .pVerpNaam = "Zak", .pVerpHoeveelheid = 25, .pVerpEenheid = "kg"}
        Assert.True(New cArtikel(lDatabase).put(lGewijzigd))

        Dim lCArtikel As New cArtikel(open(lConnectie))
        Assert.Equal("Korrel", lCArtikel.getById(lArtikel.pId).pOmschrijvingKort)
        Assert.Equal(25, lCArtikel.getById(lArtikel.pId).pVerpHoeveelheid)
        ' Two rows, not three, because A1 was updated in place next to A2 instead of being
        ' inserted again.
        Assert.Equal(2, lCArtikel.getAll_COM().Length)
    End Sub

    <Fact>
    Sub AfleveradresMetProfielenEnMachtigingen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lAdres As Afleveradres = maakAdres(lDatabase)
        Call New cAfleveradresProfiel(lDatabase).put(New AfleveradresProfiel With {.pAfleverAdres = lAdres, .pArtikel = maakArtikel(lDatabase, "A1"), .pStdSilo = "S1"})
        Call New cMachtiging(lDatabase).put(New Machtiging With {.pAfleverAdres = lAdres, .pGebruiker = maakGebruiker(lDatabase, "boer@mail.nl")})

        Dim lNieuw As Database = open(lConnectie)
        Dim lGelezen As Afleveradres = New cAfleveradres(lNieuw).getById(lAdres.pId)
        Assert.Equal("Dorpsstraat 1", lGelezen.pAdres)
        Assert.Equal("S1", lGelezen.pAfleverAdresProfielCOM.Single().pStdSilo)
        Assert.Equal("boer@mail.nl", lGelezen.pMachtigingenCOM.Single().pGebruiker.pEmail)
        ' Id 99 was never stored, so getById is expected to give Nothing instead of throwing.
        Assert.Null(New cAfleveradres(lDatabase).getById(99))

        ' Een COM-client zet de lijsten terug: de machtiging blijft, het weggelaten profiel verdwijnt
        lGelezen.pMachtigingenCOM = lGelezen.pMachtigingenCOM
        lGelezen.pAfleverAdresProfielCOM = {}
        ' After this save of a second machtiging on the same address and user, the counts expect 2
        ' machtigingen (the old one kept through the self-assignment, plus this one) and 0
        ' profiles, so the emptied profile list has to reach the database by this point.
        Call New cMachtiging(lNieuw).put(New Machtiging With {.pAfleverAdres = lGelezen, .pGebruiker = lGelezen.pMachtigingenCOM(0).pGebruiker})
        Assert.Equal(2L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblMachtiging"))
        Assert.Equal(0L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblAfleveradresProfiel"))
    End Sub

    <Fact>
    Sub ProfielBewarenOpvragenEnVerwijderen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lCProfiel As New cAfleveradresProfiel(lDatabase)
        Dim lProfiel As New AfleveradresProfiel With {.pAfleverAdres = maakAdres(lDatabase), .pArtikel = maakArtikel(lDatabase, "A1"), .pStdSilo = "S1", .pStdHoeveelheid = 10}
        Assert.True(lCProfiel.put(lProfiel))
        lProfiel.pStdHoeveelheid = 20
        Assert.True(lCProfiel.put(lProfiel))
        ' Read through a fresh Database so the value 20 comes from the row; together with the
        ' single result of getAll_COM this shows the second put updated the profile instead of
        ' adding one.
        Assert.Equal(20, New cAfleveradresProfiel(open(lConnectie)).getById(lProfiel.pId).pStdHoeveelheid)
        Assert.Single(lCProfiel.getAll_COM())

        Assert.True(lCProfiel.delete(lProfiel))
        ' After delete a fresh session finds no profile at all, so the row itself is gone, not
        ' only the cached object.
        Assert.Empty(New cAfleveradresProfiel(open(lConnectie)).getAll_COM())
    End Sub

    <Fact>
    Sub AflevermomentenActiefOpVolgorde()
        Dim lDatabase As Database = open(nieuweDatabase())
        Dim lCMoment As New cAflevermoment(lDatabase)
        ' With no delivery moments stored, getAll is expected to throw ExAflevermomentFout rather
        ' than return an empty list.
        Assert.Throws(Of ExAflevermomentFout)(Function() lCMoment.getAll())

        Dim lLaat As New Aflevermoment With {.pOmschrijving = "Middag", .pVolgnummer = 2, .pActief = True}
        ' Stored out of order on purpose: Middag (2) first, then the inactive Uit (0), then
        ' Ochtend (1).
        For Each lMoment As Aflevermoment In {lLaat, New Aflevermoment With {.pOmschrijving = "Uit", .pVolgnummer = 0},
                                              New Aflevermoment With {.pOmschrijving = "Ochtend", .pVolgnummer = 1, .pActief = True}}
            Assert.True(lCMoment.put(lMoment))
        Next
        ' The expected result leaves out the inactive Uit and sorts by pVolgnummer, giving Ochtend
        ' (1) before Middag (2) although Middag was stored first.
        Assert.Equal({"Ochtend", "Middag"}, lCMoment.getAll().Select(Function(m) m.pOmschrijving))
        Assert.Equal(2, lCMoment.getAll_COM().Length)
        ' Same instance: within one session getById is expected to hand back the object that was
        ' put, not a new copy.
        Assert.Same(lLaat, lCMoment.getById(lLaat.pId))
    End Sub

End Class

''' <summary>
''' Tests for users and machtigingen: saving and updating, login only for active users with the
''' right password, a new password that logs in and then becomes the original, the
''' forgotten-password code, user codes, and machtigingen found from both user and address in a new
''' session.
''' </summary>
Public Class GebruikerTests

    <Fact>
    Sub GebruikerBewarenWijzigenEnOpvragen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        maakGebruiker(lDatabase, "tweede@mail.nl")
        Assert.True(lGebruiker.pId > 0)

        ' Wijzigen via een los object met hetzelfde id, zoals de webshop dat doet
        Dim lGewijzigd As New Gebruiker With {.pId = lGebruiker.pId, .pEmail = "boer@mail.nl", .pNaam = "Nieuw", .pWachtwoordOrigineel = "geheim", .pActief = True}
        ' The detached object replaces the stored user with that id: read back through a fresh
        ' Database the name is "Nieuw" and the count stays 2.
        Assert.True(New cGebruiker(lDatabase).put(lGewijzigd))

        Dim lCGebruiker As New cGebruiker(open(lConnectie))
        Assert.Equal("Nieuw", lCGebruiker.getById(lGebruiker.pId).pNaam)
        Assert.Equal(2, lCGebruiker.getAll_COM().Length)
    End Sub

    <Fact>
    Sub InloggenAlleenActiefMetJuistWachtwoord()
        Dim lDatabase As Database = open(nieuweDatabase())
        Dim lCGebruiker As New cGebruiker(lDatabase)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        ' slaper is made with False and is expected to be refused with the same password that lets
        ' boer in.
        maakGebruiker(lDatabase, "slaper@mail.nl", False)
        Assert.Same(lGebruiker, lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", "geheim"))
        Assert.Null(lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", "fout"))
        Assert.Null(lCGebruiker.getByEmailEnWachtwoord("slaper@mail.nl", "geheim"))
    End Sub

    <Fact>
    Sub NieuwWachtwoordLogtInEnWordtOrigineel()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        lGebruiker.pWachtwoordNieuw = "nieuw"
        Call New cGebruiker(lDatabase).put(lGebruiker)

        ' In the same session the new password already logs in.
        Assert.NotNull(New cGebruiker(lDatabase).getByEmailEnWachtwoord("boer@mail.nl", "nieuw"))
        Dim lCGebruiker As New cGebruiker(open(lConnectie))
        ' After reopening, the old password no longer works, the stored original is "nieuw" and
        ' pWachtwoordNieuw is empty again, so the login with the new password promoted it.
        Assert.Null(lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", "geheim"))
        Dim lGelezen As Gebruiker = lCGebruiker.getById(lGebruiker.pId)
        Assert.Equal("nieuw", lGelezen.pWachtwoordOrigineel)
        Assert.Null(lGelezen.pWachtwoordNieuw)
    End Sub

    <Fact>
    Sub WachtwoordVergetenGeeftCodeDieInlogt()
        Dim lDatabase As Database = open(nieuweDatabase())
        Dim lCGebruiker As New cGebruiker(lDatabase)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")

        ' The result is an Array holding the user at index 0 and the generated code at index 1; an
        ' unknown email gives Nothing instead.
        Dim lResultaat As Array = lCGebruiker.setNieuwWachtwoord("boer@mail.nl")
        Dim lCode As String = lResultaat.GetValue(1)
        Assert.Same(lGebruiker, lResultaat.GetValue(0))
        Assert.Matches("^[0-9a-f]{32}$", lCode)
        ' The code itself is 32 lowercase hex characters, while pWachtwoordNieuw holds getMD5 of
        ' that code, so a client logs in with getMD5(code).
        Assert.Equal(Toolbox.getMD5(lCode), lGebruiker.pWachtwoordNieuw)
        ' Pins getMD5 to a known hash in lowercase hex, so a change of text encoding or letter
        ' case fails here.
        Assert.Equal("e10adc3949ba59abbe56e057f20f883e", Toolbox.getMD5("123456"))

        Assert.Same(lGebruiker, lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", Toolbox.getMD5(lCode)))
        ' That login made the new password the original, as in the test before.
        Assert.Equal(Toolbox.getMD5(lCode), lGebruiker.pWachtwoordOrigineel)
        Assert.Null(lCGebruiker.setNieuwWachtwoord("onbekend@mail.nl"))
    End Sub

    <Fact>
    Sub GebruikerscodeVindtGebruikerTerug()
        Dim lDatabase As Database = open(nieuweDatabase())
        Dim lCGebruiker As New cGebruiker(lDatabase)
        Dim lGebruiker As Gebruiker = maakGebruiker(lDatabase, "boer@mail.nl")
        maakGebruiker(lDatabase, "tweede@mail.nl")

        Dim lCode As String = lCGebruiker.getCodeByGebruiker(lGebruiker)
        Assert.Same(lGebruiker, lCGebruiker.getGebruikerByCode(lCode))
        ' An unknown code gives Nothing instead of throwing.
        Assert.Null(lCGebruiker.getGebruikerByCode("onbekend"))
    End Sub

    <Fact>
    Sub MachtigingBewarenVindenEnVerwijderen()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Dim lAdres As Afleveradres = maakAdres(lDatabase)
        Dim lAnderAdres As Afleveradres = maakAdres(lDatabase)
        Dim lMachtiging As New Machtiging With {.pGebruiker = maakGebruiker(lDatabase, "boer@mail.nl"), .pAfleverAdres = lAdres}
        Dim lCMachtiging As New cMachtiging(lDatabase)
        Assert.True(lCMachtiging.put(lMachtiging))
        Assert.Same(lMachtiging, lCMachtiging.getById(lMachtiging.pId))

        ' Een nieuwe sessie ziet de machtiging bij gebruiker en adres
        Dim lNieuw As Database = open(lConnectie)
        Dim lCGebruiker As New cGebruiker(lNieuw)
        Dim lGebruiker As Gebruiker = lCGebruiker.getById(lMachtiging.pGebruiker.pId)
        Dim lGevonden As Machtiging = lCGebruiker.getMachtigingByAfleveradres(lGebruiker, lAdres.pId)
        Assert.Equal(lMachtiging.pId, lGevonden.pId)
        ' The other address has no machtiging for this user, so the lookup gives Nothing.
        Assert.Null(lCGebruiker.getMachtigingByAfleveradres(lGebruiker, lAnderAdres.pId))
        Assert.Single(lGebruiker.pMachtigingenCOM)
        ' Same instance from the address as from the user, because both were loaded in the session
        ' of lNieuw.
        Assert.Same(lGevonden, New cAfleveradres(lNieuw).getById(lAdres.pId).pMachtigingenCOM(0))

        ' Na een COM-toewijzing neemt de lijst nog een machtiging aan
        lGebruiker.pMachtigingenCOM = lGebruiker.pMachtigingenCOM
        ' After the self-assignment pMachtigingen must still accept Add.
        lGebruiker.pMachtigingen.Add(New Machtiging With {.pGebruiker = lGebruiker, .pAfleverAdres = New cAfleveradres(lNieuw).getById(lAnderAdres.pId)})
        Assert.True(lCGebruiker.put(lGebruiker))
        ' Saving the user also stored the machtiging added to its list, giving 2 rows.
        Assert.Equal(2L, voerUit(lConnectie, "SELECT COUNT(*) FROM TblMachtiging"))

        Assert.True(lCMachtiging.delete(lMachtiging))
        ' A fresh session no longer finds the deleted machtiging.
        Assert.Null(New cMachtiging(open(lConnectie)).getById(lMachtiging.pId))
    End Sub

End Class

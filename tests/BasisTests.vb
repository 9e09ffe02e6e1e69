''' <summary>
''' Tests for the Basis settings: a changed Basis survives reopening the database, a put of a new
''' Basis replaces the stored one, a put of Nothing throws ExBasisInstellingenFout, and the email
''' and URL setters reject bad values while keeping the value they had.
''' </summary>
Public Class BasisTests

    <Fact>
    Sub GewijzigdeBasisBlijftBewaard()
        Dim lConnectie As String = nieuweDatabase()
        Dim lCBasis As New cBasis(open(lConnectie))
        Dim lBasis As Basis = lCBasis.getBasis()
        Assert.Equal("info@cydaren.nl", lBasis.pEmail)
        lBasis.pTitel = "Voer"
        lBasis.pUrl = "https://www.voer.nl"
        Assert.True(lCBasis.put(lBasis))

        ' A second Database on the same connection string, so title and URL are read from the
        ' stored row.
        Dim lGelezen As Basis = New cBasis(open(lConnectie)).getBasis()
        Assert.Equal("Voer", lGelezen.pTitel)
        Assert.Equal("https://www.voer.nl", lGelezen.pUrl)
    End Sub

    <Fact>
    Sub NieuweBasisVervangtDeBestaande()
        Dim lConnectie As String = nieuweDatabase()
        ' Id 7 differs from the stored row, which the migration tests read with Id=1; getBasis is
        ' still expected to return this email afterwards.
        Dim lBasis As New Basis With {.pId = 7, .pNaam = "N", .pTitel = "T", .pVersie = 1, .pEmail = "a@b.nl", .pUrl = "http://www.b.nl"}
        Assert.True(New cBasis(open(lConnectie)).put(lBasis))
        Assert.Equal("a@b.nl", New cBasis(open(lConnectie)).getBasis().pEmail)
    End Sub

    <Fact>
    Sub PutZonderBasisGeeftExBasisInstellingenFout()
        Assert.Throws(Of ExBasisInstellingenFout)(Function() New cBasis(open(nieuweDatabase())).put(Nothing))
    End Sub

    <Theory>
    <InlineData("geen mail", "ftp://www.url.nl")>
    <InlineData(Nothing, "")>
    Sub OngeldigeEmailOfUrlGooitEnHoudtOudeWaarde(ByVal iFoutEmail As String, ByVal iFoutUrl As String)
        Dim lBasis As New Basis With {.pEmail = "mijn@mail.nl", .pUrl = "http://www.url.nl"}
        Assert.ThrowsAny(Of Exception)(Sub() lBasis.pEmail = iFoutEmail)
        Assert.ThrowsAny(Of Exception)(Sub() lBasis.pUrl = iFoutUrl)
        ' Each failed assignment leaves the earlier value in place.
        Assert.Equal("mijn@mail.nl", lBasis.pEmail)
        Assert.Equal("http://www.url.nl", lBasis.pUrl)
    End Sub

End Class

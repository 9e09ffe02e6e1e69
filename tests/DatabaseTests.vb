''' <summary>
''' Tests for Database.open: a version 0 database is migrated to version 1, and each failure raises
''' its own exception, namely no usable connection, no Basis row, a failing migration and a database
''' newer than the library; a controller without a Database raises ExDbInitialisatie.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Sub OpenMigreertVersie0NaarVersie1()
        Dim lConnectie As String = nieuweDatabase()
        Dim lDatabase As Database = open(lConnectie)
        Assert.Equal(1L, voerUit(lConnectie, "SELECT Versie FROM TblBasis WHERE Id=1"))
        ' COUNT over the column feestmuts only runs if migration 1 added it; the result is 0
        ' because no user exists yet.
        Assert.Equal(0L, voerUit(lConnectie, "SELECT COUNT(feestmuts) FROM TblGebruiker"))
        Assert.Equal(1, New cBasis(lDatabase).getBasis().pVersie)
    End Sub

    <Fact>
    Sub OpenZonderVerbindingGeeftExDbOpenen()
        Dim lFout As ExDbOpenen = Assert.Throws(Of ExDbOpenen)(
            Sub() open("Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "x.db")))
        Assert.NotNull(lFout.pFoutOpgevangen)
    End Sub

    <Fact>
    Sub OpenZonderBasisGeeftExBasisNietGevonden()
        Assert.Throws(Of ExBasisNietGevonden)(Sub() open(nieuweDatabase("DELETE FROM TblBasis;")))
    End Sub

    <Fact>
    Sub MislukteMigratieGeeftExDbMigratie()
        ' The column is added beforehand, so migration 1 fails when it adds it again, and the
        ' stored version must stay 0.
        Dim lConnectie As String = nieuweDatabase("ALTER TABLE TblGebruiker ADD feestmuts INT;")
        Assert.Throws(Of ExDbMigratie)(Sub() open(lConnectie))
        Assert.Equal(0L, voerUit(lConnectie, "SELECT Versie FROM TblBasis"))
    End Sub

    <Fact>
    Sub NieuwereVersieGeeftExDbVersie()
        ' At version 2 the migration loop runs from 2 to 0 and does nothing, then 2 differs from
        ' the one known migration, so ExDbVersie carries 2.
        Dim lFout As ExDbVersie = Assert.Throws(Of ExDbVersie)(Sub() open(nieuweDatabase("UPDATE TblBasis SET Versie=2;")))
        Assert.Equal(2, lFout.pVersieDatabase)
    End Sub

    <Fact>
    Sub ControllerZonderDatabaseGeeftExDbInitialisatie()
        Assert.Throws(Of ExDbInitialisatie)(Sub() Call New cArtikel().getById(1))
    End Sub

End Class

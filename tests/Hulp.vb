Imports System.Data.SQLite
Imports System.IO

''' <summary>
''' Elke test maakt zijn eigen database uit schema.sql in een tijdelijke map.
''' </summary>
Module Hulp

    ''' <summary>
    ''' Each call creates a new temp subdirectory, so no two tests share a database file; the schema
    ''' text with iExtra appended runs as one batch, and the connection string with foreign keys on
    ''' is returned for open.
    ''' </summary>
    Function nieuweDatabase(Optional ByVal iExtra As String = "") As String
        Dim lBestand As String = Path.Combine(Directory.CreateTempSubdirectory("cydaren").FullName, "test.db")
        Dim ret As String = "Data Source=" & lBestand & ";Foreign Keys=True"
        ' iExtra is glued straight onto the end of the schema text, so any extra SQL must be able
        ' to follow the schema file's last statement.
        voerUit(ret, File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql")) & iExtra)
        Return ret
    End Function

    ''' <summary>
    ''' Opens and disposes a fresh connection per call; ExecuteScalar returns the first column of
    ''' the first row, or Nothing when the SQL yields no rows.
    ''' </summary>
    Function voerUit(ByVal iConnectie As String, ByVal iSql As String) As Object
        Using lVerbinding As New SQLiteConnection(iConnectie)
            lVerbinding.Open()
            Using lOpdracht As New SQLiteCommand(iSql, lVerbinding)
                Return lOpdracht.ExecuteScalar()
            End Using
        End Using
    End Function

    Function open(ByVal iConnectie As String) As Database
        Dim ret As New Database()
        ret.open(iConnectie)
        Return ret
    End Function

    ''' <summary>
    ''' Name and password are fixed, so tests that need several users vary only the email and the
    ''' active flag.
    ''' </summary>
    Function maakGebruiker(ByVal iDatabase As Database, ByVal iEmail As String, Optional ByVal iActief As Boolean = True) As Gebruiker
        Dim ret As New Gebruiker With {.pEmail = iEmail, .pNaam = "Boer", .pWachtwoordOrigineel = "geheim", .pActief = iActief}
        Call New cGebruiker(iDatabase).put(ret)
        Return ret
    End Function

    Function maakArtikel(ByVal iDatabase As Database, ByVal iCode As String) As Artikel
        Dim ret As New Artikel With {.pCode = iCode, .pOmschrijvingKort = "Voer " & iCode, .pVerpNaam = "Bulk", .pVerpEenheid = "kg"}
        Call New cArtikel(iDatabase).put(ret)
        Return ret
    End Function

    ''' <summary>
    ''' Afleveradressen komen van buiten de library, zoals een import ze schrijft.
    ''' </summary>
    Function maakAdres(ByVal iDatabase As Database) As Afleveradres
        Dim ret As New Afleveradres With {.pAdres = "Dorpsstraat 1", .pPostcode = "1234 AB", .pWoonplaats = "Ede", .pLand = "NL"}
        ' Saved directly through the NHibernate session in its own committed transaction, not
        ' through one of the c-classes.
        Using lTransactie As NHibernate.ITransaction = iDatabase.pSessie.BeginTransaction()
            iDatabase.pSessie.Save(ret)
            lTransactie.Commit()
        End Using
        Return ret
    End Function

End Module

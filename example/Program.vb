Imports System.Data.SQLite
Imports System.IO
Imports CydaRen

''' <summary>
''' Voorbeeld: gebruikt de library zoals de webshop dat doet, op een nieuwe SQLite database.
''' </summary>
Module Program

    Sub Main()
        ' Nieuwe database van versie 0 uit schema.sql
        Dim lBestand As String = Path.Combine(Path.GetTempPath(), "cydaren-voorbeeld.db")
        File.Delete(lBestand)
        Dim lConnectie As String = "Data Source=" & lBestand & ";Foreign Keys=True"
        Using lVerbinding As New SQLiteConnection(lConnectie)
            lVerbinding.Open()
            Using lOpdracht As New SQLiteCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql")), lVerbinding)
                lOpdracht.ExecuteNonQuery()
            End Using
        End Using

        ' Openen migreert naar versie 1
        Dim lDatabase As New Database()
        lDatabase.open(lConnectie)

        ' Basisinstellingen lezen en bewaren
        Dim lCBasis As New cBasis(lDatabase)
        Dim lBasis As Basis = lCBasis.getBasis()
        Console.WriteLine("Basis: versie " & lBasis.pVersie & ", " & lBasis.pEmail)
        lBasis.pTitel = "Voer bestellen"
        Console.WriteLine("Basis bewaard: " & lCBasis.put(lBasis))

        ' Gebruiker bewaren
        Dim lCGebruiker As New cGebruiker(lDatabase)
        Dim lGebruiker As New Gebruiker With {.pEmail = "boer@mail.nl", .pNaam = "Boer", .pWachtwoordOrigineel = Toolbox.getMD5("geheim"), .pActief = True}
        Console.WriteLine("Gebruiker bewaard: " & lCGebruiker.put(lGebruiker))

        ' Inloggen met het juiste en met een fout wachtwoord
        Console.WriteLine("Inloggen goed: " & (lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", Toolbox.getMD5("geheim")) IsNot Nothing))
        Console.WriteLine("Inloggen fout: " & (lCGebruiker.getByEmailEnWachtwoord("boer@mail.nl", Toolbox.getMD5("fout")) IsNot Nothing))

        ' Gebruikers tonen
        For Each lItem As Gebruiker In lCGebruiker.getAll_COM()
            Console.WriteLine("Gebruiker " & lItem.pId & ": " & lItem.pNaam & " <" & lItem.pEmail & ">")
        Next
    End Sub

End Module

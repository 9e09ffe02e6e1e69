''' <summary>
''' Klasse voor het beheren van gebruikers.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("E9AD98F7-64A8-45F9-B94E-79C922383F7A", "EFCD8977-3FF1-476E-9CAB-AB98A7DE587C", "232C2669-5D18-4A84-A16E-4C2A9C03306A")> _
Public Class cGebruiker
#Region "COM"
    ''' <summary>
    ''' Database that supplies the session; getCodeByGebruiker also includes its pDatabase value in
    ''' the code it builds.
    ''' </summary>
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
    ''' Matches an active user by email whose original or pending new password equals iWachtwoord;
    ''' VB And/Or here combine the NHibernate criteria, and UniqueResult throws if more than one row
    ''' matches.
    ''' </summary>
    Public Function getByEmailEnWachtwoord(ByVal iEmail As String, ByVal iWachtwoord As String) _
        As Gebruiker
        Dim ret As Gebruiker = Nothing
        ret = pSessie.CreateCriteria(GetType(Gebruiker)). _
            Add(NHibernate.Criterion.Restrictions.Eq("pEmail", iEmail) And _
            NHibernate.Criterion.Restrictions.Eq("pActief", True) And _
            (NHibernate.Criterion.Restrictions.Eq("pWachtwoordOrigineel", iWachtwoord) Or _
            NHibernate.Criterion.Restrictions.Eq("pWachtwoordNieuw", iWachtwoord))). _
                UniqueResult()


        If ret IsNot Nothing Then

            ' Is een nieuw wachtwoord opgevraagd? Activeer dan het nieuwe wachtwoord.
            If ret.pWachtwoordNieuw = iWachtwoord Then
                ret.pWachtwoordOrigineel = iWachtwoord
                ret.pWachtwoordNieuw = Nothing
                put(ret)
            End If

        End If
        Return ret
    End Function

    ''' <summary>
    ''' Feeds the database value, name, id, original password and email to Toolbox.getMD5, so
    ''' changing any of them, such as the password, changes the code; because it reads _database
    ''' directly, a missing Database fails with NullReferenceException rather than
    ''' ExDbInitialisatie.
    ''' </summary>
    Public Function getCodeByGebruiker(ByVal iGebruiker As Gebruiker) As String
        Dim ret As String = ""
        ret &= _database.pDatabase
        ret &= iGebruiker.pNaam
        ret &= iGebruiker.pId
        ret &= iGebruiker.pWachtwoordOrigineel
        ret &= iGebruiker.pEmail
        ret = Toolbox.getMD5(ret)
        Return ret
    End Function

    ''' <summary>
    ''' Recomputes the code for every active user and returns the single match; a second match
    ''' returns Nothing, so a code that matches both user 3 and user 7 gives no user.
    ''' </summary>
    Public Function getGebruikerByCode(ByVal iCode As String) As Gebruiker
        Dim ret As Gebruiker = Nothing
        Dim lList As IList
        lList = pSessie.CreateCriteria(GetType(Gebruiker)). _
            Add(NHibernate.Criterion.Restrictions.Eq("pActief", True)).List
        For Each g As Gebruiker In lList
            If getCodeByGebruiker(g) = iCode Then
                If ret Is Nothing Then
                    ret = g
                Else
                    ret = Nothing
                    Exit For
                End If
            End If
        Next
        Return ret
    End Function

    Public Function getById(ByVal iId As Integer) As Gebruiker
        Dim ret As Gebruiker = Nothing
        ret = pSessie.Get(Of Gebruiker)(iId)
        Return ret
    End Function

    Public Function put(ByVal iGebruiker As Gebruiker) As Boolean
        Dim ret As Boolean = False

        '  Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            '  Bestaat Gebruiker al?
            If getById(iGebruiker.pId) IsNot Nothing Then
                pSessie.Merge(iGebruiker)
            Else
                pSessie.SaveOrUpdate(iGebruiker)
            End If

            '  Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Scans the user's machtigingen; when several share the address id the last one wins, and
    ''' Nothing means none matched.
    ''' </summary>
    Public Function getMachtigingByAfleveradres(ByVal iGebruiker As Gebruiker, ByVal iIdAfleverAdres As Integer) As Machtiging
        Dim ret As Machtiging = Nothing
        Dim lMachtiging As Machtiging

        For Each lMachtiging In iGebruiker.pMachtigingen
            If lMachtiging.pAfleverAdres.pId = iIdAfleverAdres Then
                ret = lMachtiging
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Wachtwoord vergeten. Genereer nieuwe wachtwoord code.
    ''' </summary>
    ''' <param name="iEmail">Email.</param>
    ''' <returns>Arraybeschrijving: 0: Object gebruiker; 1: Code om te activeren als string.</returns>
    Public Function setNieuwWachtwoord(ByVal iEmail As String) As Array
        ' Returns Nothing for an unknown email or when put does not return True; unlike the login
        ' query, this lookup ignores pActief.
        Dim ret As Array = Nothing

        ' Ophalen gebruiker
        Dim lGebruiker As Gebruiker = pSessie.CreateCriteria(GetType(Gebruiker)). _
            Add(NHibernate.Criterion.Restrictions.Eq("pEmail", iEmail)).UniqueResult()
        If lGebruiker IsNot Nothing Then


            ' Maak de activatiecode
            Dim lCodeActivatie As String = Toolbox.getMD5(lGebruiker.pId & "-|-" & DateTime.Now.AddDays(10) & "-&-" & lGebruiker.pEmail & "-+-" & lGebruiker.pWachtwoordOrigineel)


            ' Bewaar het wachtwoord en plaats resultaat in return
            lGebruiker.pWachtwoordNieuw = Toolbox.getMD5(lCodeActivatie)
            ' Only the hash of the activation code is stored as the pending password, and the
            ' original stays valid until getByEmailEnWachtwoord sees the pending value; the code
            ' mixes the id, the current time plus ten days, the email and the original password,
            ' so each request gives a new code and replaces any earlier pending value.
            If put(lGebruiker) Then
                ret = New Object() {lGebruiker, lCodeActivatie}
            End If


        End If
        Return ret
    End Function

    ''' <summary>
    ''' Copies every user, active or not, into an array for COM, which is empty when there are no
    ''' users.
    ''' </summary>
    Public Function getAll_COM() As Gebruiker()
        Dim list As IList(Of Gebruiker)
        list = pSessie.CreateCriteria(GetType(Gebruiker)).List(Of Gebruiker)()
        Dim ret(list.Count - 1) As Gebruiker
        list.CopyTo(ret, 0)
        Return ret
    End Function

End Class

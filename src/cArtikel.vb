''' <summary>
''' Klasse voor het beheren van artikelen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("AE32691F-A72A-4A24-BEAD-22D0139CA11D", "4B16C89E-3234-46C8-A544-D5CF1DDAFF4C", "62C287AF-0F4D-466F-BAFE-3A2E26D36A9A")> _
Public Class cArtikel
#Region "COM"
    ''' <summary>
    ''' Database whose session backs every query here; the constructor or setDatabase must set it
    ''' before any data call.
    ''' </summary>
    Private _database As Database
    Public Sub setDatabase(ByRef iDatabase As Database)
        _database = iDatabase
    End Sub
    Private ReadOnly Property pSessie() As NHibernate.ISession
        Get
            ' Objects made with the parameterless constructor, as COM requires, throw
            ' ExDbInitialisatie here until setDatabase is called.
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
    ''' Returns True after the commit; any failure comes out as an exception instead, and disposing
    ''' the uncommitted transaction rolls it back.
    ''' </summary>
    Public Function put(ByVal iArtikel As Artikel) As Boolean
        Dim ret As Boolean = False

        ' Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Bestaat artikel al?
            If getById(iArtikel.pId) IsNot Nothing Then
                ' getById has already loaded this id into the session, so Merge copies the given
                ' object's state onto that loaded instance rather than attaching a second instance
                ' with the same id.
                pSessie.Merge(iArtikel)
            Else
                pSessie.SaveOrUpdate(iArtikel)
            End If

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function


    Public Function getById(ByVal iId As Integer) As Artikel
        ' Returns Nothing when no row has this id.
        Dim ret As Artikel = pSessie.Get(Of Artikel)(iId)
        Return ret
    End Function

    ''' <summary>
    ''' Loads every Artikel into an array, because COM clients cannot use IList(Of T).
    ''' </summary>
    Public Function getAll_COM() As Artikel()
        Dim list As IList(Of Artikel)
        list = pSessie.CreateCriteria(GetType(Artikel)).List(Of Artikel)()
        ' The upper bound Count - 1 gives an empty array when there are no rows: a Count of 0
        ' declares ret(-1).
        Dim ret(list.Count - 1) As Artikel
        list.CopyTo(ret, 0)
        Return ret
    End Function

End Class

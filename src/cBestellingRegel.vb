''' <summary>
''' Klasse voor het beheren van bestelregels.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("65DD1D39-E891-47B3-BCFF-C48454B70479", "D5841252-D6A1-4173-9D07-B0B85980FA5C", "6B8F870F-4972-4596-BBE8-F79931A1D340")> _
Public Class cBestellingRegel
#Region "COM"
    ''' <summary>
    ''' Database that supplies the session; it is required before any call, otherwise pSessie throws
    ''' ExDbInitialisatie.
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

    Public Function getById(ByVal iId As Integer) As BestellingRegel
        Dim ret As BestellingRegel = Nothing
        ' Nothing when no row has this id.
        ret = pSessie.Get(Of BestellingRegel)(iId)
        Return ret
    End Function

    ''' <summary>
    ''' Returns True after the commit or throws; the lookup by pId chooses between Merge and
    ''' SaveOrUpdate.
    ''' </summary>
    Public Function put(ByVal iBestellingRegel As BestellingRegel) As Boolean
        Dim ret As Boolean = False

        '  Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Bestaat bestelregel al?
            If getById(iBestellingRegel.pId) IsNot Nothing Then
                ' The lookup has loaded this id into the session, so Merge copies the given object
                ' onto that instance rather than attaching a duplicate.
                pSessie.Merge(iBestellingRegel)
            Else
                pSessie.SaveOrUpdate(iBestellingRegel)
            End If

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function


End Class

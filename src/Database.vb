Imports NHibernate.Mapping.Attributes

''' <summary>
''' Opent de database via NHibernate, controleert de versie en voert de migraties uit.
''' </summary>
<ComClass("3B6F2C1D-5E4A-4B7C-8D9E-0F1A2B3C4D5E", "4C7A3D2E-6F5B-4C8D-9EAF-1A2B3C4D5E6F", "5D8B4E3F-7A6C-4D9E-AFB0-2B3C4D5E6F70")> _
Public Class Database

    Private _sessie As NHibernate.ISession

    Public Sub New()
    End Sub

    ''' <summary>
    ''' De open sessie van NHibernate.
    ''' </summary>
    Public ReadOnly Property pSessie() As NHibernate.ISession
        Get
            Return _sessie
        End Get
    End Property

    ''' <summary>
    ''' Naam van de verbonden database.
    ''' </summary>
    Public ReadOnly Property pDatabase() As String
        Get
            Return _sessie.Connection.Database
        End Get
    End Property

    ''' <summary>
    ''' Open de database en breng het schema op de versie van de library.
    ''' </summary>
    ''' <param name="iConnectie">Connectiestring.</param>
    Public Sub open(ByVal iConnectie As String)
        Try
            ' Dialect en driver uit hibernate.cfg.xml
            Dim lConfiguratie As New NHibernate.Cfg.Configuration()
            lConfiguratie.Configure()
            lConfiguratie.SetProperty(NHibernate.Cfg.Environment.ConnectionString, iConnectie)
            lConfiguratie.AddInputStream(HbmSerializer.Default.Serialize(GetType(Database).Assembly))
            _sessie = lConfiguratie.BuildSessionFactory().OpenSession()

            ' De verbinding opvragen opent haar
            Dim lVerbinding As Data.Common.DbConnection = _sessie.Connection
        Catch ex As Exception
            Throw New ExDbOpenen(ex)
        End Try

        ' Huidige versie ophalen
        Dim lCBasis As New cBasis(Me)
        Dim lBasis As Basis
        Try
            lBasis = lCBasis.getBasis()
        Catch ex As Exception
            Throw New ExBasisNietGevonden()
        End Try
        If lBasis Is Nothing Then
            Throw New ExBasisNietGevonden()
        End If

        ' Ontbrekende migraties uitvoeren
        Dim lMigraties As IMigratieVersie() = {New MigratieVersie1()}
        For lVersie As Integer = lBasis.pVersie To lMigraties.Length - 1
            Try
                _sessie.CreateSQLQuery(lMigraties(lVersie).up()).ExecuteUpdate()
            Catch ex As Exception
                Throw New ExDbMigratie()
            End Try
        Next

        ' Versie opnieuw uit de database lezen, niet uit de cache van de sessie
        _sessie.Evict(lBasis)
        lBasis = lCBasis.getBasis()
        _sessie.Evict(lBasis)
        If lBasis.pVersie <> lMigraties.Length Then
            Throw New ExDbVersie(lBasis.pVersie)
        End If
    End Sub

End Class

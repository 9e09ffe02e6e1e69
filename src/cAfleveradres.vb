''' <summary>
''' Klasse voor het opvragen van afleveradressen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("6C1E2F4A-8B3D-4E5F-9A70-1B2C3D4E5F60", "7D2F3A5B-9C4E-4F60-8B81-2C3D4E5F6071", "8E3A4B6C-AD5F-4071-9C92-3D4E5F607182")> _
Public Class cAfleveradres
#Region "COM"
    ''' <summary>
    ''' Set by either constructor or by setDatabase; pSessie throws ExDbInitialisatie while it is
    ''' still Nothing, so an object made with the parameterless constructor needs setDatabase before
    ''' any query.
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
    ''' Goes through the session's Get, so an id without a row gives Nothing (the tests expect
    ''' Nothing for id 99) rather than an exception.
    ''' </summary>
    Public Function getById(ByVal iId As Integer) As Afleveradres
        Dim ret As Afleveradres = pSessie.Get(Of Afleveradres)(iId)
        Return ret
    End Function

End Class

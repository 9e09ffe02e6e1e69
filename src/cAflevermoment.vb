''' <summary>
''' Klasse voor het beheren van het aflevermoment.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("A95A76B4-4779-47F5-BB84-A07AFEB07363", "A51ED9F0-35B4-4794-B122-7E29D4EC3694", "290E1EE9-0E23-43F9-8B50-D9205CDCFAB3")> _
Public Class cAflevermoment
#Region "COM"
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
    ''' Vraagt alle aflevermomenten op.
    ''' </summary>
    ''' <returns>De aflevermomenten.</returns>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Function getAll() As IList(Of Aflevermoment)
        Dim ret As IList(Of Aflevermoment) = Nothing

        ret = pSessie.CreateCriteria(GetType(Aflevermoment)).Add(NHibernate.Criterion.Restrictions.Eq("pActief", True)).AddOrder(NHibernate.Criterion.Order.Asc("pVolgnummer")).List(Of Aflevermoment)()

        ' Moeten er wel aflevermomenten zijn?
        If ret.Count = 0 Then
            Throw New ExAflevermomentFout("Onvoldoende aflevermomenten!")
        End If

        Return ret
    End Function

    Public Function getAll_COM() As Aflevermoment()
        Dim list As IList(Of Aflevermoment) = getAll()
        Dim ret(list.Count - 1) As Aflevermoment
        list.CopyTo(ret, 0)
        Return ret
    End Function


    ''' <summary>
    ''' Vraag een aflevermoment op via een id.
    ''' </summary>
    ''' <param name="iId">Id van het aflevermoment.</param>
    ''' <returns>Het aflevermoment of nothing.</returns>
    Public Function getById(ByVal iId As Integer) As Aflevermoment
        Dim ret As Aflevermoment = Nothing
        ret = pSessie.Get(Of Aflevermoment)(iId)
        Return ret
    End Function

    ''' <summary>
    ''' Bewaar het aflevermoment in de database.
    ''' </summary>
    ''' <param name="iAflevermoment">Aflevermoment</param>
    ''' <returns>True als operatie geslaagd is.</returns>
    Public Function put(ByVal iAflevermoment As Aflevermoment) As Boolean
        Dim ret As Boolean = False

        ' Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Bestaat het al?
            If getById(iAflevermoment.pId) IsNot Nothing Then
                pSessie.Merge(iAflevermoment)
            Else
                pSessie.SaveOrUpdate(iAflevermoment)
            End If

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

End Class

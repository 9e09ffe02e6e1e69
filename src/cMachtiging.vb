''' <summary>
''' Klasse voor het beheren van machtigingen.
''' </summary>
''' <remarks>Maakt gebruik van NHibernate.</remarks>
<ComClass("A813677E-DB9D-4A04-8479-12C3C40F9656", "AFB47324-75C2-4A1D-AA89-18E537F7B6E8", "1AAE308D-EE05-4EDE-A3D0-279A76E38C64")> _
Public Class cMachtiging
#Region "COM"
    ''' <summary>
    ''' Database that supplies the session; set it through the constructor or setDatabase first, or
    ''' pSessie throws ExDbInitialisatie.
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
    ''' Saves a new or an existing machtiging in one transaction; returns True after the commit,
    ''' otherwise the exception propagates.
    ''' </summary>
    Public Function put(ByVal iMachtiging As Machtiging) As Boolean
        Dim ret As Boolean = False

        ' Transactie starten
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()

            ' Bestaat al?
            If getById(iMachtiging.pId) IsNot Nothing Then
                ' Because getById has just loaded this id into the session, Merge copies the
                ' caller's object onto the loaded instance instead of attaching a second instance
                ' with the same id.
                pSessie.Merge(iMachtiging)
            Else
                pSessie.SaveOrUpdate(iMachtiging)
            End If

            ' Transactie bevestigen
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function


    Public Function getById(ByVal iId As Integer) As Machtiging
        Dim ret As Machtiging = Nothing
        ' Nothing when no machtiging has this id.
        ret = pSessie.Get(Of Machtiging)(iId)
        Return ret
    End Function

    ''' <summary>
    ''' Deletes in its own transaction and commits at once, returning True or throwing.
    ''' </summary>
    Public Function delete(ByVal iMachtiging As Machtiging) As Boolean
        Dim ret As Boolean = False
        Using lTransactie As NHibernate.ITransaction = pSessie.BeginTransaction()
            pSessie.Delete(iMachtiging)
            lTransactie.Commit()
            ret = True
        End Using
        Return ret
    End Function

End Class

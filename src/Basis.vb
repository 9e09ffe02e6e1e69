' Maps TblBasis, the row that holds the application's name, title, contact email, URL, a number
' and the schema version. Lazy:=False makes NHibernate return a real instance instead of a proxy.
' The email and URL setters check values with Toolbox and throw on rejection, so a rejected value
' never reaches the field. Since NHibernate fills the object through these properties by default,
' a stored value the check rejects also makes the load throw.
Imports NHibernate.Mapping.Attributes

<ComClass("929A2B5C-FBF8-4E63-9785-7577A4ACB6AA", "92591829-FC3B-4C39-9F2F-6EE32E8B10DD", "EB9E13EC-9175-4C5D-89C5-9AF0F051C705")> _
<[Class](1, Table:="TblBasis", Lazy:=False)> _
Public Class Basis

#Region " Private variables "
    Private _id As Integer
    Private _naam As String
    Private _titel As String
    Private _versie As Integer
    Private _email As String
    Private _url As String
    Private _nummer As Integer
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' There is no Generator here, unlike the other entities, so the caller supplies the id. The
    ''' migrations update the row with id 1.
    ''' </summary>
    <Id(1, Name:="pId", Column:="Id")>
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    <[Property](1, Column:="Naam", NotNull:=True)>
    Public Overridable Property pNaam() As String
        Get
            Return _naam
        End Get
        Set(ByVal Value As String)
            _naam = Value
        End Set
    End Property

    <[Property](1, Column:="Titel", NotNull:=True)>
    Public Overridable Property pTitel() As String
        Get
            Return _titel
        End Get
        Set(ByVal Value As String)
            _titel = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last applied migration number, written by the UPDATE that MigratieCore.pQuery
    ''' appends, for example versie=1 after MigratieVersie1.
    ''' </summary>
    <[Property](1, Column:="Versie", NotNull:=True)>
    Public Overridable Property pVersie() As Integer
        Get
            Return _versie
        End Get
        Set(ByVal Value As Integer)
            _versie = Value
        End Set
    End Property

    <[Property](1, Column:="Email", NotNull:=True)>
    Public Overridable Property pEmail() As String
        Get
            Return _email
        End Get
        Set(ByVal Value As String)
            ' On rejection the previous value is kept and the message shows the expected format
            ' followed by the input that failed.
            If Toolbox.validateEmail(Value) = True Then : _email = Value
            Else : Throw New Exception("Onjuiste invoer bij basis.email (mijn@mail.nl): " & Value)
            End If
        End Set
    End Property

    <[Property](1, Column:="Url", NotNull:=True)>
    Public Overridable Property pUrl() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            ' Same guard as pEmail: a value Toolbox.validateURL does not accept throws, and _url
            ' keeps its old value.
            If Toolbox.validateURL(Value) = True Then : _url = Value
            Else : Throw New Exception("Onjuiste invoer bij basis.url (http://www.url.nl): " & Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties this one is not Overridable, which fits the class being mapped
    ''' with Lazy:=False and so never proxied.
    ''' </summary>
    <[Property](1, Column:="nummer", NotNull:=False, Length:=20)>
    Public Property pNummer As Integer
        Get
            Return _nummer
        End Get
        Set(value As Integer)
            _nummer = value
        End Set
    End Property
#End Region

End Class

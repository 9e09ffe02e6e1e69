' Maps a row of TblAfleveradresProfiel that links one Afleveradres and one Artikel through
' required many-to-one foreign keys and stores a text value and an integer value for that pair. It
' is the child side of the inverse bag Afleveradres.pAfleverAdresProfiel, so pAfleverAdres on this
' class is what writes AfleveradresId. Adding a profile to the parent's list without setting this
' reference leaves that column empty.
Imports NHibernate.Mapping.Attributes

<[Class](1, Table:="TblAfleveradresProfiel")> _
<ComClass("A8C0FE90-47EB-4BBF-AC04-439012F96112", "5496DE6C-EBA9-449B-A4E2-F69DA81BF960", "F8FBFDDC-E359-4035-B9BD-47F2950CB9F2")> _
Public Class AfleveradresProfiel

#Region " Private variables "
    Private _id As Integer
    Private _stdSilo As String
    Private _stdHoeveelheid As Integer
    ''' <summary>
    ''' New instances point to fresh Afleveradres and Artikel objects, so both references are never
    ''' Nothing on a new object. These placeholders are unsaved, so the caller replaces them with
    ''' persisted ones before saving.
    ''' </summary>
    Private _afleveradres As Afleveradres = New Afleveradres
    Private _artikel As Artikel = New Artikel
#End Region

#Region " Public Properties "
    <Id(1, Name:="pId", Column:="Id"), Generator(2, Class:="native")>
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    <[Property](1, Column:="StdSilo", NotNull:=True)>
    Public Overridable Property pStdSilo() As String
        Get
            Return _stdSilo
        End Get
        Set(ByVal Value As String)
            _stdSilo = Value
        End Set
    End Property

    <[Property](1, Column:="StdHoeveelheid", NotNull:=True)>
    Public Overridable Property pStdHoeveelheid() As Integer
        Get
            Return _stdHoeveelheid
        End Get
        Set(ByVal Value As Integer)
            _stdHoeveelheid = Value
        End Set
    End Property

    <ManyToOne(1, Column:="AfleveradresId", ClassType:=GetType(Afleveradres), NotNull:=True)>
    Public Overridable Property pAfleverAdres() As Afleveradres
        Get
            Return _afleveradres
        End Get
        Set(ByVal Value As Afleveradres)
            _afleveradres = Value
        End Set
    End Property

    <ManyToOne(1, Column:="ArtikelId", ClassType:=GetType(Artikel), NotNull:=True)>
    Public Overridable Property pArtikel() As Artikel
        Get
            Return _artikel
        End Get
        Set(ByVal Value As Artikel)
            _artikel = Value
        End Set
    End Property
#End Region

End Class

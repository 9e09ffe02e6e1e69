Imports NHibernate.Mapping.Attributes

''' <summary>
''' A delivery moment with a sequence number and an active flag.
''' </summary>
<[Class](1, Table:="TblAflevermoment")> _
<ComClass("6603201C-C518-429E-A029-D170A1099BF8", "F5841CF4-CD1F-41D7-88CE-343D4100BAF5", "04C402F4-44EF-4B07-8EEB-AE3D21198809")> _
Public Class Aflevermoment

#Region " Private variables "
    ''' <summary>
    ''' Backing field for pId; it holds 0 until NHibernate assigns a value when the new entity is
    ''' first saved.
    ''' </summary>
    Private _id As Integer
    ''' <summary>
    ''' Stays Nothing until assigned, so the NotNull mapping on pOmschrijving means a description
    ''' must be set before saving.
    ''' </summary>
    Private _omschrijving As String
    Private _volgnummer As Integer
    Private _actief As Boolean
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The native generator leaves the choice of key strategy to the database, and every property
    ''' is Overridable so NHibernate can build proxy subclasses.
    ''' </summary>
    <Id(1, Name:="pId", Column:="Id"), Generator(2, Class:="native")>
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    ''' <summary>
    ''' Unique:=False allows several moments with the same description.
    ''' </summary>
    <[Property](1, Column:="Omschrijving", NotNull:=True, Unique:=False)>
    Public Overridable Property pOmschrijving() As String
        Get
            Return _omschrijving
        End Get
        Set(ByVal Value As String)
            _omschrijving = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer cannot be Nothing, so this NotNull column always receives a value, 0 if never
    ''' set.
    ''' </summary>
    <[Property](1, Column:="Volgnummer", NotNull:=True)>
    Public Overridable Property pVolgnummer() As Integer
        Get
            Return _volgnummer
        End Get
        Set(ByVal Value As Integer)
            _volgnummer = Value
        End Set
    End Property

    ''' <summary>
    ''' A Boolean defaults to False, so a new moment is stored as inactive unless pActief is set.
    ''' </summary>
    <[Property](1, Column:="Actief", NotNull:=True)>
    Public Overridable Property pActief() As Boolean
        Get
            Return _actief
        End Get
        Set(ByVal Value As Boolean)
            _actief = Value
        End Set
    End Property
#End Region

End Class

' Maps a row of TblArtikel: a code, a short and an optional long description, and packaging name,
' quantity and unit. The class is a plain property bag with no behaviour beyond the mapping.
' AfleveradresProfiel refers to it through its required ArtikelId many-to-one.
Imports NHibernate.Mapping.Attributes

<[Class](1, Table:="TblArtikel")> _
<ComClass("ACB7DAE4-CDA2-4437-AB72-45AC0D440C46", "2F339421-2A3C-4BCD-A887-81DE7F915921", "DC965B0A-BD03-4526-AE13-79D1D04601F7")> _
Public Class Artikel

#Region " Private variables "
    Private _id As Integer
    Private _code As String
    Private _omschrijvingKort As String
    Private _omschrijving As String
    Private _verpNaam As String
    Private _verpHoeveelheid As Integer
    Private _verpEenheid As String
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

    ''' <summary>
    ''' Unique:=False allows the same code on several rows, so a lookup by code alone can return
    ''' more than one article.
    ''' </summary>
    <[Property](1, Column:="Code", NotNull:=True, Unique:=False)>
    Public Overridable Property pCode() As String
        Get
            Return _code
        End Get
        Set(ByVal Value As String)
            _code = Value
        End Set
    End Property

    <[Property](1, Column:="OmschrijvingKort", NotNull:=True)>
    Public Overridable Property pOmschrijvingKort() As String
        Get
            Return _omschrijvingKort
        End Get
        Set(ByVal Value As String)
            _omschrijvingKort = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the only text column marked nullable, so pOmschrijving can come back Nothing after a
    ''' load while the others are declared NOT NULL.
    ''' </summary>
    <[Property](1, Column:="Omschrijving", NotNull:=False)>
    Public Overridable Property pOmschrijving() As String
        Get
            Return _omschrijving
        End Get
        Set(ByVal Value As String)
            _omschrijving = Value
        End Set
    End Property

    <[Property](1, Column:="VerpNaam", NotNull:=True)> _
    Public Overridable Property pVerpNaam() As String
        Get
            Return _verpNaam
        End Get
        Set(ByVal value As String)
            _verpNaam = value
        End Set
    End Property

    ''' <summary>
    ''' The column may be NULL in the database, but the property is a value-type Integer. A new
    ''' instance therefore reads 0 until it is set.
    ''' </summary>
    <[Property](1, Column:="VerpHoeveelheid", NotNull:=False)> _
    Public Overridable Property pVerpHoeveelheid() As Integer
        Get
            Return _verpHoeveelheid
        End Get
        Set(ByVal value As Integer)
            ' Foutafhandeling bij DBNULL of nothing (bijv. chrt na import)
            If value = 0 Then : value = 0 : End If
            ' Every integer, including zero and negatives, is stored exactly as passed.
            _verpHoeveelheid = value
        End Set
    End Property

    ''' <summary>
    ''' The unit is required while the quantity it goes with is not, so a row can have a unit and no
    ''' quantity.
    ''' </summary>
    <[Property](1, Column:="VerpEenheid", NotNull:=True)> _
    Public Overridable Property pVerpEenheid() As String
        Get
            Return _verpEenheid
        End Get
        Set(ByVal value As String)
            _verpEenheid = value
        End Set
    End Property
#End Region

End Class

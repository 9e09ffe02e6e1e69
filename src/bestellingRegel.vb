' Represents one order line mapped to TblBestellingRegel, with a silo code, a quantity, and
' references to its order and article. The setters enforce the column limits in code by throwing
' ExBestelregelFout before the value is stored.
Imports NHibernate.Mapping.Attributes

<ComClass("1315DB6A-346C-45FA-99E7-20D958705C49", "033E5850-BDFD-49E5-83DA-4F4AEE1492DA", "11975A80-6957-47A7-827F-00B3E7DB9EE1"), [Class](1, Table:="TblBestellingRegel")> _
Public Class BestellingRegel


    Private _id As Integer
    Private _silo As String
    Private _aantal As Integer
    ''' <summary>
    ''' Both references start as new objects, so a fresh line is never without an order or article.
    ''' Constructing a line therefore also constructs a full Bestelling with its own date defaults.
    ''' </summary>
    Private _bestelling As New Bestelling
    Private _artikel As New Artikel

#Region "GETTERS/SETTERS"
    <Generator(2, [Class]:="native"), Id(1, Column:="Id", Name:="pId")> _
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    <[Property](1, Column:="Silo", Length:=5)> _
     Public Overridable Property pSilo() As String
        Get
            Return _silo
        End Get
        Set(ByVal Value As String)

            ' Nothing is accepted; the limit of 5 matches the column Length, and a sixth character
            ' throws instead of being truncated.
            If Value IsNot Nothing AndAlso Value.Length > 5 Then Throw New ExBestelregelFout("Maximale lengte van 5 karakters overschreden!")
            _silo = Value
        End Set
    End Property

    <[Property](1, Column:="Aantal", NotNull:=True)> _
    Public Overridable Property pAantal() As Integer
        Get
            Return _aantal
        End Get
        Set(ByVal Value As Integer)
            ' Valid quantities run from 0 to 99999 inclusive, so 100000 and -1 both throw. Zero is
            ' allowed and marks an empty line for Bestelling's filters.
            If Value < 0 Then Throw New ExBestelregelFout("Aantal negatief '" & Value & "'!")
            If Value > 99999 Then Throw New ExBestelregelFout("Aantal '" & Value & "' niet mogelijk!")
            _aantal = Value

        End Set
    End Property

    <ManyToOne(1, Column:="BestellingId", NotNull:=True, ClassType:=GetType(Bestelling))> _
    Public Overridable Property pBestelling() As Bestelling
        Get
            Return _bestelling
        End Get
        Set(ByVal Value As Bestelling)
            _bestelling = Value
        End Set
    End Property

    <ManyToOne(1, Column:="ArtikelId", NotNull:=True, ClassType:=GetType(Artikel))> _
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

' Maps a row of TblAfleveradres (four required text columns) through NHibernate attributes and
' also exposes it to COM. It owns two inverse one-to-many collections, Machtiging and
' AfleveradresProfiel, both keyed on AfleveradresId. The generic lists are hidden from COM.
' Array-typed twin properties give COM clients a copy of each list, and writing to them refills
' the same list object in place.
Imports System.Runtime.InteropServices
Imports NHibernate.Mapping.Attributes

<[Class](1, Table:="TblAfleveradres")> _
<ComClass("05624767-1AB8-4CEC-9062-311CD23BC132", "578867E9-66DB-4CE2-9779-D1A6906F0DF2", "B829BD1B-D4EF-49BC-A486-FCC4763AEFEC")> _
Public Class Afleveradres

#Region " Private variables "
    Private _id As Integer
    Private _adres As String
    Private _postcode As String
    Private _woonplaats As String
    Private _land As String
    ''' <summary>
    ''' Both lists start empty instead of Nothing, so a new unsaved instance can be counted, copied
    ''' and filled through the COM properties straight away.
    ''' </summary>
    Private _machtigingen As IList(Of Machtiging) = New List(Of Machtiging)
    Private _afleveradresProfiel As IList(Of AfleveradresProfiel) = New List(Of AfleveradresProfiel)
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' With the native generator the database assigns the key, so a new instance keeps the Integer
    ''' default 0 until NHibernate saves it.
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

    <[Property](1, Column:="Adres", NotNull:=True)>
    Public Overridable Property pAdres() As String
        Get
            Return _adres
        End Get
        Set(ByVal Value As String)
            _adres = Value
        End Set
    End Property

    <[Property](1, Column:="Postcode", NotNull:=True)>
    Public Overridable Property pPostcode() As String
        Get
            Return _postcode
        End Get
        Set(ByVal Value As String)
            _postcode = Value
        End Set
    End Property

    <[Property](1, Column:="Woonplaats", NotNull:=True)>
    Public Overridable Property pWoonplaats() As String
        Get
            Return _woonplaats
        End Get
        Set(ByVal Value As String)
            _woonplaats = Value
        End Set
    End Property

    <[Property](1, Column:="Land", NotNull:=True)>
    Public Overridable Property pLand() As String
        Get
            Return _land
        End Get
        Set(ByVal Value As String)
            _land = Value
        End Set
    End Property

    <ComVisible(False)>
    <Bag(1, Inverse:=True, Cascade:="all-delete-orphan")> _
    <Key(2, Column:="AfleveradresId", OnDelete:=OnDelete.Cascade)> _
    <OneToMany(3, ClassType:=GetType(Machtiging))> _
    Public Overridable Property pMachtigingen() As IList(Of Machtiging)
        Get
            Return _machtigingen
        End Get
        Set(ByVal Value As IList(Of Machtiging))
            ' Assigning a new list swaps the reference NHibernate holds for this collection. The
            ' COM setter below avoids that by clearing and refilling the current list.
            _machtigingen = Value
        End Set
    End Property
    Public Overridable Property pMachtigingenCOM() As Machtiging()
        Get
            ' The upper bound is Count - 1, so 3 items give array(2) with three slots and an empty
            ' list gives a zero-length array.
            Dim array(pMachtigingen.Count - 1) As Machtiging
            ' The returned array is a snapshot: changing its elements or length does not change
            ' the mapped list.
            pMachtigingen.CopyTo(array, 0)
            Return array
        End Get
        Set(value As Machtiging())
            ' De bestaande lijst vullen, zodat NHibernate haar blijft volgen
            pMachtigingen.Clear()
            ' The list is cleared before this loop, so if value is Nothing the For Each throws and
            ' leaves the list empty.
            For Each lMachtiging As Machtiging In value
                pMachtigingen.Add(lMachtiging)
            Next
        End Set
    End Property

    <ComVisible(False)>
    <Bag(1, Inverse:=True, Cascade:="all-delete-orphan")> _
    <Key(2, Column:="AfleveradresId", OnDelete:=OnDelete.Cascade)> _
    <OneToMany(3, ClassType:=GetType(AfleveradresProfiel))> _
    Public Overridable Property pAfleverAdresProfiel() As IList(Of AfleveradresProfiel)
        Get
            Return _afleveradresProfiel
        End Get
        Set(ByVal Value As IList(Of AfleveradresProfiel))
            _afleveradresProfiel = Value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as pMachtigingenCOM: the getter returns a copy, and the setter clears and
    ''' refills the tracked list instead of replacing it.
    ''' </summary>
    Public Overridable Property pAfleverAdresProfielCOM() As AfleveradresProfiel()
        Get
            Dim array(pAfleverAdresProfiel.Count - 1) As AfleveradresProfiel
            pAfleverAdresProfiel.CopyTo(array, 0)
            Return array
        End Get
        Set(value As AfleveradresProfiel())
            ' De bestaande lijst vullen, zodat NHibernate haar blijft volgen
            pAfleverAdresProfiel.Clear()
            For Each lProfiel As AfleveradresProfiel In value
                pAfleverAdresProfiel.Add(lProfiel)
            Next
        End Set
    End Property
#End Region

End Class

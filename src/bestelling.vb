' Models an order and its order lines as an NHibernate entity, mapped through attributes to
' TblBestelling and also exposed to COM. An order points to one delivery address, one user and one
' delivery moment, and owns a list of lines. Lines are attached through BestelRegelToevoegen,
' which sets each line's back-reference; the COM array setter refills the same list through that
' method. The helpers that filter, prune or look up lines all treat a quantity of zero as an empty
' line.
Imports System.Runtime.InteropServices
Imports NHibernate.Mapping.Attributes

''' <summary>
''' The three ComClass identifiers fix the COM class, interface and event identities, and the Class
''' attribute maps the type to table TblBestelling.
''' </summary>
<ComClass("D771E9C5-215A-46DB-B31C-001702D6F1A1", "778D47A4-3BE8-4D92-9FCD-F89999C40C25", "4407C5C5-F63A-4454-8C5C-3A399462E895"), [Class](1, Table:="TblBestelling")> _
Public Class Bestelling

    Private _id As Integer
    ''' <summary>
    ''' Both dates come from the clock when the object is constructed: an order created at 14:00
    ''' gets a delivery date 24 hours later, also at 14:00.
    ''' </summary>
    Private _afleverDatum As Date = Date.Now.AddDays(1)
    Private _bestelDatum As Date = Date.Now
    Private _opmerking As String
    ''' <summary>
    ''' New orders start in status GEBRUIKER_AANGEMAAKT, stored as 10.
    ''' </summary>
    Private _status As EStatus = EStatus.GEBRUIKER_AANGEMAAKT
    Private _afleveradres As Afleveradres
    Private _gebruiker As Gebruiker
    Private _aflevermoment As Aflevermoment
    ''' <summary>
    ''' The list is created up front so lines can be added before the order is saved; the property
    ''' setter can replace it.
    ''' </summary>
    Private _bestellingRegel As IList(Of BestellingRegel) = New List(Of BestellingRegel)


#Region "AGGREGATIES"

    ''' <summary>
    ''' The back-reference must be set before adding because the bag is mapped Inverse, so the
    ''' line's own pBestelling decides which BestellingId is stored.
    ''' </summary>
    <ComVisible(False)> _
    Public Overridable Sub BestelRegelToevoegen(ByRef iBestelregel As BestellingRegel)
        iBestelregel.pBestelling = Me
        Me.pBestellingRegel.Add(iBestelregel)
    End Sub

    ''' <summary>
    ''' Copies every line, then removes the unwanted ones from the copy while iterating the
    ''' original, which avoids changing the list being enumerated. By default it keeps lines with a
    ''' quantity above zero; with iLegeRegels True it keeps only zero-quantity lines. Quantities 0,
    ''' 3, 0 give one line by default and two lines with True.
    ''' </summary>
    <ComVisible(False)> _
    Public Overridable Function getBestelRegels(Optional ByVal iLegeRegels As Boolean = False) As IList(Of BestellingRegel)
        Dim tmpIterator As BestellingRegel
        Dim tmpList As New List(Of BestellingRegel)

        tmpList.AddRange(Me.pBestellingRegel)
        For Each tmpIterator In Me.pBestellingRegel
            If tmpIterator.pAantal = 0 And Not iLegeRegels Then tmpList.Remove(tmpIterator)
            If tmpIterator.pAantal > 0 And iLegeRegels Then tmpList.Remove(tmpIterator)
        Next

        getBestelRegels = tmpList
    End Function

    ''' <summary>
    ''' Iterates a copy so removals from the live list do not break the enumeration; under
    ''' all-delete-orphan, removed lines become orphans that NHibernate deletes on flush.
    ''' </summary>
    <ComVisible(False)> _
    Public Overridable Sub BestelRegelsOpschonen()
        Dim tmpIter As BestellingRegel
        Dim tmpList As New List(Of BestellingRegel)

        tmpList.AddRange(Me.pBestellingRegel)
        For Each tmpIter In tmpList
            If tmpIter.pAantal = 0 Then Me.pBestellingRegel.Remove(tmpIter)
        Next
    End Sub

    ''' <summary>
    ''' Linear scan that returns Nothing when no line matches. The loop does not stop at a match, so
    ''' when ids repeat the last match wins, for example unsaved lines that all still have id 0.
    ''' </summary>
    <ComVisible(False)> _
    Public Overridable Function getBestellingsRegel(ByVal iId As Integer) As BestellingRegel

        Dim tmpIterator As BestellingRegel
        Dim tmpBestelRegel As BestellingRegel = Nothing

        For Each tmpIterator In pBestellingRegel
            If tmpIterator.pId = iId Then tmpBestelRegel = tmpIterator
        Next

        Return tmpBestelRegel
    End Function
#End Region

#Region "ENUMERATIES"
    Public Enum EStatus
        GEBRUIKER_AANGEMAAKT = 10
        GEBRUIKER_AFGEROND = 20
        OPTIMAD_ONVANGEN = 30
    End Enum
#End Region

#Region "GETTERS/SETTERS"

    ''' <summary>
    ''' The native generator lets the database assign the key on save; until then the value is the
    ''' Integer default, 0.
    ''' </summary>
    <Id(1, Column:="Id", Name:="pId"), Generator(2, [Class]:="native")> _
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    <[Property](1, Column:="Afleverdatum", NotNull:=True)> _
    Public Overridable Property pAfleverdatum() As Date
        Get
            Return _afleverDatum
        End Get
        Set(ByVal Value As Date)
            _afleverDatum = Value
        End Set
    End Property

    <[Property](1, Column:="Besteldatum", NotNull:=True)> _
    Public Overridable Property pBesteldatum() As Date
        Get
            Return _bestelDatum
        End Get
        Set(ByVal Value As Date)
            _bestelDatum = Value
        End Set
    End Property

    <[Property](1, Column:="Opmerking", NotNull:=False)> _
    Public Overridable Property pOpmerking() As String
        Get
            Return _opmerking
        End Get
        Set(ByVal Value As String)
            _opmerking = Value
        End Set
    End Property

    <[Property](1, Column:="Status", NotNull:=True)> _
    Public Overridable Property pStatus() As EStatus
        Get
            Return _status
        End Get
        Set(ByVal Value As EStatus)
            _status = Value
        End Set
    End Property

    <ManyToOne(1, Column:="AfleveradresId", NotNull:=True, ClassType:=GetType(Afleveradres))> _
    Public Overridable Property pAfleveradres() As Afleveradres
        Get
            Return _afleveradres
        End Get
        Set(ByVal Value As Afleveradres)
            _afleveradres = Value
        End Set
    End Property


    <ManyToOne(1, Column:="GebruikerId", NotNull:=True, ClassType:=GetType(Gebruiker))> _
    Public Overridable Property pGebruiker() As Gebruiker
        Get
            Return _gebruiker
        End Get
        Set(ByVal Value As Gebruiker)
            _gebruiker = Value
        End Set
    End Property

    <ManyToOne(1, Column:="AflevermomentId", NotNull:=True, ClassType:=GetType(Aflevermoment))> _
    Public Overridable Property pAfleverMoment() As Aflevermoment
        Get
            Return _aflevermoment
        End Get
        Set(ByVal Value As Aflevermoment)
            _aflevermoment = Value
        End Set
    End Property

    ''' <summary>
    ''' The bag is inverse and cascades all operations, including orphan deletion; the database also
    ''' deletes lines when their order is deleted. A generic list cannot be exposed to COM, so COM
    ''' clients use pBestellingRegelCOM instead.
    ''' </summary>
    <Bag(1, Inverse:=True, Cascade:="all-delete-orphan"), _
    Key(2, Column:="BestellingId", OnDelete:=OnDelete.Cascade), _
    OneToMany(3, ClassType:=GetType(BestellingRegel)), ComVisible(False)> _
    Public Overridable Property pBestellingRegel() As IList(Of BestellingRegel)
        Get
            Return _bestellingRegel
        End Get
        Set(ByVal Value As IList(Of BestellingRegel))
            _bestellingRegel = Value
        End Set
    End Property

    Public Overridable Property pBestellingRegelCOM() As BestellingRegel()
        Get
            ' The array's upper bound is Count - 1, so an empty list yields a zero-length array.
            ' The result is a copy, so changing it does not change the order.
            Dim tmpArray(Me.pBestellingRegel.Count - 1) As BestellingRegel
            Me.pBestellingRegel.CopyTo(tmpArray, 0)
            Return tmpArray
        End Get
        Set(ByVal value As BestellingRegel())
            ' De bestaande lijst vullen, zodat NHibernate haar blijft volgen
            Me.pBestellingRegel.Clear()
            ' Each line goes through BestelRegelToevoegen so its pBestelling points to this order.
            For Each lRegel As BestellingRegel In value
                BestelRegelToevoegen(lRegel)
            Next
        End Set
    End Property

#End Region

End Class

' Models a user as an NHibernate entity in TblGebruiker, holding email, name, an active flag, two
' password columns and a list of Machtiging records. The Machtiging list is an inverse bag, so
' each record's own pGebruiker decides which user it is stored under. A COM-visible array property
' mirrors that list, because COM clients cannot use the generic list.
Imports System.Runtime.InteropServices
Imports NHibernate.Mapping.Attributes

<ComClass("7AF5295E-52B2-4E4A-8BAC-F83698109274", "078963C5-E763-4D74-99C4-FADAA9754B2D", "4A638217-5C0F-4864-97D6-A0CD7F41B7E8"), [Class](1, Table:="TblGebruiker")> _
Public Class Gebruiker

    Private _id As Integer
    Private _email As String
    Private _wachtwoordOrigineel As String
    Private _wachtwoordNieuw As String
    Private _naam As String
    ''' <summary>
    ''' New users start inactive until pActief is set to True.
    ''' </summary>
    Private _actief As Boolean = False
    Private _machtigingen As IList(Of Machtiging) = New List(Of Machtiging)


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

    ''' <summary>
    ''' Unique is False, so the schema does not prevent two users sharing an email.
    ''' </summary>
    <[Property](1, Column:="Email", Unique:=False, NotNull:=True)> _
    Public Overridable Property pEmail() As String
        Get
            Return _email
        End Get
        Set(ByVal Value As String)
            _email = Value
        End Set
    End Property

    ''' <summary>
    ''' Only WachtwoordOrigineel is NotNull; WachtwoordNieuw may stay Nothing.
    ''' </summary>
    <[Property](1, Column:="WachtwoordOrigineel", NotNull:=True)> _
    Public Overridable Property pWachtwoordOrigineel() As String
        Get
            Return _wachtwoordOrigineel
        End Get
        Set(ByVal Value As String)
            _wachtwoordOrigineel = Value
        End Set
    End Property

    <[Property](1, Column:="WachtwoordNieuw", NotNull:=False)> _
    Public Overridable Property pWachtwoordNieuw() As String
        Get
            Return _wachtwoordNieuw
        End Get
        Set(ByVal Value As String)
            _wachtwoordNieuw = Value
        End Set
    End Property

    <[Property](1, Column:="Naam", NotNull:=True)> _
    Public Overridable Property pNaam() As String
        Get
            Return _naam
        End Get
        Set(ByVal Value As String)
            _naam = Value
        End Set
    End Property

    <[Property](1, Column:="Actief", NotNull:=True)> _
    Public Overridable Property pActief() As Boolean
        Get
            Return _actief
        End Get
        Set(ByVal Value As Boolean)
            _actief = Value
        End Set
    End Property

    ''' <summary>
    ''' Inverse with all-delete-orphan cascade: records removed from this list are deleted on flush,
    ''' and the database also removes them when the user row is deleted.
    ''' </summary>
    <Bag(1, Inverse:=True, Cascade:="all-delete-orphan"), _
    Key(2, Column:="GebruikerId", OnDelete:=OnDelete.Cascade), _
    OneToMany(3, ClassType:=GetType(Machtiging)), ComVisible(False)> _
    Public Overridable Property pMachtigingen() As IList(Of Machtiging)
        Get
            Return _machtigingen
        End Get
        Set(ByVal Value As IList(Of Machtiging))
            _machtigingen = Value
        End Set
    End Property


    Public Overridable Property pMachtigingenCOM() As Machtiging()
        Get
            ' An empty list gives a zero-length array, since the upper bound is Count - 1; the
            ' array is a copy.
            Dim tmpArray(Me.pMachtigingen.Count - 1) As Machtiging
            Me.pMachtigingen.CopyTo(tmpArray, 0)
            Return tmpArray
        End Get
        Set(ByVal value As Machtiging())
            ' De bestaande lijst vullen, zodat NHibernate haar blijft volgen
            Me.pMachtigingen.Clear()
            ' Items are added as given and their pGebruiker is left unchanged; because the bag is
            ' inverse, that property, not this list, decides the stored GebruikerId.
            For Each lMachtiging As Machtiging In value
                Me.pMachtigingen.Add(lMachtiging)
            Next
        End Set
    End Property

#End Region

End Class

' Links one user to one delivery address through a row in TblMachtiging, with both foreign keys
' required. The pGebruiker value is what places the record in that user's inverse pMachtigingen
' bag.
Imports NHibernate.Mapping.Attributes

<ComClass("4990A59D-425A-4B7E-8B62-A117A2279E14", "C81B1DAC-D9E9-4398-8D00-538D4D42D415", "4F3ED52B-FD71-4D29-AEEF-C94D1AB73481"), [Class](1, Table:="TblMachtiging")> _
Public Class Machtiging

    Private _id As Integer
    ''' <summary>
    ''' Both references start as new objects, so a fresh record never holds Nothing. Creating one
    ''' also builds a new Gebruiker and Afleveradres, which must be replaced before saving so that
    ''' real rows are referenced.
    ''' </summary>
    Private _gebruiker As New Gebruiker
    Private _afleveradres As New Afleveradres

#Region "GETTERS/SETTERS"
    <Id(1, Column:="Id", Name:="pId"), Generator(2, [Class]:="native")> _
    Public Overridable Property pId() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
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

    <ManyToOne(1, Column:="AfleveradresId", NotNull:=True, ClassType:=GetType(Afleveradres))> _
    Public Overridable Property pAfleverAdres As Afleveradres
        Get
            Return _afleveradres
        End Get
        Set(ByVal value As Afleveradres)
            _afleveradres = value
        End Set
    End Property

#End Region
End Class

' Vervangt het pakket NHibernate.Mapping.Attributes, dat geen registry hier levert:
' alleen de attributen en leden die CydaRen gebruikt.
Namespace NHibernate.Mapping.Attributes

    Public Enum OnDelete
        Cascade = 1
    End Enum

    ''' <summary>
    ''' Basis van de attributen: de positie en de gezette waarden, al als attributen van hbm.xml.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property)>
    Public MustInherit Class BaseAttribute
        Inherits Attribute

        Friend ReadOnly pPositie As Integer
        Friend ReadOnly pWaarden As New Dictionary(Of String, String)

        Protected Sub New(ByVal iPositie As Integer, ByVal iElement As String)
            pPositie = iPositie
            pElement = iElement
        End Sub

        Friend ReadOnly Property pElement As String

        Protected Function lees(ByVal iNaam As String) As String
            Dim ret As String = Nothing
            pWaarden.TryGetValue(iNaam, ret)
            Return ret
        End Function

        Protected Sub zet(ByVal iNaam As String, ByVal iWaarde As Object)
            If TypeOf iWaarde Is Boolean Then
                pWaarden(iNaam) = iWaarde.ToString().ToLowerInvariant()
            ElseIf TypeOf iWaarde Is Type Then
                pWaarden(iNaam) = HbmSerializer.klasseNaam(iWaarde)
            Else
                pWaarden(iNaam) = iWaarde.ToString()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' This stub's ClassAttribute offers only Table and Lazy, while the library's ClassAttribute
    ''' also has a Name and many other settings. Here the serializer therefore always names the
    ''' mapped class after the type that carries the attribute.
    ''' </summary>
    Public Class ClassAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "class")
        End Sub
        Public Property Table As String
            Get
                Return lees("table")
            End Get
            Set(ByVal value As String)
                zet("table", value)
            End Set
        End Property
        Public Property Lazy As Boolean
            Get
                Return lees("lazy") = "true"
            End Get
            Set(ByVal value As Boolean)
                zet("lazy", value)
            End Set
        End Property
    End Class

    Public Class IdAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "id")
        End Sub
        Public Property Name As String
            Get
                Return lees("name")
            End Get
            Set(ByVal value As String)
                zet("name", value)
            End Set
        End Property
        Public Property Column As String
            Get
                Return lees("column")
            End Get
            Set(ByVal value As String)
                zet("column", value)
            End Set
        End Property
    End Class

    Public Class GeneratorAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "generator")
        End Sub
        Public Property [Class] As String
            Get
                Return lees("class")
            End Get
            Set(ByVal value As String)
                zet("class", value)
            End Set
        End Property
    End Class

    Public Class PropertyAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "property")
        End Sub
        Public Property Column As String
            Get
                Return lees("column")
            End Get
            Set(ByVal value As String)
                zet("column", value)
            End Set
        End Property
        Public Property NotNull As Boolean
            Get
                Return lees("not-null") = "true"
            End Get
            Set(ByVal value As Boolean)
                zet("not-null", value)
            End Set
        End Property
        Public Property Unique As Boolean
            Get
                Return lees("unique") = "true"
            End Get
            Set(ByVal value As Boolean)
                zet("unique", value)
            End Set
        End Property
        Public Property Length As Integer
            Get
                Return CInt(If(lees("length"), "0"))
            End Get
            Set(ByVal value As Integer)
                zet("length", value)
            End Set
        End Property
    End Class

    Public Class ManyToOneAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "many-to-one")
        End Sub
        Public Property Column As String
            Get
                Return lees("column")
            End Get
            Set(ByVal value As String)
                zet("column", value)
            End Set
        End Property
        Public Property NotNull As Boolean
            Get
                Return lees("not-null") = "true"
            End Get
            Set(ByVal value As Boolean)
                zet("not-null", value)
            End Set
        End Property
        Public Property ClassType As Type
            Get
                Return Type.GetType(lees("class"))
            End Get
            Set(ByVal value As Type)
                zet("class", value)
            End Set
        End Property
    End Class

    Public Class BagAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "bag")
        End Sub
        Public Property Inverse As Boolean
            Get
                Return lees("inverse") = "true"
            End Get
            Set(ByVal value As Boolean)
                zet("inverse", value)
            End Set
        End Property
        Public Property Cascade As String
            Get
                Return lees("cascade")
            End Get
            Set(ByVal value As String)
                zet("cascade", value)
            End Set
        End Property
    End Class

    Public Class KeyAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "key")
        End Sub
        Public Property Column As String
            Get
                Return lees("column")
            End Get
            Set(ByVal value As String)
                zet("column", value)
            End Set
        End Property
        Public Property OnDelete As OnDelete
            Get
                Return If(lees("on-delete") = "cascade", OnDelete.Cascade, CType(0, OnDelete))
            End Get
            Set(ByVal value As OnDelete)
                zet("on-delete", value.ToString().ToLowerInvariant())
            End Set
        End Property
    End Class

    Public Class OneToManyAttribute
        Inherits BaseAttribute
        Public Sub New(ByVal iPositie As Integer)
            MyBase.New(iPositie, "one-to-many")
        End Sub
        Public Property ClassType As Type
            Get
                Return Type.GetType(lees("class"))
            End Get
            Set(ByVal value As Type)
                zet("class", value)
            End Set
        End Property
    End Class

End Namespace

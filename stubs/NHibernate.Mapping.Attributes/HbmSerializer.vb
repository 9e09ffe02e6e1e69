' Vervangt het pakket NHibernate.Mapping.Attributes, dat geen registry hier levert:
' schrijft de hbm.xml-mapping (urn:nhibernate-mapping-2.2) uit de attributen van een assembly.
Imports System.IO
Imports System.Reflection
Imports System.Xml

Namespace NHibernate.Mapping.Attributes

    Public Class HbmSerializer
        Private Const cNamespace As String = "urn:nhibernate-mapping-2.2"

        Public Shared ReadOnly Property [Default] As New HbmSerializer

        Friend Shared Function klasseNaam(ByVal iType As Type) As String
            Return iType.FullName & ", " & iType.Assembly.GetName().Name
        End Function

        ''' <summary>
        ''' De mapping van elke klasse van de assembly die het attribuut Class draagt.
        ''' </summary>
        Public Function Serialize(ByVal iAssembly As Assembly) As MemoryStream
            Dim ret As New MemoryStream
            Using lSchrijver As XmlWriter = XmlWriter.Create(ret, New XmlWriterSettings With {.Indent = True})
                lSchrijver.WriteStartElement("hibernate-mapping", cNamespace)
                For Each lType As Type In iAssembly.GetTypes()
                    Dim lKlasse As ClassAttribute = lType.GetCustomAttribute(Of ClassAttribute)()
                    If lKlasse Is Nothing Then Continue For

                    lSchrijver.WriteStartElement("class", cNamespace)
                    lSchrijver.WriteAttributeString("name", klasseNaam(lType))
                    schrijfWaarden(lSchrijver, lKlasse)

                    ' Het id eerst, dan de overige leden
                    Dim lLeden = lType.GetProperties().
                        Select(Function(p) New With {.pNaam = p.Name, .pAttributen = p.GetCustomAttributes(Of BaseAttribute)().OrderBy(Function(a) a.pPositie).ToList()}).
                        Where(Function(l) l.pAttributen.Count > 0).
                        OrderBy(Function(l) If(TypeOf l.pAttributen(0) Is IdAttribute, 0, 1))
                    ' Members come only from GetProperties, so only public properties are mapped
                    ' here, while the library's serializer also reads mapping attributes placed on
                    ' fields.
                    For Each lLid In lLeden
                        schrijfLid(lSchrijver, lLid.pNaam, lLid.pAttributen)
                    Next
                    lSchrijver.WriteEndElement()
                Next
                lSchrijver.WriteEndElement()
            End Using
            ret.Position = 0
            Return ret
        End Function

        ''' <summary>
        ''' Het eerste attribuut wordt het element van het lid, de volgende worden erin genest.
        ''' </summary>
        Private Sub schrijfLid(ByVal iSchrijver As XmlWriter, ByVal iNaam As String, ByVal iAttributen As List(Of BaseAttribute))
            Dim lHoofd As BaseAttribute = iAttributen(0)
            iSchrijver.WriteStartElement(lHoofd.pElement, cNamespace)
            If Not lHoofd.pWaarden.ContainsKey("name") Then iSchrijver.WriteAttributeString("name", iNaam)
            schrijfWaarden(iSchrijver, lHoofd)
            For Each lGenest As BaseAttribute In iAttributen.Skip(1)
                iSchrijver.WriteStartElement(lGenest.pElement, cNamespace)
                schrijfWaarden(iSchrijver, lGenest)
                iSchrijver.WriteEndElement()
            Next
            ' Een id zonder generator krijgt zijn waarde van de aanroeper
            If TypeOf lHoofd Is IdAttribute AndAlso Not iAttributen.OfType(Of GeneratorAttribute)().Any() Then
                iSchrijver.WriteStartElement("generator", cNamespace)
                iSchrijver.WriteAttributeString("class", "assigned")
                iSchrijver.WriteEndElement()
            End If
            iSchrijver.WriteEndElement()
        End Sub

        Private Sub schrijfWaarden(ByVal iSchrijver As XmlWriter, ByVal iAttribuut As BaseAttribute)
            For Each lWaarde As KeyValuePair(Of String, String) In iAttribuut.pWaarden
                iSchrijver.WriteAttributeString(lWaarde.Key, lWaarde.Value)
            Next
        End Sub
    End Class

End Namespace

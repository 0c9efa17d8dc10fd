Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports Xunit

''' <summary>
''' Probe is marked as a data contract, and the round-trip test checks that both marked members come
''' back.
''' </summary>
<DataContract>
Public Class Probe
    <DataMember> Public Property Name As String
    <DataMember> Public Property Count As Integer
End Class

Public Class XmlSerializatorTests
    Private Const Ns As String = "urn:test"

    ''' <summary>
    ''' Only the entries carry the namespace Ns, while Root has none; hand-written XML below matches
    ''' this by putting xmlns="urn:test" on the entry elements alone.
    ''' </summary>
    Private Shared Function Write(dictionary As XmlElementDictionary) As String
        Dim text As New StringWriter()
        Using writer = XmlWriter.Create(text)
            writer.WriteStartElement("Root")
            Call New XmlSerializator(Ns).WriteXml(writer, dictionary)
            writer.WriteEndElement()
        End Using
        Return text.ToString()
    End Function

    ''' <summary>
    ''' The reader is moved past the Root start tag, so ReadXml begins on the first entry element.
    ''' </summary>
    Private Shared Function Read(xml As String, types As XmlElementTypeDictionary) As XmlElementDictionary
        Using reader = XmlReader.Create(New StringReader(xml))
            reader.MoveToContent()
            reader.ReadStartElement("Root")
            Return New XmlSerializator(Ns).ReadXml(reader, types)
        End Using
    End Function

    <Fact>
    Public Sub MixedValuesRoundTripWithoutKnownTypes()
        Dim moment As New Date(2024, 3, 5, 10, 20, 30, DateTimeKind.Utc)
        Dim original As New XmlElementDictionary From {
            {"Text", "hello"}, {"Number", 42}, {"When", moment}, {"Probe", New Probe With {.Name = "p", .Count = 3}}}

        ' An empty type dictionary forces every value to be resolved from the type attributes
        ' written with its element.
        Dim back = Read(Write(original), New XmlElementTypeDictionary())

        Assert.Equal("hello", back("Text"))
        Assert.Equal(42, back("Number"))
        Assert.Equal(moment, back("When"))
        Dim probe = Assert.IsType(Of Probe)(back("Probe"))
        Assert.Equal("p", probe.Name)
        Assert.Equal(3, probe.Count)
    End Sub

    <Fact>
    Public Sub UntypedElementsAreReadWithTheTypeDictionary()
        ' Count has no Type attribute, so its type comes from the dictionary entry, and the text
        ' "7" becomes the Integer 7.
        Dim back = Read("<Root><Count xmlns=""urn:test"">7</Count></Root>",
                        New XmlElementTypeDictionary From {{"Count", GetType(Integer)}})
        Assert.Equal(7, back("Count"))
    End Sub

    <Fact>
    Public Sub UntypedElementWithoutEntryRaisesTheSerializerException()
        ' The exception is matched only by its type name. The point is that an untyped element
        ' with no dictionary entry fails to read.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() Read("<Root><Count xmlns=""urn:test"">7</Count></Root>", New XmlElementTypeDictionary()))
        Assert.Equal("TypeSerializerException", ex.GetType().Name)
    End Sub

    <Fact>
    Public Sub TypeIsResolvedWhateverTheAssemblyVersion()
        Dim xml = Write(New XmlElementDictionary From {{"Probe", New Probe With {.Name = "v"}}})
        xml = xml.Replace("Version=1.0.0.0", "Version=9.8.7.6")
        Assert.Contains("9.8.7.6", xml)
        Assert.Equal("v", DirectCast(Read(xml, New XmlElementTypeDictionary())("Probe"), Probe).Name)
    End Sub

    <Fact>
    Public Sub UnknownTypeRaisesContractResolverException()
        ' Type.GetType fails, no loaded assembly has that name, and the versionless load also
        ' gives Nothing, so ResolveType throws ContractResolverException.
        Assert.Throws(Of ContractResolverException)(Function() Read("<Root><X Type=""No.Such.Type"" Assembly=""NoSuchAssembly, Culture=neutral"" xmlns=""urn:test"">1</X></Root>", New XmlElementTypeDictionary()))
    End Sub

    <Fact>
    Public Sub AssemblyNamePartsGiveALoadableName()
        Dim parts As New AssemblyNameParts(GetType(XmlReader).Assembly)
        ' The built name must load the very same Assembly object, and it carries the public key
        ' token in lower-case hex.
        Assert.Same(GetType(XmlReader).Assembly, Reflection.Assembly.Load(parts.GetAssemblyNameString()))
        Assert.Contains("PublicKeyToken=b77a5c561934e089", parts.GetAssemblyNameString())
    End Sub
End Class

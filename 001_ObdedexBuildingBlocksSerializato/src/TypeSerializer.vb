Imports System.Xml
Imports System.Runtime.Serialization
Imports Obdedex.BuildingBlocks.Serializator.Serializator

''' <summary>
''' Wraps DataContractSerializer with a fixed root element name, namespace and known-type list. A
''' new serializer is built for each read or write, from the runtime type or the requested type.
''' </summary>
Public Class TypeSerializer
    Private _name As String
    Private _nameSpace As String
    Private _knownTypes As IEnumerable(Of Type)

    Public Sub New(ByVal name As String, ByVal [namespace] As String)
        Me.New(name, [namespace], New List(Of Type)())
    End Sub

    ''' <summary>
    ''' The name must be non-empty, while the namespace may be empty but not null.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal [namespace] As String, ByVal knownTypes As IEnumerable(Of Type))
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException("name")
        End If
        If [namespace] Is Nothing Then
            Throw New ArgumentNullException("namespace")
        End If
        If knownTypes Is Nothing Then
            Throw New ArgumentNullException("knownTypes")
        End If

        _name = name
        _nameSpace = [namespace]
        _knownTypes = knownTypes
    End Sub

    Public Sub WriteObject(ByVal writer As XmlWriter, ByVal graph As Object)
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        If graph Is Nothing Then
            Throw New ArgumentNullException("graph")
        End If

        ' The root type is the object's runtime type, not any declared base type.
        Dim serializer = New DataContractSerializer(graph.GetType(), _name, _nameSpace, _knownTypes)
        serializer.WriteStartObject(writer, graph)
        ' Type attributes go onto the root element after its start tag and before its content,
        ' because an XmlWriter rejects attributes once child content has been written.
        ContractResolver.AddLiberalTypeAttributes(graph.GetType(), writer)
        serializer.WriteObjectContent(writer, graph)
        serializer.WriteEndObject(writer)
    End Sub

    ''' <summary>
    ''' Reads with T as the root type and ignores any type information on the node. The element name
    ''' must match the configured name.
    ''' </summary>
    Public Function ReadObject(Of T)(ByVal reader As XmlReader) As T
        Dim serializer = New DataContractSerializer(GetType(T), _name, _nameSpace, _knownTypes)
        Return CType(serializer.ReadObject(reader), T)
    End Function

    ''' <summary>
    ''' The type is ByRef. When the node carries its own type, that type replaces the caller's value
    ''' and is handed back; otherwise the caller must have set it.
    ''' </summary>
    Public Function ReadObject(ByVal reader As XmlReader, ByRef type As Type) As Object

        If ContractResolver.IsATypedNode(reader) Then
            type = ContractResolver.ResolveCurrentNode(reader)
        Else
            If type Is Nothing Then
                Throw New TypeSerializerException(String.Format("No type for deserialization provided and type is not set in xml. NodeName: {0}, Value: {1}", reader.Name, reader.Value))
            End If
        End If

        ' Reading consumes the whole element and leaves the reader on the node after it.
        Dim serializer = New DataContractSerializer(type, _name, _nameSpace, _knownTypes)

        Return serializer.ReadObject(reader)
    End Function
End Class

Namespace Serializator
    ''' <summary>
    ''' Raised when neither the caller nor the XML supplies a type. It is Friend, so outside code
    ''' can catch it only as Exception.
    ''' </summary>
    Friend Class TypeSerializerException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, innerEx As Exception)
            MyBase.New(message, innerEx)
        End Sub
        Protected Sub New(serializationInfo As System.Runtime.Serialization.SerializationInfo, streamingContext As System.Runtime.Serialization.StreamingContext)
            MyBase.New(serializationInfo, streamingContext)
        End Sub
    End Class
End Namespace

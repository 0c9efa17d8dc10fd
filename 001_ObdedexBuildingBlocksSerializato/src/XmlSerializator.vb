Imports System.Collections.Generic
Imports System.Xml

''' <summary>
''' Writes a dictionary as sibling elements, one per entry and named by its key, and reads such a
''' run of elements back into a dictionary.
''' </summary>
Public Class XmlSerializator

    Private _namespace As String
    Private _knownTypes As IEnumerable(Of Type)

    ''' <summary>
    ''' Every TypeSerializer this instance creates receives these known types.
    ''' </summary>
    Public Sub New(ByVal [namespace] As String, ByVal knownTypes As IEnumerable(Of Type))
        If [namespace] Is Nothing Then
            Throw New ArgumentNullException("namespace")
        End If
        If knownTypes Is Nothing Then
            Throw New ArgumentNullException("knownTypes")
        End If

        _namespace = [namespace]
        _knownTypes = knownTypes
    End Sub

    Public Sub New(ByVal [namespace] As String)
        Me.New([namespace], New List(Of Type)())
    End Sub

    Public Sub WriteXml(ByVal writer As XmlWriter, ByVal dictionary As XmlElementDictionary)


        If dictionary Is Nothing Then
            Throw New ArgumentNullException("dictionary")
        End If
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Entries are written in dictionary enumeration order with no wrapping element, so the
        ' caller writes any enclosing tags.
        For Each pair In dictionary
            Dim value As Object = pair.Value
            Dim key As String = pair.Key
            ' An entry without a value is left out, as reading drops an empty element.
            If value Is Nothing Then Continue For

            Dim serializer = New TypeSerializer(key, _namespace, _knownTypes)

            serializer.WriteObject(writer, value)
        Next
    End Sub

    ''' <summary>
    ''' With an empty type map, every element must carry type information or the read throws.
    ''' </summary>
    Public Function ReadXml(ByVal reader As XmlReader) As XmlElementDictionary
        Return ReadXml(reader, New XmlElementTypeDictionary())
    End Function

    Public Function ReadXml(ByVal reader As XmlReader, ByVal xmlTypes As XmlElementTypeDictionary) As XmlElementDictionary
        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If
        If xmlTypes Is Nothing Then
            Throw New ArgumentNullException("xmlTypes")
        End If
        Dim retVal = New XmlElementDictionary()
        ' An empty element yields an empty dictionary and does not advance the reader.
        If reader.IsEmptyElement Then
            Return retVal
        Else
            ' Reads siblings until the first end element or the end of the file. That end element
            ' is left unconsumed for the caller.
            Do While Not reader.NodeType = XmlNodeType.EndElement And Not reader.ReadState = ReadState.EndOfFile

                ' Empty child elements are stepped over and never produce an entry.
                If reader.IsEmptyElement Then
                    reader.Read()
                Else

                    ReadXml(reader.LocalName, reader, retVal, xmlTypes)
                End If

            Loop
        End If

        Return retVal
    End Function

    Private Sub ReadXml(ByVal nodeName As String, ByVal reader As XmlReader, _
        ByVal xmlElements As XmlElementDictionary, _
     ByVal xmlTypes As XmlElementTypeDictionary)

        Dim objectType As Type = Nothing
        ' A type from the map is only a fallback, because TypeSerializer.ReadObject prefers type
        ' information found on the node.
        If xmlTypes.ContainsKey(nodeName) Then
            objectType = xmlTypes(nodeName)
        End If

        Select Case nodeName
            ' Nodes without a local name, such as whitespace or text, are stepped over.
            Case ""
                reader.Read()
            Case Else
                Dim serializer = New TypeSerializer(nodeName, _namespace, _knownTypes)


                Dim element = serializer.ReadObject(reader, objectType)

                ' Add throws on a repeated element name, so duplicate sibling elements fail the
                ' whole read.
                xmlElements.Add(nodeName, element)
        End Select
    End Sub

End Class

Imports System.Reflection
Imports System.Xml

''' <summary>
''' Writes a serialized object's type and assembly as attributes on its element and resolves them
''' again when reading, so that an element can be read back without a known type. The assembly's
''' version is not required to match; resolved types are cached by their full name.
''' </summary>
Public NotInheritable Class ContractResolver

    Private Const TypeAttributeName As String = "Type"
    Private Const AssemblyAttributeName As String = "Assembly"

    Private Shared ReadOnly _cache As New TypeByFullTypeNameCache()

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The public key token in lower-case hex, or an empty string for an unsigned assembly.
    ''' </summary>
    Public Shared Function GetPublicKeyString(ByVal assembly As Assembly) As String
        If assembly Is Nothing Then
            Throw New ArgumentNullException("assembly")
        End If
        Return GetTokenString(assembly.GetName())
    End Function

    ''' <summary>
    ''' Must be called while the element's start tag is open, before its content is written.
    ''' </summary>
    Public Shared Sub AddLiberalTypeAttributes(ByVal type As Type, ByVal writer As XmlWriter)
        If type Is Nothing Then
            Throw New ArgumentNullException("type")
        End If
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteAttributeString(TypeAttributeName, type.FullName)
        writer.WriteAttributeString(AssemblyAttributeName, New AssemblyNameParts(type.Assembly).GetAssemblyNameString())
    End Sub

    Public Shared Function IsATypedNode(ByVal reader As XmlReader) As Boolean
        If reader Is Nothing Then
            Throw New ArgumentNullException("reader")
        End If
        Return reader.NodeType = XmlNodeType.Element AndAlso Not String.IsNullOrEmpty(reader.GetAttribute(TypeAttributeName))
    End Function

    Public Shared Function ResolveCurrentNode(ByVal reader As XmlReader) As Type
        If Not IsATypedNode(reader) Then
            Throw New ContractResolverException(String.Format("The node {0} carries no type.", reader.Name))
        End If
        Return ResolveType(reader.GetAttribute(TypeAttributeName), reader.GetAttribute(AssemblyAttributeName))
    End Function

    Private Shared Function ResolveType(ByVal typeName As String, ByVal assemblyName As String) As Type
        Dim key = typeName & ", " & assemblyName
        Dim resolved As Type = Nothing
        If _cache.TryGetValue(key, resolved) Then
            Return resolved
        End If

        If String.IsNullOrEmpty(assemblyName) Then
            resolved = Type.GetType(typeName, False)
        Else
            resolved = Type.GetType(key, False)
            If resolved Is Nothing Then
                resolved = ResolveIgnoringVersion(typeName, New AssemblyName(assemblyName))
            End If
        End If
        If resolved Is Nothing Then
            Throw New ContractResolverException(String.Format("The type {0} could not be resolved from {1}.", typeName, assemblyName))
        End If

        _cache.TryAdd(key, resolved)
        Return resolved
    End Function

    ''' <summary>
    ''' Takes the type from a loaded assembly of the same name, else loads the assembly by name,
    ''' culture and key without its version.
    ''' </summary>
    Private Shared Function ResolveIgnoringVersion(ByVal typeName As String, ByVal wanted As AssemblyName) As Type
        For Each loaded In AppDomain.CurrentDomain.GetAssemblies()
            If String.Equals(loaded.GetName().Name, wanted.Name, StringComparison.OrdinalIgnoreCase) Then
                Dim found = loaded.GetType(typeName, False)
                If found IsNot Nothing Then
                    Return found
                End If
            End If
        Next
        Dim liberal = New AssemblyNameParts(wanted.Name, Nothing, GetTokenString(wanted), wanted.CultureName)
        Return Type.GetType(typeName & ", " & liberal.GetAssemblyNameString(), False)
    End Function

    Private Shared Function GetTokenString(ByVal name As AssemblyName) As String
        Dim token = name.GetPublicKeyToken()
        If token Is Nothing Then
            Return String.Empty
        End If
        Return String.Concat(token.Select(Function(b) b.ToString("x2", Globalization.CultureInfo.InvariantCulture)))
    End Function

End Class

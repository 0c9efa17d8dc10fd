Imports System.Text

Public Class AssemblyNameParts

#Region "Fields"

    ''' <summary>
    ''' Culture starts as "neutral", and the property setter can only replace it with a non-empty
    ''' value.
    ''' </summary>
    Private _assemblyCulture As String = "neutral"
#End Region

#Region "Properties"
    Public Property Name() As String
    Public Property AssemblyVersion() As String
    Public Property AssemblyKey() As String
    Public Property AssemblyCulture() As String
        Get
            Return _assemblyCulture
        End Get
        Set(value As String)
            ' Null or empty input is ignored, so the earlier culture stays in place.
            If Not String.IsNullOrEmpty(value) Then
                _assemblyCulture = value
            End If
        End Set
    End Property
#End Region

#Region "Constructors"


    Public Sub New(ByVal assembly As System.Reflection.Assembly)
        If assembly Is Nothing Then
            Throw New ArgumentNullException("assembly")
        End If
        ' Name and version come from the loaded assembly's name. Culture is not read here and
        ' keeps its default.
        _Name = assembly.GetName().Name
        _AssemblyVersion = assembly.GetName().Version.ToString()
        _AssemblyKey = ContractResolver.GetPublicKeyString(assembly)
    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The culture goes straight into the field and skips the setter's check, so null or empty can
    ''' be stored here.
    ''' </summary>
    Public Sub New(ByVal assemblyName As String, ByVal assemblyVersion As String, ByVal assemblyKey As String, _
     ByVal culture As String)
        _Name = assemblyName
        _AssemblyVersion = assemblyVersion
        _AssemblyKey = assemblyKey
        _assemblyCulture = culture
    End Sub
#End Region

    Public Function GetAssemblyNameString() As String
        Dim sb = New StringBuilder()

        If Not String.IsNullOrEmpty(Name) Then
            sb.Append(Name)
        End If

        If Not String.IsNullOrEmpty(AssemblyVersion) Then
            sb.Append(", Version=")
            sb.Append(AssemblyVersion)
        End If

        If Not String.IsNullOrEmpty(AssemblyCulture) Then
            sb.Append(", Culture=")
            sb.Append(AssemblyCulture)
        Else
            sb.Append(", Culture=neutral")
        End If

        If Not String.IsNullOrEmpty(AssemblyKey) Then
            sb.Append(", PublicKeyToken=")
            sb.Append(AssemblyKey)
        End If

        Return sb.ToString()
    End Function


End Class

''' <summary>
''' Exception with no members beyond the standard message, inner-exception and serialization-info
''' constructors, each of which passes straight to the base Exception.
''' </summary>
<Serializable()> _
Public Class ContractResolverException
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

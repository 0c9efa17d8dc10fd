Imports System.Runtime.Serialization

''' <summary>
''' Maps each element name to its deserialized value. The protected constructor lets binary
''' deserialization rebuild it.
''' </summary>
<Serializable> _
Public Class XmlElementDictionary
    Inherits Dictionary(Of String, Object)


    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

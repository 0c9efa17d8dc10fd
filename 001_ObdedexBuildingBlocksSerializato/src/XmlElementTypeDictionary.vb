Imports System.Runtime.Serialization

''' <summary>
''' Maps element names to the fallback Type used for elements whose XML carries no type.
''' </summary>
Public Class XmlElementTypeDictionary
    Inherits Dictionary(Of String, Type)


    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

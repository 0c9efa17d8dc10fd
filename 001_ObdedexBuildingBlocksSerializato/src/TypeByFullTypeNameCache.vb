Imports System.Collections.Concurrent

''' <summary>
''' Concurrent dictionary from a type-name string to a Type, adding no members of its own.
''' </summary>
Public Class TypeByFullTypeNameCache
    Inherits ConcurrentDictionary(Of String, Type)


End Class

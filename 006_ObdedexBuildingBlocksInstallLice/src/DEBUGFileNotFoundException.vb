' A FileNotFoundException subtype whose constructors all pass straight to the base.
' Installer.Commit catches it in its own clause, ahead of FileNotFoundException, and logs it
' instead of showing a message box.
Imports System.IO
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DEBUGFileNotFoundException
    Inherits FileNotFoundException

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(message As String, fileName As String)
        MyBase.New(message, fileName)
    End Sub

    Public Sub New(message As String, fileName As String, innerException As Exception)
        MyBase.New(message, fileName, innerException)
    End Sub

    ''' <summary>
    ''' Deserialization constructor that goes with the Serializable attribute, so the base exception
    ''' data can be restored.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

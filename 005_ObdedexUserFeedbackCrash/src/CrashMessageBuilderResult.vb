Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Xml.Linq

''' <summary>
''' A built crash report: the exception's message as heading, the report as text and as XML, and
''' the log files to send with it.
''' </summary>
Public Class CrashMessageBuilderResult
    Public Property Heading As String
    Public Property Message As StringBuilder
    Public Property LogFileContent As StringBuilder
    Public Property XmlView As XDocument
    Public Property IncludeFilesPaths As Collection(Of String)
End Class

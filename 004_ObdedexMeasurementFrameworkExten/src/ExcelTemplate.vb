''' <summary>
''' A workbook the export can start from: a template file in a template folder, or a running
''' workbook known only by its name.
''' </summary>
Public Class ExcelTemplate

    Public Property FileName As String
    Public Property Name As String
    Public Property TemplateDirectory As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal fileName As String, ByVal name As String, ByVal templateDirectory As String)
        Me.FileName = fileName
        Me.Name = name
        Me.TemplateDirectory = templateDirectory
    End Sub

End Class

' STAND-IN for the outside XML viewer control: it shows the document as indented, read-only text.
' Its search box and tree tool bar do not exist; their switches are kept for the XAML that sets them.
Imports System.Windows.Controls

Public Class Viewer
    Inherits UserControl

    Private _xmlDocument As System.Xml.XmlDocument

    Public Property SearchTextIsVisible As Boolean
    Public Property TreeToolBarIsVisible As Boolean

    Public Property xmlDocument As System.Xml.XmlDocument
        Get
            Return _xmlDocument
        End Get
        Set(value As System.Xml.XmlDocument)
            _xmlDocument = value
            Dim text As New IO.StringWriter()
            value.Save(text)
            Content = New TextBox With {.Text = text.ToString(), .IsReadOnly = True}
        End Set
    End Property
End Class

Imports GalaSoft.MvvmLight

Namespace Modus
  ''' <summary>
  ''' Represents the settings for export from template.
  ''' </summary>
  Public Class Template
    Inherits ModusBase

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the template.
    ''' </summary>
    ''' <value>The template.</value>
    Public Property SelectedTemplate As ExcelTemplate
      Get
        Return _template
      End Get
      Set(value As ExcelTemplate)
        _template = value
        ' The string must match the property name for bindings to pick up the change.
        RaisePropertyChanged("SelectedTemplate")
      End Set
    End Property

    Private _template As ExcelTemplate
#End Region
#Region "INIT"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="Template" /> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub

    Private Sub InitModel()
      ' This assigns the field directly, so no notification is raised. SelectedTemplate holds an
      ' object after construction until it is set to Nothing.
      _template = New ExcelTemplate
    End Sub
#End Region

  End Class

End Namespace

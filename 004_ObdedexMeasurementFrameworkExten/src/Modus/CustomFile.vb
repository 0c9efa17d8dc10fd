Imports GalaSoft.MvvmLight

Namespace Modus
  ''' <summary>
  ''' Represents the settings for custom file target for the export 
  ''' </summary>
  Public NotInheritable Class CustomFile
    Inherits ModusBase

    ''' <summary>
    ''' The windows file path to for the expor if not included in the file name.
    ''' </summary>
    ''' <value>windows path in the c# path format with double backslashes.</value>
    Public Property FilePath As String
      Get
        Return _filePath
      End Get
      Set(value As String)
        _filePath = value
        ' The string must match the property name exactly, because bindings listen by that name.
        ' Renaming FilePath without changing it silently stops updates.
        RaisePropertyChanged("FilePath")
      End Set
    End Property
    Private _filePath As String

#Region "INIT"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="CustomFile"/> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub

    ''' <summary>
    ''' Initializes the model.
    ''' </summary>
    Private Sub InitModel()
      ' FilePath starts as an empty string rather than Nothing.
      FilePath = String.Empty
    End Sub
#End Region
  End Class

End Namespace

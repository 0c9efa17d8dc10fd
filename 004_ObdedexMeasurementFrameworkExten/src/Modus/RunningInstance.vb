Imports GalaSoft.MvvmLight

Namespace Modus
  ''' <summary>
  ''' Represents the settings for open instance target for the export.
  ''' </summary>
  Public NotInheritable Class RunningInstance
    Inherits ModusBase

    ''' <summary>
    ''' Gets or sets the name of the instance.
    ''' </summary>
    ''' <value>The name of the instance.</value>
    Public Property InstanceName As String
      Get
        Return _instanceName
      End Get
      Set(value As String)
        _instanceName = value
        ' This must stay equal to the property name, or bound views stop seeing changes.
        RaisePropertyChanged("InstanceName")
      End Set
    End Property
    Private _instanceName As String

#Region "INIT"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RunningInstance"/> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub

    ''' <summary>
    ''' Initializes the model.
    ''' </summary>
    Private Sub InitModel()
      ' InstanceName starts as an empty string rather than Nothing.
      InstanceName = String.Empty
    End Sub
#End Region

  End Class

End Namespace

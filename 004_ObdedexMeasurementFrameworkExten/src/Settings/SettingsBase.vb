Namespace Settings
  ''' <summary>
  ''' Represents the base class for specialized export settings.
  ''' </summary>
  Public MustInherit Class SettingsBase

#Region "Properties"
    Public Property FormatOrientation() As ExportFormatOrientation
      Get
        Return _formatOrientation
      End Get
      Set(value As ExportFormatOrientation)
        _formatOrientation = value
      End Set
    End Property
    Private _formatOrientation As ExportFormatOrientation

    Public Property ResultsProfile() As ExportResultsProfil
      Get
        Return _resultsProfile
      End Get
      Set(value As ExportResultsProfil)
        _resultsProfile = value
      End Set
    End Property
    Private _resultsProfile As ExportResultsProfil

    ''' <summary>
    ''' Gets or sets the action.
    ''' </summary>
    ''' <value>The action.</value>
    Public Property Action() As ExportAction
      Get
        Return _Action
      End Get
      Set(value As ExportAction)
        _Action = value
      End Set
    End Property
    ''' <summary>
    ''' the action to export
    ''' </summary>
    Private _Action As ExportAction

#End Region
#Region "INIT"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SettingsBase"/> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub


    ''' <summary>
    ''' Initializes the model.
    ''' </summary>
    Private Sub InitModel()
      ' This runs before any derived InitModel, since both are private and each constructor calls
      ' its own.
      _formatOrientation = ExportFormatOrientation.Vertical
      ' GetStandardSettings replaces this with AllWithResults; a plain New keeps Profile.
      _resultsProfile = ExportResultsProfil.Profile
      ' The default is Cancel, so settings not explicitly set to Ok make ExportService export
      ' nothing and report completion with no error.
      Action = ExportAction.Cancel
    End Sub
#End Region

  End Class

End Namespace

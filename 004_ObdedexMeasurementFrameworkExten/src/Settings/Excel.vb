Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Types

Namespace Settings

  ''' <summary>
  ''' Represents the settings for Excel export
  ''' </summary>
  Public Class Excel
    Inherits SettingsBase

#Region "Properties"

    ''' <summary>
    ''' the modus of the export
    ''' </summary>
    Public Property SelectedModus() As ModusBase
      Get
        Return _selectedModus
      End Get
      Set(value As ModusBase)
        ' No change notification is raised; this class does not derive from ViewModelBase.
        _selectedModus = value
      End Set
    End Property
    Private _selectedModus As ModusBase

    ''' <summary>
    ''' the items to export
    ''' </summary>
    Public Property Triples() As IEnumerable(Of MeasurementItemIdentifierTriple)
      Get
        Return _triples
      End Get
      Set(value As IEnumerable(Of MeasurementItemIdentifierTriple))
        _triples = value
      End Set
    End Property
    Private _triples As IEnumerable(Of MeasurementItemIdentifierTriple)
    ''' <summary>
    ''' This defaults to Separated, the first enum member.
    ''' </summary>
    Public Property UnitFormat() As ExportUnitFormat
      Get
        Return _unitFormat
      End Get
      Set(value As ExportUnitFormat)
        _unitFormat = value
      End Set
    End Property
    ''' <summary>
    ''' one of the export unit settings
    ''' </summary>
    Private _unitFormat As ExportUnitFormat

    ''' <summary>
    ''' Gets or sets the include index attribute
    ''' </summary>
    Public Property IncludeIndex() As Boolean
      Get
        Return _includeIndex
      End Get
      Set(value As Boolean)
        _includeIndex = value
      End Set
    End Property
    ''' <summary>
    ''' the include index setting
    ''' </summary>
    Private _includeIndex As Boolean

    ''' <summary>
    ''' Gets or sets the use hierarchical index.
    ''' </summary>
    ''' <value>The use hierarchical index.</value>
    Public Property UseHierarchicalIndex() As Boolean
      Get
        Return _useHierarchicalIndex
      End Get
      Set(value As Boolean)
        _useHierarchicalIndex = value
      End Set
    End Property
    ''' <summary>
    ''' true if hierarchical index should be used
    ''' </summary>
    Private _useHierarchicalIndex As Boolean

#End Region
#Region "INIT"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Excel"/> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub

    ''' <summary>
    ''' Initializes the model.
    ''' </summary>
    Private Sub InitModel()
      ' The base constructor has already run, so Action is Cancel and FormatOrientation is
      ' Vertical until changed.
      SelectedModus = New NewFile
      ' Triples start as an empty list, never Nothing. The list copies the empty collection and
      ' does not share it.
      Triples = New List(Of MeasurementItemIdentifierTriple)(New ObservableCollection(Of MeasurementItemIdentifierTriple))
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Gets the standard settings.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetStandardSettings() As Excel

      ' The object initializer runs after the constructors, so these values override the base
      ' defaults. Action becomes Ok, without which ExportService skips the export. Triples stay
      ' the empty list from InitModel.
      Return New Excel With {
                              .FormatOrientation = ExportFormatOrientation.Vertical,
                              .Action = ExportAction.Ok,
                              .ResultsProfile = ExportResultsProfil.AllWithResults,
                              .SelectedModus = New NewFile,
                              .UnitFormat = ExportUnitFormat.Separated,
                              .IncludeIndex = False,
                              .UseHierarchicalIndex = False
                            }
    End Function
#End Region

  End Class

End Namespace

Imports System.ComponentModel
Imports System.Diagnostics
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Measurement

#Region "Enums"
''' <summary>
''' Enumerates the excel value format options
''' </summary>
Public Enum ExportUnitFormat
  Separated
  Integrated
End Enum
''' <summary>
''' Enumerates the export orientation, means results from one setting in one line or in one column
''' </summary>
Public Enum ExportFormatOrientation
  Horizontal
  Vertical
  Auto
End Enum

''' <summary>
''' Enumerates the actions for a dialog
''' </summary>
Public Enum ExportAction
  Ok
  Cancel
End Enum

''' <summary>
''' Enumerates the types for the export of results
''' </summary>
Public Enum ExportResultsProfil
  Profile
  AllWithResults
End Enum
#End Region

''' <summary>
''' Class for the export service
''' Sumarizes all export situation for all targets
''' </summary>
Public Class ExportService
#Region "Import"
  ''' <summary>
  ''' Delegate for target closed Event
  ''' </summary>
  ''' <param name="sender">The sender.</param>
  ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
  Public Delegate Sub TargetClosedEventHandler(sender As Object, e As EventArgs)

  ''' <summary>
  ''' Logger to log errors
  ''' </summary>
  Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger("Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.ExportService")
#End Region
#Region "Properities"
  ''' <summary>
  ''' The settings to the export
  ''' </summary>
  Private _settings As SettingsBase
  ''' <summary>
  ''' The data to export
  ''' </summary>
  Private _data As IEnumerable(Of SingleMeasurement)
  ''' <summary>
  ''' The callback to call when the export ends
  ''' </summary>
  Private _finishedCallback As Action(Of Exception)
#End Region
#Region "Workers"
  ''' <summary>
  ''' worker that do the export
  ''' </summary>
  Private WithEvents _backgroundworker As BackgroundWorker

  ''' <summary>
  ''' attribute for the excel app service
  ''' </summary>
  Private WithEvents _excelApp As ExportFacade
#End Region
#Region "Events"
  ''' <summary>
  ''' Occurs when export target was closed
  ''' </summary>
  Public Event TargetClosed As TargetClosedEventHandler

  ''' <summary>
  ''' Gets a value indicating whether this instance is excel target instance available.
  ''' </summary>
  ''' <value>
  ''' <c>true</c> if this instance is excel target instance available; otherwise, <c>false</c>.
  ''' </value>
  Public ReadOnly Property IsExcelTargetInstanceAvailable() As Boolean
    Get
      Return _excelApp.IsAvailable
    End Get
  End Property


#End Region
#Region "Lifecycle"

  ''' <summary>
  ''' Initializes a new instance of the <see cref="ExportService"/> class.
  ''' </summary>
  Public Sub New()
    _settings = Nothing
    _data = Nothing
    _excelApp = New ExportFacade()
    _backgroundworker = New BackgroundWorker
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="ExportService"/> class with InteropWrapper.
  ''' </summary>
  ''' <param name="interopTestWrapper">The interop test wrapper.</param>
  Public Sub New(interopTestWrapper As InteropWrapper)
    ' As the parameterless constructor; only the facade is built from the given wrapper.
    _settings = Nothing
    _data = Nothing
    _excelApp = New ExportFacade(interopTestWrapper)
    _backgroundworker = New BackgroundWorker
  End Sub

#End Region
#Region "Methods"
  ''' <summary>
  ''' coordinates the export process.
  ''' </summary>
  ''' <param name="settings">The settings.</param>
  ''' <param name="data">The data.</param>
  ''' <param name="finishedCallback">The callback executed when the export finished.</param>
  Public Sub Export(settings As SettingsBase, data As IEnumerable(Of SingleMeasurement), finishedCallback As Action(Of Exception))
    ' A call while an export is still running fails before it replaces that export's fields.
    If _backgroundworker.IsBusy AndAlso settings.Action <> ExportAction.Cancel Then Throw New InvalidOperationException("An export is still running.")
    _finishedCallback = finishedCallback
    _settings = settings
    _data = data
    SpreadWork()
  End Sub

  ''' <summary>
  ''' Determines whether this instance can export.
  ''' </summary>
  ''' <returns></returns>
  Public Function CanExport() As Boolean
    Return _excelApp.CanExport()
  End Function

  ''' <summary>
  ''' Provides the excel instance.
  ''' </summary>
  ''' <param name="settings">The settings.</param>
  Public Sub ProvideExcelInstance(settings As Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings.Excel)

    _excelApp.PrepareExcelInstance(settings)

  End Sub

  ''' <summary>
  ''' spreading the work by the existing export target.
  ''' </summary>
  Private Sub SpreadWork()

    ' Cancel is checked first and applies to any settings type. The finished callback runs at
    ' once on the calling thread, with Nothing as its error, just as a successful export
    ' reports.
    If _settings.Action = ExportAction.Cancel Then
      BackgroundworkerRunWorkerCompleted(Me, New RunWorkerCompletedEventArgs(Nothing, Nothing, False))
      Return
    End If
    ' This is an exact type match, so subclasses of Settings.Excel are not exported. Settings of
    ' any other type start no work, and the finished callback is never called.
    If _settings.GetType() Is GetType(Settings.Excel) Then
      ExportToExcel()
      Return
    End If
  End Sub

  ''' <summary>
  ''' Exports to excel with action handling.
  ''' </summary>
  Private Sub ExportToExcel()

    ' BackgroundWorker throws InvalidOperationException if a previous export is still running.
    _backgroundworker.RunWorkerAsync()
  End Sub
  ''' <summary>
  ''' Handles the DoWork event of the BackgroundWorker control.
  ''' </summary>
  ''' <param name="sender">The source of the event.</param>
  ''' <param name="e">The <see cref="System.ComponentModel.DoWorkEventArgs" /> instance containing the event data.</param>
  Private Sub BackgroundworkerDoWork(sender As Object, e As DoWorkEventArgs) Handles _backgroundworker.DoWork
    ' Any exception from Send is captured by the worker and delivered as e.Error to the
    ' completed handler.
    _excelApp.Send(_data, CType(_settings, Settings.Excel))

  End Sub
  ''' <summary>
  ''' Handles the RunWorkerCompleted event of the BackgroundWorker control.
  ''' </summary>
  ''' <param name="sender">The source of the event.</param>
  ''' <param name="e">The <see cref="System.ComponentModel.RunWorkerCompletedEventArgs" /> instance containing the event data.</param>
  Private Sub BackgroundworkerRunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles _backgroundworker.RunWorkerCompleted
    ' This runs on the thread that started the worker when that thread has a synchronization
    ' context, such as a UI thread. e.Error is Nothing both on success and on cancel.
    If e.Error IsNot Nothing Then
      Log.ErrorException("export failed", e.Error)
    End If

    ' The error is logged before the callback runs. A Nothing callback makes this throw.
    _finishedCallback.Invoke(e.Error)

  End Sub
  ''' <summary>
  ''' Evaluates the excel application instance window coordinates.
  ''' </summary>
  ''' <returns>Coordinates of the excel instance window</returns>
  Public Function EvaluateExcelAppCoordinates() As ExcelWindowProperties
    ' With no facade the function falls through and returns Nothing.
    If _excelApp IsNot Nothing Then
      Return _excelApp.WindowPropertys
    End If
  End Function

  ''' <summary>
  ''' Handles the ExcelClosed event of the _excelApp control.
  ''' </summary>
  ''' <param name="sender">The source of the event.</param>
  ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
  Private Sub _excelApp_ExcelClosed(sender As Object, e As EventArgs) Handles _excelApp.ExcelClosed
    ' The sender passed on is the facade, not this service.
    RaiseEvent TargetClosed(sender, e)
  End Sub
#End Region
End Class

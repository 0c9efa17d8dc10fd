Imports System.Collections.ObjectModel
Imports System.IO
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModel.Dialogs

    ''' <summary>
    ''' Cancelled is the first member, so it is the enum's default value and the one
    ''' ExportDialogViewModel.Model starts with.
    ''' </summary>
    Public Enum ExportChoice
        Cancelled
        Excel
        Csv
    End Enum

    ''' <summary>
    ''' The export dialog's choice: Excel, CSV, or cancelled until one is chosen.
    ''' </summary>
    Public Class ExportDialogViewModel
        Public Property Model As ExportChoice = ExportChoice.Cancelled
    End Class

    ''' <summary>
    ''' One place the spreadsheet export can go, shown under its category.
    ''' </summary>
    Public Class ExportTarget
        Public ReadOnly Property Name As String
        Public ReadOnly Property Category As String
        ''' <summary>
        ''' The mode put into the export settings on OK; for the custom-file target, Ok writes the
        ''' chosen path into this same instance, so choosing again overwrites it.
        ''' </summary>
        Public ReadOnly Property Modus As ModusBase

        Public Sub New(ByVal name As String, ByVal category As String, ByVal modus As ModusBase)
            _Name = name
            _Category = category
            _Modus = modus
        End Sub

        ''' <summary>
        ''' List controls that show an item by its text display the target's name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Lists where the export can go: a new workbook, the templates of the template folder, a
    ''' file of the user's choice and the running workbooks. OK and Cancel each build the export
    ''' settings and close the dialog.
    ''' </summary>
    Public Class SpreadsheetExportDialogViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.ViewModel.Dialogs.SpreadsheetExportDialogViewModel")

        Private _selectedTarget As ExportTarget

        ''' <summary>
        ''' Shared and settable, so it can be changed before a dialog is built; the constructor
        ''' reads it once, and the value ends with a directory separator.
        ''' </summary>
        Public Shared Property TemplateFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Accu-Gold", "Templates") & Path.DirectorySeparatorChar

        Public ReadOnly Property TargetList As New ObservableCollection(Of ExportTarget)
        Public ReadOnly Property OkCommand As RelayCommand
        Public ReadOnly Property CancelCommand As RelayCommand
        Public Property SpreadSheetModel As Settings.Excel
        ''' <summary>
        ''' Replaceable prompt; Ok calls it only for the custom-file target, and a null or empty
        ''' answer keeps the dialog open.
        ''' </summary>
        Public Property ChooseCustomFile As Func(Of String) = Function() WindowServices.AskOpenFile(Nothing, "Excel workbooks|*.xlsx;*.xlsm;*.xls")

        Public Sub New()
            OkCommand = New RelayCommand(AddressOf Ok)
            CancelCommand = New RelayCommand(AddressOf Cancel)
            ' Targets are added in a fixed order (new workbook, templates, custom file, running
            ' workbooks), so the new workbook is at index 0 for the first selection.
            Dim factory As New TemplateFactory()
            TargetList.Add(New ExportTarget("New workbook", "New", New NewFile()))
            For Each template In factory.EvaluateTemplates(TemplateFolder)
                TargetList.Add(New ExportTarget(template.Name, "Templates", New Template With {.SelectedTemplate = template}))
            Next
            TargetList.Add(New ExportTarget("Other workbook ...", "File", New CustomFile()))
            ' Only the running-workbook listing is guarded: a failure there is logged and the
            ' other targets stay, while an exception from EvaluateTemplates leaves the
            ' constructor.
            Try
                For Each workbook In factory.FetchRunningInstancesFiltered(ItemTypesOfSession())
                    TargetList.Add(New ExportTarget(workbook.Name, "Running", New RunningInstance With {.InstanceName = workbook.Name}))
                Next
            Catch ex As Exception
                Log.Warn("Running workbooks could not be listed.", ex)
            End Try
            SelectedTarget = TargetList(0)
        End Sub

        Public Property SelectedTarget As ExportTarget
            Get
                Return _selectedTarget
            End Get
            Set(value As ExportTarget)
                _selectedTarget = value
                RaisePropertyChanged("SelectedTarget")
            End Set
        End Property

        ''' <summary>
        ''' The item types of the session's measurements by sensor, which a running workbook must
        ''' name to be listed.
        ''' </summary>
        Private Shared Function ItemTypesOfSession() As ReadOnlyItemTypesDictionary
            ' Flattens every item of every measurement in the shared ViewModelLocator.Session,
            ' groups them by the sensor type's label identifier and keeps each group's distinct
            ' item types; items of types X, Y and X from sensor S give S mapped to X and Y.
            Dim bySensor = ViewModelLocator.Session.Measurements.SelectMany(Function(m) m.MeasurementItemCollection).
                GroupBy(Function(i) i.IdentifierTriple.SensorType.LabelResource.Identifier).
                ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(i) i.IdentifierTriple.ItemType).Distinct().ToList().AsReadOnly())
            Return New ReadOnlyItemTypesDictionary(bySensor)
        End Function

        ''' <summary>
        ''' A custom file is asked for first; without one, the dialog stays open.
        ''' </summary>
        Private Sub Ok()
            If SelectedTarget Is Nothing Then
                Return
            End If
            Dim customFile = TryCast(SelectedTarget.Modus, CustomFile)
            If customFile IsNot Nothing Then
                Dim chosen = ChooseCustomFile.Invoke()
                If String.IsNullOrEmpty(chosen) Then
                    Return
                End If
                customFile.FilePath = chosen
            End If
            ' Starts from the standard settings and overrides only the mode and the action.
            Dim exportSettings = Settings.Excel.GetStandardSettings()
            exportSettings.SelectedModus = SelectedTarget.Modus
            exportSettings.Action = ExportAction.Ok
            Close(exportSettings)
        End Sub

        Private Sub Cancel()
            ' Cancel sends fresh settings that carry only the action, not the standard ones.
            Close(New Settings.Excel With {.Action = ExportAction.Cancel})
        End Sub

        Private Sub Close(ByVal settings As Settings.Excel)
            ' The result is stored before the close message is sent, and Messenger delivers
            ' synchronously, so it is already in place when the message is handled.
            SpreadSheetModel = settings
            Messenger.Default.Send(New CloseDialogMessage())
        End Sub
    End Class

End Namespace

Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Runs one export into Excel through an InteropWrapper: opens Excel by the settings' modus,
''' writes the headers and then each value (and unit) along the settings' orientation.
''' </summary>
Public Class ExportFacade

    Private WithEvents _interopWrapper As InteropWrapper

    ''' <summary>
    ''' Occurs when a workbook of the Excel instance is about to close.
    ''' </summary>
    Public Event ExcelClosed(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        Me.New(New InteropExcelWrapper())
    End Sub

    Public Sub New(ByVal interopWrapper As InteropWrapper)
        _interopWrapper = interopWrapper
    End Sub

    Public ReadOnly Property IsAvailable As Boolean
        Get
            Return _interopWrapper.IsWorkbookOpen
        End Get
    End Property

    Public ReadOnly Property WindowPropertys As ExcelWindowProperties
        Get
            Return _interopWrapper.WindowProperties
        End Get
    End Property

    Public Function CanExport() As Boolean
        Return _interopWrapper.CanExport()
    End Function

    Public Sub PrepareExcelInstance(ByVal settings As Settings.Excel)
        _interopWrapper.OpenExcelApplication(settings)
    End Sub

    ''' <summary>
    ''' The export itself. Headers (and integrated units) go where the workbook names them, else
    ''' into the next free cells outside the named columns (rows); the last scan moves all series
    ''' onto the last filled row (or column), and measurement n goes n cells past it.
    ''' </summary>
    Public Sub Send(ByVal data As IEnumerable(Of SingleMeasurement), ByVal settings As Settings.Excel)
        ' Auto lays out as Vertical.
        Dim orientation = If(settings.FormatOrientation = ExportFormatOrientation.Auto, ExportFormatOrientation.Vertical, settings.FormatOrientation)
        _interopWrapper.OpenExcelApplication(settings)
        Dim container As New ExportDataContainer()
        container.BuildExportDataLists(data, settings)
        If settings.ResultsProfile = ExportResultsProfil.Profile Then
            container.RebuildExportDataItemInfos(settings)
        End If

        _interopWrapper.ScanTemplateForNamedRanges(orientation, False)
        Call New TemplateHeaderWriter(_interopWrapper).AddHeader(container.InfoList, settings.UnitFormat, settings.UseHierarchicalIndex, orientation)
        If settings.UnitFormat = ExportUnitFormat.Integrated Then
            ' Finds the unit cells the headers named, where they are.
            _interopWrapper.ScanTemplateForNamedRanges(orientation, False)
            For Each info In container.InfoList
                WriteAtOffset(TokenConverter.ConvertToNewUnitToken(info), info.Unit, 0, orientation)
            Next
        End If
        _interopWrapper.ScanTemplateForNamedRanges(orientation)

        For rowIndex = 0 To container.ItemsList.Count - 1
            For Each item In container.ItemsList(rowIndex)
                WriteAtOffset(TokenConverter.ConvertToNewToken(item.Info), item.Value, rowIndex + 1, orientation)
                If settings.UnitFormat = ExportUnitFormat.Separated Then
                    WriteAtOffset(TokenConverter.ConvertToNewUnitColToken(item.Info), item.Info.Unit, rowIndex + 1, orientation)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes into the cell offset cells below (Vertical) or right of (Horizontal) the named
    ''' range; a token the workbook does not name is skipped.
    ''' </summary>
    Private Sub WriteAtOffset(ByVal token As String, ByVal value As Object, ByVal offset As Integer, ByVal orientation As ExportFormatOrientation)
        Dim namedRange As ExcelRange = Nothing
        If _interopWrapper.NamedRanges.NamedRanges.TryGetValue(token, namedRange) Then
            If orientation = ExportFormatOrientation.Horizontal Then
                _interopWrapper.InsertToRange(value, _interopWrapper.GetExcelRangeByOffset(namedRange, 0, offset))
            Else
                _interopWrapper.InsertToRange(value, _interopWrapper.GetExcelRangeByOffset(namedRange, offset, 0))
            End If
        End If
    End Sub

    Private Sub InteropWrapperWorkbookBeforeClose(ByVal sender As Object, ByVal e As EventArgs) Handles _interopWrapper.WorkbookBeforeClose
        RaiseEvent ExcelClosed(Me, e)
    End Sub

End Class

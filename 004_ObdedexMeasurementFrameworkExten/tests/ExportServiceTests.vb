Imports System.IO
Imports System.Threading
Imports ClosedXML.Excel
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Xunit

' One class: the export service's logger takes the writer factory that is set when it is first used.
Public Class ExportServiceTests
    ''' <summary>
    ''' One device and one sensor are shared by every item, so every data header gets "MS 1" in the
    ''' row beneath it.
    ''' </summary>
    Private Shared ReadOnly Device As New DeviceType("DeviceTypeAccuGold", "Accu-Gold")
    Private Shared ReadOnly Sensor As New SensorType("SensorTypeMS 1", "MS 1")
    Private Shared ReadOnly StartTime As New ItemType(2, "ItemTypeStartTime", "Start time")
    Private Shared ReadOnly Dose As New ItemType(3, "ItemTypeDose", "Dose")
    Private Shared ReadOnly Ratio As New ItemType(4, "ItemTypeRatio", "Ratio")
    Private Shared ReadOnly Wave As New ItemType(5, "ItemTypeWave", "Wave")

    ''' <summary>
    ''' A shared constructor runs before the class is first used, so the debug writer factory is set
    ''' before any ExportService logs. The failure test later reads the last logged exception back
    ''' from LogWriterDebug.
    ''' </summary>
    Shared Sub New()
        Logger.SetLogWriterFactory(New LogWriterDebugFactory())
    End Sub

    Private Shared Function Triple(itemType As ItemType) As MeasurementItemIdentifierTriple
        Return New MeasurementItemIdentifierTriple(Device, Sensor, itemType)
    End Function

    ''' <summary>
    ''' Measurement i has start time 9:i, dose 1.25·(i+1) mGy and ratio (12.5+i) %. For example,
    ''' first = 3 and count = 2 give doses 5 and 6.25, which the stream test expects after 3.75.
    ''' </summary>
    Private Shared Function Measurements(first As Integer, count As Integer) As List(Of SingleMeasurement)
        Return Enumerable.Range(first, count).Select(Function(i) New SingleMeasurement(i, {
            New MeasurementItem(Triple(StartTime), New Date(2024, 5, 1, 9, i, 0), Nothing),
            New MeasurementItem(Triple(Dose), 1.25 * (i + 1), "mGy"),
            New MeasurementItem(Triple(Ratio), 12.5 + i, "%"),
            New MeasurementItem(Triple(Wave), New Double() {0.1, 0.2}, "mGy/s")})).ToList()
    End Function

    ''' <summary>
    ''' The call waits up to 30 seconds for the callback and returns the exception it passed.
    ''' Nothing means the export succeeded, and a callback that never comes fails the assertion.
    ''' </summary>
    Private Shared Function Export(wrapper As InteropExcelWrapper, settings As Settings.Excel, Optional first As Integer = 0, Optional count As Integer = 3) As Exception
        Dim done As New ManualResetEvent(False)
        Dim failure As Exception = New Exception("callback not called")
        Call New ExportService(wrapper).Export(settings, Measurements(first, count), Sub(e)
                                                                            failure = e
                                                                            done.Set()
                                                                        End Sub)
        Assert.True(done.WaitOne(30000))
        Return failure
    End Function

    ''' <summary>
    ''' Each row becomes its cells joined by "|", starting at A1. Empty cells give empty fields, so
    ''' six empty cells read as "|||||".
    ''' </summary>
    Private Shared Function Cells(wrapper As InteropExcelWrapper, sheet As String, rows As Integer, columns As Integer) As String()
        Dim origin As New ExcelRange With {.WorksheetName = sheet, .Position = New ExcelRangePosition(1, 1)}
        Return Enumerable.Range(0, rows).Select(Function(r) String.Join("|", Enumerable.Range(0, columns).Select(Function(c) wrapper.GetExcelRangeByOffset(origin, r, c).Value))).ToArray()
    End Function

    ''' <summary>
    ''' The index column is on by default. Tests that turn it off do so to move the first data
    ''' header into column A.
    ''' </summary>
    Private Shared Function Standard() As Settings.Excel
        Dim settings = Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings.Excel.GetStandardSettings()
        settings.IncludeIndex = True
        Return settings
    End Function

    <Theory>
    <InlineData(ExportFormatOrientation.Vertical)>
    <InlineData(ExportFormatOrientation.Auto)>
    Public Sub ExportsVerticalWithSeparatedUnitsAndSkipsWaves(orientation As ExportFormatOrientation)
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.FormatOrientation = orientation
        Assert.Null(Export(wrapper, settings))
        ' The rows are header, then sensor, then one row per measurement. The dose unit gets its
        ' own Unit column, 12.5 % becomes 0.125, the wave has no column, and row 6 stays empty
        ' after three measurements.
        Assert.Equal({"Index|Start time|Dose|Unit|Ratio|",
                      "||MS 1||MS 1|",
                      "1|" & New Date(2024, 5, 1, 9, 0, 0).ToString() & "|1.25|mGy|0.125|",
                      "2|" & New Date(2024, 5, 1, 9, 1, 0).ToString() & "|2.5|mGy|0.135|",
                      "3|" & New Date(2024, 5, 1, 9, 2, 0).ToString() & "|3.75|mGy|0.145|",
                      "|||||"}, Cells(wrapper, "Sheet1", 6, 6))
    End Sub

    <Fact>
    Public Sub ExportsIntegratedUnitsBelowTheSensorLabel()
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.UnitFormat = ExportUnitFormat.Integrated
        settings.IncludeIndex = False
        Assert.Null(Export(wrapper, settings))
        ' With Integrated units, "mGy" sits in row 3 under the dose's sensor label and the ratio's
        ' unit cell stays empty. The data then starts in row 4, where 1.25 and 0.125 follow the
        ' start time.
        Assert.Equal({"Start time|Dose|Ratio|", "|MS 1|MS 1|", "|mGy||"}, Cells(wrapper, "Sheet1", 3, 4))
        Assert.Equal("1.25|0.125", String.Join("|", Cells(wrapper, "Sheet1", 4, 3)(3).Split("|"c).Skip(1)))
    End Sub

    <Fact>
    Public Sub ExportsHorizontalWithHeadersDownTheFirstColumn()
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.FormatOrientation = ExportFormatOrientation.Horizontal
        Assert.Null(Export(wrapper, settings))
        ' Headers run down column A with sensor labels in B, and measurements fill from column C
        ' onward. Row 2 is cut to three fields, so only the first start time is compared.
        Assert.Equal({"Index||1|2|3", "Start time||" & New Date(2024, 5, 1, 9, 0, 0).ToString(), "Dose|MS 1|1.25|2.5|3.75", "Unit||mGy|mGy|mGy", "Ratio|MS 1|0.125|0.135|0.145"},
                     Cells(wrapper, "Sheet1", 5, 5).Select(Function(row, i) If(i = 1, String.Join("|", row.Split("|"c).Take(3)), row)).ToArray())
    End Sub

    <Fact>
    Public Sub ProfileExportsOnlyTheTriplesInTheirOrderPlusStartTime()
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.IncludeIndex = False
        settings.ResultsProfile = ExportResultsProfil.Profile
        ' Profile exports only the listed triples, in list order: Ratio before Start time, and no
        ' Dose. With the index off, Ratio lands in A1.
        settings.Triples = {Triple(Ratio), Triple(StartTime)}
        Assert.Null(Export(wrapper, settings))
        Assert.Equal("Ratio|Start time||", Cells(wrapper, "Sheet1", 1, 4)(0))
    End Sub

    <Fact>
    Public Sub FillsTheNamedHeaderOfATemplate()
        ' The folder path ends in a separator so that the template's directory and file name can
        ' be joined directly.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        Using book As New XLWorkbook()
            Dim sheet = book.AddWorksheet("Data")
            sheet.Cell("C5").Value = "Dose here"
            ' The name MS1Dose marks C5 as the dose header cell. The text file beside the workbook
            ' must not count as a template.
            book.NamedRanges.Add("MS1Dose", sheet.Range("C5"))
            book.SaveAs(folder & "Report.xlsx")
        End Using
        File.WriteAllText(folder & "notes.txt", "not a template")

        Dim templates = New TemplateFactory().EvaluateTemplates(folder)
        Assert.Equal("Report", Assert.Single(templates).Name)

        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.SelectedModus = New Template With {.SelectedTemplate = templates(0)}
        settings.ResultsProfile = ExportResultsProfil.Profile
        settings.Triples = {Triple(Dose)}
        settings.UnitFormat = ExportUnitFormat.Integrated
        Assert.Null(Export(wrapper, settings))
        ' Column C from row 5 down shows "Dose" in place of "Dose here", then the sensor, the
        ' integrated unit, and the first two doses.
        Assert.Equal({"Dose", "MS 1", "mGy", "1.25", "2.5"}, Cells(wrapper, "Data", 9, 3).Skip(4).Select(Function(row) row.Split("|"c)(2)).ToArray())
    End Sub

    <Fact>
    Public Sub NewHeadersKeepOutOfTheColumnsTheTemplateNames()
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xlsx")
        Using book As New XLWorkbook()
            Dim sheet = book.AddWorksheet("Log")
            ' Both named cells are in row 3. The Unit header, which the workbook does not name,
            ' goes to the next free cell outside the named columns, column C, starting at row 1.
            book.NamedRanges.Add("StartTime", sheet.Range("A3"))
            book.NamedRanges.Add("MS1Dose", sheet.Range("B3"))
            book.SaveAs(file)
        End Using
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.SelectedModus = New CustomFile With {.FilePath = file}
        settings.IncludeIndex = False
        settings.ResultsProfile = ExportResultsProfil.Profile
        settings.Triples = {Triple(StartTime), Triple(Dose)}
        Assert.Null(Export(wrapper, settings))
        ' The sensor row 4 is the last filled row, so measurement 1 goes one row past it, in row
        ' 5. Its unit follows in column C on the same row.
        Assert.Equal({"||Unit", "||", "Start time|Dose|", "|MS 1|", New Date(2024, 5, 1, 9, 0, 0).ToString() & "|1.25|mGy"}, Cells(wrapper, "Log", 5, 3))
    End Sub

    <Theory>
    <InlineData(ExportUnitFormat.Separated, "")>
    <InlineData(ExportUnitFormat.Integrated, "mGy|")>
    Public Sub SecondStreamExportGoesBelowTheRowsOfTheFirst(unitFormat As ExportUnitFormat, unitRow As String)
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        settings.UnitFormat = unitFormat
        settings.SelectedModus = New Modus.Stream()
        Assert.Null(Export(wrapper, settings))
        ' In stream mode, the second export of two measurements reuses the workbook and writes no
        ' second header block. Its doses 5 and 6.25 follow 3.75 directly, after the integrated
        ' "mGy" row when units are integrated.
        Assert.Null(Export(wrapper, settings, 3, 2))
        Assert.Equal("Dose|MS 1|" & unitRow & "1.25|2.5|3.75|5|6.25", String.Join("|", Cells(wrapper, "Sheet1", 9, 3).Select(Function(row) row.Split("|"c)(2))).TrimEnd("|"c))
    End Sub

    <Fact>
    Public Sub CustomFileThatCannotBeOpenedFallsBackToANewWorkbookAndStreamReusesIt()
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        ' A file that cannot be opened does not fail the export. The data goes to Sheet1 of a new
        ' workbook instead.
        settings.SelectedModus = New CustomFile With {.FilePath = "/no/such/book.xlsx"}
        Assert.Null(Export(wrapper, settings))
        Assert.Equal("Index|Start time", Cells(wrapper, "Sheet1", 1, 2)(0))

        Dim streamWrapper As New InteropExcelWrapper()
        settings.SelectedModus = New Modus.Stream()
        Assert.Null(Export(streamWrapper, settings))
        Assert.True(streamWrapper.IsWorkbookOpen)
        Dim first = streamWrapper.WindowProperties
        Assert.Null(Export(streamWrapper, settings))
        ' Assert.Same shows the second stream export keeps the very same window-properties object,
        ' so the open workbook is reused rather than reopened.
        Assert.Same(first, streamWrapper.WindowProperties)
    End Sub

    <Fact>
    Public Sub ASecondServiceLeavesTheFirstServicesExportAlone()
        Dim wrapper As New InteropExcelWrapper()
        Dim done As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        Call New ExportService(wrapper).Export(Standard(), Measurements(0, 3), Sub(e)
                                                                                failure = e
                                                                                done.Set()
                                                                            End Sub)
        ' A second service with its own wrapper is created while the first export may still be
        ' running. The first export must still finish and write index 3 in A5.
        Dim second As New ExportService(New InteropExcelWrapper())
        Assert.True(done.WaitOne(30000))
        Assert.Null(failure)
        Assert.Equal("3", Cells(wrapper, "Sheet1", 5, 1)(4))
    End Sub

    <Fact>
    Public Sub ContainerBuildsAgainAfterItsListsAreCleared()
        Dim container As New ExportDataContainer()
        container.BuildExportDataLists(Measurements(0, 1), Standard())
        ' After both lists are cleared, a new build reflects only the second call: two rows, and
        ' each header once.
        container.ClearInfoList()
        container.ClearItemsList()
        container.BuildExportDataLists(Measurements(0, 2), Standard())
        Assert.Equal(2, container.ItemsList.Count)
        Assert.Equal({"Index", "Start time", "Dose", "Ratio"}, container.InfoList.Select(Function(info) info.Label))
    End Sub

    <Fact>
    Public Sub CancelCallsBackAtOnceWithoutExport()
        Dim wrapper As New InteropExcelWrapper()
        Dim settings = Standard()
        ' Cancel makes the callback come with Nothing, and no Excel instance is ever opened.
        settings.Action = ExportAction.Cancel
        Assert.Null(Export(wrapper, settings))
        Assert.False(wrapper.IsExcelInstanceOpen)
    End Sub

    <Fact>
    Public Sub FailureReachesTheCallbackAndTheLog()
        Dim blocker = Path.GetTempFileName()
        Dim settings = Standard()
        ' The template directory lies beneath a file, so opening fails. The same exception object
        ' must reach both the callback and the debug log at Error level.
        settings.SelectedModus = New Template With {.SelectedTemplate = New ExcelTemplate("a.xlsx", "a", blocker & "/sub/")}
        Dim failure = Export(New InteropExcelWrapper(), settings)
        Assert.StartsWith("Could not open Excel Application.", failure.Message)
        Assert.Same(failure, LogWriterDebug.OverallDebugInfo.LastException)
        Assert.Equal(LogLevel.Error, LogWriterDebug.OverallDebugInfo.LastLogLevel)
    End Sub

    <Fact>
    Public Sub CanExportOnlyWhenExcelIsRegistered()
        Dim wrapper As New InteropExcelWrapper()
        Dim classes = Microsoft.Win32.Registry.ClassesRoot
        ' CanExport follows whether the Excel.Application key exists under the classes root. The
        ' key is removed for the check, created, and removed again at the end only if it was
        ' absent before.
        Dim registered = classes.OpenSubKey("Excel.Application") IsNot Nothing
        classes.DeleteSubKeyTree("Excel.Application", False)
        Try
            Assert.False(wrapper.CanExport())
            classes.CreateSubKey("Excel.Application").Close()
            Assert.True(wrapper.CanExport())
        Finally
            If Not registered Then classes.DeleteSubKeyTree("Excel.Application", False)
        End Try
    End Sub
End Class

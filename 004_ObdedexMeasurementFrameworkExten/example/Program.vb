Imports System.Threading
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

' Exports three measurements (start time, dose with unit, percentage, and a wave that is skipped)
' into a new workbook of the Excel stand-in, then prints the cells it received.
Module Program
    Sub Main(args As String())
        ' Every item pairs the same device and sensor with one of four item types, so all data
        ' headers share the sensor label "MS 1".
        Dim device As New DeviceType("DeviceTypeAccuGold", "Accu-Gold")
        Dim sensor As New SensorType("SensorTypeMS 1", "MS 1")
        Dim startTime As New ItemType(2, "ItemTypeStartTime", "Start time")
        Dim dose As New ItemType(3, "ItemTypeDose", "Dose")
        Dim ratio As New ItemType(4, "ItemTypeRatio", "Ratio")
        Dim wave As New ItemType(5, "ItemTypeWave", "Wave")

        Dim measurements As New List(Of SingleMeasurement)
        ' Measurement i (0 to 2) starts at 9:i and has dose 1.25·(i+1) mGy and ratio 12.5+i %. For
        ' example, i = 1 gives 2.5 mGy and 13.5 %, which lands in the sheet as the fraction 0.135.
        For index = 0 To 2
            measurements.Add(New SingleMeasurement(index, {
                New MeasurementItem(New MeasurementItemIdentifierTriple(device, sensor, startTime), New Date(2024, 5, 1, 9, index, 0), Nothing),
                New MeasurementItem(New MeasurementItemIdentifierTriple(device, sensor, dose), 1.25 * (index + 1), "mGy"),
                New MeasurementItem(New MeasurementItemIdentifierTriple(device, sensor, ratio), 12.5 + index, "%"),
                New MeasurementItem(New MeasurementItemIdentifierTriple(device, sensor, wave), New Double() {0.1, 0.2}, "mGy/s")}))
        Next

        Dim exportSettings = Settings.Excel.GetStandardSettings()
        ' The index column numbers the measurements from 1, not from their own indices 0 to 2.
        exportSettings.IncludeIndex = True
        ' "Horizontal" puts the headers down the first column and the measurements across.
        ' "Integrated" writes each unit under its sensor label instead of in a separate Unit
        ' column.
        If args.Contains("Horizontal") Then exportSettings.FormatOrientation = ExportFormatOrientation.Horizontal
        If args.Contains("Integrated") Then exportSettings.UnitFormat = ExportUnitFormat.Integrated

        Dim wrapper As New InteropExcelWrapper()
        Dim done As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        ' Export reports its end through the callback, with Nothing on success or the exception
        ' otherwise. The event makes Main wait for it in both cases before reading cells.
        Call New ExportService(wrapper).Export(exportSettings, measurements, Sub(e)
                                                                          failure = e
                                                                          done.Set()
                                                                      End Sub)
        done.WaitOne()
        Console.WriteLine("Callback error: " & If(failure Is Nothing, "Nothing", failure.ToString()))

        ' Offsets are row first, then column, from A1 of Sheet1, so this reads an 8×8 block from
        ' A1 to H8.
        Dim origin As New ExcelRange With {.WorksheetName = "Sheet1", .Position = New ExcelRangePosition(1, 1)}
        For row = 0 To 7
            Dim cells As New List(Of String)
            For column = 0 To 7
                cells.Add(wrapper.GetExcelRangeByOffset(origin, row, column).Value)
            Next
            Console.WriteLine(String.Join(" | ", cells))
        Next
    End Sub
End Module

' Turns measurement items and their identifier triples into export cells and column descriptors
' for the Excel export. ConvertToExportDataItem filters first: it drops wave items and, in profile
' mode, items not listed in the settings. It then builds the descriptor from the triple, the unit
' from the item's standard format and the value from GetDataInProperFormat. A Nothing result tells
' the caller that an item is excluded.
Option Strict On
Option Explicit On

Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Common

Namespace Excel

Partial Public Class ExportDataConverter

    Private _settings As Settings.Excel

    Public Sub New(ByVal settings As Settings.Excel)
        _settings = settings
    End Sub

    Public Function ConvertToExportDataItem(ByVal measurementItem As MeasurementItem) As ExportDataItem
        Dim exportDataItem As New ExportDataItem
        If IsWaveMeasurementItem(measurementItem) Then
            exportDataItem = Nothing
        Else
            ' In profile mode only items matching one of settings.Triples pass, plus start time
            ' and error message items. Otherwise every non-wave item is exported.
            If _settings.ResultsProfile = ExportResultsProfil.Profile And IsInExportProfile(measurementItem) = False Then
                exportDataItem = Nothing
            Else
                Dim data = GetDataInProperFormat(measurementItem)
                ' Info has to be assigned before the With block, since the block sets Unit on it.
                exportDataItem.Info = ConvertToExportDataItemInfo(measurementItem.IdentifierTriple)
                With exportDataItem
                    .Info.Unit = GetUnitFromMeasurementItem(measurementItem)
                    .Value = data
                End With
            End If
        End If
        Return exportDataItem
    End Function

    Public Function ConvertToExportDataItemInfo(ByVal triple As MeasurementItemIdentifierTriple) As ExportDataItemInfo
        Dim item As New ExportDataItemInfo()
        With item
            .Device = triple.DeviceType.LabelResource.Identifier
            .Sensor = triple.SensorType.LabelResource.Identifier
            .SensorLabel = triple.SensorType.LabelResource.Label
            .Type = triple.ItemType.LabelResource.Identifier
            .Label = triple.ItemType.LabelResource.Label
        End With
        Return item
    End Function

    ''' <summary>
    ''' The unit comes from the item's string representation in the invariant culture. A format
    ''' without string support gives an empty string, not Nothing.
    ''' </summary>
    Private Function GetUnitFromMeasurementItem(ByVal item As MeasurementItem) As String
        Dim unit As String = String.Empty
        Dim measurementVisualization As Format = StandardFormatFactory.StandardFormats.Format(item)
        If measurementVisualization.SupportsStringRepresentation Then
            Using formattedMeasurementItemForStringRepresentation = measurementVisualization.FormatToStringRepresentation(item, Globalization.CultureInfo.InvariantCulture)
                unit = formattedMeasurementItemForStringRepresentation.Unit
            End Using
        End If
        Return unit
    End Function

    ''' <summary>
    ''' A string holding the invariant percent sign becomes a fraction: "50 %" loses the sign, is
    ''' trimmed to "50" and returns 0.5. Any other non-empty string is parsed as an invariant
    ''' Double, so "1.5" gives 1.5 and non-numeric text throws FormatException.
    ''' </summary>
    Private Function ParseAndHandlePercentage(ByVal data As Object) As Object
        Dim percent = Globalization.NumberFormatInfo.InvariantInfo.PercentSymbol
        ' Non-string data makes TryCast return Nothing, and Visual Basic treats Nothing = "" as
        ' True. Such values, like empty strings, fall into the empty branch and come back
        ' unchanged.
        Dim stringData As String = TryCast(data, String)
        If stringData IsNot Nothing AndAlso stringData.Contains(percent) Then
            stringData = stringData.Replace(percent, "").Trim()
            data = Double.Parse(stringData, Globalization.CultureInfo.InvariantCulture) / 100
        ElseIf stringData = "" Then
        Else
            data = Double.Parse(CStr(data), Globalization.CultureInfo.InvariantCulture)
        End If
        Return data
    End Function

    Private Function IsWaveMeasurementItem(ByVal measurementItem As MeasurementItem) As Boolean
        Dim result As Boolean = False
        ' Any item type identifier containing "Wave" anywhere counts as a wave item, and the check
        ' is case-sensitive.
        If measurementItem.IdentifierTriple.ItemType.LabelResource.Identifier.Contains("Wave") Then
            result = True
        End If
        Return result
    End Function

    Private Function IsInExportProfile(ByVal measurementItem As MeasurementItem) As Boolean
        Dim itemTriple As MeasurementItemIdentifierTriple = measurementItem.IdentifierTriple
        Dim result As Boolean = False
        ' All three identifiers must match. The loop does not stop early, but the result can only
        ' ever turn True.
        For Each triple As MeasurementItemIdentifierTriple In _settings.Triples
            If (triple.DeviceType.LabelResource.Identifier = itemTriple.DeviceType.LabelResource.Identifier And
               triple.ItemType.LabelResource.Identifier = itemTriple.ItemType.LabelResource.Identifier And
               triple.SensorType.LabelResource.Identifier = itemTriple.SensorType.LabelResource.Identifier) Then
                result = True
            End If
        Next
        ' Start time and error message items are exported even when the profile does not list
        ' them.
        If itemTriple.ItemType.LabelResource.Identifier = "ItemTypeStartTime" Then
            result = True
        End If

        If itemTriple.ItemType.LabelResource.Identifier = "ItemTypeErrorMessage" Then
            result = True
        End If
        Return result
    End Function

End Class

End Namespace

' Collects measurements into rows of export cells and keeps a list of column descriptors alongside
' them. BuildExportDataLists turns each SingleMeasurement into one row, using ExportDataConverter
' for the items and adding each new column descriptor to the shared info list the first time it
' appears. RebuildExportDataItemInfos then replaces that list with one ordered by
' settings.Triples, and it takes each unit from the descriptors gathered while building. So it
' must run after BuildExportDataLists. The two Clear methods reset the rows and the descriptors
' separately.
Option Strict On
Option Explicit On

Imports Obdedex.LogWrapper.LogWrapper
Imports Obdedex.LogWrapper.Writer

Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Common

Namespace Excel

Public Class ExportDataContainer

    ''' <summary>
    ''' One inner list per measurement, in input order. Rows can differ in length because converted
    ''' items that come back Nothing are left out.
    ''' </summary>
    Private _exportDataItems As List(Of List(Of ExportDataItem))
    ''' <summary>
    ''' Column descriptors, kept unique by Device, Sensor and Type. The first descriptor seen for a
    ''' key stays, so its Unit and Label win over later ones.
    ''' </summary>
    Private _exportDataItemInfos As List(Of ExportDataItemInfo)

    Public ReadOnly Property ItemsList As List(Of List(Of ExportDataItem))
        Get
            Return Me._exportDataItems
        End Get
    End Property

    Public ReadOnly Property InfoList As List(Of ExportDataItemInfo)
        Get
            Return Me._exportDataItemInfos
        End Get
    End Property

    Public Sub New()
        _exportDataItems = New List(Of List(Of ExportDataItem))
        _exportDataItemInfos = New List(Of ExportDataItemInfo)
    End Sub

    Public Sub BuildExportDataLists(ByVal measurements As IEnumerable(Of SingleMeasurement), ByVal settings As Settings.Excel)
        For Each measurment In measurements
            Dim exportDataItemsList As New List(Of ExportDataItem)
            Dim itemConverter As New ExportDataConverter(settings)
            If settings.IncludeIndex Then
                Dim indexItem As New ExportDataItem
                ' Measurement indexes start at zero, so the cell shows Index + 1: a measurement
                ' with Index 0 gets 1.
                indexItem.Value = measurment.Index + 1
                indexItem.Info = New ExportDataItemInfo() With {.Device = Nothing, .Label = "Index", .Sensor = Nothing, .SensorLabel = Nothing, .Type = "ItemTypeIndex", .Unit = Nothing}
                exportDataItemsList.Add(indexItem)
                UpdateExportDataItemInfoList(indexItem.Info)
            End If
            For Each item In measurment.MeasurementItemCollection
                Dim exportDataItem As ExportDataItem = itemConverter.ConvertToExportDataItem(item)
                ' Items the converter rejects come back as Nothing and are skipped, so they
                ' neither fill a cell nor add a descriptor.
                If exportDataItem IsNot Nothing Then
                    exportDataItemsList.Add(exportDataItem)
                    UpdateExportDataItemInfoList(exportDataItem.Info)
                End If
            Next
            ' ClearItemsList sets the rows to Nothing, so the list is created again here before
            ' the first row is appended.
            If _exportDataItems Is Nothing Then
                _exportDataItems = New List(Of List(Of ExportDataItem))()
            End If
            _exportDataItems.Add(exportDataItemsList)
        Next
    End Sub

    ''' <summary>
    ''' When enabled, Index comes first, then one descriptor per triple in the order of
    ''' settings.Triples. Each unit is copied from the matching descriptor gathered during building.
    ''' With no match the search returns an empty info, so the unit becomes Nothing.
    ''' </summary>
    Public Sub RebuildExportDataItemInfos(ByVal settings As Settings.Excel)
        Dim newInfoList As New List(Of ExportDataItemInfo)
        If settings.IncludeIndex Then
            Dim indexItemInfo As ExportDataItemInfo
            indexItemInfo = New ExportDataItemInfo() With {.Device = Nothing, .Label = "Index", .Sensor = Nothing, .SensorLabel = Nothing, .Type = "ItemTypeIndex", .Unit = Nothing}
            newInfoList.Add(indexItemInfo)
        End If
        For Each triple As MeasurementItemIdentifierTriple In settings.Triples
            Dim convert As New ExportDataConverter(settings)
            Dim newInfo As ExportDataItemInfo = convert.ConvertToExportDataItemInfo(triple)
            Dim unit As String = SearchForExportDataItemInfo(triple).Unit
            ' Virtual measurement flags are kept only if building produced a matching descriptor
            ' with a label. The empty info returned on no match has no label, so such a triple is
            ' dropped, and a kept flag is added without a unit.
            If triple.ItemType.Id = StandardItemTypes.VirtualMeasurementFlag.Id Then
                If SearchForExportDataItemInfo(triple).Label IsNot Nothing Then
                    newInfoList.Add(newInfo)
                End If
            Else
                newInfo.Unit = unit
                newInfoList.Add(newInfo)
            End If
        Next
        _exportDataItemInfos = newInfoList
    End Sub

    ''' <summary>
    ''' Scans the whole list and returns the last match. When nothing matches it returns a new
    ''' ExportDataItemInfo with every property Nothing, so callers never get Nothing back.
    ''' </summary>
    Private Function SearchForExportDataItemInfo(ByVal triple As MeasurementItemIdentifierTriple) As ExportDataItemInfo
        Dim info As New ExportDataItemInfo
        For Each item As ExportDataItemInfo In _exportDataItemInfos
            If TripleMatchesExportDataItemInfo(item, triple) Then
                info = item
            End If
        Next
        Return info
    End Function

    Private Function TripleMatchesExportDataItemInfo(ByVal item As ExportDataItemInfo, ByVal triple As MeasurementItemIdentifierTriple) As Boolean
        ' Compares the same three keys that ExportDataItemInfosContains uses, taken here from the
        ' triple's identifiers.
        Return item.Device = triple.DeviceType.LabelResource.Identifier And item.Sensor = triple.SensorType.LabelResource.Identifier And item.Type = triple.ItemType.LabelResource.Identifier
    End Function

    Private Sub UpdateExportDataItemInfoList(ByVal info As ExportDataItemInfo)
        If Not ExportDataItemInfosContains(info) Then
            Me._exportDataItemInfos.Add(info)
        End If
    End Sub

    Private Function ExportDataItemInfosContains(ByVal info As ExportDataItemInfo) As Boolean
        Dim result As Boolean = False
        For Each item As ExportDataItemInfo In Me._exportDataItemInfos
            If item.Device = info.Device And item.Sensor = info.Sensor And item.Type = info.Type Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Replaces the list with a new empty one, so a list a caller still holds is left as it was.
    ''' </summary>
    Public Sub ClearInfoList()
        _exportDataItemInfos = New List(Of ExportDataItemInfo)
    End Sub

    ''' <summary>
    ''' After this call ItemsList returns Nothing until BuildExportDataLists runs again and
    ''' recreates the list.
    ''' </summary>
    Public Sub ClearItemsList()
        _exportDataItems = Nothing
    End Sub
End Class

End Namespace

Namespace Excel
    ''' <summary>
    ''' Writes header cells and names each one with a token so later writes can find it.
    ''' _headerIndex counts newly created header positions for the life of this instance.
    ''' </summary>
    Public Class TemplateHeaderWriter

        Private _excelInstance As InteropWrapper
        Private _headerIndex As Integer
        Private _orientation As ExportFormatOrientation = ExportFormatOrientation.Vertical

        Public Sub New(ByVal excelInstance As InteropWrapper)
            _excelInstance = excelInstance
            _headerIndex = 0
        End Sub

        Public Sub AddHeader(ByVal dataItemInfos As List(Of ExportDataItemInfo), ByVal unitFormat As ExportUnitFormat, ByVal useHierarchicalIndex As Boolean, Optional ByVal orientation As ExportFormatOrientation = ExportFormatOrientation.Vertical)
            _orientation = orientation
            For Each itemInfo As ExportDataItemInfo In dataItemInfos
                WriteHeaderToRange(itemInfo, unitFormat, useHierarchicalIndex)
            Next
        End Sub

        ''' <summary>
        ''' Writes the caption, the sensor label and the unit handling for one item.
        ''' </summary>
        Private Sub WriteHeaderToRange(ByVal dataItemInfo As ExportDataItemInfo, ByVal unitFormat As ExportUnitFormat, ByVal useHierarchicalIndex As Boolean)
            Dim cellText As String

            ' Only one kind of index column is written: the hierarchical index when
            ' useHierarchicalIndex is set, otherwise the plain index.
            If (useHierarchicalIndex AndAlso dataItemInfo.Type = "ItemTypeIndex") OrElse (Not useHierarchicalIndex AndAlso dataItemInfo.Type = "MeasurementHierarchicalIndex") Then
                Return
            End If
            Dim token As String
            token = TokenConverter.ConvertToNewToken(dataItemInfo)

            Dim newCaptionRange As ExcelRange
            ' Reuses a range the template already names with this token, otherwise takes the next
            ' empty range.
            newCaptionRange = NameNewRangeWithToken(token)

            If dataItemInfo.Type = "ItemTypeStartTime" Then
                ' The start-time column gets only a caption and no sensor label cell. A Nothing
                ' label is written as an empty string.
                cellText = If(dataItemInfo.Label <> Nothing, dataItemInfo.Label, "")
                _excelInstance.InsertToRange(cellText, newCaptionRange)
            Else
                _excelInstance.InsertToRange(dataItemInfo.Label, newCaptionRange)
                Dim sensorTitleCell As ExcelRange
                ' The sensor label goes one step past the caption, and the integrated unit two steps.
                sensorTitleCell = GetRangeAlongHeader(newCaptionRange, 1)
                cellText = If(dataItemInfo.SensorLabel <> Nothing, dataItemInfo.SensorLabel, "")
                _excelInstance.InsertToRange(cellText, sensorTitleCell)
            End If

            ' Separated gives the unit its own named range, labelled "Unit". Integrated only
            ' names the cell two steps past the caption with the unit token. Other formats add no
            ' unit.
            If unitFormat = ExportUnitFormat.Separated Then
                Dim unitLabelToken As String = TokenConverter.ConvertToNewUnitColToken(dataItemInfo)
                If unitLabelToken <> String.Empty Then
                    Dim unitNameRange As ExcelRange = NameNewRangeWithToken(unitLabelToken)
                    _excelInstance.InsertToRange("Unit", unitNameRange)
                End If
            ElseIf unitFormat = ExportUnitFormat.Integrated Then
                Dim unitToken As String = TokenConverter.ConvertToNewUnitToken(dataItemInfo)
                If unitToken <> String.Empty Then
                    Dim toBeNamedRange As ExcelRange = GetRangeAlongHeader(newCaptionRange, 2)
                    NameRangeWithToken(toBeNamedRange, unitToken)
                End If
            End If
        End Sub

        Private Function NameNewRangeWithToken(ByVal token As String) As ExcelRange
            ' Headers run across the data's orientation: along a row for Vertical data, down a
            ' column for Horizontal data.
            Dim templateUnitRange As ExcelRange = GetRangeOrNew(token, InvertOrientation(_orientation))
            ' A ParentName already set on a reused range is kept. Only unnamed ranges take the
            ' token.
            If (templateUnitRange.ParentName Is String.Empty) Then
                templateUnitRange.ParentName = token
            End If
            _excelInstance.NameRange(token, templateUnitRange)
            Return templateUnitRange
        End Function

        Private Sub NameRangeWithToken(ByVal range As ExcelRange, ByVal token As String)
            If (range.ParentName Is String.Empty) Then
                range.ParentName = token
            End If
            _excelInstance.NameRange(token, range)
        End Sub

        Private Function GetRangeOrNew(ByVal token As String, ByVal orientation As ExportFormatOrientation) As ExcelRange

            If _excelInstance.NamedRanges.NamedRanges.ContainsKey(token) Then
                Return _excelInstance.NamedRanges.NamedRanges(token)
            End If

            ' Each new header starts its search at (_headerIndex, 1), or (1, _headerIndex) for
            ' Horizontal data, and the index then advances, so the third new token starts at (2, 1).
            Dim newHead As New ExcelRange() With _
                {.ParentName = "", _
                .Value = "", _
                .Position = If(_orientation = ExportFormatOrientation.Horizontal, New ExcelRangePosition(1, _headerIndex), New ExcelRangePosition(_headerIndex, 1))}

            _headerIndex += 1
            Dim outRange As ExcelRange = _excelInstance.GetNextEmptyRange(newHead, orientation, 0)
            ' A new header keeps out of the columns (rows) that the workbook's named headers use.
            While _excelInstance.NamedRanges.NamedRanges.Values.Any(Function(named) named.WorksheetName = outRange.WorksheetName AndAlso If(orientation = ExportFormatOrientation.Horizontal, named.Position.XColumn = outRange.Position.XColumn, named.Position.YRow = outRange.Position.YRow))
                outRange = _excelInstance.GetNextEmptyRange(outRange, orientation, 0)
            End While

            Return outRange
        End Function

        ''' <summary>
        ''' The cell steps past the caption: below it for Vertical data, right of it for Horizontal.
        ''' </summary>
        Private Function GetRangeAlongHeader(ByVal captionRange As ExcelRange, ByVal steps As Integer) As ExcelRange
            If _orientation = ExportFormatOrientation.Horizontal Then
                Return _excelInstance.GetExcelRangeByOffset(captionRange, 0, steps)
            End If
            Return _excelInstance.GetExcelRangeByOffset(captionRange, steps, 0)
        End Function

        ''' <summary>
        ''' Auto maps to Vertical, Vertical to Horizontal and Horizontal to Vertical.
        ''' </summary>
        Private Function InvertOrientation(ByVal orientation As ExportFormatOrientation) As ExportFormatOrientation
            If orientation = ExportFormatOrientation.Auto Then
                orientation = ExportFormatOrientation.Vertical
            ElseIf orientation = ExportFormatOrientation.Vertical Then
                orientation = ExportFormatOrientation.Horizontal
            ElseIf orientation = ExportFormatOrientation.Horizontal Then
                orientation = ExportFormatOrientation.Vertical
            End If
            Return orientation
        End Function

    End Class
End Namespace

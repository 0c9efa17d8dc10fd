Namespace Excel

    Partial Public Class InteropExcelWrapper

        ''' <summary>
        ''' The first empty cell after fromRange, skipping offset cells first: downwards for
        ''' Vertical, to the right otherwise. A start at column or row 0 begins at 1.
        ''' </summary>
        Public Overrides Function GetNextEmptyRange(ByVal fromRange As ExcelRange, ByVal orientation As ExportFormatOrientation, ByVal offset As Integer) As ExcelRange
            Dim candidate = ReadCell(fromRange.WorksheetName, StepFrom(fromRange.Position, orientation, offset + 1))
            While Not String.IsNullOrEmpty(candidate.Value)
                candidate = ReadCell(candidate.WorksheetName, StepFrom(candidate.Position, orientation, 1))
            End While
            Return candidate
        End Function

        ''' <summary>
        ''' Moves a named range onto the common offset: its row for Vertical, its column otherwise.
        ''' </summary>
        Private Function UpdateRange(ByVal range As ExcelRange, ByVal maxOffset As Integer, ByVal orientation As ExportFormatOrientation) As ExcelRangePosition
            If orientation = ExportFormatOrientation.Vertical Then
                Return New ExcelRangePosition(range.Position.XColumn, maxOffset)
            End If
            Return New ExcelRangePosition(maxOffset, range.Position.YRow)
        End Function

        Private Shared Function StepFrom(ByVal position As ExcelRangePosition, ByVal orientation As ExportFormatOrientation, ByVal steps As Integer) As ExcelRangePosition
            If orientation = ExportFormatOrientation.Vertical Then
                Return New ExcelRangePosition(Math.Max(position.XColumn, 1), position.YRow + steps)
            End If
            Return New ExcelRangePosition(position.XColumn + steps, Math.Max(position.YRow, 1))
        End Function

        Private Function ReadCell(ByVal worksheetName As String, ByVal position As ExcelRangePosition) As ExcelRange
            Return UpdateExcelRangeFromExcel(New ExcelRange With {.WorksheetName = worksheetName, .Position = position})
        End Function

    End Class

End Namespace

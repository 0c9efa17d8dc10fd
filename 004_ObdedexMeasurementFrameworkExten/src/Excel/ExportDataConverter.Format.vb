Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

Namespace Excel

    Partial Public Class ExportDataConverter

        ''' <summary>
        ''' Dates stay dates; numbers (a percentage as its fraction) become Doubles; other text, such
        ''' as an error message, stays text. An item without a string representation gives Nothing.
        ''' </summary>
        Private Function GetDataInProperFormat(ByVal measurementItem As MeasurementItem) As Object
            If TypeOf measurementItem.Value Is Date Then
                Return measurementItem.Value
            End If
            Dim itemFormat As Format = StandardFormatFactory.StandardFormats.Format(measurementItem)
            If Not itemFormat.SupportsStringRepresentation Then
                Return Nothing
            End If
            Using formatted = itemFormat.FormatToStringRepresentation(measurementItem, Globalization.CultureInfo.InvariantCulture)
                Try
                    Return ParseAndHandlePercentage(formatted.Value)
                Catch ex As FormatException
                    Return formatted.Value
                End Try
            End Using
        End Function

    End Class

End Namespace

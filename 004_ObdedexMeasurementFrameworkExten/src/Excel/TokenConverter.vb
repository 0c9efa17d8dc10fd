' Builds the defined-name tokens that link export items to spreadsheet cells, as Shared helpers on
' a class that cannot be instantiated. Old tokens join sensor and type and strip spaces, dots and
' "Null"; new tokens also drop "SensorType" and "ItemType". Unit tokens append "Unit" only when
' the item has a unit, and column tokens append "Col" after that, so an item without a unit gets
' String.Empty from every unit variant.
Namespace Excel
    Public Class TokenConverter

        Private Sub New()
        End Sub

        Public Shared Function ConvertToOldToken(ByVal itemInfo As ExportDataItemInfo) As String
            Dim returnToken As String = String.Empty
            If itemInfo.Type = "ItemTypeStartTime" Then
                returnToken = itemInfo.Type
            ElseIf itemInfo.Type = "ItemTypeIndex" Then
                returnToken = itemInfo.Type
            Else
                ' Sensor "SensorType A.1" with type "ItemTypeSpeed" gives
                ' "SensorTypeA1ItemTypeSpeed" here, and ConvertToNewToken turns that into
                ' "A1Speed".
                returnToken = itemInfo.Sensor + itemInfo.Type
            End If

            ' "Null" is removed wherever it occurs, including inside longer names.
            returnToken = returnToken.Replace(" ", "").Replace(".", "").Replace("Null", "")

            Return returnToken
        End Function

        Public Shared Function ConvertToNewToken(ByVal itemInfo As ExportDataItemInfo) As String
            Return ConvertToOldToken(itemInfo).Replace("SensorType", "").Replace("ItemType", "")
        End Function

        Public Shared Function ConvertToNewUnitToken(ByVal exportDataItemInfo As ExportDataItemInfo) As String
            Return ConvertToOldUnitToken(exportDataItemInfo).Replace("SensorType", "").Replace("ItemType", "")
        End Function

        Public Shared Function ConvertToOldUnitToken(ByVal itemInfo As ExportDataItemInfo) As String
            Dim returnToken As String = String.Empty
            If itemInfo.Unit IsNot Nothing AndAlso itemInfo.Unit <> String.Empty Then
                returnToken = ConvertToOldToken(itemInfo) & "Unit"
            End If
            Return returnToken
        End Function

        Public Shared Function ConvertToOldUnitColToken(ByVal itemInfo As ExportDataItemInfo) As String
            Dim returnToken As String = ConvertToOldUnitToken(itemInfo)
            If returnToken <> String.Empty Then
                returnToken += "Col"
            End If
            Return returnToken
        End Function

        Public Shared Function ConvertToNewUnitColToken(ByVal itemInfo As ExportDataItemInfo) As String
            Dim returnToken As String = ConvertToNewUnitToken(itemInfo)
            If returnToken <> String.Empty Then
                returnToken += "Col"
            End If
            Return returnToken
        End Function
    End Class
End Namespace

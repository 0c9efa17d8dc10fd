' Describes one export column by its device, item type and sensor identifiers, together with a
' display label, a sensor label and a unit.
Option Strict On
Option Explicit On

Namespace Excel

Public Class ExportDataItemInfo

    Public Sub New()

    End Sub

    Public Property Device As String

    Public Property Type As String

    Public Property Sensor As String

    Public Property SensorLabel As String

    Public Property Unit As String

    Public Property Label As String

    ''' <summary>
    ''' Joins the properties that are not Nothing in the order Device, Type, Sensor, SensorLabel,
    ''' Unit, Label, each followed by a space. The result therefore ends in a space, and it is empty
    ''' when all are Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As String = String.Empty
        If Not Me.Device Is Nothing Then
            result += Me.Device + " "
        End If
        If Not Me.Type Is Nothing Then
            result += Me.Type + " "
        End If
        If Not Me.Sensor Is Nothing Then
            result += Me.Sensor + " "
        End If
        If Not Me.SensorLabel Is Nothing Then
            result += Me.SensorLabel + " "
        End If
        If Not Me.Unit Is Nothing Then
            result += Me.Unit + " "
        End If
        If Not Me.Label Is Nothing Then
            result += Me.Label + " "
        End If
        Return result
    End Function

End Class

End Namespace

' STAND-IN for the Accu-Gold measuring device, which cannot be had here: it connects, disconnects
' and lists the multi-sensor calibrations stored on it. It measures nothing.
Imports System.Collections.ObjectModel

''' <summary>
''' A calibration stored on the device, for one combination of added filters (AF).
''' </summary>
Public Class MultiSensorCalibration
    Public ReadOnly Property Name As String
    Public ReadOnly Property AFCombination As String

    Public Sub New(ByVal name As String, ByVal afCombination As String)
        _Name = name
        _AFCombination = afCombination
    End Sub
End Class

Public Class AccuGoldDevice
    Private ReadOnly _storedCalibrations As List(Of MultiSensorCalibration)

    Public ReadOnly Property IsConnected As Boolean

    ''' <summary>
    ''' A device as delivered, with three calibrations for two filter combinations.
    ''' </summary>
    Public Sub New()
        Me.New({New MultiSensorCalibration("Calibration 1", "AF 1"), New MultiSensorCalibration("Calibration 2", "AF 1"), New MultiSensorCalibration("Calibration 3", "AF 2")})
    End Sub

    ''' <summary>
    ''' A device with the given calibrations stored on it.
    ''' </summary>
    Public Sub New(ByVal storedCalibrations As IEnumerable(Of MultiSensorCalibration))
        _storedCalibrations = New List(Of MultiSensorCalibration)(storedCalibrations)
    End Sub

    ''' <summary>
    ''' The calibrations of the device; none can be read while it is not connected.
    ''' </summary>
    Public Function ReadCalibrations() As ReadOnlyCollection(Of MultiSensorCalibration)
        If Not IsConnected Then
            Throw New InvalidOperationException("The device is not connected.")
        End If
        Return _storedCalibrations.AsReadOnly()
    End Function

    Public Sub Connect()
        _IsConnected = True
    End Sub

    Public Sub Disconnect()
        _IsConnected = False
    End Sub
End Class

Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Talbelia.AccuGold.Device

Namespace ViewModel

    ''' <summary>
    ''' The device's connection and its multi-sensor calibrations.
    ''' </summary>
    Public Class DeviceViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' The device behind the toggle command; IsConnected reads its state on every get, so views
        ''' see a change only when ToggleConnection raises the notification.
        ''' </summary>
        Private ReadOnly _device As AccuGoldDevice
        ''' <summary>
        ''' Starts empty; ToggleConnection assigns a new collection instead of clearing this one, so
        ''' bound lists follow only through the MultiSensorCalibrations notification.
        ''' </summary>
        Private _calibrations As New ObservableCollection(Of MultiSensorCalibration)
        Private _selectedCalibration As MultiSensorCalibration

        Public ReadOnly Property ToggleConnectionCommand As RelayCommand

        Public Sub New(ByVal device As AccuGoldDevice)
            _device = device
            ToggleConnectionCommand = New RelayCommand(AddressOf ToggleConnection)
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _device.IsConnected
            End Get
        End Property

        ''' <summary>
        ''' Replaced by a new list on each connect and disconnect.
        ''' </summary>
        Public ReadOnly Property MultiSensorCalibrations As ObservableCollection(Of MultiSensorCalibration)
            Get
                Return _calibrations
            End Get
        End Property

        Public Property SelectedCalibration As MultiSensorCalibration
            Get
                Return _selectedCalibration
            End Get
            Set(value As MultiSensorCalibration)
                _selectedCalibration = value
                RaisePropertyChanged("SelectedCalibration")
            End Set
        End Property

        Private Sub ToggleConnection()
            If _device.IsConnected Then
                _device.Disconnect()
                _calibrations = New ObservableCollection(Of MultiSensorCalibration)
            Else
                _device.Connect()
                ' If Connect or ReadCalibrations throws, the old list stays in place and no
                ' notification is raised.
                _calibrations = New ObservableCollection(Of MultiSensorCalibration)(_device.ReadCalibrations())
            End If
            ' The notifications come after the state and list have changed, so bound views read
            ' the new values.
            RaisePropertyChanged("IsConnected")
            RaisePropertyChanged("MultiSensorCalibrations")
            ' Selects the first calibration, or Nothing after a disconnect or when the device
            ' returns none; the setter's notification makes MeasurementTabViewModel refresh
            ' CalibrationTitle.
            SelectedCalibration = _calibrations.FirstOrDefault()
        End Sub
    End Class

End Namespace

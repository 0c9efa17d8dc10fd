Imports System.ComponentModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModel

    ''' <summary>
    ''' Holds the element the wave preview is drawn into (the wave renderer is not part of this
    ''' program).
    ''' </summary>
    Public Class PreviewWaveViewModel
        Public Property WaveTarget As Object
    End Class

    ''' <summary>
    ''' The measurement page and the matrix window: the selected calibration and its sensor info.
    ''' </summary>
    Public Class MeasurementTabViewModel
        Inherits ViewModelBase

        Private ReadOnly _device As DeviceViewModel

        Public ReadOnly Property PreviewWaveViewModel As New PreviewWaveViewModel()
        Public ReadOnly Property InfoCommand As New RelayCommand(Sub() Messenger.Default.Send(New ShowSensorsInfoDialogMessage()))

        Public Sub New(ByVal device As DeviceViewModel)
            _device = device
            AddHandler _device.PropertyChanged, AddressOf OnDevicePropertyChanged
        End Sub

        ''' <summary>
        ''' The name of the device's selected calibration, empty without one.
        ''' </summary>
        Public ReadOnly Property CalibrationTitle As String
            Get
                Return If(_device.SelectedCalibration Is Nothing, String.Empty, _device.SelectedCalibration.Name)
            End Get
        End Property

        Private Sub OnDevicePropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
            If e.PropertyName = "SelectedCalibration" Then
                RaisePropertyChanged("CalibrationTitle")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds the wave page's drawing element and its region-of-interest behavior.
    ''' </summary>
    Public Class WaveTabViewModel
        Inherits ViewModelBase

        Public Property WaveTarget As Object
        Public Property RoiBehavior As Object
    End Class

    ''' <summary>
    ''' The view models shared by the windows and pages.
    ''' </summary>
    Public NotInheritable Class ViewModelLocator
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Session As New Session()
        Public Shared ReadOnly Property DeviceViewModel As New DeviceViewModel(New Talbelia.AccuGold.Device.AccuGoldDevice())
        Public Shared ReadOnly Property MeasurementTabViewModel As New MeasurementTabViewModel(DeviceViewModel)
        Public Shared ReadOnly Property WaveTabViewModel As New WaveTabViewModel()
    End Class

End Namespace

Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

Namespace ViewModel

    ''' <summary>
    ''' The session's measurements as a list with a selection that moves up and down.
    ''' </summary>
    Public Class ListTabViewModel
        Inherits ViewModelBase

        Private _selectedMeasurement As SingleMeasurement

        Public ReadOnly Property Measurements As ObservableCollection(Of SingleMeasurement)
        Public ReadOnly Property NavigateUpCommand As New RelayCommand(Sub() MoveSelection(-1))
        Public ReadOnly Property NavigateDownCommand As New RelayCommand(Sub() MoveSelection(1))

        Public Sub New(ByVal session As Session)
            Measurements = session.Measurements
        End Sub

        Public Property SelectedMeasurement As SingleMeasurement
            Get
                Return _selectedMeasurement
            End Get
            Set(value As SingleMeasurement)
                _selectedMeasurement = value
                RaisePropertyChanged("SelectedMeasurement")
                RaisePropertyChanged("MatrixItems")
            End Set
        End Property

        ''' <summary>
        ''' The selected measurement's items that the matrix shows as tiles: those with a string
        ''' representation (a wave is drawn, not written).
        ''' </summary>
        Public ReadOnly Property MatrixItems As List(Of MeasurementItem)
            Get
                If SelectedMeasurement Is Nothing Then
                    Return New List(Of MeasurementItem)()
                End If
                Return SelectedMeasurement.MeasurementItemCollection.Where(Function(item) StandardFormatFactory.StandardFormats.Format(item).SupportsStringRepresentation).ToList()
            End Get
        End Property

        ''' <summary>
        ''' Moves by steps and stops at the first and last measurement; with none selected, the
        ''' first is selected.
        ''' </summary>
        Private Sub MoveSelection(ByVal steps As Integer)
            If Measurements.Count = 0 Then
                Return
            End If
            Dim index = Measurements.IndexOf(SelectedMeasurement)
            Dim target = If(index < 0, 0, Math.Max(0, Math.Min(Measurements.Count - 1, index + steps)))
            SelectedMeasurement = Measurements(target)
        End Sub
    End Class

End Namespace

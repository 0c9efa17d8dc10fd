Option Explicit On
Option Strict On

Imports Talbelia.AccuGold.ViewModel

''' <summary>
''' Interaction logic for MeasurementTabView.xaml
''' </summary>
Public NotInheritable Class MeasurementTabView
    Private ReadOnly _viewModel As MeasurementTabViewModel

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _viewModel = ViewModelLocator.MeasurementTabViewModel

        Dim previewViewModel = _viewModel.PreviewWaveViewModel
        ' Must follow InitializeComponent, which creates WaveItemsMatrix; the preview's wave
        ' output then goes to this page's viewer.
        previewViewModel.WaveTarget = Me.WaveItemsMatrix
    End Sub

End Class

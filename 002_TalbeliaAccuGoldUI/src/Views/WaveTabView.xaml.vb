' Page code-behind that passes its XAML wave control and ROI behavior to the located view model.
Imports System.Windows.Controls
Imports Talbelia.AccuGold.ViewModel
Imports Obdedex.MeasurementFramework.Formats

Partial Public NotInheritable Class WaveTabView
    Inherits Page

    Private ReadOnly _viewModel As WaveTabViewModel


    Public Sub New()
        InitializeComponent()
        _viewModel = ViewModelLocator.WaveTabViewModel

        ' Runs after InitializeComponent, which creates these named XAML elements.
        _viewModel.WaveTarget = WaveItemsWave
        _viewModel.RoiBehavior = RoiBehavior
    End Sub

End Class

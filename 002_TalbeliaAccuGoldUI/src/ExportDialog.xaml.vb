Imports Talbelia.AccuGold.ViewModel.Dialogs

''' <summary>
''' Asks whether to export to Excel or to a CSV file; closing it otherwise leaves the choice
''' cancelled.
''' </summary>
Public Class ExportDialog

    Public ReadOnly Property ViewModel As New ExportDialogViewModel()

    Private Sub ButtonExcelClick(sender As Object, e As System.Windows.RoutedEventArgs) Handles ButtonExcel.Click
        ViewModel.Model = ExportChoice.Excel
        Close()
    End Sub

    Private Sub ButtonCsvClick(sender As Object, e As System.Windows.RoutedEventArgs) Handles ButtonCsv.Click
        ViewModel.Model = ExportChoice.Csv
        Close()
    End Sub

    Private Sub ButtonCancelClick(sender As Object, e As System.Windows.RoutedEventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

End Class

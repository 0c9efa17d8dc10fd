Imports System.Windows
Imports Talbelia.AccuGold.ViewModel.Messages

''' <summary>
''' Shows a message with a title in a SimpleMessageBoxWindow over the main window.
''' </summary>
Public NotInheritable Class SimpleMessageBox

    Private Sub New()
    End Sub

    Public Shared Sub ShowDialog(ByVal message As String, ByVal title As String)
        Dim window As New SimpleMessageBoxWindow(New ShowSimpleMessageBoxMessage With {.Message = message, .Title = title}) With {
            .Owner = Application.Current.MainWindow}
        window.ShowDialog()
    End Sub

End Class

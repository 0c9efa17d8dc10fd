' Runs a spreadsheet export dialog whose view model comes from the window's resources and whose
' target list is grouped by category. Double-clicking the list or pressing Return runs the view
' model's OK command, and a CloseDialogMessage from the default messenger closes the window. On
' close, the cancel command runs if no spreadsheet model was set.
Imports System.Windows.Data
Imports Talbelia.AccuGold.ViewModel.Dialogs
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Public Class SpreadsheetExportDialog

#Region "Properties"

    Public ReadOnly Property ViewModel As SpreadsheetExportDialogViewModel

#End Region

#Region "SpreadSheetExportDialog"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        InitMessaging()
        ' The view model is the window resource keyed ViewModel, stored in the read-only
        ' property's backing field; it must be set before the grouping call below reads its
        ' TargetList.
        _viewModel = CType(TryFindResource("ViewModel"), SpreadsheetExportDialogViewModel)
        RebuildTargetListWithSeparators()
    End Sub

#Region "Misc"

    Private Sub InitMessaging()
        Messenger.Default.Register(Of CloseDialogMessage)(Me, AddressOf OnCloseDialog)
    End Sub

    Private Sub RebuildTargetListWithSeparators()
        CollectionViewSource.GetDefaultView(_viewModel.TargetList).GroupDescriptions.Add(New PropertyGroupDescription("Category"))
    End Sub

#End Region

#End Region

#Region "EventHandler"

    'Closes the dialog
    Private Sub OnCloseDialog(ByVal msg As CloseDialogMessage)
        Me.Close()
    End Sub

#Region "TargetList"

    Private Sub TargetListMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles TargetList.MouseDoubleClick
        _viewModel.OkCommand.Execute(Me)
    End Sub

    Private Sub TargetListKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles TargetList.KeyDown
        If e.Key = System.Windows.Input.Key.Return Then
            _viewModel.OkCommand.Execute(Me)
        End If
    End Sub

#End Region

#Region "Window"

    Private Sub SpreadsheetExportDialogClosed(sender As Object, e As System.EventArgs) Handles MyBase.Closed
        ' A dialog closed before any SpreadSheetModel is set is treated as cancelled.
        If _viewModel.SpreadSheetModel Is Nothing Then
            _viewModel.CancelCommand.Execute(Me)
        End If
    End Sub

#End Region

    Private Sub WindowMouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        DragMove()
    End Sub

#End Region

End Class

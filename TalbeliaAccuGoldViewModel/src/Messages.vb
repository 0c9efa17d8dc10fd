Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Talbelia.AccuGold.ViewModel.Dialogs

' The messages the view models send and the main window (or a dialog) receives. A message that
' hands a value back is a NotificationMessageAction: the receiver calls Execute with the value.
Namespace ViewModel.Messages

    Public Enum Tab
        Measure
        List
        Wave
    End Enum

    Public Class TabNavigationMessage
        Public Property Tab As Tab
    End Class

    Public Class WaitCursorMessage
        Public Property ShowWaitCursor As Boolean
    End Class

    Public Class ShowSimpleMessageBoxMessage
        Public Property Message As String
        Public Property Title As String
    End Class

    ''' <summary>
    ''' Asks a question in a message box; the callback gets the answer.
    ''' </summary>
    Public Class ShowMessageboxMessage
        Public Property Body As String
        Public Property Style As MsgBoxStyle
        Public Property Title As String
        Public Property Callback As Action(Of MsgBoxResult)
    End Class

    Public Class ShowExportDialogMessage
        Inherits NotificationMessageAction(Of ExportChoice)
        Public Sub New(ByVal callback As Action(Of ExportChoice))
            MyBase.New("ShowExportDialog", callback)
        End Sub
    End Class

    ''' <summary>
    ''' The callback gets the dialog's settings, or Nothing.
    ''' </summary>
    Public Class ShowExportSessionToExcelDialogMessage
        Inherits NotificationMessageAction(Of SettingsBase)
        Public Sub New(ByVal callback As Action(Of SettingsBase))
            MyBase.New("ShowExportSessionToExcelDialog", callback)
        End Sub
    End Class

    ''' <summary>
    ''' The callback gets the chosen file, or an empty string when cancelled.
    ''' </summary>
    Public Class ShowExportCsvFileSaveDialog
        Inherits NotificationMessageAction(Of String)
        Public Property Path As String
        Public Sub New(ByVal callback As Action(Of String))
            MyBase.New("ShowExportCsvFileSaveDialog", callback)
        End Sub
    End Class

    Public Class GetCommentText
        Inherits NotificationMessageAction(Of String)
        Public Sub New(ByVal callback As Action(Of String))
            MyBase.New("GetCommentText", callback)
        End Sub
    End Class

    Public Class ShowSensorsInfoDialogMessage
    End Class

    Public Class ShowApplicationInfoDialogMessage
    End Class

    Public Class ShowOrActivateMatrixViewMessage
    End Class

    Public Class SlideCommentsIntoView
    End Class

    Public Class SlideCommentsOutOfView
    End Class

    Public Class BringMainWindowToForeground
    End Class

    Public Class CloseDialogMessage
    End Class

End Namespace

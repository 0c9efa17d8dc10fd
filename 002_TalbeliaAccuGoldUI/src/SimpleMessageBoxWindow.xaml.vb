Imports Talbelia.AccuGold.ViewModel.Messages

Public Class SimpleMessageBoxWindow

    Public Property DialogData As ShowSimpleMessageBoxMessage

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' DialogData is set before InitializeComponent so the Border's binding finds it on first
    ''' evaluation.
    ''' </summary>
    Public Sub New(ByVal messageBoxData As ShowSimpleMessageBoxMessage)
        ' This call is required by the designer.
        DialogData = messageBoxData
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "EventHandler"

    Private Sub ButtonOk_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonExit_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' The window has no title bar, so pressing anywhere on it drags it.
    ''' </summary>
    Private Sub window_MouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        DragMove()
    End Sub

End Class

Imports System.Threading
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModel.Toast

    ''' <summary>
    ''' How a toast goes away.
    ''' </summary>
    Public Enum ToastClosingMode
        ''' <summary>
        ''' The toast hides itself after its AutoHideTimeoutInSeconds.
        ''' </summary>
        AutoHide
    End Enum

    ''' <summary>
    ''' Text and ClosingMode are fixed at construction; only the timeout can change afterwards.
    ''' </summary>
    Public Class ToastInfo
        Public ReadOnly Property Text As String
        Public ReadOnly Property ClosingMode As ToastClosingMode
        ''' <summary>
        ''' Converted to milliseconds when shown, so 5 gives 5000 ms; 0 hides at once and
        ''' Timeout.Infinite (-1) never hides.
        ''' </summary>
        Public Property AutoHideTimeoutInSeconds As Integer = 5

        Public Sub New(ByVal text As String, ByVal closingMode As ToastClosingMode)
            _Text = text
            _ClosingMode = closingMode
        End Sub
    End Class

    Public Class ShowToastMessage
        Public Property Toast As ToastInfo
    End Class

    Public Class HideToastMessage
    End Class

    ''' <summary>
    ''' Shows the toast of each ShowToastMessage until a HideToastMessage arrives or, for an
    ''' auto-hiding toast, its timeout has passed.
    ''' </summary>
    Public Class ToastViewModel
        Inherits ViewModelBase

        Private _text As String
        Private _isVisible As Boolean
        Private _hideTimer As Timer

        Public Sub New()
            ' Registered with the default messenger, so a toast message sent from anywhere in the
            ' program reaches this instance.
            Messenger.Default.Register(Of ShowToastMessage)(Me, AddressOf OnShowToast)
            Messenger.Default.Register(Of HideToastMessage)(Me, Sub(m) Hide())
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property

        Public ReadOnly Property IsVisible As Boolean
            Get
                Return _isVisible
            End Get
        End Property

        Private Sub OnShowToast(ByVal message As ShowToastMessage)
            ' A new toast disposes the previous timer first and restarts the timeout from its own
            ' value.
            StopTimer()
            _text = message.Toast.Text
            _isVisible = True
            RaisePropertyChanged("Text")
            RaisePropertyChanged("IsVisible")
            If message.Toast.ClosingMode = ToastClosingMode.AutoHide Then
                ' Period Infinite makes the timer fire once; Hide then runs on a thread-pool
                ' thread and raises IsVisible from there.
                _hideTimer = New Timer(Sub(state) Hide(), Nothing, message.Toast.AutoHideTimeoutInSeconds * 1000, Timeout.Infinite)
            End If
        End Sub

        ''' <summary>
        ''' Text is kept, so the last toast's text stays until the next toast replaces it.
        ''' </summary>
        Private Sub Hide()
            StopTimer()
            _isVisible = False
            RaisePropertyChanged("IsVisible")
        End Sub

        Private Sub StopTimer()
            If _hideTimer IsNot Nothing Then
                _hideTimer.Dispose()
                _hideTimer = Nothing
            End If
        End Sub
    End Class

End Namespace

''' <summary>
''' Implements ICrashWindow with no user interface, so code that drives a crash window can run and
''' be observed without showing anything. Show and ShowDialog only raise Showed. SetResult stores
''' the result's message text and then its heading. Setting Message raises MessageUpdated at once,
''' on the caller's thread. OnClosed, OnCopyToClipboard and OnSendToCloud let the caller raise those
''' events as if a user had acted. No method in this class raises SendByMail. Heading and Message
''' are plain backing fields with no other side effects.
''' </summary>
Public Class CrashWindowTest
    Implements ICrashWindow

    Private _heading As String

    Private _message As String

    Public Event Closed As EventHandler Implements ICrashWindow.Closed

    Public Sub Close() Implements ICrashWindow.Close

    End Sub

    Public Event CopyToClipboard As EventHandler

    Public Event SendToCloud As EventHandler

    Public Event Showed As EventHandler Implements ICrashWindow.Showed

    Public Event MessageUpdated As EventHandler Implements ICrashWindow.MessageUpdated

    Public Event SendByMail As EventHandler Implements ICrashWindow.SendByMail

    Public Sub OnClosed()
        RaiseEvent Closed(Me, New EventArgs())
    End Sub

    Public Sub OnCopyToClipboard()
        RaiseEvent CopyToClipboard(Me, New EventArgs())
    End Sub

    Public Sub OnSendToCloud()
        RaiseEvent SendToCloud(Me, New EventArgs())
    End Sub

    Public Property Heading As String Implements ICrashWindow.Heading
        Get
            Return _heading
        End Get
        Set(value As String)
            _heading = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return _message
        End Get
        Set(value As String)
            _message = value
            RaiseEvent MessageUpdated(Me, New EventArgs())
        End Set
    End Property

    Private ReadOnly Property Message_XDocument As System.Xml.Linq.XDocument Implements ICrashWindow.Message
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Show() Implements ICrashWindow.Show
        RaiseEvent Showed(Me, New EventArgs)
    End Sub

    Public Sub ShowDialog() Implements ICrashWindow.ShowDialog
        RaiseEvent Showed(Me, New EventArgs)
    End Sub

    Public Sub SetResult(result As CrashMessageBuilderResult) Implements ICrashWindow.SetResult
        Message = result.Message.ToString
        Heading = result.Heading
    End Sub

End Class

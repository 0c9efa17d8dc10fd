Imports System.Xml.Linq

''' <summary>
''' A window that shows a crash report and lets the user decide what happens with it.
''' </summary>
Public Interface ICrashWindow
    Event Closed As EventHandler
    Event Showed As EventHandler
    Event MessageUpdated As EventHandler
    Event SendByMail As EventHandler

    Property Heading As String
    ReadOnly Property Message As XDocument

    Sub Show()
    Sub ShowDialog()
    Sub Close()
    Sub SetResult(ByVal result As CrashMessageBuilderResult)
End Interface

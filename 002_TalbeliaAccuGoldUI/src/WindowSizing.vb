Imports System.Windows

''' <summary>
''' Keeps a borderless window, once maximized, within the screen's working area, so that it does
''' not cover the task bar.
''' </summary>
Public NotInheritable Class WindowSizing

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Called once the window's handle exists.
    ''' </summary>
    Public Shared Sub WindowInitialized(ByVal window As Window)
        window.MaxWidth = SystemParameters.MaximizedPrimaryScreenWidth
        window.MaxHeight = SystemParameters.MaximizedPrimaryScreenHeight
    End Sub

End Class

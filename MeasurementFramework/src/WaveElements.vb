Imports System.Windows.Controls
Imports System.Windows.Interactivity

Namespace Formats

    ''' <summary>
    ''' The element waves are drawn into. The wave renderer is not part of this program, so it
    ''' is a plain, empty element that pages hand to their view models.
    ''' </summary>
    Public Class ScrollViewerViewModel
        Inherits Control
    End Class

    ''' <summary>
    ''' The region-of-interest selection on a wave element; plain, like the element.
    ''' </summary>
    Public Class RoiBehavior
        Inherits Behavior(Of ScrollViewerViewModel)
    End Class

End Namespace

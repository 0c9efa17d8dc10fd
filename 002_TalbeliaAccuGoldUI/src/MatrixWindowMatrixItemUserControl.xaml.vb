' Switches the control between the Big, Tiny, Small and Normal visual states whenever its size
' changes. The handler is attached after InitializeComponent, so the named viewbox and dockPanel
' already exist when it runs.
Partial Public Class MatrixWindowMatrixItemUserControl
    Inherits System.Windows.Controls.UserControl

    Private _descriptionWidth As Double
    Public Property DescriptionWidth() As Double
        Get
            Return _descriptionWidth
        End Get

        Set(ByVal value As Double)
            _descriptionWidth = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        InitHandlers()
    End Sub

    Private Sub InitHandlers()
        AddHandler SizeChanged, AddressOf OnSizeChanged
    End Sub

    Private Sub OnSizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)

        ' The checks run in order and the first match wins. For example, 400x300 is Big, 70x150 is
        ' Tiny, 70x300 is Small and 200x300 is Normal.
        If ActualHeight > 350 And ActualWidth > 250 Then
            Windows.VisualStateManager.GoToState(Me, "Big", False)
            ' The viewbox is kept 10 units narrower than the dock panel, but only in Big and
            ' Normal. Tiny and Small keep the last limit.
            viewbox.MaxWidth = dockPanel.ActualWidth - 10

            Return
        End If

        If ActualHeight < 80 AndAlso ActualWidth < 200 Then
            Windows.VisualStateManager.GoToState(Me, "Tiny", False)
            Return
        End If

        If ActualHeight < 80 Then
            Windows.VisualStateManager.GoToState(Me, "Small", False)
            Return
        End If

        Windows.VisualStateManager.GoToState(Me, "Normal", False)
        viewbox.MaxWidth = dockPanel.ActualWidth - 10
    End Sub
End Class

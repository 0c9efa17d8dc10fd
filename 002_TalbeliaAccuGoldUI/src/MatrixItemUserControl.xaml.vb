' Shows one measurement item as a value-and-unit tile that the user can copy or drag out as text.
' When the DataContext changes, the item is formatted into the two text blocks. Copying, dragging
' and the copy command's enabled check all read those text blocks, so they only have content after
' a measurement item has been assigned. Size changes pick a visual state and cap the label
' viewbox. A successful copy also sends a toast message through the default messenger.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.ViewModel.Toast
Imports System.ComponentModel
Imports GalaSoft.MvvmLight.Command
Imports Talbelia.AccuGold.ViewModel.Messages
Imports GalaSoft.MvvmLight.Messaging

Public Class MatrixItemUserControl

    Public Property DescriptionWidth As Double

    Public Sub New()
        InitializeComponent()
        InitHandlers()
    End Sub

#Region "Commands and implementation"

    ''' <summary>
    ''' Built on first read and reused after that. CanCopy enables it only while the value text is
    ''' not blank.
    ''' </summary>
    Public ReadOnly Property CopyCommand As RelayCommand
        Get
            If _copyCommand Is Nothing Then
                _copyCommand = New RelayCommand(AddressOf OnCopy, AddressOf CanCopy)
            End If
            Return _copyCommand
        End Get
    End Property

#Region "Commands Fields"
    Private _copyCommand As RelayCommand
#End Region


#End Region

#Region "Initialization"

    Private Sub InitHandlers()
        AddHandler Me.SizeChanged, AddressOf OnSizeChanged
        AddHandler Me.DataContextChanged, AddressOf OnDataContextChanged
    End Sub

    ''' <summary>
    ''' The tile's DataContext is a measurement item of the matrix: value and unit are written as
    ''' the item's format writes them (the labels are bound in the XAML).
    ''' </summary>
    Private Sub OnDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' If the DataContext is not a measurement item, including Nothing, both text blocks keep
        ' their previous text.
        Dim item = TryCast(DataContext, Obdedex.MeasurementFramework.Measurement.MeasurementItem)
        If item IsNot Nothing Then
            ' The format is chosen per item from the standard formats and uses the current UI
            ' culture. The formatted result is disposed once Value and Unit are read.
            Using formatted = Obdedex.MeasurementFramework.Formats.StandardFormatFactory.StandardFormats.Format(item).FormatToStringRepresentation(item, System.Globalization.CultureInfo.CurrentUICulture)
                TextBlockValue.Text = formatted.Value
                TextBlockUnit.Text = formatted.Unit
            End Using
        End If
    End Sub

#End Region


#Region "SizeChanged Handlers"

    Private Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Big needs both width over 350 and height over 250. Any other tile with height of 90 or
        ' less is Small, even a wide one: 400x80 is Small, while 400x200 is Normal.
        If Me.ActualWidth > 350 And Me.ActualHeight > 250 Then
            VisualStateManager.GoToState(Me, "Big", False)
            LabelViewbox.MaxWidth = dockPanel.ActualWidth - 10
            LabelViewbox.MaxHeight = 30

        ElseIf Me.ActualHeight <= 90 Then
            ' This branch leaves MaxWidth at whatever the last Big or Normal pass set.
            VisualStateManager.GoToState(Me, "Small", False)
            LabelViewbox.MaxHeight = 40

        Else
            VisualStateManager.GoToState(Me, "Normal", False)
            LabelViewbox.MaxWidth = dockPanel.ActualWidth - 10
            LabelViewbox.MaxHeight = 20
        End If
    End Sub

#End Region


#Region "Drag/Drop and Copy/Paste Handling"

    Private Sub DoDragDrop(sender As Object, e As MouseEventArgs) Handles DragDropGrip.MouseLeftButtonDown
        Dim grip = TryCast(sender, Border)
        If grip IsNot Nothing Then
            If e.LeftButton = MouseButtonState.Pressed Then
                ' The dragged data is the same tab-separated value and unit text that OnCopy puts
                ' on the clipboard, offered as a copy only.
                DragDrop.DoDragDrop(grip, TextBlockValue.Text + vbTab + TextBlockUnit.Text, DragDropEffects.Copy)
            End If
        End If
    End Sub

    Private Sub DragDropGrip_MouseEnter(sender As Object, e As MouseEventArgs) Handles DragDropGrip.MouseEnter
        ' The cursor comes from a TextBlock resource, so the cast fails if that resource is
        ' another type.
        DragDropGrip.Cursor = CType(Me.Resources("CursorOpenHand"), TextBlock).Cursor
    End Sub

    Private Sub DragDropGrip_MouseLeave(sender As Object, e As MouseEventArgs) Handles DragDropGrip.MouseLeave
        DragDropGrip.Cursor = Nothing
    End Sub

    Private Sub OnCopy()
        Clipboard.Clear()
        ' The tab lets a paste into a spreadsheet split the value and unit into two cells.
        Clipboard.SetText(TextBlockValue.Text + vbTab + TextBlockUnit.Text)

        Dim toast = New ToastInfo("Value was saved to clipboard", ToastClosingMode.AutoHide) With {.AutoHideTimeoutInSeconds = 2}
        Dim message As New ShowToastMessage() With {.Toast = toast}
        Messenger.Default.Send(message)
    End Sub

    Private Function CanCopy() As Boolean
        Dim result As Boolean = False
        If Not String.IsNullOrWhiteSpace(TextBlockValue.Text) Then result = True
        Return result
    End Function

    Private Sub ButtonCopyToClipboard_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCopyToClipboard.Click
        ' This calls OnCopy directly without checking CanCopy, so it copies even when the value is
        ' blank.
        OnCopy()
    End Sub


#End Region

End Class

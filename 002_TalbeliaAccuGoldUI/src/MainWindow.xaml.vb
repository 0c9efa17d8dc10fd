' Code-behind for the borderless main shell window. It handles the window chrome, turns messages
' sent through the default MvvmLight messenger into dialogs, tab navigation and comment-pane
' sliding, and maps keyboard hotkeys onto view-model commands. The constructor gets the shell view
' model from resources or the DataContext and gives it a reference back to this window. It also
' takes the device view model from the locator and listens to it until the window closes. Dialog
' results go back by calling Execute on the message that asked for them. Comment-pane state, its
' relative width and the carry-over choice persist in My.Settings.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public NotInheritable Class MainWindow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised only for IsCommentsSlidInView, under the name held in IsCommentsSlidInViewPN.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Immutable set of values copied into a SaveFileDialog by GetSaveFileDialog; the
    ''' three-argument constructor leaves DefaultExtension as Nothing and OverwritePrompt as False.
    ''' </summary>
    Private Class FileDialogData
        Public Sub New(title As String, filter As String, initialDirectory As String)
            _Title = title
            _Filter = filter
            _InitialDirectory = initialDirectory
        End Sub

        ''' <summary>
        ''' Chains to the shorter constructor first, so title, filter and directory are set the same
        ''' way in both.
        ''' </summary>
        Public Sub New(title As String, filter As String, initialDirectory As String, defaultExtension As String, overwritePrompt As Boolean)
            Me.New(title, filter, initialDirectory)
            _DefaultExtension = defaultExtension
            _OverwritePrompt = overwritePrompt
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _Title
            End Get
        End Property

        Public ReadOnly Property Filter As String
            Get
                Return _Filter
            End Get
        End Property

        Public ReadOnly Property InitialDirectory As String
            Get
                Return _InitialDirectory
            End Get
        End Property

        Public ReadOnly Property DefaultExtension As String
            Get
                Return _DefaultExtension
            End Get
        End Property

        Public ReadOnly Property OverwritePrompt As Boolean
            Get
                Return _OverwritePrompt
            End Get
        End Property

        Private ReadOnly _DefaultExtension As String
        Private ReadOnly _OverwritePrompt As Boolean
        Private ReadOnly _Title As String
        Private ReadOnly _Filter As String
        Private ReadOnly _InitialDirectory As String
    End Class

    ''' <summary>
    ''' Shared by all instances; written to only when the configured save dialog throws.
    ''' </summary>
    Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.UI.MainWindow")

    ''' <summary>
    ''' Must equal the property's name, or bindings to IsCommentsSlidInView will not refresh.
    ''' </summary>
    Public Const IsCommentsSlidInViewPN As String = "IsCommentsSlidInView"

    Private ReadOnly _shellViewModel As ShellViewModel
    Private ReadOnly _deviceViewModel As DeviceViewModel
    ''' <summary>
    ''' Created lazily and re-created once the previous instance is no longer loaded, e.g. after the
    ''' user closed it.
    ''' </summary>
    Private _matrixWindow As MatrixWindow

    ''' <summary>
    ''' Only this window sets it, from the slide handlers and the splitter drag. Every set saves
    ''' IsCommentsPaneShown to settings and raises PropertyChanged, even when the value is
    ''' unchanged.
    ''' </summary>
    Public Property IsCommentsSlidInView As Boolean
        Private Set(value As Boolean)
            _isCommentSlidInView = value
            My.Settings.IsCommentsPaneShown = value
            My.Settings.Save()
            RaiseCommentsPaneChanged()
        End Set
        Get
            Return _isCommentSlidInView
        End Get
    End Property

    Private Sub RaiseCommentsPaneChanged()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(IsCommentsSlidInViewPN))
    End Sub

    ''' <summary>
    ''' The constructor writes this field directly, so the first value neither saves settings nor
    ''' raises PropertyChanged.
    ''' </summary>
    Private _isCommentSlidInView As Boolean

    ''' <summary>
    ''' InitializeComponent must run first, because resources, DataContext and the named columns
    ''' used below only exist afterwards.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Try to get share VM from resources
        _shellViewModel = TryFindResource("ShellViewModel")

        ' Else access datacontext directly
        If _shellViewModel Is Nothing Then
            ' TryCast yields Nothing if the DataContext is not a ShellViewModel, and then no
            ' back-reference is set.
            _shellViewModel = TryCast(DataContext, ShellViewModel)
        End If

        If _shellViewModel IsNot Nothing Then
            _shellViewModel.MainWindow = Me
        End If

        ' Not checked for Nothing; the AddHandler below relies on the locator returning an
        ' instance.
        _deviceViewModel = ViewModelLocator.DeviceViewModel

        ' Add any initialization after the InitializeComponent() call.
        InitializeMessaging()
        ' No layout pass has run yet, so ActualWidth is still 0 and the starting state is False.
        _isCommentSlidInView = CheckIfCommentIsSlidInView()

        ' Removed again in MainWindowClosed.
        AddHandler _deviceViewModel.PropertyChanged, AddressOf OnDeviceViewModelPropertyChanged
    End Sub

    ''' <summary>
    ''' 48 pixels is the collapsed width set by OnSlideCommentsOutOfView, so only a wider column
    ''' counts as slid in: 48 gives False, 49 gives True.
    ''' </summary>
    Private Function CheckIfCommentIsSlidInView() As Boolean
        Return Me.ColumnTabComments.ActualWidth > 48
    End Function

    ''' <summary>
    ''' A maximized window gets a margin of -1 on every side. The reset to 0 happens only when the
    ''' top margin is non-zero, so ordinary resizes of a normal window don't reassign the margin.
    ''' </summary>
    Private Sub WindowSizeChanged(sender As Object, e As Windows.SizeChangedEventArgs)
        If WindowState = Windows.WindowState.Maximized Then
            LayoutRoot.Margin = New Thickness(-1, -1, -1, -1)
        ElseIf LayoutRoot.Margin.Top <> 0 Then
            LayoutRoot.Margin = New Thickness(0)
        End If
    End Sub

    ''' <summary>
    ''' Wired from XAML. DragMove moves the window while the left button stays down, standing in for
    ''' a system title bar.
    ''' </summary>
    Private Sub HeaderBorderMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Me.DragMove()
    End Sub

    ''' <summary>
    ''' The icon is swapped before the state changes. A failed image load is swallowed, so the
    ''' window still maximizes or restores.
    ''' </summary>
    Private Sub ButtonMaximizeClick(sender As Object, e As Windows.RoutedEventArgs) Handles ButtonMaximize.Click
        Dim executingAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        If WindowState <> Windows.WindowState.Maximized Then
            Try
                Dim iconUri As New Uri("/" & executingAssembly.GetName.Name & ";component/DesignRessources/IconResize.png", UriKind.Relative)
                ButtonMaximizeIcon.Source = New BitmapImage(iconUri)
            Catch ex As Exception
            End Try
            WindowState = Windows.WindowState.Maximized
        Else
            Try
                Dim iconUri As New Uri("/" & executingAssembly.GetName.Name & ";component/DesignRessources/IconMaximize.png", UriKind.Relative)
                ButtonMaximizeIcon.Source = New BitmapImage(iconUri)
            Catch ex As Exception
            End Try
            WindowState = Windows.WindowState.Normal
        End If
    End Sub

    Private Sub ButtonMinimizeClick(sender As Object, e As Windows.RoutedEventArgs) Handles ButtonMinimize.Click
        WindowState = Windows.WindowState.Minimized
    End Sub

    ''' <summary>
    ''' Unhooking means the device view model no longer holds a reference to this window. Shutdown
    ''' then ends the application even if the matrix window is still open.
    ''' </summary>
    Private Sub MainWindowClosed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler _deviceViewModel.PropertyChanged, AddressOf OnDeviceViewModelPropertyChanged
        Application.Current.Shutdown()
    End Sub

    ''' <summary>
    ''' Only the first newly selected item is scrolled into view; any exception from scrolling is
    ''' ignored.
    ''' </summary>
    Private Sub NavMeasurementsSelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles NavMeasurements.SelectionChanged
        Try
            ' Scroll selected Items of ListBox to fit into the Window
            If Me.NavMeasurements.SelectedItem IsNot Nothing AndAlso e.AddedItems.Count > 0 Then
                Me.NavMeasurements.ScrollIntoView(e.AddedItems(0))
            End If
        Catch ex As Exception

        End Try

    End Sub

#Region "Helper: Initialize"

    ''' <summary>
    ''' Registers this window as recipient for each message type. Called once, from the constructor.
    ''' </summary>
    Private Sub InitializeMessaging()
        Dim defaultMessenger = Messenger.Default
        defaultMessenger.Register(Of TabNavigationMessage)(Me, AddressOf OnNavigateToTab)
        defaultMessenger.Register(Of ShowSensorsInfoDialogMessage)(Me, AddressOf OnShowSensorsInfoDialog)
        defaultMessenger.Register(Of WaitCursorMessage)(Me, AddressOf OnWaitCursor)
        defaultMessenger.Register(Of ShowExportDialogMessage)(Me, AddressOf OnShowExportDialog)
        defaultMessenger.Register(Of ShowExportSessionToExcelDialogMessage)(Me, AddressOf OnShowExportSessionToExcelDialog)
        defaultMessenger.Register(Of ShowExportCsvFileSaveDialog)(Me, AddressOf OnShowExportCsvFileSaveDialog)
        defaultMessenger.Register(Of ShowApplicationInfoDialogMessage)(Me, AddressOf OnShowApplicationInfoDialog)
        defaultMessenger.Register(Of ShowSimpleMessageBoxMessage)(Me, AddressOf OnShowSimpleMessageDialog)
        defaultMessenger.Register(Of ShowOrActivateMatrixViewMessage)(Me, AddressOf OnShowMatrixViewWindow)
        defaultMessenger.Register(Of ShowMessageboxMessage)(Me, AddressOf OnShowMessageBox)
        defaultMessenger.Register(Of SlideCommentsIntoView)(Me, AddressOf OnSlideCommentsIntoView)
        defaultMessenger.Register(Of SlideCommentsOutOfView)(Me, AddressOf OnSlideCommentsOutOfView)
        defaultMessenger.Register(Of GetCommentText)(Me, AddressOf OnGetComment)
        defaultMessenger.Register(Of BringMainWindowToForeground)(Me, AddressOf OnBringMainWindowToForeground)
    End Sub

#End Region

#Region "Helper: Messaging"

    ''' <summary>
    ''' Selects the page URI and checks the matching tab button. A Tab value outside these three
    ''' cases leaves targetUri as Nothing, which is still passed to Navigate.
    ''' </summary>
    Private Sub OnNavigateToTab(msg As TabNavigationMessage)
        Dim targetUri As Uri = Nothing
        Select Case msg.Tab
            Case Tab.Measure
                targetUri = New Uri("/Views/MeasurementTabView.xaml", UriKind.Relative)
                TabButtonMeasure.IsChecked = True
            Case Tab.List
                targetUri = New Uri("/Views/ListTabView.xaml", UriKind.Relative)
                TabButtonList.IsChecked = True
            Case Tab.Wave
                targetUri = New Uri("/Views/WaveTabView.xaml", UriKind.Relative)
                TabButtonWave.IsChecked = True
        End Select
        TabContent.NavigationService.Navigate(targetUri)
    End Sub

    ''' <summary>
    ''' Modeless: Show returns at once and the owned dialog stays above the main window.
    ''' </summary>
    Private Sub OnShowSensorsInfoDialog(obj As ShowSensorsInfoDialogMessage)
        Dim dialog As New SensorsInfoDialog() With {.Owner = Me}
        dialog.Show()
    End Sub

    ''' <summary>
    ''' Sets the wait cursor for the whole application and asks, through the messenger, for a busy
    ''' toast or its removal. DoEvents then lets both appear before the caller resumes work.
    ''' </summary>
    Private Sub OnWaitCursor(msg As WaitCursorMessage)
        If msg.ShowWaitCursor Then
            Mouse.OverrideCursor = Cursors.Wait
            Dim busyToast As New ToastInfo("Busy ...", ToastClosingMode.AutoHide)
            Dim showToastMessage As New ShowToastMessage() With {.Toast = busyToast}
            Messenger.Default.Send(showToastMessage)
        Else
            Mouse.OverrideCursor = Nothing
            Messenger.Default.Send(New HideToastMessage())
        End If
        DoEvents()
    End Sub

    ''' <summary>
    ''' At Background priority the pending render and input work runs first, so the wait cursor and
    ''' the toast are shown before the work goes on.
    ''' </summary>
    Private Sub DoEvents()
        Me.Dispatcher.Invoke(Sub()
                             End Sub, System.Windows.Threading.DispatcherPriority.Background)
    End Sub

    ''' <summary>
    ''' ShowDialog's result is ignored, so the dialog's model reaches the message's Execute whether
    ''' the user confirmed or cancelled.
    ''' </summary>
    Private Sub OnShowExportDialog(msg As ShowExportDialogMessage)
        Dim dialog As New ExportDialog() With {.Owner = Me}
        dialog.ShowDialog()
        msg.Execute(dialog.ViewModel.Model)
    End Sub

    Private Sub OnShowApplicationInfoDialog(obj As ShowApplicationInfoDialogMessage)
        Dim dialog As New ApplicationInfoDialog() With {.Owner = Me}
        dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' The initial directory is msg.Path plus a trailing backslash. Cancelling, or a Nothing
    ''' result, sends an empty string, so receivers treat String.Empty as "no file chosen".
    ''' </summary>
    Private Shared Sub OnShowExportCsvFileSaveDialog(msg As ShowExportCsvFileSaveDialog)
        Dim saveData = New FileDialogData(My.Resources.ExportCsvFileSaveDialogTitle, My.Resources.ExportCsvFileSaveDialogFilter, msg.Path & "\", "*.csv", True)
        Dim saveFileDialog = GetSaveFileDialog(saveData)
        Dim dialogResult = ShowSaveFileDialog(saveFileDialog)
        If (dialogResult Is Nothing) OrElse (dialogResult = False) Then
            msg.Execute(String.Empty)
        Else
            msg.Execute(saveFileDialog.FileName)
        End If

    End Sub

    ''' <summary>
    ''' TryCast hands Execute Nothing when SpreadSheetModel is not a SettingsBase; as with the
    ''' export dialog, the dialog result is not checked.
    ''' </summary>
    Private Sub OnShowExportSessionToExcelDialog(msg As ShowExportSessionToExcelDialogMessage)
        Dim dialog As New SpreadsheetExportDialog() With {.Owner = Me}
        dialog.ShowDialog()
        msg.Execute(TryCast(dialog.ViewModel.SpreadSheetModel, SettingsBase))
    End Sub

    Private Shared Sub OnShowSimpleMessageDialog(msg As ShowSimpleMessageBoxMessage)
        SimpleMessageBox.ShowDialog(msg.Message, msg.Title)
    End Sub

    ''' <summary>
    ''' If the configured dialog throws when shown, a plain dialog is shown instead. Its FileName is
    ''' copied back so the caller keeps reading FileName from the object it passed in.
    ''' </summary>
    Private Shared Function ShowSaveFileDialog(saveFileDialog As Microsoft.Win32.SaveFileDialog) As Boolean?
        Try
            Return saveFileDialog.ShowDialog()
        Catch ex As Exception
            Log.WarnException("Could not use save file dialog with parameters. Try to open 'clean' save file dialog.", ex)
        End Try
        Dim emergencyDialog = New Microsoft.Win32.SaveFileDialog()
        Dim showEmergencyDialog = emergencyDialog.ShowDialog()
        saveFileDialog.FileName = emergencyDialog.FileName
        Return showEmergencyDialog
    End Function

    ''' <summary>
    ''' Copies all five FileDialogData values; the dialog is not shown here.
    ''' </summary>
    Private Shared Function GetSaveFileDialog(d As FileDialogData) As Microsoft.Win32.SaveFileDialog
        Dim newSaveFileDialog = New Microsoft.Win32.SaveFileDialog()
        newSaveFileDialog.Filter = d.Filter
        newSaveFileDialog.Title = d.Title
        newSaveFileDialog.InitialDirectory = d.InitialDirectory
        newSaveFileDialog.OverwritePrompt = d.OverwritePrompt
        newSaveFileDialog.DefaultExt = d.DefaultExtension
        Return newSaveFileDialog
    End Function

    ''' <summary>
    ''' Reuses the window while it is loaded, shows it if hidden and restores it if minimized. The
    ''' window gets no Owner, so it can sit behind or apart from the main window.
    ''' </summary>
    Private Sub OnShowMatrixViewWindow(obj As ShowOrActivateMatrixViewMessage)
        If _matrixWindow Is Nothing OrElse (Not _matrixWindow.IsLoaded) Then
            _matrixWindow = New MatrixWindow()
        End If
        If Not _matrixWindow.IsVisible Then
            _matrixWindow.Show()
        End If
        If _matrixWindow.WindowState = WindowState.Minimized Then
            _matrixWindow.WindowState = WindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Uses the blocking Visual Basic MsgBox; the callback is optional and receives the button the
    ''' user chose.
    ''' </summary>
    Private Shared Sub OnShowMessageBox(msg As ShowMessageboxMessage)
        Dim msgbox_result As MsgBoxResult = MsgBox(msg.Body, msg.Style, msg.Title)
        If msg.Callback IsNot Nothing Then
            msg.Callback.Invoke(msgbox_result)
        End If
    End Sub

    ''' <summary>
    ''' Both columns get star widths in the ratio comments : rest. With a container of 900 and a
    ''' saved fraction of 0.25 they get 225 and 675. The Width values are weights, so the split
    ''' holds when the window resizes.
    ''' </summary>
    Private Sub OnSlideCommentsIntoView(obj As SlideCommentsIntoView)
        Dim tabContentAreaWidth = GetCommentsContainerWidth()
        Dim newTabCommentsWidth = GetCommentsTabWidth()
        Dim newContentTabWidth = tabContentAreaWidth - newTabCommentsWidth

        ColumnTabComments.Width = New GridLength(newTabCommentsWidth, GridUnitType.Star)
        ColumnTabContent.Width = New GridLength(newContentTabWidth, GridUnitType.Star)
        IsCommentsSlidInView = True
    End Sub

    Private Function GetCommentsContainerWidth() As Double
        Return PanelContentAndComments.ActualWidth
    End Function

    ''' <summary>
    ''' Below a derived width of 100 a third of the container is used instead. At 900 wide, a saved
    ''' fraction of 0.1 gives 90, which becomes 300; a fraction of 0.25 gives 225, which is kept.
    ''' </summary>
    Private Function GetCommentsTabWidth() As Double
        Dim relativeWidth = My.Settings.CommentsTabRelativeWidth
        Dim derivedWidth = GetCommentsContainerWidth() * relativeWidth
        Dim newTabCommentsWidth As Double
        If derivedWidth <= 100 Then
            newTabCommentsWidth = GetStandardCommentsWidth()
        Else
            newTabCommentsWidth = derivedWidth
        End If
        Return newTabCommentsWidth
    End Function

    Private Function GetStandardCommentsWidth() As Double
        Return GetCommentsContainerWidth() / 3
    End Function

    ''' <summary>
    ''' Fixed at 48 pixels, the width CheckIfCommentIsSlidInView treats as collapsed. The content
    ''' column keeps its star width and fills the rest.
    ''' </summary>
    Private Sub OnSlideCommentsOutOfView(obj As SlideCommentsOutOfView)
        ColumnTabComments.Width = New GridLength(48, GridUnitType.Pixel)
        IsCommentsSlidInView = False
    End Sub

    ''' <summary>
    ''' After a manual drag the slid-in state is read from the real column width, and the width is
    ''' saved as a fraction.
    ''' </summary>
    Private Sub GridSplitterCommentsDragCompleted(sender As Object, e As DragCompletedEventArgs) Handles GridSplitterComments.DragCompleted
        IsCommentsSlidInView = CheckIfCommentIsSlidInView()
        SaveCommentsTabWidth()
    End Sub

    ''' <summary>
    ''' Stored relative to the container, so it scales with window size: 300 of 900 saves 0.333. A
    ''' collapsed 48 of 900 saves about 0.053, which later derives to under 100 and falls back to a
    ''' third.
    ''' </summary>
    Private Sub SaveCommentsTabWidth()
        Dim commentsContainerWidth = GetCommentsContainerWidth()
        Dim relativeCommentsTabWidth = ColumnTabComments.ActualWidth / commentsContainerWidth
        My.Settings.CommentsTabRelativeWidth = relativeCommentsTabWidth
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Returns the comment box's current text through the message's Execute.
    ''' </summary>
    Private Sub OnGetComment(msg As GetCommentText)
        Dim comment = TextBoxComment.Text
        msg.Execute(comment)
    End Sub

    Private Sub OnBringMainWindowToForeground(obj As BringMainWindowToForeground)
        Activate()
    End Sub


#End Region

#Region "Helper: Application Settings"

    ''' <summary>
    ''' Runs after the first render, when the checkbox's binding is live.
    ''' </summary>
    Private Sub MainWindowContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        RestoreApplicationSettings()
    End Sub

    ''' <summary>
    ''' The binding expression is fetched before IsChecked is set. UpdateSource then pushes the
    ''' restored True to the bound source explicitly.
    ''' </summary>
    Private Sub RestoreApplicationSettings()
        If My.Settings.CarryCommentsOver Then
            Dim bindingExpression = CheckboxCarryOver.GetBindingExpression(ToggleButton.IsCheckedProperty)
            CheckboxCarryOver.IsChecked = True
            bindingExpression.UpdateSource()
        End If
    End Sub

    ''' <summary>
    ''' Click fires only for user input, so the programmatic check in RestoreApplicationSettings
    ''' does not save again. A null IsChecked is stored as False.
    ''' </summary>
    Private Sub CheckboxCarryOverClick(sender As Object, e As RoutedEventArgs) Handles CheckboxCarryOver.Click
        My.Settings.CarryCommentsOver = CheckboxCarryOver.IsChecked.GetValueOrDefault(False)
        My.Settings.Save()
    End Sub

#End Region


#Region "Helper: Hotkeys"

    ''' <summary>
    ''' Preview runs before focused controls see the key. It is skipped while typing in the comment
    ''' box or using the open profile drop-down, so their keys work normally.
    ''' </summary>
    Private Sub MainWindowPreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If Me.TextBoxComment.IsFocused OrElse Me.ListDisplayProfiles.IsDropDownOpen Then
            Return
        End If
        Select Case e.Key
            ' Q and R are empty cases: Visual Basic has no fall-through, so they do nothing and
            ' stay unhandled.
            Case Key.Q
            Case Key.R
            ' P is consumed only together with Ctrl; a plain P reaches the focused control.
            Case Key.P
                If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
                    TakeScreenShotHotKey()
                    e.Handled = True
                End If
            ' N and O are marked handled even without Ctrl, so plain N or O never reach other
            ' controls.
            Case Key.N
                If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
                    OpenNewSessionHotKey()
                End If
                e.Handled = True
            Case Key.O
                If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
                    LoadSessionHotKey()
                End If
                e.Handled = True
            ' Ctrl+S saves the session; a plain S toggles the device connection.
            Case Key.S
                If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
                    SaveSessionHotKey()
                Else
                    ToggleConnectionHotKey()
                End If
                e.Handled = True
            Case Key.Up
                QuickListMoveUpHotKey()
                e.Handled = True
            Case Key.Down
                QuickListMoveDownHotKey()
                e.Handled = True
            ' Left and Right are swallowed without any action.
            Case Key.Left
                e.Handled = True
            Case Key.Right
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The toast hides itself after 3 seconds.
    ''' </summary>
    Private Sub TakeScreenShotHotKey()
        ScreenShotToClipboard()
        Dim screenshotToast As New ToastInfo("Screenshot was saved to clipboard", ToastClosingMode.AutoHide)

        screenshotToast.AutoHideTimeoutInSeconds = 3

        Dim showToastMessage As New ShowToastMessage() With {.Toast = screenshotToast}
        Messenger.Default.Send(showToastMessage)
    End Sub

    Private Sub ScreenShotToClipboard()
        ' Only the tab content is captured. At 96 DPI one device-independent unit maps to one
        ' pixel, so the bitmap matches the on-screen size of TabContent.
        Dim screenshot = New RenderTargetBitmap(TabContent.ActualWidth, TabContent.ActualHeight, 96, 96, PixelFormats.Default)
        screenshot.Render(TabContent)
        Clipboard.SetImage(screenshot)
    End Sub

    ''' <summary>
    ''' Each session hotkey runs only if its quick button is enabled, so keyboard and button
    ''' availability match.
    ''' </summary>
    Private Sub OpenNewSessionHotKey()
        If ButtonQuickNew.IsEnabled Then
            _shellViewModel.Commands.NewSession.Execute(Me)
        End If
    End Sub

    Private Sub LoadSessionHotKey()
        If ButtonQuickLoad.IsEnabled Then
            _shellViewModel.Commands.OpenSession.Execute(Me)
        End If
    End Sub

    Private Sub SaveSessionHotKey()
        If ButtonQuickSave.IsEnabled Then
            _shellViewModel.Commands.SaveSession.Execute(Me)
        End If
    End Sub

    ''' <summary>
    ''' No enablement check here; the command receives the window as its parameter.
    ''' </summary>
    Private Sub ToggleConnectionHotKey()
        _deviceViewModel.ToggleConnectionCommand.Execute(Me)
    End Sub

    ''' <summary>
    ''' Reads the DataContext rather than _shellViewModel, and does nothing if it is not a
    ''' ShellViewModel.
    ''' </summary>
    Private Sub QuickListMoveUpHotKey()
        Dim viewModel = TryCast(DataContext, ShellViewModel)
        If viewModel IsNot Nothing Then
            viewModel.ListTabViewModel.NavigateUpCommand.Execute(Me)
        End If
    End Sub

    Private Sub QuickListMoveDownHotKey()
        Dim viewModel = TryCast(DataContext, ShellViewModel)
        If viewModel IsNot Nothing Then
            viewModel.ListTabViewModel.NavigateDownCommand.Execute(Me)
        End If
    End Sub

#End Region

#Region "Helper: WindowSizing"

    ''' <summary>
    ''' SourceInitialized fires once the window handle exists, which is when WindowSizing receives
    ''' the window.
    ''' </summary>
    Private Sub MainWindowSourceInitialized(sender As Object, e As EventArgs) Handles Me.SourceInitialized
        WindowSizing.WindowInitialized(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Adds grouping by AFCombination to the collection's default view, which every control bound
    ''' directly to that collection shares. Each call adds one more description to the current
    ''' collection's view.
    ''' </summary>
    Private Sub OnMultiSensorCalibrationsChanged()
        ' Group Calibrations by its AF-Combination
        ' 1) Get Defaultview
        System.Windows.Data.CollectionViewSource.GetDefaultView(Me._deviceViewModel.MultiSensorCalibrations).GroupDescriptions.Add(New System.Windows.Data.PropertyGroupDescription("AFCombination"))
    End Sub

    ''' <summary>
    ''' Compares the raw property name string, so a rename in the device view model silently stops
    ''' the grouping.
    ''' </summary>
    Private Sub OnDeviceViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If (e IsNot Nothing) AndAlso (e.PropertyName = "MultiSensorCalibrations") Then
            OnMultiSensorCalibrationsChanged()
        End If
    End Sub

End Class

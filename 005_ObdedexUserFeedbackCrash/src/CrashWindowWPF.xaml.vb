' A borderless WPF crash window that implements ICrashWindow and is its own DataContext, so XAML
' bindings read the Heading and Message dependency properties. SetResult marshals the builder's
' heading, message text and XML onto the dispatcher. Setting the XML turns it into an XmlDocument
' for the viewer control. Button handlers either raise CopyToClipboard or SendByMail, or close the
' window. Closing marks the window closed, raises the interface's Closed event and then ends the
' process. The expander handlers animate the window between 270 and 487 pixels, and SizeChanged
' fits the expander and detail panel to the current height.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Xml.Linq

Partial Public Class CrashWindowWPF
    Implements ICrashWindow, INotifyPropertyChanged

#Region "member variables"
    ''' <summary>
    ''' Window already has a Closed event, so the interface's Closed is exposed under this private
    ''' name and raised from CrashWindowWPFClosed.
    ''' </summary>
    Private Event ICrashWindowClosed As EventHandler Implements ICrashWindow.Closed

    Public Event CopyToClipboard As EventHandler

    Public Event SendToCloud As EventHandler

    Public Event SendByMail As EventHandler Implements ICrashWindow.SendByMail

    Public Event Showed As EventHandler Implements ICrashWindow.Showed

    Public Event MessageUpdated As EventHandler Implements ICrashWindow.MessageUpdated

    Private _xmlview As XDocument

    ''' <summary>
    ''' Set once the window has closed. Show checks it when its queued action runs, so a Show queued
    ''' before the close does not open the window again.
    ''' </summary>
    Private _isClosed As Boolean

#End Region


#Region "Properties"

    ''' <summary>
    ''' Registered as a dependency property so bindings on this window's DataContext see changes;
    ''' its default is an empty string.
    ''' </summary>
    Shared ReadOnly HeadingProperty As DependencyProperty =
           DependencyProperty.Register("Heading",
                                       GetType(String),
                                       GetType(CrashWindowWPF),
                                       New PropertyMetadata(String.Empty))

    Public Shadows Property Heading As String Implements ICrashWindow.Heading
        Get
            Return GetValue(HeadingProperty).ToString
        End Get
        Set(ByVal value As String)
            ' Dependency properties may only be set on the window's own thread, so the write goes
            ' through Dispatcher.Invoke, which blocks the caller until it is done.
            Dispatcher.Invoke(DispatcherPriority.Normal, New Action(Sub() SetValue(HeadingProperty, value)))
        End Set
    End Property

    ''' <summary>
    ''' The default text is shown until SetResult supplies the real message.
    ''' </summary>
    Public Shared ReadOnly MessageProperty As DependencyProperty =
            DependencyProperty.Register("Message",
                                            GetType(String),
                                            GetType(CrashWindowWPF),
                                            New PropertyMetadata("Exception is evaluated..."))

    Public Shadows Property Message As String
        Get
            Return GetValue(MessageProperty).ToString
        End Get
        Set(ByVal value As String)
            ' Unlike Heading, this writes directly, so it must run on the UI thread; SetResult
            ' makes sure of that by running inside its dispatcher call.
            SetValue(MessageProperty, value)
            RaiseEvent MessageUpdated(Me, New EventArgs())
        End Set
    End Property

    ''' <summary>
    ''' ICrashWindow.Message is an XDocument and clashes with the String Message above, so it is
    ''' implemented privately under another name and returns the XML view.
    ''' </summary>
    Private ReadOnly Property Message_XDocument As XDocument Implements ICrashWindow.Message
        Get
            Return _xmlview
        End Get
    End Property

    Public Property XmlView As XDocument
        Get
            Return _xmlview
        End Get
        Set(value As XDocument)
            _xmlview = value
            UpdateXMLViewer(_xmlview)
        End Set
    End Property

#End Region

#Region " Events"


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Public Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

    ''' <summary>
    ''' Bindings in the XAML resolve against this window's own properties.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Insert code required on object creation below this point.

        Me.DataContext = Me

    End Sub

#Region "Methods"
    Public Sub Show() Implements ICrashWindow.Show
        ' BeginInvoke queues the work at DataBind priority and returns at once, so Show can be
        ' called from any thread; Topmost keeps the crash window in front of other windows.
        Dispatcher.BeginInvoke(DispatcherPriority.DataBind, New Action(Sub()
                                                                           Topmost = True
                                                                           If Not _isClosed Then
                                                                               MyBase.Show()
                                                                               RaiseEvent Showed(Me, New EventArgs())
                                                                           End If
                                                                       End Sub))
    End Sub

    Public Shadows Sub ShowDialog() Implements ICrashWindow.ShowDialog
        ' Invoke blocks the caller until the modal ShowDialog returns, which is when the window
        ' closes. Showed is therefore raised before the dialog opens.
        Dispatcher.Invoke(DispatcherPriority.DataBind, New Action(Sub()
                                                                      RaiseEvent Showed(Me, New EventArgs())
                                                                      MyBase.ShowDialog()
                                                                  End Sub))
    End Sub

    Public Shadows Sub Close() Implements ICrashWindow.Close
        MyBase.Close()
    End Sub

#End Region


    ''' <summary>
    ''' Environment.Exit(0) ends the whole process as soon as the handlers of the interface's Closed
    ''' event return, so any work they do must finish synchronously.
    ''' </summary>
    Private Sub CrashWindowWPFClosed(sender As Object, e As EventArgs) Handles Me.Closed
        _isClosed = True

        RaiseEvent ICrashWindowClosed(sender, e)

        Environment.Exit(0)
    End Sub

    Private Sub ButtonCopyToClipboardClick(sender As Object, e As RoutedEventArgs) Handles ButtonCopyToClipboard.Click
        RaiseEvent CopyToClipboard(sender, e)
    End Sub


    Public Sub SetResult(result As CrashMessageBuilderResult) Implements ICrashWindow.SetResult
        ' Results may arrive from a background thread, so they are queued at DataBind priority and
        ' then applied in order. Message raises MessageUpdated and XmlView loads the viewer.
        Dispatcher.BeginInvoke(DispatcherPriority.DataBind, New Action(Sub()
                                                                           Heading = result.Heading
                                                                           Message = result.Message.ToString
                                                                           XmlView = result.XmlView
                                                                       End Sub))
    End Sub

    Private Sub UpdateXMLViewer(view As XDocument)
        ' The viewer control takes a System.Xml.XmlDocument, so the XDocument is read through its
        ' XmlReader into a new one.
        Dim streamReader = view.CreateReader
        Dim xmlDoc As New System.Xml.XmlDocument
        With xmlDoc
            .Load(streamReader)
        End With
        vXMLViewer.xmlDocument = xmlDoc
    End Sub


    Private Sub ButtonDontSendReportClick(sender As Object, e As RoutedEventArgs) Handles ButtonDontSendReport.Click
        ' Calls the base Close, which fires Closed and so ends the process.
        MyBase.Close()
    End Sub

    Private Sub ButtonCreateAndSendReportClick(sender As Object, e As RoutedEventArgs) Handles ButtonCreateAndSendReport.Click
        ' The button is disabled before SendByMail is raised, so a second click cannot send the
        ' report twice; nothing here enables it again.
        ButtonCreateAndSendReport.IsEnabled = False
        RaiseEvent SendByMail(Me, New EventArgs)
    End Sub

#Region "window exclusive methods"

    Private Sub HeaderBorderMouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' DragMove lets the user drag the window by its header; WPF requires the left mouse button
        ' to be down when it is called.
        DragMove()
    End Sub

    ''' <summary>
    ''' Collapsing shrinks the window from its current height to 270 over 0.3 s while the details
    ''' fade out, and resizing is turned off.
    ''' </summary>
    Private Sub AnimatedExpanderCollapsed(sender As Object, e As RoutedEventArgs) Handles AnimatedExpander.Collapsed
        AnimatedExpander.Header = "View Details"
        Me.ResizeMode = Windows.ResizeMode.NoResize
        Dim animDuration As New Duration(TimeSpan.FromSeconds(0.3))

        Dim anim As New System.Windows.Media.Animation.DoubleAnimation
        anim.From = Me.ActualHeight
        anim.To = 270
        anim.Duration = animDuration

        Dim opacityAnimation As New System.Windows.Media.Animation.DoubleAnimation
        opacityAnimation.From = 1
        opacityAnimation.To = 0
        opacityAnimation.Duration = animDuration

        ' A height animation keeps its final value after it ends and overrides the Height set
        ' directly, so the window stays at 270 until another animation replaces it.
        Me.BeginAnimation(FrameworkElement.HeightProperty, anim)
        AnimatedExpander.Content.BeginAnimation(UIElement.OpacityProperty, opacityAnimation)
        Me.MinHeight = 270
    End Sub

    ''' <summary>
    ''' Expanding grows the window from 270 to 487 over 0.5 s, fades the details in and allows
    ''' resizing with the grip.
    ''' </summary>
    Private Sub AnimatedExpanderExpanded(sender As Object, e As RoutedEventArgs) Handles AnimatedExpander.Expanded
        AnimatedExpander.Header = "Close Details"
        Me.ResizeMode = Windows.ResizeMode.CanResizeWithGrip

        Dim animDuration As New Duration(TimeSpan.FromSeconds(0.5))
        Dim anim As New System.Windows.Media.Animation.DoubleAnimation
        anim.From = 270
        anim.To = 487
        anim.Duration = animDuration

        Dim opacityAnimation As New System.Windows.Media.Animation.DoubleAnimation
        opacityAnimation.From = 0
        opacityAnimation.To = 1
        opacityAnimation.Duration = animDuration

        Me.BeginAnimation(FrameworkElement.HeightProperty, anim)
        AnimatedExpander.Content.BeginAnimation(UIElement.OpacityProperty, opacityAnimation)
        ' 217 is 487 minus 270, the same value the SizeChanged formula gives at full height.
        DetailViewContainer.Height = 217
    End Sub

    Private Sub CrashWindowWPFSizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' 247 and 270 are the heights outside the expander and the detail panel. For example, at
        ' height 600 the expander gets 353 and the panel 330. At 400 the expander gets 153 and the
        ' panel keeps its current height.
        If ActualHeight > 247 Then
            AnimatedExpander.Height = ActualHeight - 247
            If ActualHeight > 487 Then
                DetailViewContainer.Height = ActualHeight - 270
            End If
        End If
    End Sub

#End Region

End Class

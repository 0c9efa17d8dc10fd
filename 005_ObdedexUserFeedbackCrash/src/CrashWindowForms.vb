Public Class CrashWindowForms
	Implements ICrashWindow

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Text = My.Resources.CrashScreenTitle

	End Sub

	Private Event ICrashWindowClosed As EventHandler Implements ICrashWindow.Closed

	Public Event CopyToClipboard As EventHandler

	Public Event SendToCloud As EventHandler

	Public Event SendByMail As EventHandler Implements ICrashWindow.SendByMail

	Public Event Showed As EventHandler Implements ICrashWindow.Showed

	Public Event MessageUpdated As EventHandler Implements ICrashWindow.MessageUpdated

	Private _xmlView As System.Xml.Linq.XDocument

	Public Property Heading As String Implements ICrashWindow.Heading
		Get
			Return LabelHeading.Text
		End Get
		Set(value As String)
			LabelHeading.Text = value
		End Set
	End Property

	Public Property Message As String
		Get
			Return TextBoxMessage.Text
		End Get
		Set(value As String)
			TextBoxMessage.Text = value
			RaiseEvent MessageUpdated(Me, New EventArgs())
		End Set
	End Property


	''' <summary>
	''' Shadows rather than overrides, so a call through a Form reference uses Form.Show and skips
	''' TopMost. TopMost keeps the crash window above the application's windows.
	''' </summary>
	Public Shadows Sub Show() Implements ICrashWindow.Show
		TopMost = True
		MyBase.Show()
	End Sub

	Public Sub Close() Implements ICrashWindow.Close
		MyBase.Close()
	End Sub

	''' <summary>
	''' Any thread may call it; the values are applied on the window's thread.
	''' </summary>
	Public Sub SetResult(ByVal result As CrashMessageBuilderResult) Implements ICrashWindow.SetResult
		If InvokeRequired Then
			Invoke(New Action(Sub() SetResult(result)))
			Return
		End If
		Message = result.Message.ToString
		Heading = result.Heading
		_xmlView = result.XmlView
	End Sub

	''' <summary>
	''' Shadows rather than overrides, and the DialogResult is discarded.
	''' </summary>
	Public Shadows Sub ShowDialog() Implements ICrashWindow.ShowDialog
		MyBase.ShowDialog()
	End Sub

	''' <summary>
	''' Message is already taken by the String property, so ICrashWindow.Message is implemented
	''' under this name, as in the WPF window.
	''' </summary>
	ReadOnly Property Message_XDocument As System.Xml.Linq.XDocument Implements ICrashWindow.Message
		Get
			Return _xmlView
		End Get
	End Property

	Private Sub CrashWindowFormsShown(sender As Object, e As EventArgs) Handles Me.Shown
		RaiseEvent Showed(Me, New EventArgs())
	End Sub

	Private Sub CrashWindowFormsClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		RaiseEvent ICrashWindowClosed(Me, e)
	End Sub

	Private Sub ButtonDontSendReportClick(sender As Object, e As EventArgs) Handles ButtonDontSendReport.Click
		MyBase.Close()
	End Sub

	Private Sub ButtonCreateAndSendReportClick(sender As Object, e As EventArgs) Handles ButtonCreateAndSendReport.Click
		' As in the WPF window: disabled first, so a second click cannot start another send.
		ButtonCreateAndSendReport.Enabled = False
		RaiseEvent SendByMail(Me, New EventArgs())
	End Sub

	Private Sub ButtonCopyToClipboardClick(sender As Object, e As EventArgs) Handles ButtonCopyToClipboard.Click
		RaiseEvent CopyToClipboard(sender, e)
	End Sub
End Class

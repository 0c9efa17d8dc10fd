Public Class CrashWindowForms
	Implements ICrashWindow

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

	Private Event Closed1 As EventHandler Implements ICrashWindow.Closed

	Public Event CopyToClipboard As EventHandler

	Public Event SendToCloud As EventHandler

	Public Event SendByMail As EventHandler

	Public Property Heading As String Implements ICrashWindow.Heading
		Get
			Throw New NotImplementedException
		End Get
		Set(value As String)
			Throw New NotImplementedException
		End Set
	End Property

	Public Property Message As String
		Get
			Throw New NotImplementedException
		End Get
		Set(value As String)
			Throw New NotImplementedException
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
		Throw New NotImplementedException
	End Sub

	Public Sub SetResult(ByVal result As CrashMessageBuilderResult) Implements ICrashWindow.SetResult
		Throw New NotImplementedException
	End Sub

	''' <summary>
	''' Shadows rather than overrides, and the DialogResult is discarded.
	''' </summary>
	Public Shadows Sub ShowDialog() Implements ICrashWindow.ShowDialog
		MyBase.ShowDialog()
	End Sub

	''' <summary>
	''' Named Message1 because Message is already taken by the String property. This property
	''' implements ICrashWindow.Message.
	''' </summary>
	ReadOnly Property Message1 As System.Xml.Linq.XDocument Implements ICrashWindow.Message
		Get
			Throw New NotImplementedException
		End Get
	End Property
End Class

''' <summary>
''' Carries the finished report to CrashMessageBuildingFinished handlers; the constructor rejects
''' Nothing, so Result is never Nothing.
''' </summary>
Public Class CrashMessageBuilderEventArgs
	Inherits EventArgs
	Private _result As CrashMessageBuilderResult

	Public ReadOnly Property Result As CrashMessageBuilderResult
		Get
			Return _result
		End Get
	End Property

	Public Sub New(ByVal result As CrashMessageBuilderResult)
		If result Is Nothing Then
			Throw New ArgumentNullException("result")
		End If
		_result = result

	End Sub
End Class

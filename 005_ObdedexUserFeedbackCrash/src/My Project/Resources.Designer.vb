Namespace My.Resources

    ''' <summary>
    ''' The plain texts of Resources.resx. Public, so that XAML can reach them with x:Static.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Public Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("Obdedex.UserFeedback.Crash.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Public ReadOnly Property CrashReportMailName() As String
            Get
                Return ResourceManager.GetString("CrashReportMailName")
            End Get
        End Property

        Public ReadOnly Property CrashReportMailSubject() As String
            Get
                Return ResourceManager.GetString("CrashReportMailSubject")
            End Get
        End Property

        Public ReadOnly Property CrashReportMailBody() As String
            Get
                Return ResourceManager.GetString("CrashReportMailBody")
            End Get
        End Property

        Public ReadOnly Property CrashScreenTitle() As String
            Get
                Return ResourceManager.GetString("CrashScreenTitle")
            End Get
        End Property

    End Module

End Namespace

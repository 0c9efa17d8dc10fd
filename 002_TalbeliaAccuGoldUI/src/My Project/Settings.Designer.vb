Namespace My

    ''' <summary>
    ''' The user's settings, saved per user: whether the comments pane is shown, its width
    ''' relative to the content, and whether comments carry over to a new session.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared ReadOnly defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property IsCommentsPaneShown() As Boolean
            Get
                Return CType(Me("IsCommentsPaneShown"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsCommentsPaneShown") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.25")>
        Public Property CommentsTabRelativeWidth() As Double
            Get
                Return CType(Me("CommentsTabRelativeWidth"), Double)
            End Get
            Set(value As Double)
                Me("CommentsTabRelativeWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CarryCommentsOver() As Boolean
            Get
                Return CType(Me("CarryCommentsOver"), Boolean)
            End Get
            Set(value As Boolean)
                Me("CarryCommentsOver") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace

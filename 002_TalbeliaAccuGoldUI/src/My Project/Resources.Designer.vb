Namespace My.Resources

    ''' <summary>
    ''' The texts of Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("Talbelia.AccuGold.UI.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Friend ReadOnly Property ExportCsvFileSaveDialogTitle() As String
            Get
                Return ResourceManager.GetString("ExportCsvFileSaveDialogTitle")
            End Get
        End Property

        Friend ReadOnly Property ExportCsvFileSaveDialogFilter() As String
            Get
                Return ResourceManager.GetString("ExportCsvFileSaveDialogFilter")
            End Get
        End Property

    End Module

End Namespace

Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Obdedex.BuildingBlocks.InstallLicenseCustomAction.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property CommitExited() As String
            Get
                Return ResourceManager.GetString("CommitExited", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommitSuccessful() As String
            Get
                Return ResourceManager.GetString("CommitSuccessful", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionOccoured() As String
            Get
                Return ResourceManager.GetString("ExceptionOccoured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionOccoured2() As String
            Get
                Return ResourceManager.GetString("ExceptionOccoured2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionOccouredInstall() As String
            Get
                Return ResourceManager.GetString("ExceptionOccouredInstall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionOccouredInstallTechical() As String
            Get
                Return ResourceManager.GetString("ExceptionOccouredInstallTechical", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallEntered() As String
            Get
                Return ResourceManager.GetString("InstallEntered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallExited() As String
            Get
                Return ResourceManager.GetString("InstallExited", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallLicenseFailed() As String
            Get
                Return ResourceManager.GetString("InstallLicenseFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseFileFound() As String
            Get
                Return ResourceManager.GetString("LicenseFileFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseFilesFound() As String
            Get
                Return ResourceManager.GetString("LicenseFilesFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LogCommitEntered() As String
            Get
                Return ResourceManager.GetString("LogCommitEntered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoLicenseFilesFound() As String
            Get
                Return ResourceManager.GetString("NoLicenseFilesFound", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

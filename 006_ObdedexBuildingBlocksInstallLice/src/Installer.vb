' Installer component picked up through RunInstaller(True). Its work happens in Commit, which logs
' every context parameter and then builds an InstallLicense from the InstallerPath,
' LicenseExtension, AppName and VendorName parameters to find and store license files. Install
' only logs its entry and exit. Every message goes three ways: to the install context log, to an
' optional file named by the CUSTOMLOG parameter, and to a message box when the DEBUG parameter is
' true.
Imports System.Configuration.Install
Imports System.IO

<System.ComponentModel.RunInstaller(True)> _
Public Class Installer
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Used when the VendorName parameter is missing or blank.
    ''' </summary>
    Const DefaultVendorName As String = "Obdedex"
    ''' <summary>
    ''' Names of the context parameters that switch on debug message boxes and file logging.
    ''' </summary>
    Const Debug As String = "DEBUG"
    Const CustomLog As String = "CUSTOMLOG"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Public Sub New()

        ' Required by the Component Designer
        InitializeComponent()

    End Sub

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        MyBase.Install(stateSaver)
        LogMessage(My.Resources.InstallEntered)
        Try
        Catch ex As Exception
            LogMessage(My.Resources.ExceptionOccouredInstallTechical & ex.ToString())
            MsgBox(My.Resources.ExceptionOccouredInstall)
        End Try
        LogMessage(My.Resources.InstallExited)
    End Sub

    ''' <summary>
    ''' Order is context log, then the custom file if one is configured, then a message box in debug
    ''' mode.
    ''' </summary>
    Private Sub LogMessage(message As String)
        Context.LogMessage(message)
        LogToFile(message)
        LogToMsgBox(message)
    End Sub

    Private Sub LogToMsgBox(message As String)
        If IsDebug() Then
            MsgBox(message)
        End If
    End Sub

    ''' <summary>
    ''' A missing or blank DEBUG parameter yields False without consulting IsParameterTrue.
    ''' </summary>
    Private Function IsDebug() As Boolean
        If String.IsNullOrWhiteSpace(Context.Parameters(Debug)) Then
            Return False
        End If

        Return Context.IsParameterTrue(Debug)
    End Function

    ''' <summary>
    ''' Writes only when the file already exists. Without CUSTOMLOG the name stays empty, so
    ''' File.Exists is false and nothing is written. Failures show a box naming the file instead of
    ''' propagating, so logging never aborts the install step.
    ''' </summary>
    Private Sub LogToFile(message As String)
        Dim filename = String.Empty
        Try
            filename = GetFilename()
            If File.Exists(filename) Then
                My.Computer.FileSystem.WriteAllText(filename, message & vbCrLf, True)
            End If
        Catch ex As Exception
            MsgBox(String.Format("Could not log to file {0}.", filename))
        End Try
    End Sub

    ''' <summary>
    ''' Cached log path. It stays empty until a call finds CUSTOMLOG set; until then every call
    ''' checks the parameter again.
    ''' </summary>
    Private _logFileName As String
    Private Function GetFilename() As String
        If String.IsNullOrWhiteSpace(_logFileName) Then
            If Not String.IsNullOrWhiteSpace(Context.Parameters(CustomLog)) Then
                _logFileName = Context.Parameters(CustomLog)
                ' A relative CUSTOMLOG value is resolved against the current directory. The header
                ' written next creates the file, which lets LogToFile's existence check pass
                ' afterwards.
                _logFileName = Path.GetFullPath(_logFileName)
                If IsDebug() Then
                    MsgBox(String.Format("Try to create logfile {0}.", _logFileName))
                End If
                My.Computer.FileSystem.WriteAllText(_logFileName, String.Format(vbCrLf & vbCrLf & "Logfile created {0} {1}" & vbCrLf,
                                                                                Now.ToLongDateString, Now.ToLongTimeString), True)
            End If
        End If
        Return _logFileName
    End Function

    ''' <summary>
    ''' message starts as the success text and is replaced by whichever catch runs, so the
    ''' LogMessage after the Try records the outcome. The DEBUGFileNotFoundException clause must
    ''' come before FileNotFoundException, since it derives from it and would otherwise never be
    ''' reached. Its format arguments are the message ({0}), a line break ({1}) and the file name
    ''' ({2}).
    ''' </summary>
    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        LogMessage(My.Resources.LogCommitEntered)
        Dim message = My.Resources.CommitSuccessful
        MyBase.Commit(savedState)
        Try
            LogParameters()
            StartLicenseInstaller()
        Catch ex As DEBUGFileNotFoundException
            message = String.Format(Globalization.CultureInfo.CurrentCulture, My.Resources.ExceptionOccoured, ex.Message, vbCrLf, ex.FileName)
            LogMessage(message)
        Catch ex As FileNotFoundException
            message = String.Format(Globalization.CultureInfo.CurrentCulture, My.Resources.ExceptionOccoured, ex.Message, vbCrLf, ex.FileName)
            MsgBox(message)
        Catch ex As Exception
            message = My.Resources.ExceptionOccoured2 & ex.Message
            MsgBox(message)
        End Try
        LogMessage(message)
        LogMessage(My.Resources.CommitExited)
    End Sub

    Private Sub StartLicenseInstaller()
        ' The licenses are looked for beside the installer file. A missing InstallerPath gives
        ' Nothing here, the InstallLicense constructor then throws ArgumentNullException, and
        ' Commit's general clause reports it.
        Dim setupDirectory = IO.Path.GetDirectoryName(Context.Parameters("InstallerPath"))
        Dim licenseExtension = Context.Parameters("LicenseExtension")
        Dim appName = Context.Parameters("AppName")
        Dim vendorName = Context.Parameters("VendorName")
        If String.IsNullOrWhiteSpace(vendorName) Then
            vendorName = DefaultVendorName
        End If
        ' Passing Context makes InstallLicense write into the same install log.
        Dim installLicense As New InstallLicense(setupDirectory, licenseExtension, appName, vendorName, Context)
        Dim licensePathCollection = installLicense.FindLicenses()
        installLicense.InstallLicenses(licensePathCollection)
    End Sub

    ''' <summary>
    ''' Builds one block with a tab-indented "key: value" line for each parameter, then logs it as a
    ''' single message.
    ''' </summary>
    Private Sub LogParameters()
        Dim sb As New Text.StringBuilder("Parameters: " & vbCrLf)
        For Each de As DictionaryEntry In Context.Parameters
            sb.AppendLine(vbTab & de.Key & ": " & de.Value)
        Next

        LogMessage(sb.ToString())
    End Sub
End Class

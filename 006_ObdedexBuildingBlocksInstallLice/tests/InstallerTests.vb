Imports System.Configuration.Install
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Obdedex.BuildingBlocks.Licensing
Imports Xunit

' One class: the tests redirect the console, where the install context logs.
Public Class InstallerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own random setup folder and
    ''' application name.
    ''' </summary>
    Private ReadOnly _setup As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Dots are removed from the random name, so the name is a single plain folder name and the
    ''' store folder is unique to the test.
    ''' </summary>
    Private ReadOnly _appName As String = "App" & Path.GetRandomFileName().Replace(".", "")
    Private ReadOnly _log As String = Path.Combine(_setup, "custom.log")

    ''' <summary>
    ''' The nested folders let licences be written one and two folders below the setup folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_setup, "sub", "deeper"))
    End Sub

    ''' <summary>
    ''' GetStorePath ends in "Licenses", so its parent is the application's folder under the vendor.
    ''' Deleting that folder removes everything the test stored and leaves the vendor folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_setup, True)
        Dim store = LicenseStore.GetStorePath(_appName, "Obdedex")
        If Directory.Exists(store) Then Directory.Delete(Path.GetDirectoryName(store), True)
    End Sub

    Private Sub AddLicense(relativePath As String)
        ' The content names the file's relative path, so a copy in the store can be matched to its
        ' source.
        File.WriteAllText(Path.Combine(_setup, relativePath), "license " & relativePath)
    End Sub

    ''' <summary>
    ''' Runs Install and Commit as the installer host does; returns what the context logged.
    ''' </summary>
    Private Function RunInstaller(ParamArray parameters As String()) As String
        Dim installer As New Installer()
        ' With LogToConsole=true the install context writes its log messages to the console, which
        ' RunInstaller captures.
        installer.Context = New InstallContext(Nothing, {"LogToConsole=true"})
        For Each parameter In parameters
            ' The split stops at the first "=", so a value that itself contains "=" stays whole.
            Dim parts = parameter.Split({"="c}, 2)
            installer.Context.Parameters(parts(0)) = parts(1)
        Next
        Dim console As New StringWriter()
        ' The console is swapped and restored in Finally, so a throwing Install or Commit does not
        ' leave output redirected for other tests.
        Dim original = System.Console.Out
        System.Console.SetOut(console)
        Try
            ' One state table is passed to both Install and Commit, as the installer host does.
            Dim state As New Hashtable()
            installer.Install(state)
            installer.Commit(state)
        Finally
            System.Console.SetOut(original)
        End Try
        Return console.ToString()
    End Function

    <Fact>
    Public Sub CommitStoresTheLicensesOfTheSetupFolderAndItsSubfolders()
        AddLicense("a.lic")
        AddLicense(Path.Combine("sub", "b.lic"))
        AddLicense(Path.Combine("sub", "deeper", "c.lic"))

        Dim logged = RunInstaller("InstallerPath=" & Path.Combine(_setup, "setup.msi"), "LicenseExtension=lic", "AppName=" & _appName, "CUSTOMLOG=" & _log)

        Dim store = LicenseStore.GetStorePath(_appName, "Obdedex")
        ' The file names are sorted because GetFiles gives no fixed order. Only a.lic and b.lic
        ' may appear: c.lic, two folders down, must not be found.
        Assert.Equal({"a.lic", "b.lic"}, Directory.GetFiles(store).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.Equal("license a.lic", File.ReadAllText(Path.Combine(store, "a.lic")))
        Assert.Contains("License file found: " & Path.Combine(_setup, "sub", "b.lic"), logged)
        Assert.DoesNotContain("c.lic", logged)
        Dim customLog = File.ReadAllText(_log)
        For Each expected In {"Install entered.", "Install exited.", "Commit entered.", "appname: " & _appName, "The licenses were installed.", "Commit exited."}
            Assert.Contains(expected, customLog)
        Next
        ' One message a line.
        Assert.Contains("Install entered." & vbCrLf & "Install exited." & vbCrLf & "Commit entered." & vbCrLf, customLog)
    End Sub

    <Fact>
    Public Sub SetupFolderWithoutLicensesLogsThatNoneWasFound()
        Dim logged = RunInstaller("InstallerPath=" & Path.Combine(_setup, "setup.msi"), "LicenseExtension=lic", "AppName=" & _appName)
        Assert.Contains("No license files found.", logged)
        ' With no licences found, the store folder must not even be created.
        Assert.False(Directory.Exists(LicenseStore.GetStorePath(_appName, "Obdedex")))
    End Sub

    <Fact>
    Public Sub MissingAppNameEndsInTheMessageBoxAndCommitStillExits()
        ' The message box waits for a person: close it as one would.
        Dim closer As New Thread(Sub()
                                     ' Polls every 200 ms and closes the first open form.
                                     ' BeginInvoke runs Close on the form's own thread, and Return
                                     ' then ends the polling thread.
                                     Do
                                         Thread.Sleep(200)
                                         ' ToList copies the open forms, so the loop does not
                                         ' enumerate the live collection while a form closes.
                                         For Each box In Application.OpenForms.Cast(Of Form)().ToList()
                                             box.BeginInvoke(New Action(AddressOf box.Close))
                                             Return
                                         Next
                                     Loop
                                 End Sub) With {.IsBackground = True}
        ' The closer is started before RunInstaller, which blocks until the box is closed.
        closer.Start()

        Dim logged = RunInstaller("InstallerPath=" & Path.Combine(_setup, "setup.msi"), "LicenseExtension=lic", "CUSTOMLOG=" & _log)

        Assert.Contains("An error occurred while installing the licenses: ", logged)
        Assert.Contains("appName", logged)
        ' Even after the failure, the custom log must end with Commit's exit message.
        Assert.EndsWith("Commit exited." & vbCrLf, File.ReadAllText(_log))
    End Sub

    <Fact>
    Public Sub InstallLicenseFindsTwoLevelsAndFailsOnAVanishedFile()
        AddLicense("a.lic")
        AddLicense(Path.Combine("sub", "b.lic"))
        AddLicense(Path.Combine("sub", "deeper", "c.lic"))
        Dim install As New InstallLicense(_setup, "lic", _appName, "Obdedex")

        Dim found = install.FindLicenses()

        Assert.Equal({"a.lic", "b.lic"}, found.Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        ' b.lic is deleted after FindLicenses has listed it, so InstallLicenses has to fail on
        ' that path with FileNotFoundException.
        File.Delete(Path.Combine(_setup, "sub", "b.lic"))
        Dim ex = Assert.Throws(Of FileNotFoundException)(Sub() install.InstallLicenses(found))
        Assert.Equal(Path.Combine(_setup, "sub", "b.lic"), ex.FileName)
    End Sub
End Class

' Finds license files with a given extension in a setup directory and adds each one to
' LicenseStore under the application and vendor names. Callers call FindLicenses first and then
' pass the collection it returns to InstallLicenses. When an InstallContext is supplied, the found
' files and any per-file store failures are written to its log. Without one, store failures are
' swallowed silently.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Obdedex.BuildingBlocks.Licensing

Public Class InstallLicense
    Private ReadOnly _setupDirectory As String
    Private ReadOnly _licenseExtension As String
    Private ReadOnly _appName As String
    Private ReadOnly _installContext As Configuration.Install.InstallContext
    Private ReadOnly _vendorName As String

    ''' <summary>
    ''' Null, empty or whitespace arguments raise ArgumentNullException. vendorName is not checked
    ''' and is stored as given, even if null.
    ''' </summary>
    Public Sub New(setupDirectory As String, licenseExtension As String,
                   appName As String, vendorName As String)
        If String.IsNullOrWhiteSpace(setupDirectory) Then
            Throw New ArgumentNullException("setupDirectory")
        End If
        If String.IsNullOrWhiteSpace(licenseExtension) Then
            Throw New ArgumentNullException("licenseExtension")
        End If
        If String.IsNullOrWhiteSpace(appName) Then
            Throw New ArgumentNullException("appName")
        End If
        If Not IO.Directory.Exists(setupDirectory) Then
            Throw New DirectoryNotFoundException(String.Format(Globalization.CultureInfo.CurrentCulture,
                                                               "The directory {0} doesn't exist.",
                                                               setupDirectory))
        End If

        _setupDirectory = setupDirectory
        _licenseExtension = licenseExtension
        _appName = appName
        _vendorName = vendorName
    End Sub

    ''' <summary>
    ''' installContext may be Nothing, in which case all logging in this class is skipped.
    ''' </summary>
    Public Sub New(setupDirectory As String, licenseExtension As String, appName As String, vendorName As String, installContext As Configuration.Install.InstallContext)
        Me.New(setupDirectory, licenseExtension, appName, vendorName)
        _installContext = installContext
    End Sub

    Public Function FindLicenses() As LicensePathCollection
        Dim licenseFiles As New List(Of String)
        GetAllLicenseFilesInThisAndSubDirectories(licenseFiles)
        LogFoundLicenses(licenseFiles)
        Return New LicensePathCollection(licenseFiles)
    End Function

    ''' <summary>
    ''' Searches only one level deep: files in the setup directory come first, then the files of
    ''' each direct subdirectory. Deeper folders are never visited. For extension "lic" the pattern
    ''' is "*.lic".
    ''' </summary>
    Private Sub GetAllLicenseFilesInThisAndSubDirectories(l As List(Of String))
        l.AddRange(Directory.GetFiles(_setupDirectory, "*." & _licenseExtension))
        For Each subDirectory In Directory.GetDirectories(_setupDirectory)
            l.AddRange(Directory.GetFiles(subDirectory, "*." & _licenseExtension))
        Next
    End Sub

    Public Sub InstallLicenses(licenses As LicensePathCollection)
        If licenses Is Nothing Then
            Throw New ArgumentNullException("licenses")
        End If
        ' Paths are stored in order. A missing file throws out of StoreLicense and stops the
        ' remaining ones. A failure inside LicenseStore is only logged, and the loop goes on.
        For Each licensePath In licenses
            StoreLicense(licensePath)
        Next
    End Sub

    Private Sub StoreLicense(file As String)
        ' The check sits outside the Try, so a vanished file raises FileNotFoundException to the
        ' caller rather than being logged and skipped.
        If Not IO.File.Exists(file) Then
            Throw New FileNotFoundException("License file not found.", file)
        End If

        Try
            LicenseStore.Add(file, _appName, _vendorName)
            SuccessMessage(file)
        Catch ex As Exception
            HandleException(file, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The resource format receives the file as {0} and the exception message as {1}. With no
    ''' context the failure is dropped entirely.
    ''' </summary>
    Private Sub HandleException(file As String, ex As Exception)
        Dim message As String = String.Format(Globalization.CultureInfo.CurrentCulture,
                                              My.Resources.InstallLicenseFailed,
                                              file, ex.Message)
        If _installContext IsNot Nothing Then
            _installContext.LogMessage(message)
        End If
    End Sub

    ''' <summary>
    ''' Logs a single "none found" line for an empty list. Otherwise it logs a header line followed
    ''' by one line per file path.
    ''' </summary>
    Private Sub LogFoundLicenses(list As List(Of String))
        If _installContext IsNot Nothing Then
            If list.Count = 0 Then
                _installContext.LogMessage(My.Resources.NoLicenseFilesFound)
            Else
                _installContext.LogMessage(My.Resources.LicenseFilesFound)
                For Each licenseFile In list
                    _installContext.LogMessage(My.Resources.LicenseFileFound & licenseFile)
                Next
            End If
        End If
    End Sub

    Private Shared Sub SuccessMessage(file As String)
    End Sub
End Class

''' <summary>
''' Read-only view of the found paths, so the list cannot be changed between FindLicenses and
''' InstallLicenses.
''' </summary>
Public Class LicensePathCollection
    Inherits ReadOnlyCollection(Of String)

    Public Sub New(list As IEnumerable(Of String))
        MyBase.New(list)
    End Sub
End Class

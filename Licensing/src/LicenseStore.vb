Imports System.IO

''' <summary>
''' The per-machine store of licence files: each vendor and application has its own folder under
''' the common application data folder, where the application finds the licences handed to it.
''' Nothing here checks or makes a licence; a file is only kept as it was handed in.
''' </summary>
Public NotInheritable Class LicenseStore

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The folder that holds the licence files of one vendor's application.
    ''' </summary>
    Public Shared Function GetStorePath(ByVal appName As String, ByVal vendorName As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), vendorName, appName, "Licenses")
    End Function

    ''' <summary>
    ''' Copies the licence file into the store, replacing one of the same name.
    ''' </summary>
    Public Shared Sub Add(ByVal file As String, ByVal appName As String, ByVal vendorName As String)
        If String.IsNullOrWhiteSpace(appName) Then
            Throw New ArgumentNullException("appName")
        End If
        If String.IsNullOrWhiteSpace(vendorName) Then
            Throw New ArgumentNullException("vendorName")
        End If
        Dim store = GetStorePath(appName, vendorName)
        Directory.CreateDirectory(store)
        IO.File.Copy(file, Path.Combine(store, Path.GetFileName(file)), True)
    End Sub

End Class

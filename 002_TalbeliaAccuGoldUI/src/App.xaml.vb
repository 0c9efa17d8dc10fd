''' <summary>
''' Starts the main window (StartupUri) with the shell view model as the resource
''' "ShellViewModel".
''' </summary>
Partial Public Class App

    <STAThread>
    Public Shared Sub Main()
        Dim application As New App()
        application.InitializeComponent()
        application.Run()
    End Sub

    ''' <summary>
    ''' The markup compiler declares the connector interface for this class but does not mark its
    ''' InitializeComponent as implementing it.
    ''' </summary>
    Private Sub InitializeComponentOfConnector() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        InitializeComponent()
    End Sub

End Class

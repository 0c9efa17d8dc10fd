Imports System.Reflection

''' <summary>
''' Shows the program's name and version.
''' </summary>
Public Class ApplicationInfoDialog

    Public Sub New()
        InitializeComponent()
        ' GetExecutingAssembly is the assembly containing this dialog, so both texts follow its
        ' assembly name and version rather than the markup.
        Dim name = Assembly.GetExecutingAssembly().GetName()
        TextProduct.Text = name.Name
        TextVersion.Text = "Version " & name.Version.ToString()
    End Sub

    Private Sub ButtonCloseClick(sender As Object, e As System.Windows.RoutedEventArgs) Handles ButtonClose.Click
        Close()
    End Sub

End Class

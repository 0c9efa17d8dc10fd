' Code-behind for a dialog whose only logic closes the window.
Imports System.CodeDom
Imports System.Windows

Public Class SensorsInfoDialog


    Private Sub ButtonClose_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class

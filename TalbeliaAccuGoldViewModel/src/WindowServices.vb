Imports System.Windows
Imports Microsoft.Win32

Namespace ViewModel

    ''' <summary>
    ''' What the view models do with their window: the file dialogs they open over it (each returns
    ''' the chosen file, or an empty string when cancelled) and closing it.
    ''' </summary>
    Friend Module WindowServices

        Public Function AskSaveFile(ByVal owner As Object, ByVal filter As String) As String
            Return Ask(New SaveFileDialog With {.Filter = filter, .OverwritePrompt = True}, owner)
        End Function

        Public Function AskOpenFile(ByVal owner As Object, ByVal filter As String) As String
            Return Ask(New OpenFileDialog With {.Filter = filter, .CheckFileExists = True}, owner)
        End Function

        Private Function Ask(ByVal dialog As FileDialog, ByVal owner As Object) As String
            Dim window = TryCast(owner, Window)
            Dim chosen = If(window Is Nothing, dialog.ShowDialog(), dialog.ShowDialog(window))
            Return If(chosen.GetValueOrDefault(False), dialog.FileName, String.Empty)
        End Function

        Public Sub CloseWindow(ByVal owner As Object)
            Dim window = TryCast(owner, Window)
            If window IsNot Nothing Then
                window.Close()
            End If
        End Sub

    End Module

End Namespace

Imports System.Threading
Imports System.Windows.Forms

' Throws and catches an exception, builds its crash report, shows it in the Forms crash window and
' prints the heading, and the copied text when "Copy to clipboard" is pressed. With --auto the
' window presses that button itself after three seconds and then closes.
Module Program
    <STAThread>
    Sub Main(args As String())
        Dim builder As New CrashMessageBuilder(New CrashConfiguration(), GetType(Program).Assembly)
        Dim built As New ManualResetEvent(False)
        AddHandler builder.CrashMessageBuildingFinished, Sub() built.Set()
        Try
            Throw New InvalidOperationException("Saving the session failed", New IO.IOException("Disk full"))
        Catch ex As Exception
            builder.OnExceptionOccurred(ex)
        End Try
        built.WaitOne()
        Console.WriteLine("Heading: " & builder.Result.Heading)

        Dim window As New CrashWindowForms()
        window.SetResult(builder.Result)
        AddHandler window.CopyToClipboard, Sub()
                                               Clipboard.SetText(window.Message)
                                               Console.WriteLine("Copied:" & Environment.NewLine & Clipboard.GetText())
                                           End Sub
        If args.Contains("--auto") Then
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 3000}
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       DirectCast(window.Controls.Find("ButtonCopyToClipboard", True)(0), Button).PerformClick()
                                       window.Close()
                                   End Sub
            AddHandler window.Showed, Sub() timer.Start()
        End If
        window.ShowDialog()
    End Sub
End Module

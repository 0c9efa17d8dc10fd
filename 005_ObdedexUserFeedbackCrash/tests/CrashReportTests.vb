Imports System.Configuration
Imports System.Collections.Specialized
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports Xunit

''' <summary>
''' Test settings class whose two user-scoped values the crash report is expected to list. Each
''' value is stored in the ApplicationSettingsBase indexer under its property's name, so each key
''' string has to match its property name.
''' </summary>
Public Class ReportSettings
    Inherits ApplicationSettingsBase

    ''' <summary>
    ''' Without UserScopedSetting the property is not registered as a setting, and looking up
    ''' "Color" in the indexer throws instead of returning a value.
    ''' </summary>
    <UserScopedSetting>
    Public Property Color As String
        Get
            Return CStr(Me("Color"))
        End Get
        Set(value As String)
            Me("Color") = value
        End Set
    End Property

    ''' <summary>
    ''' A StringCollection value: the first test expects each entry on its own line, indented by
    ''' four spaces.
    ''' </summary>
    <UserScopedSetting>
    Public Property RecentFiles As StringCollection
        Get
            Return CType(Me("RecentFiles"), StringCollection)
        End Get
        Set(value As StringCollection)
            Me("RecentFiles") = value
        End Set
    End Property
End Class

' One class: the NLog configuration is global.
Public Class CrashReportTests
    ''' <summary>
    ''' Builds a report for an InvalidOperationException that wraps an IOException. Passing Nothing
    ''' skips SetSettings, which gives the report with no settings.
    ''' </summary>
    Private Shared Function Build(settings As ApplicationSettingsBase) As CrashMessageBuilderResult
        Dim builder As New CrashMessageBuilder(New CrashConfiguration(), GetType(CrashReportTests).Assembly)
        If settings IsNot Nothing Then builder.SetSettings(settings)
        ' The result comes only through the CrashMessageBuildingFinished event, so Build blocks on
        ' this handle until the handler has stored it.
        Dim finished As New ManualResetEvent(False)
        Dim result As CrashMessageBuilderResult = Nothing
        AddHandler builder.CrashMessageBuildingFinished, Sub(sender, e)
                                                             result = e.Result
                                                             finished.Set()
                                                         End Sub
        ' The exception is thrown and caught, not just constructed, so it carries a stack trace
        ' like a real crash.
        Try
            Throw New InvalidOperationException("Saving failed", New IO.IOException("Disk full"))
        Catch ex As Exception
            builder.OnExceptionOccurred(ex)
        End Try
        ' A 60-second bound stops a builder that never raises the event from hanging the run:
        ' WaitOne then returns False and the assert fails.
        Assert.True(finished.WaitOne(60000))
        Return result
    End Function

    <Fact>
    Public Sub ReportHoldsExceptionChainSystemSettingsAndLogTargets()
        ' Only the file target has a file name, so exactly one include path, ending in app.log, is
        ' expected further down.
        Dim config As New LoggingConfiguration()
        config.AddTarget(New FileTarget("file") With {.FileName = "/tmp/logs/app.log"})
        config.AddTarget(New ConsoleTarget("console"))
        config.AddTarget(New MemoryTarget("memory"))
        ' LogManager.Configuration is process-wide. It is reset in the Finally block so the
        ' missing-configuration test still sees none.
        LogManager.Configuration = config
        Dim settings As New ReportSettings With {.Color = "blue", .RecentFiles = New StringCollection From {"one.agx", "two.agx"}}
        Try
            Dim result = Build(settings)

            Assert.Equal("Saving failed", result.Heading)
            Dim text = result.Message.ToString()
            ' Substring checks over the whole text: each exception in the chain, the assemblies,
            ' system info, settings and log targets must appear somewhere.
            For Each expected In {"System.InvalidOperationException: Saving failed", "Inner Exception:", "System.IO.IOException: Disk full",
                                  "Loaded Assemblies:", "mscorlib", "Current System Infos:", "Application Settings:", "Color - blue",
                                  "RecentFiles - ", "    one.agx", "    two.agx", "NLog Logging Targets:", "file", "app.log"}
                Assert.Contains(expected, text)
            Next
            ' One setting a line, one log target a line.
            Dim lines = text.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            For Each expected In {"Color - blue - blue", "NLog.Targets.ConsoleTarget - console", "NLog.Targets.MemoryTarget - memory"}
                Assert.Contains(expected, lines)
            Next
            ' The XML view holds the same sections as elements under Content, plus the inner
            ' exception's message in the Header.
            Dim content = result.XmlView.Root.Element("Content")
            Assert.Contains("Disk full", content.Element("Exception").Value)
            Assert.Contains("mscorlib", content.Element("LoadedAssemblies").Value)
            Assert.Contains("two.agx", content.Element("ApplicationInfo").Value)
            Assert.Contains("app.log", content.Element("Logging").Value)
            Assert.Equal("Disk full", result.XmlView.Root.Element("Header").Element("InnerMessage").Value)
            ' Assert.Single fails unless there is exactly one include path, then returns it for
            ' the substring check.
            Assert.Contains("app.log", Assert.Single(result.IncludeFilesPaths))
        Finally
            LogManager.Configuration = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ReportSaysWhenSettingsAndLogConfigurationAreMissing()
        ' Neither settings nor an NLog configuration is present, so the report must say so for
        ' each and attach no log files.
        Dim result = Build(Nothing)
        Assert.Contains("No settings provided.", result.Message.ToString())
        Assert.Contains("No Nlog configuration available.", result.Message.ToString())
        Assert.Empty(result.IncludeFilesPaths)
    End Sub

    <Fact>
    Public Sub ReportThatFailsToBuildStillReportsTheException()
        ' RecentFiles is left unset, so it reads as Nothing. The report is still expected to carry
        ' the heading and the exception chain, along with a NullReferenceException.
        Dim result = Build(New ReportSettings With {.Color = "blue"})
        Assert.Equal("Saving failed", result.Heading)
        Assert.Contains("System.IO.IOException: Disk full", result.Message.ToString())
        Assert.Contains("System.NullReferenceException", result.Message.ToString())
    End Sub

    <Fact>
    Public Sub FormsWindowShowsTheReportAndRaisesItsEvents()
        Dim window As New CrashWindowForms()
        Dim raised As New List(Of String)
        AddHandler window.Showed, Sub() raised.Add("Showed")
        AddHandler window.MessageUpdated, Sub() raised.Add("MessageUpdated")
        AddHandler window.CopyToClipboard, Sub() raised.Add("CopyToClipboard")
        AddHandler window.SendByMail, Sub() raised.Add("SendByMail")
        AddHandler DirectCast(window, ICrashWindow).Closed, Sub() raised.Add("Closed")
        Dim xml As New XDocument(New XElement("CrashMessage"))

        ' Show and DoEvents run before SetResult, so Showed is raised first; the expected event
        ' order depends on this.
        window.Show()
        Application.DoEvents()
        ' SetResult is expected to raise MessageUpdated, which is the second entry in the expected
        ' list.
        window.SetResult(New CrashMessageBuilderResult With {.Heading = "Saving failed", .Message = New StringBuilder("Exception: details"), .XmlView = xml})
        Assert.Equal("Saving failed", window.Heading)
        Assert.Equal("Exception: details", window.Message)
        ' Through ICrashWindow, Message is the XDocument, and the very instance passed in; the
        ' class's own Message is the report text.
        Assert.Same(xml, DirectCast(window, ICrashWindow).Message)

        ' Finds a button by name in all nested controls and clicks it. Single fails if the name is
        ' missing or duplicated, and DoEvents lets the click's handlers run before the next step.
        Dim click = Sub(name As String)
                        DirectCast(window.Controls.Find(name, True).Single(), Button).PerformClick()
                        Application.DoEvents()
                    End Sub
        click("ButtonCopyToClipboard")
        click("ButtonCreateAndSendReport")
        ' After the send button is clicked it must be disabled.
        Assert.False(window.Controls.Find("ButtonCreateAndSendReport", True).Single().Enabled)
        click("ButtonDontSendReport")
        ' Each button raises its own event, and closing through "don't send" raises Closed last.
        Assert.Equal({"Showed", "MessageUpdated", "CopyToClipboard", "SendByMail", "Closed"}, raised)
    End Sub

    <Fact>
    Public Sub MailDefaultsComeFromTheResources()
        ' A new RecipientInformation already carries mail name, subject and body text, with no
        ' setup.
        Dim recipient As New RecipientInformation()
        Assert.Equal("Crash report", recipient.MailContent.Name)
        Assert.Equal("Crash report of the application", recipient.MailContent.Subject)
        Assert.StartsWith("The application stopped with an error.", recipient.MailContent.Body)
    End Sub
End Class

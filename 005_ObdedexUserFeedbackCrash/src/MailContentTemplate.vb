''' <summary>
''' Holds the default support and crash-report addresses and the mail name, subject and body taken
''' from resources.
''' </summary>
Public Class MailContentTemplate

    Public Property SupportAddress As String = "support@vendor.example"

    Public Property CrashReportAddress As String = "crashreport@vendor.example"

    Public Property Name As String = My.Resources.CrashReportMailName

    Public Property Subject As String = My.Resources.CrashReportMailSubject

    Public Property Body As String = My.Resources.CrashReportMailBody

End Class

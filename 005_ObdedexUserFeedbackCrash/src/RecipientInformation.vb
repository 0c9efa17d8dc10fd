''' <summary>
''' Groups the upload web address with the mail content template.
''' </summary>
Public Class RecipientInformation
    Public Property WebSpaceAddress As New Uri("http://crashreport.vendor.example")

    Public Property MailContent() As New MailContentTemplate
End Class

''' <summary>
''' The configuration a CrashMessageBuilder is created with. The builder only requires one to be
''' given; it reads nothing from it.
''' </summary>
Public Class CrashConfiguration
End Class

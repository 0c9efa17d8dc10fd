Namespace Strings

    ''' <summary>
    ''' Texts of the user interface.
    ''' </summary>
    Public NotInheritable Class AGStrings
        ''' <summary>
        ''' Private constructor: the class is used only through its shared texts, never
        ''' instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fixed English texts, set once at type initialization.
        ''' </summary>
        Public Shared ReadOnly Property Sensor_Label As String = "Sensor"
        Public Shared ReadOnly Property Common_Copy As String = "Copy"
        Public Shared ReadOnly Property Common_Close As String = "Close"
    End Class

End Namespace

Namespace Modus
  ''' <summary>
  ''' Represents the settings for export that only include the expectation to create a new file.
  ''' </summary>
  Public Class NewFile
    Inherits ModusBase
  End Class

End Namespace

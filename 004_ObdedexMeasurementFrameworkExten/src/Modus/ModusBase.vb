Imports GalaSoft.MvvmLight

Namespace Modus
  ''' <summary>
  ''' base class for modus.
  ''' </summary>
  Public MustInherit Class ModusBase
    Inherits ViewModelBase

  End Class
End Namespace

Imports GalaSoft.MvvmLight

Namespace Modus
  ''' <summary>
  ''' Represents the settings for export that actually reverse the predisposed target, means you have to select it.
  ''' </summary>
  Public Class Stream
    Inherits ModusBase

    ''' <summary>
    ''' Gets or sets the target.
    ''' </summary>
    ''' <value>The target.</value>
    Public Property Target As ModusBase
      Get
        Return _target
      End Get
      Set(value As ModusBase)
        ' Unlike the other modus classes, setting Target raises no change notification.
        _target = value
      End Set
    End Property
    ''' <summary>
    ''' one of the export modi.
    ''' </summary>
    Private _target As ModusBase

#Region "INIT"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="Stream"/> class.
    ''' </summary>
    Public Sub New()
      InitModel()
    End Sub

    ''' <summary>
    ''' Initializes the model.
    ''' </summary>
    Private Sub InitModel()
      ' Target is a new file until set otherwise. The setter still accepts Nothing, or any
      ' ModusBase including another Stream.
      _target = New NewFile
    End Sub
#End Region

  End Class

End Namespace

Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement

Namespace Formats

    ''' <summary>
    ''' A measurement item rendered as text: its value and its unit.
    ''' </summary>
    Public NotInheritable Class FormattedMeasurementItemForStringRepresentation
        Implements IDisposable

        Public ReadOnly Property Value As String
        Public ReadOnly Property Unit As String

        Public Sub New(value As String, unit As String)
            _Value = value
            _Unit = unit
        End Sub

        ''' <summary>
        ''' Holds only strings, so nothing is released.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Renders an item's value in a culture. A percentage (unit "%") carries its symbol in the
    ''' value, as "12.5 %", and has no separate unit.
    ''' </summary>
    Public Class Format
        Public Overridable ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable Function FormatToStringRepresentation(item As MeasurementItem, culture As CultureInfo) As FormattedMeasurementItemForStringRepresentation
            Dim value = Convert.ToString(item.Value, culture)
            If item.Unit = culture.NumberFormat.PercentSymbol Then
                Return New FormattedMeasurementItemForStringRepresentation(value & " " & item.Unit, String.Empty)
            End If
            Return New FormattedMeasurementItemForStringRepresentation(value, If(item.Unit, String.Empty))
        End Function
    End Class

    ''' <summary>
    ''' Waves are drawn, not written as text.
    ''' </summary>
    Public Class WaveFormat
        Inherits Format

        Public Overrides ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function FormatToStringRepresentation(item As MeasurementItem, culture As CultureInfo) As FormattedMeasurementItemForStringRepresentation
            Throw New NotSupportedException("A wave has no string representation.")
        End Function
    End Class

    ''' <summary>
    ''' Chooses the format of an item: a wave (an array of samples) or a plain value.
    ''' </summary>
    Public Class StandardFormatFactory
        Public Shared ReadOnly Property StandardFormats As New StandardFormatFactory()

        Private ReadOnly _valueFormat As New Format()
        Private ReadOnly _waveFormat As New WaveFormat()

        Public Function Format(item As MeasurementItem) As Formats.Format
            If TypeOf item.Value Is Array Then
                Return _waveFormat
            End If
            Return _valueFormat
        End Function
    End Class

End Namespace

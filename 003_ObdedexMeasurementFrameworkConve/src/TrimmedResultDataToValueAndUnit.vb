' Converts a multi-binding's first value, when it is a MeasurementItem, into one line of text
' holding its formatted value and unit, using the standard format chosen for that item. Convert
' checks the input and the format, and AssembleValueAndUnit builds and cleans the text. Any other
' input gives an empty string, and conversion back is refused.
Imports System
Imports System.Globalization
Imports System.Text
Imports System.Windows.Data
Imports System.Threading
Imports System.Windows.Markup

Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Formats

Public Class TrimmedResultDataToValueAndUnit
  Implements IMultiValueConverter

  Public Function Convert(ByVal values() As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
    ' Only values(0) is read. A null or empty array, a non-MeasurementItem, no format, or a format
    ' without string support all reach the String.Empty return.
    If (values IsNot Nothing) AndAlso (values.Count > 0) Then
      Dim item As MeasurementItem = TryCast(values(0), MeasurementItem)
      If item IsNot Nothing Then
        Dim itemFormat As Format = StandardFormatFactory.StandardFormats.Format(item)
        If (itemFormat IsNot Nothing) AndAlso itemFormat.SupportsStringRepresentation Then
          Return AssembleValueAndUnit(item, itemFormat)
        End If
      End If
    End If
    Return String.Empty
  End Function

  Private Shared Function AssembleValueAndUnit(ByVal item As MeasurementItem, ByVal itemFormat As Format) As Object
    ' The current thread's UI culture is used, not the culture argument. The formatted item is
    ' disposed once both strings are read.
    Using formattedItem As FormattedMeasurementItemForStringRepresentation = itemFormat.FormatToStringRepresentation(item, Thread.CurrentThread.CurrentUICulture)
      Dim value As String = formattedItem.Value
      Dim unit As String = formattedItem.Unit
      ' CrLf is replaced before lone Cr and Lf so a Windows line break gives one space, not two.
      Return (value + " " + unit).Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
    End Using
  End Function

  Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
    ' Bindings using this converter must therefore be one-way.
    Throw New NotSupportedException("ConvertBack is not supported.")
  End Function

End Class

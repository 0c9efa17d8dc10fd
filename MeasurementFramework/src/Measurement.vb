Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Types

Namespace Measurement

    ''' <summary>
    ''' One result of a measurement: a number, a date, a text or a wave (an array of samples) with
    ''' its unit.
    ''' </summary>
    <DataContract(Namespace:=ModelNamespace.Name)>
    <KnownType(GetType(Double()))>
    Public Class MeasurementItem
        <DataMember> Public Property IdentifierTriple As MeasurementItemIdentifierTriple
        <DataMember> Public Property Value As Object
        <DataMember> Public Property Unit As String

        Public Sub New(identifierTriple As MeasurementItemIdentifierTriple, value As Object, unit As String)
            Me.IdentifierTriple = identifierTriple
            Me.Value = value
            Me.Unit = unit
        End Sub
    End Class

    ''' <summary>
    ''' All items taken in one measurement, numbered by Index from 0.
    ''' </summary>
    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class SingleMeasurement
        <DataMember> Public Property Index As Integer
        <DataMember> Public Property MeasurementItemCollection As List(Of MeasurementItem)

        Public Sub New(index As Integer, items As IEnumerable(Of MeasurementItem))
            Me.Index = index
            MeasurementItemCollection = New List(Of MeasurementItem)(items)
        End Sub
    End Class

End Namespace

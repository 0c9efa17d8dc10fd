Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization

Namespace Types

    ''' <summary>
    ''' An identifier (used in tokens and for matching) and its display label.
    ''' </summary>
    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class LabelResource
        <DataMember> Public Property Identifier As String
        <DataMember> Public Property Label As String

        Public Sub New(identifier As String, label As String)
            Me.Identifier = identifier
            Me.Label = label
        End Sub
    End Class

    ''' <summary>
    ''' Base of the device, sensor and item types: each is known by its label resource.
    ''' </summary>
    <DataContract(Namespace:=ModelNamespace.Name)>
    Public MustInherit Class LabeledType
        <DataMember> Public Property LabelResource As LabelResource

        Protected Sub New(identifier As String, label As String)
            LabelResource = New LabelResource(identifier, label)
        End Sub
    End Class

    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class DeviceType
        Inherits LabeledType
        Public Sub New(identifier As String, label As String)
            MyBase.New(identifier, label)
        End Sub
    End Class

    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class SensorType
        Inherits LabeledType
        Public Sub New(identifier As String, label As String)
            MyBase.New(identifier, label)
        End Sub
    End Class

    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class ItemType
        Inherits LabeledType
        <DataMember> Public Property Id As Integer

        Public Sub New(id As Integer, identifier As String, label As String)
            MyBase.New(identifier, label)
            Me.Id = id
        End Sub
    End Class

    ''' <summary>
    ''' Says which device, sensor and kind of result a measurement item is.
    ''' </summary>
    <DataContract(Namespace:=ModelNamespace.Name)>
    Public Class MeasurementItemIdentifierTriple
        <DataMember> Public Property DeviceType As DeviceType
        <DataMember> Public Property SensorType As SensorType
        <DataMember> Public Property ItemType As ItemType

        Public Sub New(deviceType As DeviceType, sensorType As SensorType, itemType As ItemType)
            Me.DeviceType = deviceType
            Me.SensorType = sensorType
            Me.ItemType = itemType
        End Sub
    End Class

    ''' <summary>
    ''' Item types every device knows.
    ''' </summary>
    Public NotInheritable Class StandardItemTypes
        Private Sub New()
        End Sub

        Public Shared ReadOnly VirtualMeasurementFlag As New ItemType(1, "ItemTypeVirtualMeasurementFlag", "Virtual measurement")
    End Class

    ''' <summary>
    ''' The item types of each sensor, keyed by the sensor's identifier.
    ''' </summary>
    Public Class ReadOnlyItemTypesDictionary
        Inherits ReadOnlyDictionary(Of String, ReadOnlyCollection(Of ItemType))

        Public Sub New(dictionary As IDictionary(Of String, ReadOnlyCollection(Of ItemType)))
            MyBase.New(dictionary)
        End Sub
    End Class

End Namespace

Friend NotInheritable Class ModelNamespace
    Public Const Name As String = "urn:obdedex:measurementframework"
End Class

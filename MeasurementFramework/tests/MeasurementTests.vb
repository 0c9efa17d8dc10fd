Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports Obdedex.BuildingBlocks.Serializator
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Xunit

Public Class MeasurementTests
    Private Shared Function Item(identifier As String, value As Object, unit As String) As MeasurementItem
        ' Every item shares one device and sensor and has item type id 7; the identifier doubles
        ' as the label.
        Return New MeasurementItem(New MeasurementItemIdentifierTriple(New DeviceType("D", "Device"), New SensorType("S", "Sensor"), New ItemType(7, identifier, identifier)), value, unit)
    End Function

    <Fact>
    Public Sub MeasurementsRoundTripThroughTheXmlSerializator()
        Dim session As New List(Of SingleMeasurement) From {
            New SingleMeasurement(4, {Item("ItemTypeDose", 1.5, "mGy"), Item("ItemTypeStartTime", New Date(2024, 1, 2), Nothing), Item("ItemTypeWave", New Double() {1, 2}, "mGy/s")})}
        Dim text As New StringWriter()
        Using writer = XmlWriter.Create(text)
            ' The Session wrapper is written here and read back before ReadXml, so the
            ' serializator works inside an element, as in a real document.
            writer.WriteStartElement("Session")
            ' Call is needed because a Visual Basic statement cannot begin with New.
            Call New XmlSerializator("urn:session").WriteXml(writer, New XmlElementDictionary From {{"Measurements", session}})
            writer.WriteEndElement()
        End Using

        Dim back As List(Of SingleMeasurement)
        Using reader = XmlReader.Create(New StringReader(text.ToString()))
            ' MoveToContent skips the XML declaration, so ReadStartElement finds Session.
            reader.MoveToContent()
            reader.ReadStartElement("Session")
            back = DirectCast(New XmlSerializator("urn:session").ReadXml(reader)("Measurements"), List(Of SingleMeasurement))
        End Using

        Dim measurement = Assert.Single(back)
        Assert.Equal(4, measurement.Index)
        Assert.Equal(1.5, measurement.MeasurementItemCollection(0).Value)
        Assert.Equal("ItemTypeDose", measurement.MeasurementItemCollection(0).IdentifierTriple.ItemType.LabelResource.Identifier)
        Assert.Equal(New Date(2024, 1, 2), measurement.MeasurementItemCollection(1).Value)
        ' The wave must come back as a Double array with the same samples, compared element by
        ' element.
        Assert.Equal({1.0, 2.0}, DirectCast(measurement.MeasurementItemCollection(2).Value, Double()))
    End Sub

    <Fact>
    Public Sub FormatsRenderValuesPercentagesAndRefuseWaves()
        Dim formats = StandardFormatFactory.StandardFormats
        ' In de-DE, Convert.ToString writes 1.5 as "1,5", and the unit stays separate.
        Using dose = formats.Format(Item("ItemTypeDose", 1.5, "mGy")).FormatToStringRepresentation(Item("ItemTypeDose", 1.5, "mGy"), New CultureInfo("de-DE"))
            Assert.Equal("1,5", dose.Value)
            Assert.Equal("mGy", dose.Unit)
        End Using
        ' The invariant PercentSymbol is "%", which equals the unit, so the symbol moves into the
        ' value as "12.5 %" and Unit is empty.
        Using ratio = formats.Format(Item("ItemTypeRatio", 12.5, "%")).FormatToStringRepresentation(Item("ItemTypeRatio", 12.5, "%"), CultureInfo.InvariantCulture)
            Assert.Equal("12.5 %", ratio.Value)
            Assert.Equal("", ratio.Unit)
        End Using
        ' A Double array value makes the factory choose the wave format, which reports no string
        ' representation.
        Assert.False(formats.Format(Item("ItemTypeWave", New Double() {1}, "mGy/s")).SupportsStringRepresentation)
    End Sub
End Class

Imports System.IO
Imports System.Xml

' Writes a dictionary of mixed values to XML, prints it, and reads it back without known types.
Module Program
    Sub Main()
        ' The dictionary holds a String, an Integer and a Date, so the loop below prints three
        ' different runtime type names for the values it reads back.
        Dim values As New XmlElementDictionary From {
            {"Name", "Accu-Gold"}, {"Count", 3}, {"Saved", New Date(2024, 1, 2, 3, 4, 5)}}

        Dim text As New StringWriter()
        ' Entries are written as children of the current element, so a "Values" element is opened
        ' before WriteXml and closed after it.
        Using writer = XmlWriter.Create(text, New XmlWriterSettings With {.Indent = True})
            writer.WriteStartElement("Values")
            Call New XmlSerializator("urn:example").WriteXml(writer, values)
            writer.WriteEndElement()
        End Using
        Console.WriteLine(text.ToString())

        Using reader = XmlReader.Create(New StringReader(text.ToString()))
            ' MoveToContent skips the XML declaration, and ReadStartElement consumes "Values", so
            ' ReadXml starts on the first entry.
            reader.MoveToContent()
            reader.ReadStartElement("Values")
            For Each pair In New XmlSerializator("urn:example").ReadXml(reader)
                Console.WriteLine("{0} = {1} ({2})", pair.Key, pair.Value, pair.Value.GetType().Name)
            Next
        End Using
    End Sub
End Module

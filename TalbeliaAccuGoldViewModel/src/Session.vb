Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports GalaSoft.MvvmLight
Imports Obdedex.BuildingBlocks.Serializator
Imports Obdedex.MeasurementFramework.Measurement

Namespace ViewModel

    ''' <summary>
    ''' The measurements of the running session and its comment.
    ''' </summary>
    Public Class Session
        Inherits ObservableObject

        ''' <summary>
        ''' Starts empty instead of Nothing; Save still maps a Nothing comment to an empty string.
        ''' </summary>
        Private _comment As String = String.Empty

        ''' <summary>
        ''' Read-only reference: Load clears and refills this same collection, so views bound to it,
        ''' such as ListTabViewModel.Measurements, keep their binding.
        ''' </summary>
        Public ReadOnly Property Measurements As New ObservableCollection(Of SingleMeasurement)

        Public Property Comment As String
            Get
                Return _comment
            End Get
            Set(value As String)
                _comment = value
                RaisePropertyChanged("Comment")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A session file: the measurements and the comment, written by the XML serializator.
    ''' </summary>
    Public NotInheritable Class SessionFile
        ''' <summary>
        ''' The root name, namespace and keys together form the file format; Load reads the same
        ''' values, so changing one makes older files unreadable.
        ''' </summary>
        Private Const RootName As String = "Session"
        Private Const FileNamespace As String = "urn:talbelia:accugold:session"
        Private Const MeasurementsKey As String = "Measurements"
        Private Const CommentKey As String = "Comment"

        Private Sub New()
        End Sub

        Public Shared Sub Save(ByVal session As Session, ByVal fileName As String)
            ' The measurements are copied into a List(Of SingleMeasurement), the type Load casts
            ' the stored value back to.
            Dim values As New XmlElementDictionary From {
                {MeasurementsKey, New List(Of SingleMeasurement)(session.Measurements)},
                {CommentKey, If(session.Comment, String.Empty)}}
            ' The serializator writes inside a root element that this method opens and closes
            ' itself.
            Using writer = XmlWriter.Create(fileName, New XmlWriterSettings With {.Indent = True})
                writer.WriteStartElement(RootName)
                Call New XmlSerializator(FileNamespace).WriteXml(writer, values)
                writer.WriteEndElement()
            End Using
        End Sub

        ''' <summary>
        ''' Replaces the session's measurements and comment with those of the file; a file that
        ''' cannot be read leaves the session as it was.
        ''' </summary>
        Public Shared Sub Load(ByVal session As Session, ByVal fileName As String)
            Dim values As XmlElementDictionary
            Using reader = XmlReader.Create(fileName)
                reader.MoveToContent()
                ' Throws when the first element is not the root, before the session is touched.
                reader.ReadStartElement(RootName)
                values = New XmlSerializator(FileNamespace).ReadXml(reader)
            End Using
            If Not values.ContainsKey(MeasurementsKey) Then
                Throw New InvalidDataException(String.Format("{0} holds no measurements.", fileName))
            End If
            ' The session's own collection is cleared and refilled, not replaced, so bindings to
            ' it stay valid.
            session.Measurements.Clear()
            For Each measurement In DirectCast(values(MeasurementsKey), List(Of SingleMeasurement))
                session.Measurements.Add(measurement)
            Next
            ' A file without a comment entry gives an empty comment; the previous comment is not
            ' kept.
            session.Comment = If(values.ContainsKey(CommentKey), CStr(values(CommentKey)), String.Empty)
        End Sub
    End Class

End Namespace

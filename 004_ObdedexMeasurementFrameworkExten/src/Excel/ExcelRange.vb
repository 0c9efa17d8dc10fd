Namespace Excel

    ''' <summary>
    ''' A cell the export knows: its position, worksheet, text value and, for a named cell, its
    ''' name.
    ''' </summary>
    Public Class ExcelRange
        Public Property ParentName As String
        Public Property Value As String
        Public Property Position As ExcelRangePosition
        Public Property WorksheetName As String
    End Class

    ''' <summary>
    ''' A cell's column and row, both counted from 1.
    ''' </summary>
    Public Class ExcelRangePosition
        Public Property XColumn As Integer
        Public Property YRow As Integer

        Public Sub New(ByVal xColumn As Integer, ByVal yRow As Integer)
            Me.XColumn = xColumn
            Me.YRow = yRow
        End Sub
    End Class

    ''' <summary>
    ''' The named ranges found in the open workbook, by name.
    ''' </summary>
    Public Class ExcelRangeContainer
        Public ReadOnly Property NamedRanges As New Dictionary(Of String, ExcelRange)

        Public Sub ResetList()
            NamedRanges.Clear()
        End Sub

        Public Sub BookmarkNamedRange(ByVal range As ExcelRange)
            NamedRanges(range.ParentName) = range
        End Sub
    End Class

    ''' <summary>
    ''' Where the Excel window was when it was opened.
    ''' </summary>
    Public Class ExcelWindowProperties
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Hwnd As IntPtr
    End Class

End Namespace

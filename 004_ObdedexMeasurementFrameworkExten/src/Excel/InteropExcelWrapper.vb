' Drives an Excel application through COM interop so that it can hold the export target and take
' writes. One of the open methods, or FetchOpenExcelApplication, gets the application from
' TemplateFactory and records its window geometry. All other members read from that instance, so
' one of these calls must come first. ScanTemplateForNamedRanges reads the workbook's defined
' names into the shared range container. InsertToRange and NameRange then write through ExcelRange
' values, which are turned back into sheet ranges by worksheet name and an A1-style address. A
' workbook close is forwarded to the base class as an event.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Namespace Excel

Partial Public Class InteropExcelWrapper
    Inherits InteropWrapper

    ''' <summary>
    ''' Declared WithEvents, so each assignment moves the WorkbookBeforeClose handler to the new
    ''' application object, and assigning Nothing detaches it.
    ''' </summary>
    Private WithEvents _excelInstance As Microsoft.Office.Interop.Excel.Application

    ''' <summary>
    ''' Recorded when an application is obtained. It is not refreshed if the Excel window later
    ''' moves or is resized.
    ''' </summary>
    Private _excelWindowProperties As ExcelWindowProperties

    Private _namedRanges As ExcelRangeContainer

    Public Overrides ReadOnly Property NamedRanges As ExcelRangeContainer
        Get
            Return Me._namedRanges
        End Get
    End Property

    Public Overrides ReadOnly Property WindowProperties As ExcelWindowProperties
        Get
            Return Me._excelWindowProperties
        End Get
    End Property

    Public Overrides ReadOnly Property IsExcelInstanceOpen As Boolean
        Get
            Return _excelInstance IsNot Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IsWorkbookOpen As Boolean
        Get
            ' A workbook counts as open only when an application is held and that application
            ' reports an active workbook.
            If IsExcelInstanceOpen = True Then
                If _excelInstance.ActiveWorkbook Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub New()
        _namedRanges = New ExcelRangeContainer()
        _excelWindowProperties = New ExcelWindowProperties
    End Sub

    Public Overrides Sub ClearExcelInstance()
        ' Only the reference and the window snapshot are reset. Nothing is called on the Excel
        ' application itself.
        _excelInstance = Nothing
        _excelWindowProperties = New ExcelWindowProperties
    End Sub

    Public Overrides Function CanExport() As Boolean
        ' Excel counts as available when its Excel.Application ProgID is registered under
        ' HKEY_CLASSES_ROOT. The key is closed at once because only its existence matters.
        Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey("Excel.Application")
        If key IsNot Nothing Then
            key.Close()
            Return True
        ElseIf key Is Nothing Then
            Return False
        End If
    End Function

    Protected Friend Overrides Sub OpenExcelApplication()
        Dim templateFactory As New TemplateFactory()
        _excelInstance = templateFactory.GetNewExcelApplication()
        UpdateWindowProperties()
    End Sub

    Protected Friend Overrides Sub OpenExcelApplication(ByVal path As String)
        ' A null or empty path leaves the current instance and window properties as they were.
        If Not String.IsNullOrEmpty(path) Then
            Dim templateFactory As New TemplateFactory()
            _excelInstance = templateFactory.OpenAsExcelApplication(path)
            UpdateWindowProperties()
        End If
    End Sub

    Protected Friend Overrides Sub OpenExcelApplication(ByVal template As ExcelTemplate)
        Dim templateFactory As New TemplateFactory()
        _excelInstance = templateFactory.GetInstanceOfTemplate(template)
        UpdateWindowProperties()
    End Sub

    Protected Friend Overrides Sub FetchOpenExcelApplication(ByVal instanceName As String)
        Dim templateFactory As New TemplateFactory()
        _excelInstance = templateFactory.GetRunningInstanceByName(instanceName)
        UpdateWindowProperties()
    End Sub

    Private Sub ExcelInstanceWorkbookBeforeClose(ByVal Wb As Workbook, ByRef cancel As Boolean) Handles _excelInstance.WorkbookBeforeClose
        ' The cancel flag is left as Excel passed it, so only the notification is forwarded.
        RaiseWorkbookBeforeClose()
    End Sub

    ''' <summary>
    ''' The first pass finds the largest offset over all named ranges. The second pass applies that
    ''' single value to every range, so all series start on the same row or column. ResetList runs
    ''' first so ranges from an earlier template do not remain. Without alignToData the ranges stay
    ''' where the workbook names them.
    ''' </summary>
    Public Overrides Sub ScanTemplateForNamedRanges(ByVal orientation As ExportFormatOrientation, Optional ByVal alignToData As Boolean = True)
        Dim tempRangeList = GetAllNamedRanges()
        Dim maxOffset As Integer = 0
        _namedRanges.ResetList()
        For Each tempRange As KeyValuePair(Of String, ExcelRange) In tempRangeList
            maxOffset = GetMaxOffset(tempRange.Value, maxOffset, orientation)
            _namedRanges.BookmarkNamedRange(tempRange.Value)
        Next
        If Not alignToData Then Return
        For Each namedRange As KeyValuePair(Of String, ExcelRange) In _namedRanges.NamedRanges
            namedRange.Value.Position = UpdateRange(namedRange.Value, maxOffset, orientation)
        Next
    End Sub

    ''' <summary>
    ''' The offset is the position of the first empty cell after the header, minus one: its row for
    ''' vertical layout, its column for horizontal. An empty cell at row 7 gives 6. The running
    ''' maximum starts at 0, so the result is never negative.
    ''' </summary>
    Private Function GetMaxOffset(ByVal headerRange As ExcelRange, ByVal maxOffset As Integer, ByVal orientation As ExportFormatOrientation) As Integer
        Dim emptyRange As ExcelRange = Nothing
        emptyRange = GetNextEmptyRange(headerRange, orientation, 0)
        If orientation = ExportFormatOrientation.Vertical Then
            If emptyRange.Position.YRow - 1 > maxOffset Then
                maxOffset = emptyRange.Position.YRow - 1
            End If
        ElseIf orientation = ExportFormatOrientation.Horizontal Then
            If emptyRange.Position.XColumn - 1 > maxOffset Then
                maxOffset = emptyRange.Position.XColumn - 1
            End If
        End If
        Return maxOffset
    End Function

    Private Function GetAllNamedRanges() As Dictionary(Of String, ExcelRange)
        Dim namedRanges As New Dictionary(Of String, ExcelRange)
        ' Walks the application-level names. It skips names whose reference is broken (the value
        ' contains "!#REF!") and any name containing "Print", such as Print_Area.
        For Each definedName As Microsoft.Office.Interop.Excel.Name In _excelInstance.Names
            If definedName.Value.Contains("!#REF!") = False Then
                If Not definedName.Name.Contains("Print") Then
                    ' Records the range's own worksheet so that GetRangeFromExcelRange later finds
                    ' the right sheet. The dictionary is keyed by the defined name.
                    Dim tempRange As New ExcelRange With {.ParentName = definedName.Name, .Value = CStr(definedName.RefersToRange.Value), .Position = New ExcelRangePosition(definedName.RefersToRange.Column, definedName.RefersToRange.Row), .WorksheetName = definedName.RefersToRange.Worksheet.Name}
                    namedRanges.Add(definedName.Name, tempRange)
                End If
            End If
        Next
        Return namedRanges
    End Function

    Private Function GetAllNamedRanges(ByVal worksheet As Microsoft.Office.Interop.Excel.Worksheet) As Dictionary(Of String, ExcelRange)
        Dim namedRanges As New Dictionary(Of String, ExcelRange)
        For Each definedName As Microsoft.Office.Interop.Excel.Name In worksheet.Names
            If definedName.Value.Contains("!#REF!") = False Then
                If Not definedName.Name.Contains("Print") Then
                    ' Uses the same filtering as above, but only over names scoped to this
                    ' worksheet, and stores the given worksheet's name.
                    Dim tempRange As New ExcelRange With {.ParentName = definedName.Name, .Value = CStr(definedName.RefersToRange.Value), .Position = New ExcelRangePosition(definedName.RefersToRange.Column, definedName.RefersToRange.Row), .WorksheetName = worksheet.Name}
                    namedRanges.Add(definedName.Name, tempRange)
                End If
            End If
        Next
        Return namedRanges
    End Function

    ''' <summary>
    ''' Re-reads the value and position from the sheet. The returned range has an empty ParentName.
    ''' </summary>
    Private Function UpdateExcelRangeFromExcel(ByVal oldRange As ExcelRange) As ExcelRange
        Dim excelRange As Microsoft.Office.Interop.Excel.Range = GetRangeFromExcelRange(oldRange)
        Return GetExcelRangeFromRange(excelRange)
    End Function

    ''' <summary>
    ''' Uses Excel's Range.Offset, so negative values move up or left. The result carries an empty
    ''' ParentName and the value currently in the target cell.
    ''' </summary>
    Public Overrides Function GetExcelRangeByOffset(ByVal fromRange As ExcelRange, ByVal rowOffset As Integer, ByVal columnOffset As Integer) As ExcelRange
        Dim excelRange As Microsoft.Office.Interop.Excel.Range = GetRangeFromExcelRange(fromRange)
        excelRange = excelRange.Offset(rowOffset, columnOffset)
        Return GetExcelRangeFromRange(excelRange)
    End Function

    Public Overrides Sub PrintForTest()
    End Sub

    ''' <summary>
    ''' Builds a new object and swaps it in, so a caller that holds the earlier WindowProperties
    ''' keeps the old values.
    ''' </summary>
    Private Sub UpdateWindowProperties()
        Dim properties As New ExcelWindowProperties()
        properties.Left = _excelInstance.Left
        properties.Top = _excelInstance.Top
        properties.Width = _excelInstance.Width
        properties.Height = _excelInstance.Height
        properties.Hwnd = CType(_excelInstance.Hwnd, IntPtr)
        _excelWindowProperties = properties
    End Sub

    Public Overrides Sub InsertToRange(ByVal data As Object, ByVal range As ExcelRange)
        ' Retries the write as long as it fails with exactly that HRESULT message, with no delay
        ' and no retry limit. Any other exception is rethrown with its stack intact.
        Dim excelRange As Microsoft.Office.Interop.Excel.Range = GetRangeFromExcelRange(range)
        Dim running As Boolean = True
        While running = True
            Try
                InsertInProperFormat(data, excelRange)
                running = False
            Catch ex As Exception
                If ex.Message = "Exception from HRESULT: 0x800AC472" Then
                    running = True
                Else
                    Throw
                End If
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Picks the cell format from the exact runtime type. A Double gets two decimals, so 3.14159
    ''' shows as 3.14 while the cell keeps the full value, and an Integer gets none. Unmatched types
    ''' such as Single or Decimal are written without a format, and nothing is written when either
    ''' argument is Nothing.
    ''' </summary>
    Private Sub InsertInProperFormat(ByVal data As Object, ByVal range As Microsoft.Office.Interop.Excel.Range)
        If range IsNot Nothing AndAlso data IsNot Nothing Then
            Dim dataType As Type = data.GetType()
            If dataType Is GetType(Double) Then
                range.NumberFormat = "0.00"
                range.Value = CDbl(data)
            ElseIf dataType Is GetType(Integer) Then
                range.NumberFormat = "0"
                range.Value = CInt(data)
            ElseIf dataType Is GetType(String) Then
                ' TEXT AS TEXT - DISABLES EXPONENTIAL NUMBER CONVERSION
                range.NumberFormat = "@"
                Dim stringData As String = CStr(data)
                ' Strings starting with this header keep their line breaks. In all others, CRLF,
                ' CR, LF and tab become single spaces. CRLF is replaced first so that "a" & vbCrLf
                ' & "b" becomes "a b" and not "a  b".
                If Not stringData.StartsWith("Identifier;Original;OriginalUnit;Updated;UpdatedUnit") Then
                    stringData = stringData.Replace(vbCrLf, " ")
                    stringData = stringData.Replace(vbCr, " ")
                    stringData = stringData.Replace(vbLf, " ")
                    stringData = stringData.Replace(vbTab, " ")
                End If
                range.Value = stringData
            ElseIf dataType Is GetType(Date) Then
                ' Date cells use the application culture's short date and long time patterns, so
                ' the sheet shows the date as the running culture writes it.
                Dim dateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern + " " + My.Application.Culture.DateTimeFormat.LongTimePattern
                range.NumberFormat = dateFormat
                range.Value = CDate(data)
            Else
                range.Value = data
            End If
        End If
    End Sub

    Public Overrides Sub NameRange(ByVal name As String, ByVal range As ExcelRange)
        Dim excelRange As Microsoft.Office.Interop.Excel.Range = GetRangeFromExcelRange(range)
        ' Uses the same retry rule as InsertToRange: only that exact HRESULT message loops, and
        ' anything else is rethrown.
        Dim running As Boolean = True
        While running = True
            Try
                ' Spaces are stripped because Excel names cannot contain them: "Engine Speed"
                ' becomes "EngineSpeed".
                excelRange.Name = name.Replace(" ", "")
                running = False
            Catch ex As Exception
                If ex.Message = "Exception from HRESULT: 0x800AC472" Then
                    running = True
                Else
                    running = False
                    Throw
                End If
            End Try
        End While
    End Sub

    Private Function GetRangeFromExcelRange(ByVal excelRange As ExcelRange) As Microsoft.Office.Interop.Excel.Range
        ' Starts from the active sheet and switches to the sheet whose name matches WorksheetName.
        ' With no match, the range is taken from the active sheet.
        Dim targetSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(Me._excelInstance.ActiveWorkbook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)
        For Each sheet As Microsoft.Office.Interop.Excel.Worksheet In targetSheet.Application.ActiveWorkbook.Worksheets
            If sheet.Name = excelRange.WorksheetName Then
                targetSheet = sheet
            End If
        Next
        Dim address As String = TranslateToExcelAddress(excelRange.Position)
        Return targetSheet.Range(address)
    End Function

    Private Function GetExcelRangeFromRange(ByVal range As Microsoft.Office.Interop.Excel.Range) As ExcelRange
        ' ParentName is left empty because no defined name is looked up for a plain range.
        Return New ExcelRange With {.ParentName = "", .Value = CStr(range.Value), .Position = New ExcelRangePosition(range.Column, range.Row), .WorksheetName = range.Worksheet.Name}
    End Function

    ''' <summary>
    ''' Turns the column number into base-26 letters with no zero digit and then appends the row.
    ''' For column 28 the remainder is 1 ("B") and 27/26 rounds to 1, which then gives remainder 0
    ''' ("A"), so (28, 5) becomes "AB5". Each quotient is a whole number plus 1/26, and CInt rounds
    ''' it down.
    ''' </summary>
    Private Function TranslateToExcelAddress(ByVal pos As ExcelRangePosition) As String
        Dim number As Integer = pos.XColumn
        ' (1=A, 2=B, 3=C, ...)
        Dim result As String = ""
        While number > 0
            Dim remainder As Integer = (number - 1) Mod 26
            result = Convert.ToChar(65 + remainder).ToString() & result
            number = CInt((number - remainder) / 26)
        End While
        Return result + pos.YRow.ToString
    End Function

End Class

End Namespace

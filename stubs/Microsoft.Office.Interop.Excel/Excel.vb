' STAND-IN: a small in-memory replacement for Excel's automation objects, which cannot be had on
' this machine. It holds only the members the project calls: workbooks, worksheets, cells with
' their values and number formats, and defined names. Workbooks.Open reads a real workbook file
' (values and defined names) through ClosedXML. Nothing is drawn and no window exists.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class Application
    Public Event WorkbookBeforeClose(ByVal Wb As Workbook, ByRef Cancel As Boolean)

    Public ReadOnly Property Workbooks As Workbooks
    Public Property Visible As Boolean
    Public Property Left As Double
    Public Property Top As Double
    Public Property Width As Double
    Public Property Height As Double
    Public Property ActiveWorkbook As Workbook

    ''' <summary>
    ''' No window exists, so there is no handle.
    ''' </summary>
    Public ReadOnly Property Hwnd As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The defined names of the active workbook.
    ''' </summary>
    Public ReadOnly Property Names As Names
        Get
            Return ActiveWorkbook.Names
        End Get
    End Property

    Public Sub New()
        _Workbooks = New Workbooks(Me)
    End Sub

    ''' <summary>
    ''' Ends this Excel: its workbooks are dropped unsaved.
    ''' </summary>
    Public Sub Quit()
        _Workbooks = New Workbooks(Me)
        ActiveWorkbook = Nothing
    End Sub

    Friend Function RaiseBeforeClose(ByVal workbook As Workbook) As Boolean
        Dim cancel As Boolean = False
        RaiseEvent WorkbookBeforeClose(workbook, cancel)
        Return cancel
    End Function
End Class

Public Class Workbooks
    Private ReadOnly _application As Application
    Private ReadOnly _books As New List(Of Workbook)

    Friend Sub New(ByVal application As Application)
        _application = application
    End Sub

    ''' <summary>
    ''' 1-based, as in Excel.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
        Get
            Return _books(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' A new workbook with one empty sheet, named Book1, Book2, ...
    ''' </summary>
    Public Function Add() As Workbook
        Dim book As New Workbook(_application, "Book" & (_books.Count + 1))
        book.AddSheet("Sheet1")
        Return Register(book)
    End Function

    ''' <summary>
    ''' Reads the file's sheets, cell values, number formats and defined names. A file that cannot
    ''' be read fails with a COMException, as Excel's does.
    ''' </summary>
    Public Function Open(ByVal Filename As String) As Workbook
        Dim file As ClosedXML.Excel.XLWorkbook
        Try
            file = New ClosedXML.Excel.XLWorkbook(Filename)
        Catch ex As Exception
            Throw New COMException(String.Format("Sorry, we couldn't find or open {0}.", Filename), ex)
        End Try
        Using file
            Dim book As New Workbook(_application, IO.Path.GetFileName(Filename))
            For Each fileSheet In file.Worksheets
                Dim sheet = book.AddSheet(fileSheet.Name)
                For Each fileCell In fileSheet.CellsUsed()
                    Dim cell = sheet.Range(fileCell.Address.ToStringRelative())
                    cell.Value = fileCell.Value
                    cell.NumberFormat = fileCell.Style.NumberFormat.Format
                Next
            Next
            For Each definedName In file.NamedRanges
                book.Names.Add(definedName.Name, definedName.RefersTo, book)
            Next
            Return Register(book)
        End Using
    End Function

    Private Function Register(ByVal book As Workbook) As Workbook
        _books.Add(book)
        _application.ActiveWorkbook = book
        Return book
    End Function

    Friend Sub Remove(ByVal book As Workbook)
        _books.Remove(book)
        If _application.ActiveWorkbook Is book Then
            _application.ActiveWorkbook = _books.LastOrDefault()
        End If
    End Sub
End Class

Public Class Workbook
    Public ReadOnly Property Application As Application
    Public ReadOnly Property Name As String
    Public ReadOnly Property Names As New Names()
    Public ReadOnly Property Worksheets As New List(Of Worksheet)
    Public Property ActiveSheet As Object

    Friend Sub New(ByVal application As Application, ByVal name As String)
        _Application = application
        _Name = name
    End Sub

    Friend Function AddSheet(ByVal name As String) As Worksheet
        Dim sheet As New Worksheet(Me, name)
        Worksheets.Add(sheet)
        If ActiveSheet Is Nothing Then
            ActiveSheet = sheet
        End If
        Return sheet
    End Function

    Public Sub Activate()
        Application.ActiveWorkbook = Me
    End Sub

    ''' <summary>
    ''' Raises the application's WorkbookBeforeClose; unless a handler cancels, the workbook is
    ''' closed.
    ''' </summary>
    Public Sub Close()
        If Not Application.RaiseBeforeClose(Me) Then
            Application.Workbooks.Remove(Me)
        End If
    End Sub

    Friend Function FindSheet(ByVal name As String) As Worksheet
        Return Worksheets.FirstOrDefault(Function(s) s.Name = name)
    End Function
End Class

Public Class Worksheet
    Private ReadOnly _cells As New Dictionary(Of Tuple(Of Integer, Integer), Cell)

    Public ReadOnly Property Parent As Workbook
    Public ReadOnly Property Name As String

    ''' <summary>
    ''' Names scoped to this sheet; names read from a file are all kept in the workbook.
    ''' </summary>
    Public ReadOnly Property Names As New Names()

    Public ReadOnly Property Application As Application
        Get
            Return Parent.Application
        End Get
    End Property

    Friend Sub New(ByVal parent As Workbook, ByVal name As String)
        _Parent = parent
        _Name = name
    End Sub

    ''' <summary>
    ''' A cell by its A1 address; of a block such as "B2:C4" the top-left cell.
    ''' </summary>
    Public Function Range(ByVal Cell1 As String) As Range
        Dim match = Regex.Match(Cell1, "^\$?([A-Za-z]+)\$?(\d+)")
        If Not match.Success Then
            Throw New COMException("Exception from HRESULT: 0x800A03EC")
        End If
        Dim column = 0
        For Each letter In match.Groups(1).Value.ToUpperInvariant()
            column = column * 26 + (AscW(letter) - AscW("A"c) + 1)
        Next
        Return New Range(Me, Integer.Parse(match.Groups(2).Value), column)
    End Function

    Friend Function GetCell(ByVal row As Integer, ByVal column As Integer) As Cell
        Dim key = Tuple.Create(row, column)
        Dim found As Cell = Nothing
        If Not _cells.TryGetValue(key, found) Then
            found = New Cell()
            _cells.Add(key, found)
        End If
        Return found
    End Function
End Class

Friend Class Cell
    Public Value As Object
    Public NumberFormat As Object = "General"
End Class

Public Class Range
    Public ReadOnly Property Worksheet As Worksheet
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer

    Friend Sub New(ByVal worksheet As Worksheet, ByVal row As Integer, ByVal column As Integer)
        If row < 1 OrElse column < 1 Then
            Throw New COMException("Exception from HRESULT: 0x800A03EC")
        End If
        _Worksheet = worksheet
        _Row = row
        _Column = column
    End Sub

    Public Property Value As Object
        Get
            Return Worksheet.GetCell(Row, Column).Value
        End Get
        Set(value As Object)
            Worksheet.GetCell(Row, Column).Value = value
        End Set
    End Property

    Public Property NumberFormat As Object
        Get
            Return Worksheet.GetCell(Row, Column).NumberFormat
        End Get
        Set(value As Object)
            Worksheet.GetCell(Row, Column).NumberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a name defines it in the workbook for this cell, moving it if it already exists.
    ''' </summary>
    Public WriteOnly Property Name As Object
        Set(value As Object)
            Worksheet.Parent.Names.Add(CStr(value), "=" & Worksheet.Name & "!" & Address, Worksheet.Parent)
        End Set
    End Property

    Public ReadOnly Property Address As String
        Get
            Dim letters = ""
            Dim number = Column
            While number > 0
                letters = ChrW(AscW("A"c) + (number - 1) Mod 26) & letters
                number = (number - 1) \ 26
            End While
            Return "$" & letters & "$" & Row
        End Get
    End Property

    ''' <summary>
    ''' As in Excel: first the rows down, then the columns to the right.
    ''' </summary>
    Public Function Offset(ByVal RowOffset As Integer, ByVal ColumnOffset As Integer) As Range
        Return New Range(Worksheet, Row + RowOffset, Column + ColumnOffset)
    End Function
End Class

Public Class Names
    Implements IEnumerable(Of Name)

    Private ReadOnly _names As New List(Of Name)

    Public ReadOnly Property Count As Integer
        Get
            Return _names.Count
        End Get
    End Property

    ''' <summary>
    ''' Defines or redefines a name; refersTo is a formula such as "=Sheet1!$A$1".
    ''' </summary>
    Friend Sub Add(ByVal name As String, ByVal refersTo As String, ByVal book As Workbook)
        _names.RemoveAll(Function(n) n.Name = name)
        _names.Add(New Name(name, If(refersTo.StartsWith("="), refersTo, "=" & refersTo), book))
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Name) Implements IEnumerable(Of Name).GetEnumerator
        Return _names.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

Public Class Name
    Private ReadOnly _book As Workbook

    Public ReadOnly Property Name As String

    ''' <summary>
    ''' The formula the name refers to, such as "=Sheet1!$A$1" or "=#REF!".
    ''' </summary>
    Public ReadOnly Property Value As String

    Friend Sub New(ByVal name As String, ByVal value As String, ByVal book As Workbook)
        _Name = name
        _Value = value
        _book = book
    End Sub

    ''' <summary>
    ''' The referenced cell; Nothing when the reference is broken.
    ''' </summary>
    Public ReadOnly Property RefersToRange As Range
        Get
            Dim target = Value.TrimStart("="c)
            Dim bang = target.LastIndexOf("!"c)
            If bang < 0 OrElse target.Contains("#REF!") Then
                Return Nothing
            End If
            Dim sheet = _book.FindSheet(target.Substring(0, bang).Trim("'"c))
            Return If(sheet Is Nothing, Nothing, sheet.Range(target.Substring(bang + 1)))
        End Get
    End Property
End Class

' Creates, opens and finds Excel applications through COM interop, and lists template files in a
' folder. New instances are made visible with their workbook activated, and a file that fails to
' open falls back to a blank workbook. Running workbooks are found by walking the COM running
' object table: GetMonikerList returns the table and its enumerator, the caller pulls one moniker
' at a time and resolves it, and Finally blocks release both COM objects.
' FetchRunningInstancesFiltered keeps only workbooks with a defined name containing an item-type
' identifier from the given dictionary.
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Types
Imports XlInterop = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace Excel


    Public Class TemplateFactory

        <CLSCompliant(False)>
        Public Function GetNewExcelApplication() As XlInterop.Application
            Dim xlBook As XlInterop.Workbook = Nothing
            Dim xlApp = New XlInterop.Application()
            ' Workbooks.Add gives the new instance a blank workbook, which OpenAsExcelApplication
            ' takes as Workbooks(1) when a file cannot be opened.
            xlBook = xlApp.Workbooks.Add()
            xlApp.Visible = True
            xlBook.Activate()
            Return xlApp
        End Function

        <CLSCompliant(False)>
        Public Function OpenAsExcelApplication(ByVal path As String) As XlInterop.Application
            Dim xlBook As XlInterop.Workbook = Nothing
            Dim xlApp = New XlInterop.Application()
            Try
                xlBook = xlApp.Workbooks.Open(path)
            Catch ex As Exception
                ' A file that cannot be opened does not fail the call: the started instance is
                ' quit and a fresh one with a blank workbook is returned instead.
                xlApp.Quit()
                xlApp = GetNewExcelApplication()
                xlBook = xlApp.Workbooks(1)
            End Try

            xlApp.Visible = True
            xlBook.Activate()
            Return xlApp
        End Function


        <CLSCompliant(False)>
        Public Function GetInstanceOfTemplate(ByVal template As ExcelTemplate) As XlInterop.Application

            Dim xlApp As XlInterop.Application = Nothing

            ' Plain concatenation, so TemplateDirectory must end with a path separator; a
            ' directory "T\" and file "a.xlsx" give "T\a.xlsx".
            Dim filePath As String = template.TemplateDirectory & template.FileName

            Dim dir As IO.DirectoryInfo = New IO.DirectoryInfo(template.TemplateDirectory)
            If Not dir.Exists() Then
                dir.Create()
            End If

            ' OpenAsExcelApplication already absorbs a failed file open, so this catch only sees
            ' failures in starting Excel or in the blank-workbook fallback.
            Try
                xlApp = OpenAsExcelApplication(filePath)
            Catch ex As Exception
                ' filePath is passed as the ParamName of the ArgumentException, and the original
                ' error becomes its InnerException.
                Throw New ArgumentException("Could not load template with path", filePath, ex)
            End Try

            Return xlApp
        End Function

        Public Function EvaluateTemplates(ByVal templateFolder As String) As List(Of ExcelTemplate)
            Dim templateList As New List(Of ExcelTemplate)()

            Dim templateDirectory As New IO.DirectoryInfo(templateFolder)

            ' A missing folder is created, with failures ignored, and yields an empty list; an
            ' existing folder is scanned without subfolders.
            If Not templateDirectory.Exists Then
                Try
                    templateDirectory.Create()
                Catch e As Exception
                End Try
            Else
                Dim fileArray() As String = IO.Directory.GetFiles(templateDirectory.FullName)
                For Each fileName As String In fileArray
                    Dim fileInfo As New IO.FileInfo(fileName)
                    ' The extension comparison is case-sensitive, so "Book.XLSX" is skipped; each
                    ' match becomes a template with the full file name, the name without extension
                    ' and the folder as passed in.
                    If fileInfo.Extension = ".xls" Or fileInfo.Extension = ".xlsx" Or fileInfo.Extension = ".xltx" Or fileInfo.Extension = ".xlsm" Or fileInfo.Extension = ".xltm" Then
                        templateList.Add(New ExcelTemplate(fileInfo.Name, System.IO.Path.GetFileNameWithoutExtension(fileInfo.Name), templateFolder))
                    End If
                Next
            End If

            Return templateList

        End Function

        Public Function FetchRunningInstancesFiltered(ByVal dictionary As ReadOnlyItemTypesDictionary) As List(Of ExcelTemplate)
            Dim templateList As New List(Of ExcelTemplate)()
            ' Errors from building the instance list are not caught here, while errors for a
            ' single workbook below are skipped.
            Dim comInstanceList As IList(Of Object) = GetComInstanceList()

            For Each instance In comInstanceList
                ' The running object table holds every registered COM object, not only Excel, so
                ' anything that is not a Workbook is dropped by the cast.
                Dim excelWorkbook As XlInterop.Workbook = TryCast(instance, XlInterop.Workbook)
                If excelWorkbook IsNot Nothing Then
                    Try
                        If workbookHasTokens(excelWorkbook, dictionary) Then
                            ' Only the workbook name is kept, and it is the value
                            ' GetRunningInstanceByName compares against.
                            templateList.Add(New ExcelTemplate(Nothing, excelWorkbook.Name, Nothing))
                        End If
                    Catch ex As Exception
                    End Try
                End If

            Next
            Return templateList

        End Function

        <CLSCompliant(False)>
        Public Function GetRunningInstanceByName(ByVal instanceName As String) As XlInterop.Application

            Dim runningObjectTable As IRunningObjectTable = Nothing
            Dim monikerEnumerator As IEnumMoniker = Nothing
            Try

                monikerEnumerator = GetMonikerList(runningObjectTable)
                ' One-element buffer: Next(1, ...) returns 0 while it fetched a moniker, and a
                ' nonzero result ends the loop once the table is exhausted.
                Dim monikers(0) As IMoniker
                Dim numFetched As IntPtr = IntPtr.Zero

                While monikerEnumerator.[Next](1, monikers, numFetched) = 0
                    ' The bind context is released right after creation without being used; if it
                    ' cannot be created, the moniker is skipped.
                    Dim ctx As IBindCtx = GetBindInfo()
                    If ctx IsNot Nothing Then
                        Marshal.ReleaseComObject(ctx)
                        Try
                            Dim obj As Object = Nothing
                            runningObjectTable.GetObject(monikers(0), obj)
                            Dim excelWorkbook As XlInterop.Workbook = TryCast(obj, XlInterop.Workbook)
                            If excelWorkbook IsNot Nothing Then
                                ' The first workbook whose Name equals the argument exactly wins,
                                ' so with equal names in separate instances the one the table
                                ' lists first is returned.
                                If excelWorkbook.Name = instanceName Then
                                    Return excelWorkbook.Application
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End While
                Return Nothing
            Catch ex As Exception
                Return Nothing
            Finally
                ' Release sits in Finally so that the early Return from inside the loop still
                ' frees both COM objects.
                If runningObjectTable IsNot Nothing Then
                    Marshal.ReleaseComObject(runningObjectTable)
                End If
                If monikerEnumerator IsNot Nothing Then
                    Marshal.ReleaseComObject(monikerEnumerator)
                End If
            End Try

        End Function

        Private Function GetMonikerList(ByRef runningObjectTable As IRunningObjectTable) As IEnumMoniker

            Dim monikerEnumerator As IEnumMoniker = Nothing
            ' runningObjectTable is ByRef so the caller gets the table back to resolve monikers
            ' with and to release afterwards.
            If NativeMethods.GetRunningObjectTable(0, runningObjectTable) <> 0 OrElse runningObjectTable Is Nothing Then
                Return Nothing
            End If
            runningObjectTable.EnumRunning(monikerEnumerator)
            ' Reset moves the enumerator to the first entry before the caller starts calling Next.
            monikerEnumerator.Reset()
            Return monikerEnumerator
        End Function

        Private Function GetBindInfo() As IBindCtx
            Dim ctx As IBindCtx = Nothing
            Try
                NativeMethods.CreateBindCtx(0, ctx)
            Catch ex As Exception
            End Try
            Return ctx
        End Function

        Private Function GetComInstance(ByVal runningObjectTable As IRunningObjectTable, ByVal moniker As IMoniker) As Object
            Dim instance As Object = Nothing
            runningObjectTable.GetObject(moniker, instance)
            Return instance
        End Function


        ''' <summary>
        ''' Collects every running object of any kind; unlike GetRunningInstanceByName, an error
        ''' resolving one moniker is rethrown, after Finally has released the table and enumerator.
        ''' </summary>
        Private Function GetComInstanceList() As List(Of Object)

            Dim monikerEnumerator As IEnumMoniker = Nothing
            Dim runningObjectTable As IRunningObjectTable = Nothing
            Dim output As IList(Of Object) = New List(Of Object)()
            Try

                monikerEnumerator = GetMonikerList(runningObjectTable)
                Dim monikers(0) As IMoniker
                Dim numFetched As IntPtr = IntPtr.Zero

                While monikerEnumerator.[Next](1, monikers, numFetched) = 0
                    Dim ctx As IBindCtx = GetBindInfo()
                    If ctx IsNot Nothing Then
                        Marshal.ReleaseComObject(ctx)
                        output.Add(GetComInstance(runningObjectTable, monikers(0)))
                    End If
                End While
            Catch ex As Exception
                Throw
            Finally
                If runningObjectTable IsNot Nothing Then
                    Marshal.ReleaseComObject(runningObjectTable)
                End If
                If monikerEnumerator IsNot Nothing Then
                    Marshal.ReleaseComObject(monikerEnumerator)
                End If
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Returns True at the first defined name that contains any item type's identifier with
        ''' "ItemType" removed, so identifier "ItemTypeSpeed" becomes "Speed" and matches a name
        ''' "A1Speed"; the check is case-sensitive, and no names or a Nothing dictionary give False.
        ''' </summary>
        Private Function workbookHasTokens(ByVal app As XlInterop.Workbook, ByVal dictionary As ReadOnlyItemTypesDictionary) As Boolean
            Dim rval As Boolean
            rval = False

            If app.Names.Count > 0 And dictionary IsNot Nothing Then
                For Each n As XlInterop.Name In app.Names
                    For Each itemTypes In dictionary.Values
                        For Each itemType In itemTypes
                            If n.Name.Contains(itemType.LabelResource.Identifier.Replace("ItemType", "")) Then
                                rval = True
                                Return rval
                            End If
                        Next
                    Next
                Next
            End If

            Return rval
        End Function

    End Class


End Namespace

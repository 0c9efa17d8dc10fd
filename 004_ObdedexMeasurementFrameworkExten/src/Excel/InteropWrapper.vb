' Defines the abstract Excel access layer: subclasses supply how Excel is opened, attached to,
' scanned for named ranges and written to, while OpenExcelApplication(settings) picks one of those
' overloads from the selected mode. A Stream mode is unwrapped to its Target mode and opened the
' same way, but only while no Excel instance is open. Subclasses raise WorkbookBeforeClose through
' RaiseWorkbookBeforeClose. NativeMethods declares the two ole32 functions that TemplateFactory
' uses to walk the running object table.
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports System.Runtime.InteropServices

Namespace Excel


    Public MustInherit Class InteropWrapper

        Public MustOverride ReadOnly Property NamedRanges As ExcelRangeContainer

        Public MustOverride ReadOnly Property WindowProperties() As ExcelWindowProperties

        Public MustOverride ReadOnly Property IsExcelInstanceOpen() As Boolean

        Public MustOverride ReadOnly Property IsWorkbookOpen() As Boolean

        Public MustOverride Sub ClearExcelInstance()

        Public Event WorkbookBeforeClose(ByVal sender As Object, ByVal e As EventArgs)

        Public MustOverride Function CanExport() As Boolean

        Protected Friend Sub RaiseWorkbookBeforeClose()
            RaiseEvent WorkbookBeforeClose(Me, New EventArgs())
        End Sub

        Public Sub OpenExcelApplication(ByVal settings As Settings.Excel)
            Dim modus As ModusBase = settings.SelectedModus
            Try
                ' Select Case on the runtime Type matches exact types only, so a subclass of one
                ' of these modes falls through every case and nothing is opened, without an error.
                Select Case modus.GetType()
                    Case GetType(NewFile)
                        OpenExcelApplication()
                    Case GetType(Template)
                        OpenExcelApplication(DirectCast(modus, Template).SelectedTemplate)
                    Case GetType(CustomFile)
                        OpenExcelApplication(DirectCast(modus, CustomFile).FilePath)
                    Case GetType(RunningInstance)
                        FetchOpenExcelApplication(DirectCast(modus, RunningInstance).InstanceName)
                    Case GetType(Stream)
                        ProvideExcelStreamInstance(modus)
                End Select
            Catch ex As Exception
                ' Any failure in the chosen overload is wrapped with the original as
                ' InnerException, so callers get one message whatever the cause.
                Throw New Exception("Could not open Excel Application." + vbNewLine + "Make sure Microsoft Office Excel is installed properly.", ex)
            End Try
        End Sub

        Private Sub ProvideExcelStreamInstance(ByVal modus As ModusBase)
            ' Stream exports reuse an instance that is already open; opening or attaching happens
            ' only when none is open yet.
            If IsExcelInstanceOpen Then
                Return
            End If

            Dim streamModus As Stream
            streamModus = CType(modus, Stream)


            ' Stream is not among these cases, so a Stream whose Target is another Stream opens
            ' nothing.
            Select Case streamModus.Target.GetType()
                Case GetType(NewFile)
                    OpenExcelApplication()
                    Return
                Case GetType(CustomFile)
                    OpenExcelApplication(DirectCast(streamModus.Target, CustomFile).FilePath)
                    Return
                Case GetType(Template)
                    OpenExcelApplication(DirectCast(streamModus.Target, Template).SelectedTemplate)
                    Return
                Case GetType(RunningInstance)
                    FetchOpenExcelApplication(DirectCast(streamModus.Target, RunningInstance).InstanceName)
                    Return
            End Select
        End Sub

        Protected Friend MustOverride Sub OpenExcelApplication()

        Protected Friend MustOverride Sub OpenExcelApplication(ByVal path As String)

        Protected Friend MustOverride Sub OpenExcelApplication(ByVal template As ExcelTemplate)

        Protected Friend MustOverride Sub FetchOpenExcelApplication(ByVal instanceName As String)

        Public MustOverride Sub ScanTemplateForNamedRanges(ByVal orientation As ExportFormatOrientation, Optional ByVal alignToData As Boolean = True)

        ''' <summary>
        ''' TemplateHeaderWriter calls this with offset 0, first from a fresh start cell and then
        ''' again from each previous result, to move past rows or columns that named headers already
        ''' occupy.
        ''' </summary>
        Public MustOverride Function GetNextEmptyRange(ByVal fromRange As ExcelRange, ByVal orientation As ExportFormatOrientation, ByVal offset As Integer) As ExcelRange

        Public MustOverride Function GetExcelRangeByOffset(ByVal fromRange As ExcelRange, ByVal rowOffset As Integer, ByVal columnOffset As Integer) As ExcelRange

        Public MustOverride Sub PrintForTest()


        Public MustOverride Sub InsertToRange(ByVal data As Object, ByVal range As ExcelRange)


        Public MustOverride Sub NameRange(ByVal name As String, ByVal range As ExcelRange)


    End Class

    Friend Class NativeMethods
        ''' <summary>
        ''' GetMonikerList treats a nonzero HRESULT from GetRunningObjectTable as failure; the
        ''' result of CreateBindCtx is not checked, only whether a context came back.
        ''' </summary>
        <DllImport("ole32.dll")>
        Friend Shared Function GetRunningObjectTable(ByVal reserved As UInteger, ByRef pprot As System.Runtime.InteropServices.ComTypes.IRunningObjectTable) As Integer
        End Function
        <DllImport("ole32.dll")>
        Friend Shared Function CreateBindCtx(ByVal reserved As UInteger, ByRef pctx As System.Runtime.InteropServices.ComTypes.IBindCtx) As Integer
        End Function
    End Class

End Namespace

Imports System.IO
Imports System.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.Device
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Dialogs
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Xunit

' One class: the view models talk through the shared messenger.
Public Class ViewModelTests
    Implements IDisposable

    ''' <summary>
    ''' Tests of the view models that drive them only through their commands and the shared
    ''' messenger, with no window. The constructor registers a recorder for every message type, and
    ''' Answer registers handlers that play the window's part by replying to a message's callback.
    ''' Sent and WaitCursorSequence then read back what was sent, in order. ShellWith builds a shell
    ''' over a session of one dose measurement per given value, and Dispose removes both kinds of
    ''' registration and the temporary folder.
    ''' </summary>
    Private ReadOnly _sent As New List(Of Object)
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(_folder)
        ' Passing True with type Object also delivers every derived message type, so each message
        ' sent anywhere is recorded. The lock is needed because the export tests wait for messages
        ' that can arrive from another thread.
        Messenger.Default.Register(Of Object)(Me, True, Sub(m)
                                                            SyncLock _sent
                                                                _sent.Add(m)
                                                            End SyncLock
                                                        End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Unregister(Me) drops the recorder and every handler added by Answer, because all of them
        ' were registered with Me as recipient.
        Messenger.Default.Unregister(Me)
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Answers every message of type T as the window would.
    ''' </summary>
    Private Sub Answer(Of T)(ByVal reply As Action(Of T))
        ' Only messages of exactly type T reach this reply, because derived types are not
        ' requested.
        Messenger.Default.Register(Of T)(Me, reply)
    End Sub

    Private Function Sent(Of T)() As List(Of T)
        SyncLock _sent
            ' Returns a copy taken under the lock, so a test can enumerate it while messages keep
            ' arriving.
            Return _sent.OfType(Of T)().ToList()
        End SyncLock
    End Function

    Private Function WaitCursorSequence() As String
        ' For example, one save followed by one open yields "on,off,on,off".
        Return String.Join(",", Sent(Of WaitCursorMessage)().Select(Function(m) If(m.ShowWaitCursor, "on", "off")))
    End Function

    Private Shared Function Measurement(index As Integer, dose As Double) As SingleMeasurement
        ' Every measurement carries a single Accu-Gold MS dose item in mGy, so its value is
        ' MeasurementItemCollection(0).Value.
        Dim triple As New MeasurementItemIdentifierTriple(New DeviceType("DeviceTypeAccuGold", "Accu-Gold"), New SensorType("SensorTypeMS", "MS"), New ItemType(3, "ItemTypeDose", "Dose"))
        Return New SingleMeasurement(index, {New MeasurementItem(triple, dose, "mGy")})
    End Function

    Private Shared Function ShellWith(ParamArray doses As Double()) As ShellViewModel
        Dim session As New Session()
        For i = 0 To doses.Length - 1
            ' Measurement i gets index i and dose doses(i); ShellWith() with no doses gives an
            ' empty session.
            session.Measurements.Add(Measurement(i, doses(i)))
        Next
        Return New ShellViewModel(session)
    End Function

    <Fact>
    Public Sub SessionIsSavedWithItsCommentAndOpenedAgain()
        Dim fileName = Path.Combine(_folder, "a.agsession")
        Dim shell = ShellWith(1.5, 2.5)
        shell.ChooseSessionFileToSave = Function() fileName
        ' The comment dialog is answered with this text during the save, so the comment has to
        ' come back when the file is reopened.
        Answer(Of GetCommentText)(Sub(m) m.Execute("calibrated today"))

        shell.Commands.SaveSession.Execute(Nothing)

        Dim reopened = ShellWith()
        reopened.ChooseSessionFileToOpen = Function() fileName
        reopened.Commands.OpenSession.Execute(Nothing)
        Assert.Equal({1.5, 2.5}, reopened.Session.Measurements.Select(Function(m) CDbl(m.MeasurementItemCollection(0).Value)))
        Assert.Equal("calibrated today", reopened.Session.Comment)
        ' Each of the two file operations switches the wait cursor on and then off once.
        Assert.Equal("on,off,on,off", WaitCursorSequence())
    End Sub

    <Fact>
    Public Sub BrokenSessionFileIsReportedAndKeepsTheSession()
        Dim fileName = Path.Combine(_folder, "broken.agsession")
        ' The file holds XML that is cut off, so reading it fails.
        File.WriteAllText(fileName, "<Session><Measurements")
        Dim shell = ShellWith(1.0)
        shell.ChooseSessionFileToOpen = Function() fileName

        shell.Commands.OpenSession.Execute(Nothing)

        Dim box = Assert.Single(Sent(Of ShowSimpleMessageBoxMessage)())
        Assert.Equal("Open session", box.Title)
        ' The failed open leaves the earlier single measurement in place.
        Assert.Single(shell.Session.Measurements)
        ' The wait cursor is off before the error box opens.
        Assert.Equal("on,off", WaitCursorSequence())
        ' The error box is the last message of all, which puts the cursor-off message before it.
        Assert.Same(box, Sent(Of Object)().Last())
    End Sub

    <Fact>
    Public Sub NewSessionAsksBeforeDroppingMeasurementsAndKeepsTheCommentWhenCarriedOver()
        ' The handler reads this local when it is called, so changing reply later changes the
        ' answer to the next prompt.
        Dim reply = MsgBoxResult.No
        Answer(Of ShowMessageboxMessage)(Sub(m) m.Callback.Invoke(reply))
        Dim shell = ShellWith(1.0)
        shell.Session.Comment = "note"

        shell.Commands.NewSession.Execute(Nothing)
        ' Answering No keeps the measurements.
        Assert.Single(shell.Session.Measurements)

        reply = MsgBoxResult.Yes
        shell.CarryCommentsOver = True
        shell.Commands.NewSession.Execute(Nothing)
        Assert.Empty(shell.Session.Measurements)
        Assert.Equal("note", shell.Session.Comment)
        ' Asking happens only while the session has measurements, so this count stays 2 after the
        ' third call on the empty session.
        Assert.Equal(2, Sent(Of ShowMessageboxMessage)().Count)

        shell.CarryCommentsOver = False
        shell.Commands.NewSession.Execute(Nothing)
        ' With CarryCommentsOver off, the new session starts with an empty comment.
        Assert.Equal("", shell.Session.Comment)
        Assert.Equal(2, Sent(Of ShowMessageboxMessage)().Count)
    End Sub

    <Fact>
    Public Sub QuickListMovesTheSelectionAndStopsAtTheEnds()
        Dim list = ShellWith(1, 2, 3).ListTabViewModel
        list.NavigateUpCommand.Execute(Nothing)
        ' Moving up with nothing selected selects the first measurement.
        Assert.Same(list.Measurements(0), list.SelectedMeasurement)
        list.NavigateDownCommand.Execute(Nothing)
        list.NavigateDownCommand.Execute(Nothing)
        list.NavigateDownCommand.Execute(Nothing)
        ' Three steps down over three measurements stop at the last one instead of wrapping
        ' around.
        Assert.Same(list.Measurements(2), list.SelectedMeasurement)
        list.NavigateUpCommand.Execute(Nothing)
        Assert.Same(list.Measurements(1), list.SelectedMeasurement)
    End Sub

    <Fact>
    Public Sub MatrixShowsTheTextItemsOfTheSelectedMeasurementButNoWave()
        Dim list = ShellWith(1, 2).ListTabViewModel
        Dim items = list.Measurements(1).MeasurementItemCollection
        ' Adds a wave item, a Double array, to the second measurement beside its text item, so the
        ' test can check that waves stay out of the matrix.
        items.Add(New MeasurementItem(items(0).IdentifierTriple, New Double() {0.1, 0.2}, "mGy/s"))
        Dim changed As New List(Of String)
        AddHandler list.PropertyChanged, Sub(sender, e) changed.Add(e.PropertyName)
        Assert.Empty(list.MatrixItems)

        list.NavigateDownCommand.Execute(Nothing)
        ' Starting with no selection, the first step selects measurement 0 and the second selects
        ' measurement 1, whose dose is 2.0.
        list.NavigateDownCommand.Execute(Nothing)

        Assert.Equal({2.0}, list.MatrixItems.Select(Function(item) CDbl(item.Value)))
        Assert.Contains("MatrixItems", changed)
    End Sub

    <Fact>
    Public Sub WindowCommandsSendTheirMessages()
        Dim shell = ShellWith()
        For Each tab In {"Measure", "List", "Wave"}
            ' Each string is mapped to the Tab value with the same name.
            shell.Commands.NavigateToTab.Execute(tab)
        Next
        shell.Commands.ShowInformation.Execute(Nothing)
        shell.Commands.ShowMatrix.Execute(Nothing)
        shell.Commands.SlideComments.Execute(True)
        shell.Commands.SlideComments.Execute(False)
        ViewModelLocator.MeasurementTabViewModel.InfoCommand.Execute(Nothing)

        Assert.Equal(New Tab() {Tab.Measure, Tab.List, Tab.Wave}, Sent(Of TabNavigationMessage)().Select(Function(m) m.Tab).ToArray())
        Assert.Single(Sent(Of ShowApplicationInfoDialogMessage)())
        Assert.Single(Sent(Of ShowOrActivateMatrixViewMessage)())
        Assert.Single(Sent(Of SlideCommentsIntoView)())
        Assert.Single(Sent(Of SlideCommentsOutOfView)())
        Assert.Single(Sent(Of ShowSensorsInfoDialogMessage)())
    End Sub

    <Fact>
    Public Sub ExcelExportRunsThroughTheSpreadsheetDialogAndBringsTheWindowForward()
        Dim finished As New ManualResetEvent(False)
        Answer(Of ShowExportDialogMessage)(Sub(m) m.Execute(ExportChoice.Excel))
        Answer(Of ShowExportSessionToExcelDialogMessage)(Sub(m) m.Execute(Excel.GetStandardSettings()))
        Answer(Of BringMainWindowToForeground)(Sub(m) finished.Set())
        Dim shell = ShellWith(1.25, 2.5)
        Dim wrapper As New InteropExcelWrapper()
        shell.ExportService = New ExportService(wrapper)

        shell.Commands.ExportSession.Execute(Nothing)

        ' The export finishes off the calling thread, so the test waits up to 30 seconds for the
        ' bring-to-front message that ends a successful export.
        Assert.True(finished.WaitOne(30000))
        Dim origin As New ExcelRange With {.WorksheetName = "Sheet1", .Position = New ExcelRangePosition(1, 1)}
        ' Reading down column A of Sheet1 from A1 gives the item name, then the sensor, then each
        ' dose as text.
        Assert.Equal({"Dose", "MS", "1.25", "2.5"}, Enumerable.Range(0, 4).Select(Function(r) wrapper.GetExcelRangeByOffset(origin, r, 0).Value))
        Assert.Equal("on,off", WaitCursorSequence())
    End Sub

    <Fact>
    Public Sub FailedExcelExportIsReported()
        Dim finished As New ManualResetEvent(False)
        Dim blocker = Path.Combine(_folder, "file")
        File.WriteAllText(blocker, "")
        Dim settings = Excel.GetStandardSettings()
        ' A path goes through an existing plain file as if it were a folder, so the template
        ' workbook cannot be opened.
        settings.SelectedModus = New Template With {.SelectedTemplate = New ExcelTemplate("a.xlsx", "a", blocker & "/sub/")}
        Answer(Of ShowExportDialogMessage)(Sub(m) m.Execute(ExportChoice.Excel))
        Answer(Of ShowExportSessionToExcelDialogMessage)(Sub(m) m.Execute(settings))
        Answer(Of ShowSimpleMessageBoxMessage)(Sub(m) finished.Set())

        ShellWith(1.0).Commands.ExportSession.Execute(Nothing)

        Assert.True(finished.WaitOne(30000))
        Assert.StartsWith("Could not open Excel Application.", Sent(Of ShowSimpleMessageBoxMessage)().Single().Message)
        ' A failed export does not bring the window forward.
        Assert.Empty(Sent(Of BringMainWindowToForeground)())
    End Sub

    <Fact>
    Public Sub CsvExportWritesTheRowsOfTheExportContainer()
        Dim fileName = Path.Combine(_folder, "out.csv")
        Answer(Of ShowExportDialogMessage)(Sub(m) m.Execute(ExportChoice.Csv))
        Answer(Of ShowExportCsvFileSaveDialog)(Sub(m) m.Execute(fileName))

        ShellWith(1.25, 2.5).Commands.ExportSession.Execute(Nothing)

        ' A single header line combines the item, the sensor and the unit, followed by one line
        ' per measurement.
        Assert.Equal({"Dose MS [mGy]", "1.25", "2.5"}, File.ReadAllLines(fileName))
    End Sub

    <Fact>
    Public Sub SpreadsheetDialogListsTargetsAndBuildsSettingsOnOkAndCancel()
        ' TemplateFolder is set on the type, so the dialog created next lists the workbooks in
        ' this test's folder.
        SpreadsheetExportDialogViewModel.TemplateFolder = _folder & Path.DirectorySeparatorChar
        File.WriteAllText(Path.Combine(_folder, "Report.xlsx"), "")
        Dim dialog As New SpreadsheetExportDialogViewModel()

        ' The workbook file is listed without its extension, between the fixed new-workbook and
        ' other-workbook entries.
        Assert.Equal({"New:New workbook", "Templates:Report", "File:Other workbook ..."}, dialog.TargetList.Select(Function(t) t.Category & ":" & t.Name))

        dialog.SelectedTarget = dialog.TargetList(1)
        dialog.OkCommand.Execute(Nothing)
        Assert.Equal(ExportAction.Ok, dialog.SpreadSheetModel.Action)
        Assert.Equal("Report.xlsx", DirectCast(dialog.SpreadSheetModel.SelectedModus, Template).SelectedTemplate.FileName)

        dialog.SelectedTarget = dialog.TargetList(2)
        ' For the other-workbook entry, Ok asks for a path through ChooseCustomFile and stores it
        ' as a CustomFile target.
        dialog.ChooseCustomFile = Function() "/data/book.xlsx"
        dialog.OkCommand.Execute(Nothing)
        Assert.Equal("/data/book.xlsx", DirectCast(dialog.SpreadSheetModel.SelectedModus, CustomFile).FilePath)

        dialog.CancelCommand.Execute(Nothing)
        Assert.Equal(ExportAction.Cancel, dialog.SpreadSheetModel.Action)
        ' Each Ok and each Cancel closes the dialog once, so three calls give three close
        ' messages.
        Assert.Equal(3, Sent(Of CloseDialogMessage)().Count)
    End Sub

    <Fact>
    Public Sub DeviceToggleReplacesTheCalibrationList()
        Dim device As New DeviceViewModel(New AccuGoldDevice({New MultiSensorCalibration("Mo/Mo", "AF 1"), New MultiSensorCalibration("W/Rh", "AF 2")}))
        Dim measurementTab As New MeasurementTabViewModel(device)
        Dim changed As New List(Of String)
        AddHandler device.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
        Dim before = device.MultiSensorCalibrations

        device.ToggleConnectionCommand.Execute(Nothing)

        Assert.True(device.IsConnected)
        ' Connecting replaces the collection instead of filling it, which is why the
        ' PropertyChanged notification checked below is needed.
        Assert.NotSame(before, device.MultiSensorCalibrations)
        Assert.Equal({"AF 1", "AF 2"}, device.MultiSensorCalibrations.Select(Function(c) c.AFCombination))
        Assert.Contains("MultiSensorCalibrations", changed)
        ' The measurement tab takes its title from the name of the first calibration read from the
        ' device.
        Assert.Equal("Mo/Mo", measurementTab.CalibrationTitle)

        device.ToggleConnectionCommand.Execute(Nothing)
        Assert.False(device.IsConnected)
        Assert.Empty(device.MultiSensorCalibrations)
        ' After disconnecting, the list is empty and the title falls back to an empty string.
        Assert.Equal("", measurementTab.CalibrationTitle)
    End Sub

    <Fact>
    Public Sub ToastShowsAndHidesByItselfOrOnRequest()
        Dim toast As New ToastViewModel()
        Messenger.Default.Send(New ShowToastMessage With {.Toast = New ToastInfo("Saved", ToastClosingMode.AutoHide) With {.AutoHideTimeoutInSeconds = 1}})
        Assert.True(toast.IsVisible)
        Assert.Equal("Saved", toast.Text)
        ' The toast's one-second timeout has to elapse, so the test sleeps for 1.5 seconds.
        Thread.Sleep(1500)
        Assert.False(toast.IsVisible)

        ' This toast keeps the default timeout, so only the hide message makes it disappear before
        ' the next assertion.
        Messenger.Default.Send(New ShowToastMessage With {.Toast = New ToastInfo("Busy ...", ToastClosingMode.AutoHide)})
        Assert.True(toast.IsVisible)
        Messenger.Default.Send(New HideToastMessage())
        Assert.False(toast.IsVisible)
    End Sub
End Class
